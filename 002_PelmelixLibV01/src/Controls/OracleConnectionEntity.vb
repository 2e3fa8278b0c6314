' Exposes the server, user and password typed into three text boxes as string properties, so
' callers read and write connection details without touching the controls; ClearControls empties
' all three through those same properties.
Namespace Controls
Public Class OracleConnectionEntity

    Public Property Server() As String
        Get
            Return Me.txtServer.Text
        End Get
        Set(ByVal value As String)
            Me.txtServer.Text = value
        End Set
    End Property

    Public Property User() As String
        Get
            Return Me.txtUser.Text
        End Get
        Set(ByVal value As String)
            Me.txtUser.Text = value
        End Set
    End Property

    Public Property Password() As String
        Get
            ' Line breaks in a multiline password box come back as single spaces.
            Return Me.txtPassword.Text.Replace(System.Environment.NewLine, " ")
        End Get
        Set(ByVal value As String)
            Me.txtPassword.Text = value
        End Set
    End Property

    Public Sub ClearControls()
        Server = String.Empty
        User = String.Empty
        Password = String.Empty
    End Sub

End Class
End Namespace
