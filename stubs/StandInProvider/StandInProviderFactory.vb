' Stand-in for the ADO.NET providers that can't be had here: Access through Jet OLE DB
' (System.Data.OleDb, whose factory Mono can't create), and Oracle's clients
' (System.Data.OracleClient, whose Mono builder throws NotImplementedException on
' "Persist Security Info"; Oracle.DataAccess.Client and Oracle.ManagedDataAccess.Client, not
' installed). A host program registers it under those invariant names in its .config
' (<system.data><DbProviderFactories>) and calls UseHostConfig once at start. It gives only what the
' library's connection settings panels call: a connection string builder that keeps the keys it is
' given.
Imports System.Configuration
Imports System.Data
Imports System.Data.Common
Imports System.Reflection

Public NotInheritable Class StandInProviderFactory
    Inherits DbProviderFactory

    ''' <summary>DbProviderFactories reads this field to get the factory.</summary>
    Public Shared ReadOnly Instance As New StandInProviderFactory()

    Private Sub New()
    End Sub

    Public Overrides Function CreateConnectionStringBuilder() As DbConnectionStringBuilder
        Return New DbConnectionStringBuilder()
    End Function

    ''' <summary>
    ''' DbProviderFactories lists the framework's own System.Data.OleDb and System.Data.OracleClient
    ''' first and drops a host's .config entries for those names. This puts the host's entries for
    ''' this factory in their place, in the table GetFactory reads.
    ''' </summary>
    Public Shared Sub UseHostConfig()
        DbProviderFactories.GetFactoryClasses()
        Dim LTable = CType(GetType(DbProviderFactories).GetField("_providerTable", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), DataTable)
        Dim LConfig = CType(ConfigurationManager.GetSection("system.data"), DataSet).Tables("DbProviderFactories")
        For Each LRow As DataRow In LConfig.Rows
            If CStr(LRow("AssemblyQualifiedName")).StartsWith(GetType(StandInProviderFactory).FullName & ",") Then
                Dim LOld = LTable.Rows.Find(LRow("InvariantName"))
                If LOld IsNot Nothing Then LTable.Rows.Remove(LOld)
                LTable.Rows.Add(LRow.ItemArray)
            End If
        Next
    End Sub
End Class
