Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DocTextBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MaskedBox = New System.Windows.Forms.MaskedTextBox
        Me.SuspendLayout()
        '
        'MaskedBox
        '
        Me.MaskedBox.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.MaskedBox.Location = New System.Drawing.Point(0, 0)
        Me.MaskedBox.Name = "MaskedBox"
        Me.MaskedBox.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.MaskedBox.Size = New System.Drawing.Size(152, 20)
        Me.MaskedBox.TabIndex = 0
        Me.MaskedBox.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'DocTextBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MaskedBox)
        Me.Name = "DocTextBox"
        Me.Size = New System.Drawing.Size(153, 21)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents MaskedBox As System.Windows.Forms.MaskedTextBox

End Class
End Namespace
