Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComboBoxButtom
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
        Me.ComboBox = New System.Windows.Forms.ComboBox()
        Me.Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ComboBox
        '
        Me.ComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox.FormattingEnabled = True
        Me.ComboBox.Location = New System.Drawing.Point(0, 1)
        Me.ComboBox.Margin = New System.Windows.Forms.Padding(0)
        Me.ComboBox.Name = "ComboBox"
        Me.ComboBox.Size = New System.Drawing.Size(179, 21)
        Me.ComboBox.TabIndex = 0
        '
        'Button
        '
        Me.Button.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button.Image = My.Resources.Resources.btnAdd
        Me.Button.Location = New System.Drawing.Point(179, 1)
        Me.Button.Margin = New System.Windows.Forms.Padding(0)
        Me.Button.MaximumSize = New System.Drawing.Size(21, 21)
        Me.Button.MinimumSize = New System.Drawing.Size(21, 21)
        Me.Button.Name = "Button"
        Me.Button.Size = New System.Drawing.Size(21, 21)
        Me.Button.TabIndex = 2
        Me.Button.TabStop = False
        Me.Button.UseVisualStyleBackColor = True
        '
        'ComboBoxButtom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ComboBox)
        Me.Controls.Add(Me.Button)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.MaximumSize = New System.Drawing.Size(8000, 23)
        Me.MinimumSize = New System.Drawing.Size(50, 23)
        Me.Name = "ComboBoxButtom"
        Me.Padding = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.Size = New System.Drawing.Size(200, 23)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Button As System.Windows.Forms.Button
    Public WithEvents ComboBox As System.Windows.Forms.ComboBox

End Class
End Namespace
