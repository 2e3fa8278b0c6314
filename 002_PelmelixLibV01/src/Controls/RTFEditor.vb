' Wraps a RichTextBox with a toolbar: buttons and combos format the current selection, and
' RichTextBox_SelectionChanged copies the selection's font back onto those controls. FAtualizando
' is raised during that copy so the combos' own handlers do not re-apply the font. Macros are a
' caller-filled MacroItens tree that BuildMacroItens turns into a drop-down menu whose entries
' append text. Printing opens a preview; BeginPrint, PrintPage and EndPrint then share
' FFirstCharOnPage to lay the text out page by page with FormatRange.
Imports System.Windows.Forms
Imports System.Drawing.Text
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Printing

Namespace Controls
Public Class RTFEditor

#Region "Class"
    ''' <summary>
    ''' One node of the macro menu tree; an item whose Macro is empty gets no click handler, so it
    ''' serves only as a submenu holding its SubItens.
    ''' </summary>
    Public Class MacroItem
        Private FNomeExibicao As String
        ''' <summary>
        ''' Nome que será exibido no botão suspenso
        ''' </summary>
        Public Property NomeExibicao() As String
            Get
                Return Me.FNomeExibicao
            End Get
            Set(ByVal Value As String)
                Me.FNomeExibicao = Value
            End Set
        End Property
        Private FMacro As String
        ''' <summary>
        ''' Macro a ser adicionada ao texto
        ''' </summary>
        Public Property Macro() As String
            Get
                Return Me.FMacro
            End Get
            Set(ByVal Value As String)
                Me.FMacro = Value
            End Set
        End Property
        ''' <summary>
        ''' Created empty by the constructor, so AddMacroItem can walk it without a null check.
        ''' </summary>
        Private FSubItens As List(Of MacroItem)
        Public Property SubItens() As List(Of MacroItem)
            Get
                Return Me.FSubItens
            End Get
            Set(ByVal Value As List(Of MacroItem))
                Me.FSubItens = Value
            End Set
        End Property
        Public Sub New(ByVal ANomeExibicao As String, ByVal AMacro As String)
            Me.NomeExibicao = ANomeExibicao
            Me.Macro = AMacro
            Me.SubItens = New List(Of MacroItem)
        End Sub

    End Class
#End Region

#Region "Property"
    ''' <summary>
    ''' Character index where the next printed page begins; BeginPrint sets it to 0 and each
    ''' PrintPage advances it.
    ''' </summary>
    Private FFirstCharOnPage As Integer
    ' Set while SelectionChanged shows the selection's font on the toolbar.
    Private FAtualizando As Boolean
    Private FTitle As String = ""
    ''' <summary>
    ''' Never created by this class: BuildMacroItens reads its Count, so the caller must assign it
    ''' first.
    ''' </summary>
    Private FMacroItens As List(Of MacroItem)
    ''' <summary>
    ''' Lista de Macros a serem exibidas no editor
    ''' </summary>
    Public Property MacroItens() As List(Of MacroItem)
        Get
            Return Me.FMacroItens
        End Get
        Set(ByVal value As List(Of MacroItem))
            Me.FMacroItens = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes only plain text through the inner box; setting it drops formatting, which
    ''' Rtf keeps.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return Me.RichTextBox.Text
        End Get
        Set(ByVal value As String)
            Me.RichTextBox.Text = value
        End Set
    End Property
    Public Property Title() As String
        Get
            Return Me.FTitle
        End Get
        Set(ByVal value As String)
            Me.FTitle = value
        End Set
    End Property
    Public Property Rtf() As String
        Get
            Return Me.RichTextBox.Rtf
        End Get
        Set(ByVal value As String)
            Me.RichTextBox.Rtf = value
        End Set
    End Property
#End Region

#Region "Methods"

#Region "Public"
    ''' <summary>
    ''' Fills the font combo with the installed families once, at construction.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        RichTextBox.Clear()

        RichTextBox.BulletIndent = 10

        GetFonts()
    End Sub
    ''' <summary>
    ''' Must be called again after MacroItens changes. The drop-down is cleared and rebuilt, so
    ''' repeated calls do not duplicate entries, and an empty list hides the button and its
    ''' separator.
    ''' </summary>
    Public Sub BuildMacroItens()
        If (Me.MacroItens.Count = 0) Then
            btnMacros.Visible = False
            SeparatorMacro.Visible = False
            Exit Sub
        End If

        btnMacros.Visible = True
        SeparatorMacro.Visible = True

        btnMacros.DropDownItems.Clear()
        For Each lMacroItem As MacroItem In MacroItens
            AddMacroItem(lMacroItem, btnMacros.DropDownItems)
        Next
    End Sub
#End Region

#Region "Private"
    ''' <summary>
    ''' Builds menus depth-first. The macro text rides in Tag for AppendMacro. For example, an item
    ''' "Cliente" with an empty Macro and two children becomes a non-clickable entry with two
    ''' clickable subentries.
    ''' </summary>
    Private Sub AddMacroItem(ByVal AMacroItem As MacroItem, ByVal ACollection As ToolStripItemCollection)
        Dim lMenuItem As New ToolStripMenuItem()
        lMenuItem.Text = AMacroItem.NomeExibicao
        lMenuItem.Tag = AMacroItem.Macro
        If AMacroItem.Macro <> "" Then
            AddHandler lMenuItem.Click, AddressOf Me.AppendMacro
        End If
        ACollection.Add(lMenuItem)
        For Each lMacroItem As MacroItem In AMacroItem.SubItens
            Me.AddMacroItem(lMacroItem, lMenuItem.DropDownItems)
        Next
    End Sub
    ''' <summary>
    ''' Adds the macro at the end of the document, not at the caret or over the selection.
    ''' </summary>
    Private Sub AppendMacro(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.RichTextBox.AppendText(CType(CType(sender, ToolStripMenuItem).Tag, String))
    End Sub

#End Region

#End Region

#Region "Private"
#Region "Tools"


    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        ' The save prompt appears only when there is text. After No, or after a save, the document
        ' is cleared; a save that is cancelled or fails keeps it.
        If RichTextBox.Text <> "" Then
            If MessageBox.Show("Deseja salvar o arquivo?", "Salvar Arquivo", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                If Not Me.btnSave_Click(sender, e) Then Exit Sub
            End If
        End If
        RichTextBox.Clear()
        RichTextBox.Focus()
    End Sub

    ''' <summary>
    ''' The current text is replaced with no save prompt; a load error is shown and the text stays
    ''' as it was.
    ''' </summary>
    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        If OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                RichTextBox.LoadFile(OpenFileDialog.FileName)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "ERRO")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' True when the file was written.
    ''' </summary>
    Private Function btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) As Boolean Handles btnSave.Click
        Try
            If SaveFileDialog.ShowDialog = DialogResult.OK Then
                RichTextBox.SaveFile(SaveFileDialog.FileName)
                Return True
            End If
        Catch ex As Exception
            ' Only a generic message is shown; the exception text is not displayed.
            MsgBox("Erro ao salvar o arquivo", MsgBoxStyle.Critical, "Erro ao salvar")
        End Try
        Return False
    End Function

    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        ' Copy runs only when something is selected, so an empty selection leaves the clipboard
        ' unchanged.
        If RichTextBox.SelectionLength > 0 Then
            RichTextBox.Copy()
        End If
    End Sub

    Private Sub btnPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPaste.Click
        RichTextBox.Paste()
    End Sub

    ''' <summary>
    ''' The button state is flipped first because ChangeStyle reads all three style buttons. A click
    ''' therefore also re-applies the current italic and underline states to the selection.
    ''' </summary>
    Private Sub btnBold_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBold.Click
        btnBold.Checked = Not btnBold.Checked
        ChangeStyle()
    End Sub

    Private Sub btnItalic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnItalic.Click
        btnItalic.Checked = Not btnItalic.Checked
        ChangeStyle()
    End Sub

    Private Sub btnUnderline_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnderline.Click
        btnUnderline.Checked = Not btnUnderline.Checked
        ChangeStyle()
    End Sub


    Private Sub btnLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLeft.Click
        RichTextBox.SelectionAlignment = HorizontalAlignment.Left
    End Sub
    Private Sub btnCenter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCenter.Click
        RichTextBox.SelectionAlignment = HorizontalAlignment.Center
    End Sub
    Private Sub btnRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRight.Click
        RichTextBox.SelectionAlignment = HorizontalAlignment.Right
    End Sub
#End Region

#Region "Font"
    ''' <summary>
    ''' These names are what SelectionChanged searches with FindString to show the selection's
    ''' family.
    ''' </summary>
    Private Sub GetFonts()
        Dim lFonts As New InstalledFontCollection
        Dim lFamilies As FontFamily() = lFonts.Families

        For Each fmFont As FontFamily In lFamilies
            cmbFontes.Items.Add(fmFont.Name)
        Next

    End Sub


    Private Sub cmbFontes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFontes.SelectedIndexChanged
        ' Index -1 arises when SelectionChanged clears the combo for a mixed selection; there is
        ' no font to apply then.
        If cmbFontes.SelectedIndex <> -1 AndAlso Not FAtualizando Then
            RichTextBox.SetSelectionFont(cmbFontes.SelectedItem.ToString)
        End If
    End Sub

    Private Sub cmbTamanho_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTamanho.SelectedIndexChanged
        If cmbTamanho.SelectedIndex <> -1 AndAlso Not FAtualizando Then
            ' The item must convert to an integer, e.g. "12" gives 12.
            RichTextBox.SetSelectionSize(CInt(cmbTamanho.SelectedItem))
        End If
    End Sub

    Private Sub lblColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblColor.Click
        ' Cancelling the dialog leaves both the swatch and the selection color unchanged. On OK,
        ' the label's text color acts as the swatch.
        If Me.ColorDialog.ShowDialog() <> DialogResult.OK Then Return
        Me.lblColor.ForeColor = Me.ColorDialog.Color
        RichTextBox.SelectionColor = Me.ColorDialog.Color
    End Sub
#End Region

    Private Sub RichTextBox_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox.SelectionChanged
        ' SelectionFont is Nothing when the selection mixes fonts, and the toolbar then shows a
        ' neutral state. It is read once: under Mono a second read may give Nothing.
        Dim LFonte = RichTextBox.SelectionFont
        ' The combos only show the font here: FAtualizando keeps their SelectedIndexChanged from
        ' applying it back to the selection (under Mono, inside its caret move, that threw).
        FAtualizando = True
        If (Not (LFonte Is Nothing)) Then
            Me.btnBold.Checked = LFonte.Bold
            Me.btnItalic.Checked = LFonte.Italic
            Me.btnUnderline.Checked = LFonte.Underline
            ' FindString returns -1 when the family is not listed, which clears the combo.
            cmbFontes.SelectedIndex = Me.cmbFontes.FindString(LFonte.FontFamily.Name)
            ' The size is rounded to a whole number before lookup; Convert.ToInt32 rounds halves
            ' to even, so 10.5 gives "10" and 11.5 gives "12". FindString matches the first item
            ' that starts with the text, ignoring case.
            cmbTamanho.SelectedIndex = cmbTamanho.FindString(Convert.ToInt32(LFonte.Size).ToString)
            ' Color and bullet state are refreshed only when the selection has a single font; the
            ' Else branch resets color to black and leaves the bullet button untouched.
            lblColor.ForeColor = RichTextBox.SelectionColor
            btnMarcadores.Checked = RichTextBox.SelectionBullet
        Else
            Me.btnBold.Checked = False
            Me.btnItalic.Checked = False
            Me.btnUnderline.Checked = False
            cmbFontes.SelectedIndex = -1
            cmbTamanho.SelectedIndex = -1
            lblColor.ForeColor = Color.Black
        End If
        FAtualizando = False

    End Sub
    ''' <summary>
    ''' Sets all three styles from the buttons each time, so the whole selection takes one uniform
    ''' state for each style.
    ''' </summary>
    Private Sub ChangeStyle()
        If btnBold.Checked Then
            RichTextBox.SetSelectionBold(True)
        Else
            RichTextBox.SetSelectionBold(False)
        End If
        If btnItalic.Checked Then
            RichTextBox.SetSelectionItalic(True)
        Else
            RichTextBox.SetSelectionItalic(False)
        End If
        If btnUnderline.Checked Then
            RichTextBox.SetSelectionUnderlined(True)
        Else
            RichTextBox.SetSelectionUnderlined(False)
        End If
    End Sub
    Private Function GetByteArray(ByVal ARTF As String) As Byte()

        Return New ASCIIEncoding().GetBytes(ARTF)

    End Function
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Imprimir()
    End Sub
    ''' <summary>
    ''' Uses Title as the document name, or "Texto" when empty. It opens the preview maximized at
    ''' 100% zoom. Left and right margins are 60 hundredths of an inch. Any error is reported in a
    ''' message box instead of propagating.
    ''' </summary>
    Private Sub Imprimir()

        Try

            With Me.PrintPreviewDialogPlus

                If Me.Title <> "" Then
                    .Document.DocumentName = Me.Title
                Else
                    .Document.DocumentName = "Texto"
                End If

                .WindowState = FormWindowState.Maximized
                .PrintPreviewControl.Zoom = 1
                .Document.DefaultPageSettings.Margins.Left = 60
                .Document.DefaultPageSettings.Margins.Right = 60
                .FormBorderStyle = FormBorderStyle.Fixed3D

                .ShowDialog()

            End With

        Catch Ex As Exception

            MsgBox(Ex.Message, MsgBoxStyle.Critical, "Erro na visualização da impressão!")

        End Try
    End Sub

    Private Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles PrintDocument.BeginPrint
        FFirstCharOnPage = 0
    End Sub

    Private Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument.PrintPage
        ' The returned index becomes the start of the next page. With 5000 characters and a first
        ' page ending at 2100, HasMorePages is set and page two starts at 2100; once the index
        ' reaches 5000 printing stops. Empty text gives one page, since 0 < 0 is false.
        FFirstCharOnPage = RichTextBox.FormatRange(False, e, FFirstCharOnPage, RichTextBox.TextLength)
        ' Verifica se há mais conteúdo para imprimir
        If FFirstCharOnPage < RichTextBox.TextLength Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub


    Private Sub EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles PrintDocument.EndPrint
        ' Runs once after the last page, following all FormatRange calls for this print job.
        RichTextBox.FormatRangeDone()
    End Sub

    ''' <summary>
    ''' The selection's bullet state follows the toggled button; SelectionChanged later resyncs the
    ''' button from the selection.
    ''' </summary>
    Private Sub btnMarcadores_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMarcadores.Click
        btnMarcadores.Checked = Not btnMarcadores.Checked
        RichTextBox.SelectionBullet = btnMarcadores.Checked
    End Sub

#End Region

End Class
End Namespace
