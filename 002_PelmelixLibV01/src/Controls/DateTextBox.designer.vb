Imports System.ComponentModel
Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateTextBox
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
        Me.MaskedBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MaskedBox.Location = New System.Drawing.Point(0, 0)
        Me.MaskedBox.Margin = New System.Windows.Forms.Padding(0)
        Me.MaskedBox.Mask = "99\/99\/9999"
        Me.MaskedBox.MinimumSize = New System.Drawing.Size(65, 20)
        Me.MaskedBox.Name = "MaskedBox"
        Me.MaskedBox.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.MaskedBox.Size = New System.Drawing.Size(65, 20)
        Me.MaskedBox.TabIndex = 0
        Me.MaskedBox.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'DateTextBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MaskedBox)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.MinimumSize = New System.Drawing.Size(65, 20)
        Me.Name = "DateTextBox"
        Me.Size = New System.Drawing.Size(65, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents MaskedBox As System.Windows.Forms.MaskedTextBox
End Class
End Namespace
