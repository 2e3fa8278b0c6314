Namespace ConnectionStringFactory
    ''' <summary>
    ''' The Password getter returns the stored text unchanged, while the setter applies
    ''' Security.Crypt.Encrypt.
    ''' </summary>
    Public Class SQLServerConnectionStringParser
        Inherits ConnectionStringParserFactory

        Public Overrides Property Password() As String

            Get

                Return DBConnectionStringBuilder("Password")

            End Get

            Set(ByVal value As String)

                ' Reading Password straight after setting it yields the encrypted form, not the
                ' text that was assigned.
                DBConnectionStringBuilder("Password") = Security.Crypt.Encrypt(value)

            End Set

        End Property

        ''' <summary>
        ''' Data Source holds the server here, while the CE parser uses the same key for its
        ''' database file.
        ''' </summary>
        Public Property Server() As String

            Get

                Return DBConnectionStringBuilder("Data Source")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("Data Source") = value

            End Set

        End Property

        ''' <summary>
        ''' Initial Catalog holds the database name. The panel's txtDatabase box is written back
        ''' under this key.
        ''' </summary>
        Public Property Database() As String

            Get

                Return DBConnectionStringBuilder("Initial Catalog")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("Initial Catalog") = value

            End Set

        End Property

        ''' <summary>
        ''' User ID holds the login. Like Server and Database, its setter stores the text as given,
        ''' so only Password is transformed.
        ''' </summary>
        Public Property User() As String

            Get

                Return DBConnectionStringBuilder("User ID")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("User ID") = value

            End Set

        End Property

        Sub New(AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

    End Class
End Namespace
