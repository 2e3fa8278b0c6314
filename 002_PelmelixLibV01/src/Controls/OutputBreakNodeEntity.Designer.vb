Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutputBreakNodeEntity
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
        Me.grpFiltros = New System.Windows.Forms.GroupBox
        Me.grpTreeview = New System.Windows.Forms.GroupBox
        Me.TreeView = New System.Windows.Forms.TreeView
        Me.grpTreeview.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpFiltros
        '
        Me.grpFiltros.Dock = System.Windows.Forms.DockStyle.Left
        Me.grpFiltros.Location = New System.Drawing.Point(15, 15)
        Me.grpFiltros.Name = "grpFiltros"
        Me.grpFiltros.Size = New System.Drawing.Size(150, 153)
        Me.grpFiltros.TabIndex = 1
        Me.grpFiltros.TabStop = False
        Me.grpFiltros.Text = "Totalizações Disponíveis"
        '
        'grpTreeview
        '
        Me.grpTreeview.Controls.Add(Me.TreeView)
        Me.grpTreeview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpTreeview.Location = New System.Drawing.Point(165, 15)
        Me.grpTreeview.Name = "grpTreeview"
        Me.grpTreeview.Padding = New System.Windows.Forms.Padding(10)
        Me.grpTreeview.Size = New System.Drawing.Size(254, 153)
        Me.grpTreeview.TabIndex = 0
        Me.grpTreeview.TabStop = False
        Me.grpTreeview.Text = "Totalizações Selecionadas"
        '
        'TreeView
        '
        Me.TreeView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.Location = New System.Drawing.Point(10, 23)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(234, 120)
        Me.TreeView.TabIndex = 1
        '
        'OutputBreakNodeEntity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpTreeview)
        Me.Controls.Add(Me.grpFiltros)
        Me.Name = "OutputBreakNodeEntity"
        Me.Padding = New System.Windows.Forms.Padding(15)
        Me.Size = New System.Drawing.Size(434, 183)
        Me.grpTreeview.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpFiltros As System.Windows.Forms.GroupBox
    Friend WithEvents grpTreeview As System.Windows.Forms.GroupBox
    Friend WithEvents TreeView As System.Windows.Forms.TreeView

End Class
End Namespace
