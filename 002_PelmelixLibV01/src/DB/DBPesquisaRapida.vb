Imports System.Data.OleDb

Namespace DB
    ''' <summary>
    ''' Quick search: puts one condition on one field into a DBDao's select command, sets its
    ''' parameter and fills the DAO.
    ''' </summary>
    Public Class DBPesquisaRapida
        ''' <summary>
        ''' The operator is kept in this field because StrOperador reads it. Each DoPesquisaRapida
        ''' assigns it before building the condition.
        ''' </summary>
        Private FTipoOperacao As CompareOperator

        Public Sub New()

        End Sub

        'SE AWHERE ENTÂO A PESQUISA É DIRECIONADA PARA TRABALHAR COMO UM WHERE, SE FALSE COMO UM SET
        Public Sub DoPesquisaRapida(ByVal ACampo As String, _
                                    ByVal AOperador As CompareOperator, _
                                    ByVal AValor As String, _
                                    ByVal AType As Type, _
                                    ByRef FDBCadastro As DBDao, _
                                    ByVal ASelectCommandText As String, _
                                    ByVal AWhere As Boolean, Optional ByVal AClearParameters As Boolean = True, Optional ByVal AOrderBy As String = "")
            Dim cWhere As String

            ' The starting value of cWhere is the only difference between the two modes, and
            ' DBUtils.ConcatWhere works from it.
            If AWhere Then
                cWhere = " "
            Else
                cWhere = ""
            End If

            ' Pass False when the given select text already uses parameters that must be kept.
            If AClearParameters Then
                FDBCadastro.SelectCommand.Parameters.Clear()
            End If
            'CRIA A ARRAY DE PARÂMETROS DA QUERY

            FTipoOperacao = AOperador

            Dim vValorConvertido As Object
            Dim vNomeCampo As String
            vValorConvertido = Util.ConvertObject(AValor, AType)
            ' The parameter is named after the text before the first dot, so "c.Nome" gives the
            ' name "c". A field without a dot uses its whole name.
            vNomeCampo = ACampo.Split(".")(0)

            DBUtils.ConcatWhere(cWhere, ACampo + StrOperador() + DBDataParameter.paramChar + vNomeCampo)

            ' Starts, Contains and Ends wrap the converted value in % wildcards, so "ab" becomes
            ' "ab%", "%ab%" or "%ab". Other operators send the value as is.
            If FTipoOperacao = CompareOperator.Starts Then
                FDBCadastro.SelectCommand.Parameters.Add(DBDataParameter.newDataParameter(vNomeCampo, vValorConvertido & "%"))
            ElseIf FTipoOperacao = CompareOperator.Contains Then
                FDBCadastro.SelectCommand.Parameters.Add(DBDataParameter.newDataParameter(vNomeCampo, "%" & vValorConvertido & "%"))
            ElseIf FTipoOperacao = CompareOperator.Ends Then
                FDBCadastro.SelectCommand.Parameters.Add(DBDataParameter.newDataParameter(vNomeCampo, "%" & vValorConvertido))
            Else
                FDBCadastro.SelectCommand.Parameters.Add(DBDataParameter.newDataParameter(vNomeCampo, vValorConvertido))
            End If

            Dim parametro As IDbDataParameter
            ' The type, and for OleDb a size of 100, are set on the parameter just added, the last
            ' of the collection.
            parametro = FDBCadastro.DataAdapter.SelectCommand.Parameters(FDBCadastro.DataAdapter.SelectCommand.Parameters.Count - 1)
            parametro.DbType = Util.GetDbType(AType)
            If DBStoredConnections.Instance.ActiveConnection.ProviderName = "System.Data.OleDb" Then
                parametro.Size = 100
            End If

            'FIM DA CRIAÇÃO DA ARRAY DE PARÂMETROS DA QUERY

            'A PESQUISA RAPIDA PODE OU NÀO TER PARAMETROS ADICIONAIS JÀ PREVISTOS NA QUERY PASSADA
            'PARA A ROTINA. NESTE CASO PRECISA SER TRABALHADA PARA INSERIR UMA OCORRENCIA ADICIONAL DE 
            'PESQUISA NOS PARAMETROS.
            ASelectCommandText = ASelectCommandText & " " & cWhere & AOrderBy

            ' The text was extended just above with no space before AOrderBy, so AOrderBy needs
            ' its own leading space.
            FDBCadastro.SelectCommand.CommandText = ASelectCommandText

            FDBCadastro.Fill()

        End Sub


        ''' <summary>
        ''' Takes the operator as an Integer and casts it to CompareOperator, and sends AValor as a
        ''' string without conversion. The parameter type is set only for OleDb, as String with size
        ''' 100.
        ''' </summary>
        Public Sub DoPesquisaRapida(ByVal ACampo As String, _
                                   ByVal AOperador As Integer, _
                                   ByVal AValor As String, _
                            ByRef FDBCadastro As DBDao, _
                            ByVal ASelectCommandText As String, _
                                   ByVal AWhere As Boolean, Optional ByVal AClearParameters As Boolean = True)
            Dim cWhere As String

            If AWhere Then
                cWhere = " "
            Else
                cWhere = ""
            End If

            If AClearParameters Then
                FDBCadastro.SelectCommand.Parameters.Clear()
            End If

            'CRIA A ARRAY DE PARÂMETROS DA QUERY

            FTipoOperacao = CType(AOperador, CompareOperator)
            Dim vNomeCampo As String = ACampo.Split(".")(0)

            DBUtils.ConcatWhere(cWhere, ACampo + StrOperador() + DBDataParameter.paramChar + vNomeCampo)

            If FTipoOperacao = CompareOperator.Starts Then
                FDBCadastro.SelectCommand.Parameters.Add(DBDataParameter.newDataParameter(vNomeCampo, AValor + "%"))
            ElseIf FTipoOperacao = CompareOperator.Contains Then
                FDBCadastro.SelectCommand.Parameters.Add(DBDataParameter.newDataParameter(vNomeCampo, "%" + AValor + "%"))
            ElseIf FTipoOperacao = CompareOperator.Ends Then
                FDBCadastro.SelectCommand.Parameters.Add(DBDataParameter.newDataParameter(vNomeCampo, "%" + AValor))
            Else
                FDBCadastro.SelectCommand.Parameters.Add(DBDataParameter.newDataParameter(vNomeCampo, AValor))
            End If

            If DBStoredConnections.Instance.ActiveConnection.ProviderName = "System.Data.OleDb" Then
                Dim parametro As OleDbParameter
                parametro = FDBCadastro.DataAdapter.SelectCommand.Parameters(FDBCadastro.DataAdapter.SelectCommand.Parameters.Count - 1)
                parametro.Size = 100
                parametro.DbType = DbType.String
            End If


            'FIM DA CRIAÇÃO DA ARRAY DE PARÂMETROS DA QUERY

            'A PESQUISA RAPIDA PODE OU NÀO TER PARAMETROS ADICIONAIS JÀ PREVISTOS NA QUERY PASSADA
            'PARA A ROTINA. NESTE CASO PRECISA SER TRABALHADA PARA INSERIR UMA OCORRENCIA ADICIONAL DE 
            'PESQUISA NOS PARAMETROS.

            ASelectCommandText = ASelectCommandText & " " & cWhere

            FDBCadastro.SelectCommand.CommandText = ASelectCommandText

            FDBCadastro.Fill()

        End Sub


        ''' <summary>
        ''' Same as the integer overload above, except that AOrderBy is appended after a space.
        ''' </summary>
        Public Sub DoPesquisaRapida(ByVal ACampo As String, _
                                   ByVal AOperador As Integer, _
                                   ByVal AValor As String, _
                            ByRef FDBCadastro As DBDao, _
                            ByVal ASelectCommandText As String, _
                            ByVal AOrderBy As String, _
                                   ByVal AWhere As Boolean, Optional ByVal AClearParameters As Boolean = True)
            Dim cWhere As String

            If AWhere Then
                cWhere = " "
            Else
                cWhere = ""
            End If

            If AClearParameters Then
                FDBCadastro.SelectCommand.Parameters.Clear()
            End If

            'CRIA A ARRAY DE PARÂMETROS DA QUERY

            FTipoOperacao = CType(AOperador, CompareOperator)
            Dim vNomeCampo As String = ACampo.Split(".")(0)

            DBUtils.ConcatWhere(cWhere, ACampo + StrOperador() + DBDataParameter.paramChar + vNomeCampo)

            If FTipoOperacao = CompareOperator.Starts Then
                FDBCadastro.SelectCommand.Parameters.Add(DBDataParameter.newDataParameter(vNomeCampo, AValor + "%"))
            ElseIf FTipoOperacao = CompareOperator.Contains Then
                FDBCadastro.SelectCommand.Parameters.Add(DBDataParameter.newDataParameter(vNomeCampo, "%" + AValor + "%"))
            ElseIf FTipoOperacao = CompareOperator.Ends Then
                FDBCadastro.SelectCommand.Parameters.Add(DBDataParameter.newDataParameter(vNomeCampo, "%" + AValor))
            Else
                FDBCadastro.SelectCommand.Parameters.Add(DBDataParameter.newDataParameter(vNomeCampo, AValor))
            End If

            If DBStoredConnections.Instance.ActiveConnection.ProviderName = "System.Data.OleDb" Then
                Dim parametro As OleDbParameter
                parametro = FDBCadastro.DataAdapter.SelectCommand.Parameters(FDBCadastro.DataAdapter.SelectCommand.Parameters.Count - 1)
                parametro.Size = 100
                parametro.DbType = DbType.String
            End If


            'FIM DA CRIAÇÃO DA ARRAY DE PARÂMETROS DA QUERY

            'A PESQUISA RAPIDA PODE OU NÀO TER PARAMETROS ADICIONAIS JÀ PREVISTOS NA QUERY PASSADA
            'PARA A ROTINA. NESTE CASO PRECISA SER TRABALHADA PARA INSERIR UMA OCORRENCIA ADICIONAL DE 
            'PESQUISA NOS PARAMETROS.

            ASelectCommandText = ASelectCommandText & " " & cWhere & " " & AOrderBy

            FDBCadastro.SelectCommand.CommandText = ASelectCommandText

            FDBCadastro.Fill()

        End Sub

        ''' <summary>
        ''' Reads FTipoOperacao, so it must be assigned before the condition text is built.
        ''' </summary>
        Private Function StrOperador() As String
            Return DBUtils.GetStrOperador(FTipoOperacao)
        End Function

    End Class
End Namespace
