' Holds four connection settings, each stored only in its own text box and exposed as a string
' property that reads or writes that box's text directly. A button opens a file dialog whose
' chosen path fills the data source box, and ClearControls empties all four through the same
' properties.
Namespace Controls

    Public Class AccessConnectionEntity

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

        End Sub

        ''' <summary>
        ''' There is no backing field, so a get returns whatever is currently in the box, including
        ''' text the user typed after a set.
        ''' </summary>
        Public Property Provider() As String
            Get
                Return txtProvider.Text
            End Get
            Set(ByVal value As String)
                txtProvider.Text = value
            End Set
        End Property

        Public Property Datasource() As String
            Get
                Return txtDatasource.Text
            End Get
            Set(ByVal value As String)
                txtDatasource.Text = value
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

        Public Sub ClearControls()

            Datasource = String.Empty
            User = String.Empty
            Password = String.Empty
            Provider = String.Empty

        End Sub

        ''' <summary>
        ''' Only an OK result overwrites the data source, so cancelling the dialog keeps the
        ''' existing text.
        ''' </summary>
        Private Sub btnAbrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbrir.Click
            If OpenFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                txtDatasource.Text = OpenFileDialog.FileName
            End If
        End Sub

    End Class

End Namespace
