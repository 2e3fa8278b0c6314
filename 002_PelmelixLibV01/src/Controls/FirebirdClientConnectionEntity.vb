' Edits the settings for a database connection. Its four string properties read and write the text
' boxes directly, so the values are not stored anywhere else. ClearControls empties the database
' path and fills the other three boxes with default values. The open button lets the user pick the
' database file from a dialog.
Namespace Controls
Public Class FirebirdClientConnectionEntity

    Public Property InitialCatalog() As String
        Get
            Return txtDatabase.Text
        End Get
        Set(ByVal value As String)
            txtDatabase.Text = value
        End Set
    End Property

    Public Property UserId() As String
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

    Public Property DataSource() As String
        Get
            Return txtServer.Text
        End Get
        Set(ByVal value As String)
            txtServer.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Resets the form for a new entry. Every box except the database path gets a preset value.
    ''' </summary>
    Public Sub ClearControls()
        InitialCatalog = String.Empty
        UserId = "SYSDBA"
        Password = "masterkey"
        DataSource = "localhost"
    End Sub

    Private Sub btnAbrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbrir.Click
        ' Only an OK result replaces the path; cancelling the dialog leaves the current text
        ' unchanged.
        If OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtDatabase.Text = OpenFileDialog.FileName
        End If
    End Sub
End Class
End Namespace
