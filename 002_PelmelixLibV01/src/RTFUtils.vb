Imports Pelmelix.Lib.V01.Controls

Public Class RTFUtils

    ' Set while SelectionChanged shows the selection's font on the host's toolbar.
    Private Shared FAtualizando As Boolean

    Public Shared Sub Novo(ARichTextBox As PrintRichTextBox)
        ' The save prompt appears only when there is text. After No, or after a save, the box is
        ' cleared; a save that is cancelled or fails keeps the text.
        If ARichTextBox.Text <> "" Then
            If MessageBox.Show("Deseja salvar o arquivo?", "Salvar Arquivo", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                If Not Salvar(ARichTextBox) Then Exit Sub
            End If
        End If
        ARichTextBox.Clear()
        ARichTextBox.Focus()
    End Sub

    Public Shared Sub Abrir(ARichTextBox As PrintRichTextBox)
        Dim Dialog As New OpenFileDialog
        If Dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                ' LoadFile with only a path reads the file as RTF; a file that is not RTF raises
                ' an error and the current content stays.
                ARichTextBox.LoadFile(Dialog.FileName)
            Catch ex As Exception
                ' Any load error is shown to the user and not rethrown.
                MsgBox(ex.Message, MsgBoxStyle.Critical, "ERRO")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' True when the file was written; False when the dialog was cancelled or the save failed.
    ''' </summary>
    Public Shared Function Salvar(ARichTextBox As PrintRichTextBox) As Boolean
        Try
            Dim Dialog As New SaveFileDialog
            If Dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' SaveFile with only a path writes RTF, whatever extension the user typed.
                ' Cancelling the dialog saves nothing.
                ARichTextBox.SaveFile(Dialog.FileName)
                Return True
            End If
        Catch ex As Exception
            ' The exception text is dropped here, and the user sees only a generic message.
            MsgBox("Erro ao salvar o arquivo", MsgBoxStyle.Critical, "Erro ao salvar")
        End Try
        Return False
    End Function

    Public Shared Sub Copiar(ARichTextBox As PrintRichTextBox)
        ' With no selection, nothing is copied and the clipboard keeps its previous content.
        If ARichTextBox.SelectionLength > 0 Then
            ARichTextBox.Copy()
        End If
    End Sub

    Public Shared Sub Colar(ARichTextBox As PrintRichTextBox)
        ARichTextBox.Paste()
    End Sub

    Public Shared Sub Negrito(ARichTextBox As PrintRichTextBox, ABtnBold As ToolStripButton)
        ' The button is toggled first and its new state is applied. The button must therefore
        ' match the selection, which SelectionChanged maintains.
        ABtnBold.Checked = Not ABtnBold.Checked
        ARichTextBox.SetSelectionBold(ABtnBold.Checked)
    End Sub

    Public Shared Sub Italico(ARichTextBox As PrintRichTextBox, ABtnItalic As ToolStripButton)
        ABtnItalic.Checked = Not ABtnItalic.Checked
        ARichTextBox.SetSelectionItalic(ABtnItalic.Checked)
    End Sub

    Public Shared Sub Sublinhado(ARichTextBox As PrintRichTextBox, ABtnUnderline As ToolStripButton)
        ABtnUnderline.Checked = Not ABtnUnderline.Checked
        ARichTextBox.SetSelectionUnderlined(ABtnUnderline.Checked)
    End Sub

    Public Shared Sub Esquerda(ARichTextBox As PrintRichTextBox)
        ARichTextBox.SelectionAlignment = HorizontalAlignment.Left
    End Sub

    Public Shared Sub Centro(ARichTextBox As PrintRichTextBox, AToolStripFormat As ToolStrip)
        ARichTextBox.SelectionAlignment = HorizontalAlignment.Center
    End Sub

    Public Shared Sub Direita(ARichTextBox As PrintRichTextBox, AToolStripFormat As ToolStrip)
        ARichTextBox.SelectionAlignment = HorizontalAlignment.Right
    End Sub

    Public Shared Sub TrocarFonte(ARichTextBox As PrintRichTextBox, ACmbFonts As ComboBox)
        ' SelectedIndex is -1 when nothing is chosen; SelectedItem would then be Nothing.
        If ACmbFonts.SelectedIndex <> -1 AndAlso Not FAtualizando Then
            ARichTextBox.SetSelectionFont(ACmbFonts.SelectedItem.ToString())
        End If
    End Sub

    Public Shared Sub TrocarTamanho(ARichTextBox As PrintRichTextBox, ACmbTamanho As ComboBox)
        If ACmbTamanho.SelectedIndex <> -1 AndAlso Not FAtualizando Then
            ' CInt needs items that convert to an integer; any other item throws
            ' InvalidCastException.
            ARichTextBox.SetSelectionSize(CInt(ACmbTamanho.SelectedItem))
        End If
    End Sub


    Public Shared Sub TrocarCor(ARichTextBox As PrintRichTextBox, AlblColor As Label)
        Dim Dialog As New ColorDialog
        If Dialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return
        AlblColor.ForeColor = Dialog.Color
        ARichTextBox.SelectionColor = Dialog.Color
    End Sub

    Public Shared Sub SelectionChanged(ARichTextBox As PrintRichTextBox, ABtnBold As ToolStripButton, ABtnItalic As ToolStripButton, ABtnUnderline As ToolStripButton, ACmbFontes As ComboBox, ACmbTamanho As ComboBox, ALblColor As Label)
        ' SelectionFont is Nothing when the selection spans more than one font, so the controls
        ' are reset. It is read once: under Mono a second read may give Nothing.
        Dim LFonte = ARichTextBox.SelectionFont
        ' The combos only show the font here: FAtualizando keeps TrocarFonte and TrocarTamanho,
        ' called from their SelectedIndexChanged, from applying it back to the selection (under
        ' Mono, inside its caret move, that threw).
        FAtualizando = True
        If LFonte IsNot Nothing Then
            ABtnBold.Checked = LFonte.Bold
            ABtnItalic.Checked = LFonte.Italic
            ABtnUnderline.Checked = LFonte.Underline
            ' FindString returns -1 when no item starts with the name, which leaves the combo with
            ' no selection.
            ACmbFontes.SelectedIndex = ACmbFontes.FindString(LFonte.FontFamily.Name)
            ' Convert.ToInt32 rounds half to even, so a size of 10.5 looks for "10" and 11.5 looks
            ' for "12".
            ACmbTamanho.SelectedIndex = ACmbTamanho.FindString(Convert.ToInt32(LFonte.Size).ToString())
            ALblColor.ForeColor = ARichTextBox.SelectionColor
        Else
            ABtnBold.Checked = False
            ABtnItalic.Checked = False
            ABtnUnderline.Checked = False
            ACmbFontes.SelectedIndex = -1
            ACmbTamanho.SelectedIndex = -1
            ALblColor.ForeColor = Color.Black
        End If
        FAtualizando = False
    End Sub

End Class
