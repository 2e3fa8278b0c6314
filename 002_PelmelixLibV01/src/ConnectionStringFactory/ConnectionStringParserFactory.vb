' Base for the connection string parsers. It wraps the DbConnectionStringBuilder that the
' registered ADO.NET provider factory creates for the provider name, and subclasses add typed
' properties over its keys. The builder is created in the constructor, before any subclass
' constructor body runs, and every read or write goes through this one builder.
Imports System.Data.Common

Namespace ConnectionStringFactory
    Public MustInherit Class ConnectionStringParserFactory
        Public Sub New(ByVal AProviderName As String)
            Me.ProviderName = AProviderName
            CreateDBConnectionStringBuilder()
        End Sub

        Public Property ProviderName As String
        Public Property DBConnectionStringBuilder As DbConnectionStringBuilder
        Public MustOverride Property Password As String

        Public Sub CreateDBConnectionStringBuilder()
            Try
                Dim LProviderName As String = Me.ProviderName
                Dim LDB As DbProviderFactory
                ' The exact name System.Data.SqlServerCe.3.5 is served by the
                ' System.Data.SqlClient factory, so it gets that provider's builder and keyword
                ' rules.
                If LProviderName = "System.Data.SqlServerCe.3.5" Then
                    LDB = DbProviderFactories.GetFactory("System.Data.SqlClient")
                Else
                    LDB = DbProviderFactories.GetFactory(Me.ProviderName)
                End If

                Me.DBConnectionStringBuilder = LDB.CreateConnectionStringBuilder
            Catch ex As Exception
                ' An unregistered provider shows this message, and the parser is not built.
                MsgBox("Provedor não encontrado")
                ' Throw rethrows the original exception, so this constructor fails, and so does
                ' any panel factory that builds this parser.
                Throw
            End Try
        End Sub

        Public Sub ReadConnectionString(ByVal AConnectionString As String)
            Me.DBConnectionStringBuilder.ConnectionString = AConnectionString
        End Sub

        Public Function GetConnectionString() As String
            ' Only the exact name System.Data.OracleClient takes this path. It emits five keys in
            ' a fixed order, the password as the parser's setter stored it, and drops any other key.
            If Me.ProviderName = "System.Data.OracleClient" Then
                ' For example, Data Source orcl and User ID app give text that starts Data
                ' Source=orcl;User ID=app;Password= and ends with the Unicode value, with no
                ' trailing semicolon.
                Return "Data Source=" & Me.DBConnectionStringBuilder("Data Source") & ";" & _
                       "User ID=" & Me.DBConnectionStringBuilder("User ID") & ";" & _
                       "Password=" & Me.DBConnectionStringBuilder("Password") & ";" & _
                       "Persist Security Info=" & Me.DBConnectionStringBuilder("Persist Security Info") & ";" & _
                       "Unicode=" & Me.DBConnectionStringBuilder("Unicode")
            Else
                Return Me.DBConnectionStringBuilder.ConnectionString
            End If

        End Function
    End Class
End Namespace
