Namespace ConnectionStringFactory
    ''' <summary>
    ''' Every property reads or writes one key of the inherited DBConnectionStringBuilder, so these
    ''' setters and OracleConnectionControlsFactory, which assigns the whole ConnectionString, work
    ''' on the same set of keys.
    ''' </summary>
    Public Class OracleConnectionStringParser
        Inherits ConnectionStringParserFactory

        ''' <summary>
        ''' The server is kept under Data Source, the key the Oracle panel is filled from.
        ''' </summary>
        Public Property Server() As String

            Get
                Return DBConnectionStringBuilder("Data Source")
            End Get

            Set(ByVal value As String)
                DBConnectionStringBuilder("Data Source") = value
            End Set

        End Property

        Public Property User() As String

            Get
                Return DBConnectionStringBuilder("User ID")
            End Get

            Set(ByVal value As String)
                DBConnectionStringBuilder("User ID") = value
            End Set

        End Property

        Public Property PersistSecurityInfo() As Boolean

            Get
                ' No ContainsKey check or Try guards this read, unlike RespectBinaryFlags.
                Return DBConnectionStringBuilder("Persist Security Info")
            End Get

            Set(ByVal value As Boolean)
                ' Stores the Boolean itself, and the getter hands back whatever object the key
                ' holds, converted to Boolean.
                DBConnectionStringBuilder("Persist Security Info") = value
            End Set

        End Property

        Public Overrides Property Password() As String

            Get

                ' Unlike the other parsers, this getter also passes the stored value through
                ' Security.Crypt.Encrypt.
                Return Security.Crypt.Encrypt(DBConnectionStringBuilder("Password"))

            End Get

            Set(ByVal value As String)

                ' The key holds Crypt.Encrypt output, which ConnectionStringToControls turns back
                ' with Crypt.Decrypt when the string is loaded again.
                DBConnectionStringBuilder("Password") = Security.Crypt.Encrypt(value)

            End Set

        End Property

        ''' <summary>
        ''' The provider name goes unchanged to ConnectionStringParserFactory.
        ''' </summary>
        Sub New(AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

    End Class
End Namespace
