Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalendarTextBox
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
        Me.MaskedBox = New System.Windows.Forms.MaskedTextBox()
        Me.DateTimePicker = New System.Windows.Forms.DateTimePicker()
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
        'DateTimePicker
        '
        Me.DateTimePicker.Cursor = System.Windows.Forms.Cursors.Default
        Me.DateTimePicker.CustomFormat = " "
        Me.DateTimePicker.Dock = System.Windows.Forms.DockStyle.Right
        Me.DateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker.Location = New System.Drawing.Point(65, 0)
        Me.DateTimePicker.Margin = New System.Windows.Forms.Padding(0)
        Me.DateTimePicker.MaximumSize = New System.Drawing.Size(15, 20)
        Me.DateTimePicker.MinimumSize = New System.Drawing.Size(15, 20)
        Me.DateTimePicker.Name = "DateTimePicker"
        Me.DateTimePicker.Size = New System.Drawing.Size(15, 20)
        Me.DateTimePicker.TabIndex = 1
        Me.DateTimePicker.TabStop = False
        '
        'CalendarTextBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MaskedBox)
        Me.Controls.Add(Me.DateTimePicker)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.MinimumSize = New System.Drawing.Size(80, 20)
        Me.Name = "CalendarTextBox"
        Me.Size = New System.Drawing.Size(80, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents MaskedBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents DateTimePicker As System.Windows.Forms.DateTimePicker

End Class
End Namespace
