' Wraps a database-file path box and a password box as two string properties, so callers read and
' write the text boxes directly with no separate stored copy. The open button lets the user pick
' the file, and ClearControls blanks both fields.
Namespace Controls
Public Class SQLServerCEConnectionEntity

#Region " Encapsulamento "

    Public Property Database() As String
        Get
            Return txtDatabase.Text
        End Get
        Set(ByVal value As String)
            txtDatabase.Text = value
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

    Public Sub ClearControls()
        Database = String.Empty
        Password = String.Empty
    End Sub

#End Region

#Region " Métodos Privados "

    Private Sub btnAbrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbrir.Click
        ' If the dialog is cancelled the current path stays as it was.
        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            ' Writing the box directly has the same effect as setting the Database property.
            txtDatabase.Text = OpenFileDialog.FileName
        End If
    End Sub

#End Region

End Class
End Namespace
