Namespace Controls
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class WaitPanel
        Inherits System.Windows.Forms.UserControl

        'UserControl overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()>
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
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.Panel = New System.Windows.Forms.Panel()
            Me.PictureBox = New System.Windows.Forms.PictureBox()
            Me.Panel.SuspendLayout()
            CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'Panel
            '
            Me.Panel.Controls.Add(Me.PictureBox)
            Me.Panel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel.Location = New System.Drawing.Point(0, 0)
            Me.Panel.Name = "Panel"
            Me.Panel.Size = New System.Drawing.Size(257, 197)
            Me.Panel.TabIndex = 0
            '
            'PictureBox
            '
            Me.PictureBox.BackColor = System.Drawing.Color.Transparent
            Me.PictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
            Me.PictureBox.Dock = System.Windows.Forms.DockStyle.Fill
            Me.PictureBox.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.ajax
            Me.PictureBox.InitialImage = Global.Pelmelix.Lib.V01.My.Resources.Resources.ajax
            Me.PictureBox.Location = New System.Drawing.Point(0, 0)
            Me.PictureBox.Name = "PictureBox"
            Me.PictureBox.Size = New System.Drawing.Size(257, 197)
            Me.PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
            Me.PictureBox.TabIndex = 1
            Me.PictureBox.TabStop = False
            '
            'WaitPanel
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.BackColor = System.Drawing.Color.Transparent
            Me.Controls.Add(Me.Panel)
            Me.Name = "WaitPanel"
            Me.Size = New System.Drawing.Size(257, 197)
            Me.Panel.ResumeLayout(False)
            CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents Panel As System.Windows.Forms.Panel
        Friend WithEvents PictureBox As System.Windows.Forms.PictureBox
    End Class
End Namespace
