' Holds provider name strings for the database clients the library can name, as constants. Most
' are ADO.NET invariant names. ACCESS_PROVIDERNAME_OLEDB_4 is an OLE DB provider name, the kind
' placed in a connection string.
Namespace Data
  Public Class DBProviders
    Public Const MYSQL_PROVIDERNAME As String = "MySql.Data.MySqlClient"
    Public Const SQLSERVER_PROVIDERNAME As String = "System.Data.SqlClient"
    Public Const FIREBIRD_PROVIDERNAME As String = "FirebirdSql.Data.FirebirdClient"
    Public Const ACCESS_PROVIDERNAME As String = "System.Data.OleDb"
    Public Const ACCESS_PROVIDERNAME_OLEDB_4 As String = "Microsoft.Jet.OLEDB.4.0"
    Public Const SQLSERVER_CE_PROVIDERNAME As String = "System.Data.SqlServerCe.3.5"
    Public Const ORACLE_PROVIDERNAME As String = "System.Data.OracleClient"
    Public Const ORACLE_MANAGED_PROVIDERNAME As String = "Oracle.ManagedDataAccess.Client"
    Public Const ORACLE_UNMANAGED_PROVIDERNAME As String = "Oracle.DataAccess.Client"
    Public Const DB2_PROVIDERNAME As String = "IBM.Data.DB2.iSeries"
  End Class
End Namespace
