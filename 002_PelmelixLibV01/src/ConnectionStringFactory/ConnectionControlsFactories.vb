' Chooses the panel factory for a provider name. Each known name maps to one factory class, and
' the three Oracle names share OracleConnectionControlsFactory. Any other name yields Nothing.
Namespace ConnectionStringFactory
    Public NotInheritable Class ConnectionControlsFactories
        Public Shared Function GetFactory(ByVal AProviderName As String) As ConnectionControlsFactory
            ' Trim is used only for matching, and the constructor receives the name as given. A
            ' Nothing name fails on Trim before any case is tested.
            Select Case AProviderName.Trim()

                Case "System.Data.OleDb" : Return New AccessConnectionControlsFactory(AProviderName)

                Case "MySql.Data.MySqlClient" : Return New MySQLConnectionControlsFactory(AProviderName)

                Case "System.Data.SqlClient" : Return New SQLServerConnectionControlsFactory(AProviderName)

                Case "System.Data.OracleClient" : Return New OracleConnectionControlsFactory(AProviderName)

                Case "Oracle.DataAccess.Client" : Return New OracleConnectionControlsFactory(AProviderName)

                Case "Oracle.ManagedDataAccess.Client" : Return New OracleConnectionControlsFactory(AProviderName)

                Case "System.Data.SqlServerCe.3.5" : Return New SQLServerCEConnectionControlsFactory(AProviderName)

                Case "FirebirdSql.Data.FirebirdClient" : Return New FirebirdClientConnectionControlsFactory(AProviderName)

                Case Else : Return Nothing

            End Select
        End Function
    End Class
End Namespace
