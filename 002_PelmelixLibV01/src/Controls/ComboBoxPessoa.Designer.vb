Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComboBoxPessoa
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
        Me.components = New System.ComponentModel.Container()
        Me.FComboBox = New System.Windows.Forms.ComboBox()
        Me.BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Button = New System.Windows.Forms.Button()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FComboBox
        '
        Me.FComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.FComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.FComboBox.DataSource = Me.BindingSource
        Me.FComboBox.FormattingEnabled = True
        Me.FComboBox.Location = New System.Drawing.Point(0, 0)
        Me.FComboBox.Name = "FComboBox"
        Me.FComboBox.Size = New System.Drawing.Size(375, 21)
        Me.FComboBox.TabIndex = 0
        '
        'Button
        '
        Me.Button.Image = My.Resources.Resources.btnAdd
        Me.Button.Location = New System.Drawing.Point(381, 0)
        Me.Button.Name = "Button"
        Me.Button.Size = New System.Drawing.Size(24, 21)
        Me.Button.TabIndex = 3
        Me.Button.TabStop = False
        Me.Button.UseVisualStyleBackColor = True
        '
        'ComboBoxPessoa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FComboBox)
        Me.Controls.Add(Me.Button)
        Me.Name = "ComboBoxPessoa"
        Me.Size = New System.Drawing.Size(405, 21)
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents BindingSource As System.Windows.Forms.BindingSource
    Public WithEvents Button As System.Windows.Forms.Button

End Class
End Namespace
