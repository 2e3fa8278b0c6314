Namespace Controls
Public Class FirebirdConnectionEntity

#Region "Propriedades"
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
    Public Property ServerType() As Integer
        Get
            ' Returns the item index, as FirebirdClient's ServerType: 0 for "Servidor", 1 for
            ' "Embutido", -1 while nothing is selected.
            Return cmbServerType.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            ' Values other than -1, 0 or 1 throw ArgumentOutOfRangeException.
            cmbServerType.SelectedIndex = value
        End Set
    End Property
#End Region

#Region "Métodos Públicos"

    ''' <summary>
    ''' Limpa os controles
    ''' </summary>
    Public Sub ClearControls()
        Me.Database = String.Empty
        Me.User = String.Empty
        Me.Password = String.Empty
        ' Index 0 is the first item, "Servidor", so cleared fields default to server mode.
        Me.ServerType = 0
    End Sub

#End Region

#Region "Métodos de Evento"

    Private Sub btnAbrir_Click(sender As Object, e As EventArgs) Handles btnAbrir.Click
        ' Cancelling the dialog keeps the path already entered.
        If OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtDatabase.Text = OpenFileDialog.FileName
        End If
    End Sub

#End Region
End Class
End Namespace
