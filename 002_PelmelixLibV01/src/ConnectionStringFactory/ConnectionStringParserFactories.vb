Namespace ConnectionStringFactory
    Public NotInheritable Class ConnectionStringParserFactories
        ''' <summary>
        ''' Uses the same name list as ConnectionControlsFactories, because each panel factory
        ''' builds its parser from its own provider name. Spaces around the name are ignored. An
        ''' unknown name returns Nothing.
        ''' </summary>
        Public Shared Function GetFactory(ByVal AProviderName As String) As ConnectionStringParserFactory
            Select Case AProviderName.Trim()

                Case "MySql.Data.MySqlClient" : Return New MySQLConnectionStringParser(AProviderName)

                Case "System.Data.OleDb" : Return New AccessConnectionStringParser(AProviderName)

                Case "System.Data.SqlClient" : Return New SQLServerConnectionStringParser(AProviderName)

                Case "System.Data.SqlServerCe.3.5" : Return New SQLServerCEConnectionStringParser(AProviderName)

                Case "System.Data.OracleClient" : Return New OracleConnectionStringParser(AProviderName)

                Case "Oracle.DataAccess.Client" : Return New OracleConnectionStringParser(AProviderName)

                Case "Oracle.ManagedDataAccess.Client" : Return New OracleConnectionStringParser(AProviderName)

                Case "FirebirdSql.Data.FirebirdClient" : Return New FirebirdClientConnectionStringParser(AProviderName)

            End Select

            Return Nothing
        End Function
    End Class
End Namespace
