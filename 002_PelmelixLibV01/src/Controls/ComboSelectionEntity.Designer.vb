Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComboSelectionEntity
    Inherits Pelmelix.Lib.V01.Controls.CustomSelectionEntity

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
        Me.ComboEdit = New ComboEdit()
        Me.lblPesquisa = New System.Windows.Forms.Label()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlButtons
        '
        Me.pnlButtons.Location = New System.Drawing.Point(211, 63)
        Me.pnlButtons.TabIndex = 1
        '
        'ComboEdit
        '
        Me.ComboEdit.AutoCleanBindField = True
        Me.ComboEdit.BindingField = Nothing
        Me.ComboEdit.Location = New System.Drawing.Point(7, 24)
        Me.ComboEdit.Mask = ""
        Me.ComboEdit.MaximumSize = New System.Drawing.Size(135, 20)
        Me.ComboEdit.Name = "ComboEdit"
        Me.ComboEdit.Size = New System.Drawing.Size(135, 20)
        Me.ComboEdit.TabIndex = 0
        '
        'lblPesquisa
        '
        Me.lblPesquisa.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPesquisa.Location = New System.Drawing.Point(4, 47)
        Me.lblPesquisa.Name = "lblPesquisa"
        Me.lblPesquisa.Size = New System.Drawing.Size(200, 23)
        Me.lblPesquisa.TabIndex = 7
        '
        'ComboSelectionEntity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ComboEdit)
        Me.Controls.Add(Me.lblPesquisa)
        Me.Name = "ComboSelectionEntity"
        Me.Size = New System.Drawing.Size(584, 205)
        Me.Controls.SetChildIndex(Me.lblPesquisa, 0)
        Me.Controls.SetChildIndex(Me.ComboEdit, 0)
        Me.Controls.SetChildIndex(Me.pnlButtons, 0)
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents ComboEdit As ComboEdit
    Public WithEvents lblPesquisa As System.Windows.Forms.Label

End Class
End Namespace
