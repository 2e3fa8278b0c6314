' Wraps the builder of the FirebirdSql.Data.FirebirdClient provider with typed properties for data
' source, initial catalog and user id, plus a password stored encrypted. The constructor adds
' character set UTF8 and collate PT_BR after the base constructor has made the builder, so a new
' parser's text carries both keys.
Namespace ConnectionStringFactory
    Public Class FirebirdClientConnectionStringParser
        Inherits ConnectionStringParserFactory
        Public Sub New(ByVal AProviderName As String)
            MyBase.New(AProviderName)
            ' These defaults last only until a connection string is loaded, because assigning
            ' ConnectionString replaces all keys.
            Me.DBConnectionStringBuilder("character set") = "UTF8"
            Me.DBConnectionStringBuilder("collate") = "PT_BR"
        End Sub

        Public Property DataSource() As String
            Get
                Return CStr(Me.DBConnectionStringBuilder("data source"))
            End Get
            Set(ByVal value As String)
                Me.DBConnectionStringBuilder("data source") = value
            End Set
        End Property

        Public Property InitialCatalog() As String
            Get
                Return CStr(Me.DBConnectionStringBuilder("initial catalog"))
            End Get
            Set(ByVal value As String)
                Me.DBConnectionStringBuilder("initial catalog") = value
            End Set
        End Property

        Public Property UserId() As String
            Get
                Return CStr(Me.DBConnectionStringBuilder("user id"))
            End Get
            Set(ByVal value As String)
                Me.DBConnectionStringBuilder("user id") = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored form, while the setter keeps Crypt.Encrypt of the value.
        ''' </summary>
        Public Overrides Property Password() As String
            Get
                Return CStr(Me.DBConnectionStringBuilder("password"))
            End Get
            Set(ByVal value As String)
                ' Encrypt runs on every assignment, so writing the getter's result back would
                ' encrypt the stored value again.
                Me.DBConnectionStringBuilder("password") = Security.Crypt.Encrypt(value)
            End Set
        End Property
    End Class
End Namespace
