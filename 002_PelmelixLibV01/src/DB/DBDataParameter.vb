' Builds provider-specific command parameters. paramChar reads the provider of the named or active
' stored connection and returns its parameter-name prefix. The factory methods create parameters
' through DBFactory, either bound to a source column or prefixed and given a value.
Namespace DB
    Public Class DBDataParameter
        ''' <summary>
        ''' An empty name falls back to the active connection. An unknown connection or provider
        ''' returns "", so names pass through unprefixed; MySQL gets "?", the Oracle providers ":",
        ''' and the other listed providers "@".
        ''' </summary>
        Public Shared Function paramChar(Optional ByVal AConnectionName As String = "") As String
            Dim provider As String = ""
            If AConnectionName = "" Then
                AConnectionName = DBStoredConnections.Instance().ActiveConnectionName
            End If
            If DBStoredConnections.Instance().ConnectionSettingsCollection(AConnectionName) IsNot Nothing Then
                provider = DBStoredConnections.Instance().ConnectionSettingsCollection(AConnectionName).ProviderName
            End If
            Select Case provider
                Case "MySql.Data.MySqlClient"
                    Return "?"
                Case "FirebirdSql.Data.FirebirdClient"
                    Return "@"
                Case "System.Data.OleDb"
                    Return "@"
                Case "System.Data.SqlClient"
                    Return "@"
                Case "System.Data.SqlServerCe.3.5"
                    Return "@"
                Case "System.Data.OracleClient"
                    Return ":"
                Case "Oracle.DataAccess.Client"
                    Return ":"
                Case "Oracle.ManagedDataAccess.Client"
                    Return ":"
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Name and SourceColumn are both the bare column name, with no prefix, so an adapter
        ''' copies that column's value into the parameter when it updates. The factory used is the
        ''' default connection's.
        ''' </summary>
        Public Overloads Shared Function newDataParameter(ByVal ASourceColumn As String) As IDbDataParameter
            Dim param As IDbDataParameter = DBFactory.Instance("").CreateParameter
            param.ParameterName = ASourceColumn
            param.SourceColumn = ASourceColumn

            Return param
        End Function

        ''' <summary>
        ''' Same as the one-column newDataParameter, but created from the named connection's
        ''' factory.
        ''' </summary>
        Public Overloads Shared Function newDataParameterCustom(ByVal ASourceColumn As String, ByVal AConnectionName As String) As IDbDataParameter
            Dim param As IDbDataParameter = DBFactory.Instance(AConnectionName).CreateParameter
            param.ParameterName = ASourceColumn
            param.SourceColumn = ASourceColumn

            Return param
        End Function


        Public Overloads Shared Function newDataParameter(ByVal AParameterName As String, ByVal AValue As Object, Optional ByVal AConnectionName As String = "") As IDbDataParameter
            Dim param As IDbDataParameter = DBFactory.Instance(AConnectionName).CreateParameter
            ' The prefix comes from the named connection, or the active one; on SQL Server "Id" becomes "@Id".
            param.ParameterName = paramChar(AConnectionName) & AParameterName
            param.Value = AValue

            Return param
        End Function

        ''' <summary>
        ''' Like the value form, with an explicit size and DbType set after the value.
        ''' </summary>
        Public Overloads Shared Function newDataParameter(ByVal AParameterName As String, ByVal AValue As Object, ByVal ASize As Integer, ByVal ADbType As DbType, Optional ByVal AConnectionName As String = "") As IDbDataParameter
            Dim param As IDbDataParameter = DBFactory.Instance(AConnectionName).CreateParameter
            param.ParameterName = paramChar(AConnectionName) & AParameterName
            param.Value = AValue
            param.Size = ASize
            param.DbType = ADbType

            Return param
        End Function

    End Class
End Namespace
