Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MultiStateToggleButton
    Inherits System.Windows.Forms.UserControl

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmsStates = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ttpCurrentStatus = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'cmsStates
        '
        Me.cmsStates.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.cmsStates.Name = "cmsStates"
        Me.cmsStates.Size = New System.Drawing.Size(61, 4)
        '
        'MultiStateToggleButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.MinimumSize = New System.Drawing.Size(16, 16)
        Me.Name = "MultiStateToggleButton"
        Me.Size = New System.Drawing.Size(14, 14)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmsStates As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ttpCurrentStatus As System.Windows.Forms.ToolTip

End Class
End Namespace
