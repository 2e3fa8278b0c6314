Imports System.Drawing.Printing

Namespace Controls
''' <summary>
''' RichTextBox that changes one font attribute over a selection of mixed fonts, and lays its text
''' out on printed pages with the managed Graphics (the same on .NET and on Mono, whose RichTextBox
''' has no EM_FORMATRANGE).
''' </summary>
Public Class PrintRichTextBox
    Inherits RichTextBox

    ''' <summary>Set while the box walks its own text, so SelectionChanged is not raised.</summary>
    Private FPercorrendo As Boolean
    ''' <summary>Text, font, colour and paragraph alignment of each character, read once for a series of FormatRange calls.</summary>
    Private FTexto As String
    Private FFontes As Font()
    Private FCores As Color()
    Private FAlinhamentos As HorizontalAlignment()
    Private ReadOnly FFormato As StringFormat = New StringFormat(StringFormat.GenericTypographic) With {
        .FormatFlags = StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap}

    Public Sub SetSelectionBold(ABold As Boolean)
        MudarFonte(Function(f) New Font(f, If(ABold, f.Style Or FontStyle.Bold, f.Style And Not FontStyle.Bold)))
    End Sub

    Public Sub SetSelectionItalic(AItalic As Boolean)
        MudarFonte(Function(f) New Font(f, If(AItalic, f.Style Or FontStyle.Italic, f.Style And Not FontStyle.Italic)))
    End Sub

    Public Sub SetSelectionUnderlined(AUnderlined As Boolean)
        MudarFonte(Function(f) New Font(f, If(AUnderlined, f.Style Or FontStyle.Underline, f.Style And Not FontStyle.Underline)))
    End Sub

    Public Sub SetSelectionFont(AFaceName As String)
        MudarFonte(Function(f) New Font(AFaceName, f.Size, f.Style))
    End Sub

    Public Sub SetSelectionSize(APoints As Integer)
        MudarFonte(Function(f) New Font(f.FontFamily, APoints, f.Style))
    End Sub

    Protected Overrides Sub OnSelectionChanged(e As EventArgs)
        If FPercorrendo Then Return
        ' Mono's SelectionFont uses the length last set from code, which keys and mouse keep: it
        ' gets the real one (the field is missing where that is not so).
        GetType(TextBoxBase).GetField("selection_length", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.SetValue(Me, SelectionLength)
        MyBase.OnSelectionChanged(e)
    End Sub

    ''' <summary>
    ''' Gives each run of one font in the selection the font AMudar makes of it, so the other
    ''' attributes of each run stay; with no selection, the font typed next.
    ''' </summary>
    Private Sub MudarFonte(AMudar As Func(Of Font, Font))
        ' Mono raises SelectionChanged inside Select before the new length is set, so the
        ' selection seen here may still reach past the text.
        Dim LInicio = SelectionStart, LFim = Math.Min(SelectionStart + SelectionLength, TextLength)
        If LInicio = LFim Then
            SelectionFont = AMudar(SelectionFont)
            Return
        End If
        FPercorrendo = True
        Try
            Dim LPos = LInicio
            Do While LPos < LFim
                Me.Select(LPos, 1)
                Dim LFonte = SelectionFont
                Dim LProximo = LPos + 1
                Do While LProximo < LFim
                    Me.Select(LProximo, 1)
                    If Not LFonte.Equals(SelectionFont) Then Exit Do
                    LProximo += 1
                Loop
                Me.Select(LPos, LProximo - LPos)
                SelectionFont = AMudar(LFonte)
                LPos = LProximo
            Loop
            Me.Select(LInicio, LFim - LInicio)
        Finally
            FPercorrendo = False
        End Try
    End Sub

    ''' <summary>Reads the font and colour of every character and the alignment of every paragraph.</summary>
    Private Sub LerFormato()
        Dim LInicio = SelectionStart, LTamanho = SelectionLength
        FTexto = Text
        ReDim FFontes(FTexto.Length), FCores(FTexto.Length), FAlinhamentos(FTexto.Length)
        FPercorrendo = True
        Try
            For LPos = 0 To FTexto.Length - 1
                ' Mono reads the alignment only at a paragraph's start (on a wrapped line it throws).
                If LPos = 0 OrElse FTexto(LPos - 1) = vbLf Then
                    Me.Select(LPos, 0)
                    FAlinhamentos(LPos) = SelectionAlignment
                Else
                    FAlinhamentos(LPos) = FAlinhamentos(LPos - 1)
                End If
                Me.Select(LPos, 1)
                FFontes(LPos) = SelectionFont
                FCores(LPos) = If(SelectionColor.IsEmpty, ForeColor, SelectionColor)
            Next
            Me.Select(LInicio, LTamanho)
        Finally
            FPercorrendo = False
        End Try
    End Sub

    ''' <summary>
    ''' Draws (or with AMeasureOnly only measures) the characters from ACharFrom up to ACharTo into
    ''' e.MarginBounds, line by line with their fonts, colours and paragraph alignment, and returns
    ''' the index of the first character that did not fit.
    ''' </summary>
    Public Function FormatRange(AMeasureOnly As Boolean, e As PrintPageEventArgs, ACharFrom As Integer, ACharTo As Integer) As Integer
        If FTexto Is Nothing Then LerFormato()
        Dim LArea = e.MarginBounds
        Dim LY As Single = LArea.Top
        Dim LPos = Math.Max(ACharFrom, 0)
        ACharTo = Math.Min(ACharTo, FTexto.Length)
        Do While LPos < ACharTo
            Dim LFimLinha = FimDaLinha(e.Graphics, LPos, ACharTo, LArea.Width)
            Dim LFimTexto = LFimLinha
            Do While LFimTexto > LPos AndAlso Char.IsWhiteSpace(FTexto(LFimTexto - 1))
                LFimTexto -= 1
            Loop
            Dim LAltura As Single = 0, LAcima As Single = 0
            For LIndice = LPos To Math.Max(LFimTexto, LPos + 1) - 1
                LAltura = Math.Max(LAltura, FFontes(LIndice).GetHeight(e.Graphics))
                LAcima = Math.Max(LAcima, Acima(FFontes(LIndice), e.Graphics))
            Next
            ' A line always goes on an empty page, even one taller than the page.
            If LY + LAltura > LArea.Bottom AndAlso LY > LArea.Top Then Exit Do
            If Not AMeasureOnly Then
                Dim LX As Single = LArea.Left
                Dim LLargura = Largura(e.Graphics, LPos, LFimTexto)
                If FAlinhamentos(LPos) = HorizontalAlignment.Center Then LX += (LArea.Width - LLargura) / 2
                If FAlinhamentos(LPos) = HorizontalAlignment.Right Then LX += LArea.Width - LLargura
                ' libgdiplus (Mono) draws the underline as a shape, at small sizes thinner than a pixel
                ' of the preview's page image, and leaves it out at most y unless anti-aliased. Text in
                ' .NET does not heed SmoothingMode.
                Dim LSuavizacao = e.Graphics.SmoothingMode
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                For Each LTrecho In Trechos(LPos, LFimTexto)
                    Dim LTexto = FTexto.Substring(LTrecho.Key, LTrecho.Value - LTrecho.Key)
                    Using LPincel As New SolidBrush(FCores(LTrecho.Key))
                        e.Graphics.DrawString(LTexto, FFontes(LTrecho.Key), LPincel, LX, LY + LAcima - Acima(FFontes(LTrecho.Key), e.Graphics), FFormato)
                    End Using
                    LX += e.Graphics.MeasureString(LTexto, FFontes(LTrecho.Key), PointF.Empty, FFormato).Width
                Next
                e.Graphics.SmoothingMode = LSuavizacao
            End If
            LY += LAltura
            LPos = LFimLinha
        Loop
        Return LPos
    End Function

    ''' <summary>Ends a series of FormatRange calls: the characters read for it are dropped.</summary>
    Public Sub FormatRangeDone()
        FTexto = Nothing
        FFontes = Nothing
        FCores = Nothing
        FAlinhamentos = Nothing
    End Sub

    ''' <summary>Height of the font above its baseline, in the units of AGraphics.</summary>
    Private Function Acima(AFonte As Font, AGraphics As Graphics) As Single
        Return AFonte.GetHeight(AGraphics) * AFonte.FontFamily.GetCellAscent(AFonte.Style) / AFonte.FontFamily.GetLineSpacing(AFonte.Style)
    End Function

    ''' <summary>The runs of one font and colour from AInicio to AFim, as start and end indexes.</summary>
    Private Iterator Function Trechos(AInicio As Integer, AFim As Integer) As IEnumerable(Of KeyValuePair(Of Integer, Integer))
        Dim LInicio = AInicio
        For LPos = AInicio + 1 To AFim
            If LPos = AFim OrElse Not FFontes(LPos).Equals(FFontes(LInicio)) OrElse FCores(LPos) <> FCores(LInicio) Then
                Yield New KeyValuePair(Of Integer, Integer)(LInicio, LPos)
                LInicio = LPos
            End If
        Next
    End Function

    Private Function Largura(AGraphics As Graphics, AInicio As Integer, AFim As Integer) As Single
        Return Trechos(AInicio, AFim).Sum(Function(t) AGraphics.MeasureString(FTexto.Substring(t.Key, t.Value - t.Key), FFontes(t.Key), PointF.Empty, FFormato).Width)
    End Function

    ''' <summary>
    ''' The index after the line that starts at AInicio: after its last whole word that fits in
    ''' ALargura, the spaces after it and the paragraph's line feed; a word wider than the line is
    ''' cut where it fills it.
    ''' </summary>
    Private Function FimDaLinha(AGraphics As Graphics, AInicio As Integer, AFim As Integer, ALargura As Single) As Integer
        Dim LPos = AInicio
        Do While LPos < AFim AndAlso FTexto(LPos) <> vbLf
            Dim LFimPalavra = LPos
            Do While LFimPalavra < AFim AndAlso Not Char.IsWhiteSpace(FTexto(LFimPalavra))
                LFimPalavra += 1
            Loop
            If Largura(AGraphics, AInicio, LFimPalavra) > ALargura Then
                If LPos > AInicio Then Return LPos
                LFimPalavra = AInicio + 1
                Do While Largura(AGraphics, AInicio, LFimPalavra + 1) <= ALargura
                    LFimPalavra += 1
                Loop
                Return LFimPalavra
            End If
            LPos = LFimPalavra
            Do While LPos < AFim AndAlso FTexto(LPos) <> vbLf AndAlso Char.IsWhiteSpace(FTexto(LPos))
                LPos += 1
            Loop
        Loop
        Return If(LPos < AFim, LPos + 1, LPos)
    End Function

End Class
End Namespace
