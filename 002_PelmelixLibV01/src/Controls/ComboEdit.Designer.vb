Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComboEdit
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
        Me.Button = New System.Windows.Forms.Button()
        Me.TextBox = New System.Windows.Forms.MaskedTextBox()
        Me.SuspendLayout()
        '
        'Button
        '
        Me.Button.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnPesquisarLupa
        Me.Button.Location = New System.Drawing.Point(100, 0)
        Me.Button.Margin = New System.Windows.Forms.Padding(0)
        Me.Button.MaximumSize = New System.Drawing.Size(20, 20)
        Me.Button.MinimumSize = New System.Drawing.Size(20, 20)
        Me.Button.Name = "Button"
        Me.Button.Size = New System.Drawing.Size(20, 20)
        Me.Button.TabIndex = 1
        Me.Button.TabStop = False
        Me.Button.UseVisualStyleBackColor = True
        '
        'TextBox
        '
        Me.TextBox.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        Me.TextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox.Location = New System.Drawing.Point(0, 0)
        Me.TextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.TextBox.Name = "TextBox"
        Me.TextBox.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.TextBox.Size = New System.Drawing.Size(100, 20)
        Me.TextBox.TabIndex = 2
        Me.TextBox.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'ComboEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TextBox)
        Me.Controls.Add(Me.Button)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.MaximumSize = New System.Drawing.Size(8000, 20)
        Me.MinimumSize = New System.Drawing.Size(50, 20)
        Me.Name = "ComboEdit"
        Me.Size = New System.Drawing.Size(120, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents Button As System.Windows.Forms.Button
    Public WithEvents TextBox As System.Windows.Forms.MaskedTextBox

End Class
End Namespace
