' Exposes the Data Source key of a SQL Server CE connection string as Database. Password is stored
' encrypted through Security.Crypt.Encrypt, and the stored encrypted text is what a read returns.
Namespace ConnectionStringFactory
    Public Class SQLServerCEConnectionStringParser
        Inherits ConnectionStringParserFactory

        Public Overrides Property Password() As String

            Get

                Return DBConnectionStringBuilder("Password")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("Password") = Security.Crypt.Encrypt(value)

            End Set

        End Property

        Public Property Database() As String

            Get

                ' Database and Data Source are the same key here, and no separate catalog key is
                ' written.
                Return DBConnectionStringBuilder("Data Source")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("Data Source") = value

            End Set

        End Property

        Sub New(AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

    End Class
End Namespace
