Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RTFEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RTFEditor))
        Me.tstFormat = New System.Windows.Forms.ToolStrip()
        Me.btnNew = New System.Windows.Forms.ToolStripButton()
        Me.btnOpen = New System.Windows.Forms.ToolStripButton()
        Me.btnSave = New System.Windows.Forms.ToolStripButton()
        Me.btnCopy = New System.Windows.Forms.ToolStripButton()
        Me.btnPaste = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnBold = New System.Windows.Forms.ToolStripButton()
        Me.btnItalic = New System.Windows.Forms.ToolStripButton()
        Me.btnUnderline = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnLeft = New System.Windows.Forms.ToolStripButton()
        Me.btnCenter = New System.Windows.Forms.ToolStripButton()
        Me.btnRight = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnMarcadores = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnMacros = New System.Windows.Forms.ToolStripSplitButton()
        Me.SeparatorMacro = New System.Windows.Forms.ToolStripSeparator()
        Me.btnPrint = New System.Windows.Forms.ToolStripButton()
        Me.tstFonte = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.cmbFontes = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.cmbTamanho = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.lblColor = New System.Windows.Forms.ToolStripLabel()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.PrintDocument = New System.Drawing.Printing.PrintDocument()
        Me.RichTextBox = New Pelmelix.Lib.V01.Controls.PrintRichTextBox()
        Me.PrintPreviewDialogPlus = New Pelmelix.Lib.V01.Controls.PrintPreviewDialogPlus()
        Me.tstFormat.SuspendLayout()
        Me.tstFonte.SuspendLayout()
        Me.SuspendLayout()
        '
        'tstFormat
        '
        Me.tstFormat.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNew, Me.btnOpen, Me.btnSave, Me.btnCopy, Me.btnPaste, Me.ToolStripSeparator1, Me.btnBold, Me.btnItalic, Me.btnUnderline, Me.ToolStripSeparator2, Me.btnLeft, Me.btnCenter, Me.btnRight, Me.ToolStripSeparator3, Me.btnMarcadores, Me.ToolStripSeparator4, Me.btnMacros, Me.SeparatorMacro, Me.btnPrint})
        Me.tstFormat.Location = New System.Drawing.Point(0, 0)
        Me.tstFormat.Name = "tstFormat"
        Me.tstFormat.Size = New System.Drawing.Size(520, 25)
        Me.tstFormat.TabIndex = 6
        Me.tstFormat.Text = "ToolStrip1"
        '
        'btnNew
        '
        Me.btnNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnNew.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnNew
        Me.btnNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(23, 22)
        Me.btnNew.Text = "Novo"
        '
        'btnOpen
        '
        Me.btnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOpen.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnOpen
        Me.btnOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(23, 22)
        Me.btnOpen.Text = "Abrir arquivo"
        '
        'btnSave
        '
        Me.btnSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSave.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnSave
        Me.btnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(23, 22)
        Me.btnSave.Text = "Salvar RTF externo"
        '
        'btnCopy
        '
        Me.btnCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCopy.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnCopy
        Me.btnCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(23, 22)
        Me.btnCopy.Text = "Copiar"
        '
        'btnPaste
        '
        Me.btnPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPaste.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnPaste
        Me.btnPaste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPaste.Name = "btnPaste"
        Me.btnPaste.Size = New System.Drawing.Size(23, 22)
        Me.btnPaste.Text = "Colar"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btnBold
        '
        Me.btnBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBold.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnBold
        Me.btnBold.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBold.Name = "btnBold"
        Me.btnBold.Size = New System.Drawing.Size(23, 22)
        Me.btnBold.Text = "Negrito"
        '
        'btnItalic
        '
        Me.btnItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnItalic.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnItalic
        Me.btnItalic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnItalic.Name = "btnItalic"
        Me.btnItalic.Size = New System.Drawing.Size(23, 22)
        Me.btnItalic.Text = "Itálico"
        '
        'btnUnderline
        '
        Me.btnUnderline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnUnderline.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnUnderline
        Me.btnUnderline.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnUnderline.Name = "btnUnderline"
        Me.btnUnderline.Size = New System.Drawing.Size(23, 22)
        Me.btnUnderline.Text = "Sublinhado"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btnLeft
        '
        Me.btnLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnLeft.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnLeft
        Me.btnLeft.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLeft.Name = "btnLeft"
        Me.btnLeft.Size = New System.Drawing.Size(23, 22)
        Me.btnLeft.Text = "Alinhar à esquerda"
        '
        'btnCenter
        '
        Me.btnCenter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCenter.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnCenter
        Me.btnCenter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCenter.Name = "btnCenter"
        Me.btnCenter.Size = New System.Drawing.Size(23, 22)
        Me.btnCenter.Text = "Alinhar ao centro"
        '
        'btnRight
        '
        Me.btnRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRight.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnRight
        Me.btnRight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRight.Name = "btnRight"
        Me.btnRight.Size = New System.Drawing.Size(23, 22)
        Me.btnRight.Text = "Alinhar à direita"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'btnMarcadores
        '
        Me.btnMarcadores.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnMarcadores.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnMarcadores
        Me.btnMarcadores.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMarcadores.Name = "btnMarcadores"
        Me.btnMarcadores.Size = New System.Drawing.Size(23, 22)
        Me.btnMarcadores.Text = "Marcadores"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'btnMacros
        '
        Me.btnMacros.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnMacros.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.tag_green
        Me.btnMacros.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMacros.Name = "btnMacros"
        Me.btnMacros.Size = New System.Drawing.Size(32, 22)
        Me.btnMacros.Text = "Adicionar Macros"
        '
        'SeparatorMacro
        '
        Me.SeparatorMacro.Name = "SeparatorMacro"
        Me.SeparatorMacro.Size = New System.Drawing.Size(6, 25)
        '
        'btnPrint
        '
        Me.btnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPrint.Image = Global.Pelmelix.Lib.V01.My.Resources.Resources.btnImprimir
        Me.btnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(23, 22)
        Me.btnPrint.Text = "Visualizar impressão"
        '
        'tstFonte
        '
        Me.tstFonte.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tstFonte.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cmbFontes, Me.ToolStripLabel2, Me.cmbTamanho, Me.ToolStripLabel3, Me.lblColor})
        Me.tstFonte.Location = New System.Drawing.Point(0, 25)
        Me.tstFonte.Name = "tstFonte"
        Me.tstFonte.Size = New System.Drawing.Size(520, 25)
        Me.tstFonte.TabIndex = 7
        Me.tstFonte.Text = "ToolStrip2"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(40, 22)
        Me.ToolStripLabel1.Text = "Fonte:"
        Me.ToolStripLabel1.ToolTipText = "Estilo da Fonte"
        '
        'cmbFontes
        '
        Me.cmbFontes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFontes.Name = "cmbFontes"
        Me.cmbFontes.Size = New System.Drawing.Size(250, 25)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(61, 22)
        Me.ToolStripLabel2.Text = "Tamanho:"
        Me.ToolStripLabel2.ToolTipText = "Tamanho da Fonte"
        '
        'cmbTamanho
        '
        Me.cmbTamanho.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTamanho.Items.AddRange(New Object() {"8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "26", "28", "36", "48", "72"})
        Me.cmbTamanho.Name = "cmbTamanho"
        Me.cmbTamanho.Size = New System.Drawing.Size(75, 25)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripLabel3.Text = "Cor:"
        Me.ToolStripLabel3.ToolTipText = "Cor da Fonte"
        '
        'lblColor
        '
        Me.lblColor.Font = New System.Drawing.Font("Segoe UI", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(21, 22)
        Me.lblColor.Text = "A"
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.DefaultExt = "rtf"
        Me.SaveFileDialog.FileName = "arquivo"
        Me.SaveFileDialog.Filter = "(*.rtf)|*.rtf|Todos os Arquivos (*.*)|*.*"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.DefaultExt = "rtf"
        Me.OpenFileDialog.FileName = "OpenFileDialog"
        Me.OpenFileDialog.Filter = "(*.rtf)|*.rtf|Todos os Arquivos (*.*)|*.*"
        '
        'RichTextBox
        '
        Me.RichTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox.Location = New System.Drawing.Point(0, 50)
        Me.RichTextBox.MaxLength = 80000
        Me.RichTextBox.Name = "RichTextBox"
        Me.RichTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RichTextBox.Size = New System.Drawing.Size(520, 132)
        Me.RichTextBox.TabIndex = 8
        Me.RichTextBox.Text = ""
        '
        'PrintPreviewDialogPlus
        '
        Me.PrintPreviewDialogPlus.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialogPlus.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialogPlus.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialogPlus.DefaultPrinterName = Nothing
        Me.PrintPreviewDialogPlus.Document = Me.PrintDocument
        Me.PrintPreviewDialogPlus.Enabled = True
        Me.PrintPreviewDialogPlus.FromPage = 1
        Me.PrintPreviewDialogPlus.Icon = CType(resources.GetObject("PrintPreviewDialogPlus.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialogPlus.Name = "PrintPreviewDialogPlus"
        Me.PrintPreviewDialogPlus.Visible = False
        '
        'RTFEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RichTextBox)
        Me.Controls.Add(Me.tstFonte)
        Me.Controls.Add(Me.tstFormat)
        Me.Name = "RTFEditor"
        Me.Size = New System.Drawing.Size(520, 182)
        Me.tstFormat.ResumeLayout(False)
        Me.tstFormat.PerformLayout()
        Me.tstFonte.ResumeLayout(False)
        Me.tstFonte.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tstFormat As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tstFonte As System.Windows.Forms.ToolStrip
    Friend WithEvents lblColor As System.Windows.Forms.ToolStripLabel
    Public WithEvents btnNew As System.Windows.Forms.ToolStripButton
    Public WithEvents btnOpen As System.Windows.Forms.ToolStripButton
    Public WithEvents btnSave As System.Windows.Forms.ToolStripButton
    Public WithEvents btnCopy As System.Windows.Forms.ToolStripButton
    Public WithEvents btnPaste As System.Windows.Forms.ToolStripButton
    Public WithEvents btnBold As System.Windows.Forms.ToolStripButton
    Public WithEvents btnItalic As System.Windows.Forms.ToolStripButton
    Public WithEvents btnUnderline As System.Windows.Forms.ToolStripButton
    Public WithEvents btnLeft As System.Windows.Forms.ToolStripButton
    Public WithEvents btnCenter As System.Windows.Forms.ToolStripButton
    Public WithEvents btnRight As System.Windows.Forms.ToolStripButton
    Public WithEvents btnPrint As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Public WithEvents cmbFontes As System.Windows.Forms.ToolStripComboBox
    Public WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Public WithEvents cmbTamanho As System.Windows.Forms.ToolStripComboBox
    Public WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Public WithEvents RichTextBox As Pelmelix.Lib.V01.Controls.PrintRichTextBox
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialogPlus As Pelmelix.Lib.V01.Controls.PrintPreviewDialogPlus
    Friend WithEvents btnMarcadores As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents btnMacros As System.Windows.Forms.ToolStripSplitButton
    Public WithEvents SeparatorMacro As System.Windows.Forms.ToolStripSeparator
End Class
End Namespace
