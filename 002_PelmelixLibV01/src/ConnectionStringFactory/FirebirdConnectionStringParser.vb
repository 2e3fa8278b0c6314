' Wraps a provider builder with typed properties for the Firebird keys DataBase, User, Password
' and ServerType, and FirebirdConnectionControlsFactory writes its panel through them. Each
' property reads or writes the shared builder directly. Only Password changes the value, storing
' Crypt.Encrypt of it.
Namespace ConnectionStringFactory
    Public Class FirebirdConnectionStringParser
        Inherits ConnectionStringParserFactory
        Public Sub New(ByVal AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

        Public Property DataBase() As String
            Get
                Return CStr(Me.DBConnectionStringBuilder("DataBase"))
            End Get
            Set(ByVal value As String)
                Me.DBConnectionStringBuilder("DataBase") = value
            End Set
        End Property

        Public Property User() As String
            Get
                Return CStr(Me.DBConnectionStringBuilder("User"))
            End Get
            Set(ByVal value As String)
                Me.DBConnectionStringBuilder("User") = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored form, while the setter keeps Crypt.Encrypt of the value.
        ''' </summary>
        Public Overrides Property Password() As String
            Get
                Return CStr(Me.DBConnectionStringBuilder("Password"))
            End Get
            Set(ByVal value As String)
                ' Assigning the getter's result back would encrypt the stored value a second time.
                Me.DBConnectionStringBuilder("Password") = Security.Crypt.Encrypt(value)
            End Set
        End Property

        ''' <summary>
        ''' ServerType is kept as text. The panel factory turns its integer into text with CStr when
        ''' saving and back with CInt when loading.
        ''' </summary>
        Public Property ServerType() As String
            Get
                Return CStr(Me.DBConnectionStringBuilder("ServerType"))
            End Get
            Set(ByVal value As String)
                Me.DBConnectionStringBuilder("ServerType") = value
            End Set
        End Property
    End Class
End Namespace
