Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoCompleteComboBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            If disposing Then
                FSolidBrush.Dispose()
                FPen.Dispose()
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
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.cmbResult = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'btnAdd
        '
        Me.btnAdd.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnAdd.Image = My.Resources.Resources.btnAdd
        Me.btnAdd.Location = New System.Drawing.Point(147, 0)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(34, 21)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.TabStop = False
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'cmbResult
        '
        Me.cmbResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbResult.DropDownHeight = 150
        Me.cmbResult.DropDownWidth = 200
        Me.cmbResult.FormattingEnabled = True
        Me.cmbResult.IntegralHeight = False
        Me.cmbResult.Location = New System.Drawing.Point(0, 0)
        Me.cmbResult.Margin = New System.Windows.Forms.Padding(0)
        Me.cmbResult.Name = "cmbResult"
        Me.cmbResult.Size = New System.Drawing.Size(143, 21)
        Me.cmbResult.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(143, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(4, 21)
        Me.Panel1.TabIndex = 7
        '
        'AutoCompleteComboBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmbResult)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnAdd)
        Me.Name = "AutoCompleteComboBox"
        Me.Size = New System.Drawing.Size(181, 21)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents cmbResult As System.Windows.Forms.ComboBox
    Private WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
End Namespace
