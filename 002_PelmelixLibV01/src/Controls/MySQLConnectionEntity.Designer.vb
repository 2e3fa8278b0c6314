Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MySQLConnectionEntity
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
        Me.pnlControls = New System.Windows.Forms.Panel()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.lblServidor = New System.Windows.Forms.Label()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.lblBancoDados = New System.Windows.Forms.Label()
        Me.lblUsuario = New System.Windows.Forms.Label()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.lblSenha = New System.Windows.Forms.Label()
        Me.chkWebDB = New System.Windows.Forms.CheckBox()
        Me.chkRespectBinary = New System.Windows.Forms.CheckBox()
        Me.pnlControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlControls
        '
        Me.pnlControls.Controls.Add(Me.chkWebDB)
        Me.pnlControls.Controls.Add(Me.chkRespectBinary)
        Me.pnlControls.Controls.Add(Me.txtPort)
        Me.pnlControls.Controls.Add(Me.Label1)
        Me.pnlControls.Controls.Add(Me.txtPassword)
        Me.pnlControls.Controls.Add(Me.txtServer)
        Me.pnlControls.Controls.Add(Me.lblServidor)
        Me.pnlControls.Controls.Add(Me.txtDatabase)
        Me.pnlControls.Controls.Add(Me.lblBancoDados)
        Me.pnlControls.Controls.Add(Me.lblUsuario)
        Me.pnlControls.Controls.Add(Me.txtUser)
        Me.pnlControls.Controls.Add(Me.lblSenha)
        Me.pnlControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlControls.Location = New System.Drawing.Point(0, 0)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(336, 145)
        Me.pnlControls.TabIndex = 131
        '
        'txtPort
        '
        Me.txtPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPort.Location = New System.Drawing.Point(280, 20)
        Me.txtPort.MaxLength = 45
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(45, 20)
        Me.txtPort.TabIndex = 2
        Me.txtPort.Text = "3306"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(239, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 132
        Me.Label1.Text = "Porta:"
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Location = New System.Drawing.Point(108, 98)
        Me.txtPassword.MaxLength = 30
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(125, 20)
        Me.txtPassword.TabIndex = 5
        '
        'txtServer
        '
        Me.txtServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServer.Location = New System.Drawing.Point(108, 20)
        Me.txtServer.MaxLength = 45
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(125, 20)
        Me.txtServer.TabIndex = 1
        '
        'lblServidor
        '
        Me.lblServidor.AutoSize = True
        Me.lblServidor.Location = New System.Drawing.Point(53, 24)
        Me.lblServidor.Name = "lblServidor"
        Me.lblServidor.Size = New System.Drawing.Size(49, 13)
        Me.lblServidor.TabIndex = 128
        Me.lblServidor.Text = "Servidor:"
        '
        'txtDatabase
        '
        Me.txtDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDatabase.Location = New System.Drawing.Point(108, 46)
        Me.txtDatabase.MaxLength = 45
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(125, 20)
        Me.txtDatabase.TabIndex = 3
        '
        'lblBancoDados
        '
        Me.lblBancoDados.AutoSize = True
        Me.lblBancoDados.Location = New System.Drawing.Point(12, 50)
        Me.lblBancoDados.Name = "lblBancoDados"
        Me.lblBancoDados.Size = New System.Drawing.Size(90, 13)
        Me.lblBancoDados.TabIndex = 129
        Me.lblBancoDados.Text = "Banco de Dados:"
        '
        'lblUsuario
        '
        Me.lblUsuario.AutoSize = True
        Me.lblUsuario.Location = New System.Drawing.Point(56, 76)
        Me.lblUsuario.Name = "lblUsuario"
        Me.lblUsuario.Size = New System.Drawing.Size(46, 13)
        Me.lblUsuario.TabIndex = 131
        Me.lblUsuario.Text = "Usuário:"
        '
        'txtUser
        '
        Me.txtUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUser.Location = New System.Drawing.Point(108, 72)
        Me.txtUser.MaxLength = 45
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(125, 20)
        Me.txtUser.TabIndex = 4
        '
        'lblSenha
        '
        Me.lblSenha.AutoSize = True
        Me.lblSenha.Location = New System.Drawing.Point(61, 102)
        Me.lblSenha.Name = "lblSenha"
        Me.lblSenha.Size = New System.Drawing.Size(41, 13)
        Me.lblSenha.TabIndex = 130
        Me.lblSenha.Text = "Senha:"
        '
        'chkWebDB
        '
        Me.chkWebDB.AutoSize = True
        Me.chkWebDB.Location = New System.Drawing.Point(158, 125)
        Me.chkWebDB.Name = "chkWebDB"
        Me.chkWebDB.Size = New System.Drawing.Size(172, 17)
        Me.chkWebDB.TabIndex = 136
        Me.chkWebDB.Text = "Usar Banco de Dados na Web"
        Me.chkWebDB.UseVisualStyleBackColor = True
        '
        'chkRespectBinary
        '
        Me.chkRespectBinary.AutoSize = True
        Me.chkRespectBinary.Location = New System.Drawing.Point(15, 125)
        Me.chkRespectBinary.Name = "chkRespectBinary"
        Me.chkRespectBinary.Size = New System.Drawing.Size(139, 17)
        Me.chkRespectBinary.TabIndex = 135
        Me.chkRespectBinary.Text = "Respeitar Flags Binárias"
        Me.chkRespectBinary.UseVisualStyleBackColor = True
        '
        'MySQLConnectionEntity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlControls)
        Me.Name = "MySQLConnectionEntity"
        Me.Size = New System.Drawing.Size(336, 145)
        Me.pnlControls.ResumeLayout(False)
        Me.pnlControls.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlControls As System.Windows.Forms.Panel
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents lblServidor As System.Windows.Forms.Label
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents lblBancoDados As System.Windows.Forms.Label
    Friend WithEvents lblUsuario As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents lblSenha As System.Windows.Forms.Label
    Friend WithEvents chkWebDB As System.Windows.Forms.CheckBox
    Friend WithEvents chkRespectBinary As System.Windows.Forms.CheckBox

End Class
End Namespace
