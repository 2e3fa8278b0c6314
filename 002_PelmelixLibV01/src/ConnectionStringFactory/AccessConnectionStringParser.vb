' Gives typed access to four keys of the builder made for the System.Data.OleDb provider, and the
' Access panel factory writes the panel's values through these properties. Each getter and setter
' reads or writes the shared builder directly, so GetConnectionString reflects each assignment at
' once.
Namespace ConnectionStringFactory
    Public Class AccessConnectionStringParser
        Inherits ConnectionStringParserFactory
        Public Sub New(ByVal AProviderName As String)
            MyBase.New(AProviderName)
        End Sub
        Public Property Datasource() As String
            Get
                Return CStr(Me.DBConnectionStringBuilder("Data source"))
            End Get
            Set(ByVal value As String)
                Me.DBConnectionStringBuilder("Data source") = value
            End Set
        End Property

        Public Property User() As String
            Get
                Return CStr(Me.DBConnectionStringBuilder("User ID"))
            End Get
            Set(ByVal value As String)
                Me.DBConnectionStringBuilder("User ID") = value
            End Set
        End Property

        Public Property Provider() As String
            Get
                Return CStr(Me.DBConnectionStringBuilder("Provider"))
            End Get
            Set(ByVal value As String)
                Me.DBConnectionStringBuilder("Provider") = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored form, not what was assigned. The setter keeps Crypt.Encrypt of
        ''' the value, and the panel reads it back through Crypt.Decrypt.
        ''' </summary>
        Public Overrides Property Password() As String
            Get
                Return CStr(Me.DBConnectionStringBuilder("Password"))
            End Get
            Set(ByVal value As String)
                ' Encrypt runs on each assignment, so assigning the getter's result back would
                ' encrypt an already stored value a second time.
                Me.DBConnectionStringBuilder("Password") = Security.Crypt.Encrypt(value)
            End Set
        End Property
    End Class
End Namespace
