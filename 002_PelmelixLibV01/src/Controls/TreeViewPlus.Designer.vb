Namespace Controls
    Partial Class TreeViewPlus
        Inherits System.Windows.Forms.TreeView

        'Requerido pelo Windows Form Designer
        Private components As System.ComponentModel.IContainer


        'NOTA: O procedimento a seguir é exigido pelo Windows Form Designer
        'Pode ser modificado usando o Windows Form Designer.  
        'Não o modifique usando o editor de códigos.
        Friend WithEvents imgListCheck As System.Windows.Forms.ImageList

        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TreeViewPlus))
            Me.imgListCheck = New System.Windows.Forms.ImageList(Me.components)
            Me.SuspendLayout()
            '
            'imgListCheck
            '
            Me.imgListCheck.ImageStream = CType(resources.GetObject("imgListCheck.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.imgListCheck.TransparentColor = System.Drawing.Color.Transparent
            Me.imgListCheck.Images.SetKeyName(0, "Unchecked")
            Me.imgListCheck.Images.SetKeyName(1, "Checked")
            Me.imgListCheck.Images.SetKeyName(2, "Indeterminate")
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace
