Namespace Controls

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class AccessConnectionEntity
        Inherits System.Windows.Forms.UserControl

        'UserControl overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing Then
                    If Not (components Is Nothing) Then
                        components.Dispose()
                    End If
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.btnAbrir = New System.Windows.Forms.Button()
            Me.txtPassword = New System.Windows.Forms.TextBox()
            Me.txtDatasource = New System.Windows.Forms.TextBox()
            Me.lblBancoDados = New System.Windows.Forms.Label()
            Me.lblUsuario = New System.Windows.Forms.Label()
            Me.txtUser = New System.Windows.Forms.TextBox()
            Me.lblSenha = New System.Windows.Forms.Label()
            Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.txtProvider = New System.Windows.Forms.TextBox()
            Me.SuspendLayout()
            '
            'btnAbrir
            '
            Me.btnAbrir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnAbrir.Location = New System.Drawing.Point(258, 46)
            Me.btnAbrir.Name = "btnAbrir"
            Me.btnAbrir.Size = New System.Drawing.Size(35, 20)
            Me.btnAbrir.TabIndex = 2
            Me.btnAbrir.Text = "..."
            Me.btnAbrir.UseVisualStyleBackColor = True
            '
            'txtPassword
            '
            Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtPassword.Location = New System.Drawing.Point(133, 98)
            Me.txtPassword.MaxLength = 30
            Me.txtPassword.Name = "txtPassword"
            Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
            Me.txtPassword.Size = New System.Drawing.Size(119, 20)
            Me.txtPassword.TabIndex = 4
            '
            'txtDatasource
            '
            Me.txtDatasource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtDatasource.Location = New System.Drawing.Point(133, 46)
            Me.txtDatasource.MaxLength = 2000
            Me.txtDatasource.Name = "txtDatasource"
            Me.txtDatasource.Size = New System.Drawing.Size(119, 20)
            Me.txtDatasource.TabIndex = 1
            '
            'lblBancoDados
            '
            Me.lblBancoDados.AutoSize = True
            Me.lblBancoDados.Location = New System.Drawing.Point(59, 50)
            Me.lblBancoDados.Name = "lblBancoDados"
            Me.lblBancoDados.Size = New System.Drawing.Size(68, 13)
            Me.lblBancoDados.TabIndex = 140
            Me.lblBancoDados.Text = "Data source:"
            '
            'lblUsuario
            '
            Me.lblUsuario.AutoSize = True
            Me.lblUsuario.Location = New System.Drawing.Point(81, 76)
            Me.lblUsuario.Name = "lblUsuario"
            Me.lblUsuario.Size = New System.Drawing.Size(46, 13)
            Me.lblUsuario.TabIndex = 142
            Me.lblUsuario.Text = "Usuário:"
            '
            'txtUser
            '
            Me.txtUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtUser.Location = New System.Drawing.Point(133, 72)
            Me.txtUser.MaxLength = 45
            Me.txtUser.Name = "txtUser"
            Me.txtUser.Size = New System.Drawing.Size(119, 20)
            Me.txtUser.TabIndex = 3
            '
            'lblSenha
            '
            Me.lblSenha.AutoSize = True
            Me.lblSenha.Location = New System.Drawing.Point(86, 101)
            Me.lblSenha.Name = "lblSenha"
            Me.lblSenha.Size = New System.Drawing.Size(41, 13)
            Me.lblSenha.TabIndex = 141
            Me.lblSenha.Text = "Senha:"
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(74, 24)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(53, 13)
            Me.Label1.TabIndex = 144
            Me.Label1.Text = "Provedor:"
            '
            'txtProvider
            '
            Me.txtProvider.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtProvider.Location = New System.Drawing.Point(133, 20)
            Me.txtProvider.MaxLength = 30
            Me.txtProvider.Name = "txtProvider"
            Me.txtProvider.Size = New System.Drawing.Size(119, 20)
            Me.txtProvider.TabIndex = 0
            Me.txtProvider.Text = "Microsoft.Jet.OLEDB.4.0"
            '
            'AccessConnectionEntity
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.txtProvider)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.btnAbrir)
            Me.Controls.Add(Me.txtPassword)
            Me.Controls.Add(Me.txtDatasource)
            Me.Controls.Add(Me.lblBancoDados)
            Me.Controls.Add(Me.lblUsuario)
            Me.Controls.Add(Me.txtUser)
            Me.Controls.Add(Me.lblSenha)
            Me.Name = "AccessConnectionEntity"
            Me.Size = New System.Drawing.Size(330, 139)
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        Friend WithEvents btnAbrir As System.Windows.Forms.Button
        Friend WithEvents txtPassword As System.Windows.Forms.TextBox
        Friend WithEvents txtDatasource As System.Windows.Forms.TextBox
        Friend WithEvents lblBancoDados As System.Windows.Forms.Label
        Friend WithEvents lblUsuario As System.Windows.Forms.Label
        Friend WithEvents txtUser As System.Windows.Forms.TextBox
        Friend WithEvents lblSenha As System.Windows.Forms.Label
        Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents txtProvider As System.Windows.Forms.TextBox

    End Class

End Namespace
