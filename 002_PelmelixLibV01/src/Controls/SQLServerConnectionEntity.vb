' Exposes server, database, user and password text boxes as string properties whose getters and
' setters go straight to each box's Text, so the boxes hold the only copy of the values.
' ClearControls resets the whole set at once, for example before a new entry.
Namespace Controls
Public Class SQLServerConnectionEntity

#Region " Encapsulamento "

    Public Property Server() As String
        Get
            Return txtServer.Text
        End Get
        Set(ByVal value As String)
            txtServer.Text = value
        End Set
    End Property

    Public Property Database() As String
        Get
            Return txtDatabase.Text
        End Get
        Set(ByVal value As String)
            txtDatabase.Text = value
        End Set
    End Property

    Public Property User() As String
        Get
            Return txtUser.Text
        End Get
        Set(ByVal value As String)
            txtUser.Text = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return txtPassword.Text
        End Get
        Set(ByVal value As String)
            txtPassword.Text = value
        End Set
    End Property

#End Region

#Region " Métodos Públicos "

    ''' <summary>
    ''' Blanks each field through its property, which clears the matching text box, so the read-back
    ''' values become empty strings.
    ''' </summary>
    Public Sub ClearControls()
        Server = String.Empty
        Database = String.Empty
        User = String.Empty
        Password = String.Empty
    End Sub

#End Region

End Class
End Namespace
