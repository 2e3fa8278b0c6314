Namespace Controls

Partial Class PrintPreviewDialogPlus

    Private Sub InitializeComponent()

        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintPreviewDialogPlus))
        Me.SuspendLayout()
        '
        'PrintPreviewDialogPlus
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "PrintPreviewDialogPlus"
        Me.UseAntiAlias = True
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
