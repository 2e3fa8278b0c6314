Namespace Reports
#Region "PrintPage"
Public Class PrintPage
    ''' <summary>
    ''' Event arguments of the page being printed; Nothing until NewPage is first called, so
    ''' Graphics, FontHeight and every drawing method depend on NewPage having run for the current
    ''' page.
    ''' </summary>
    Protected FPrintPageArgs As System.Drawing.Printing.PrintPageEventArgs
    ''' <summary>
    ''' Vertical cursor in page units: the drawing methods that take only an X place text at this Y,
    ''' and only NewPage and the NewLine overloads move it.
    ''' </summary>
    Protected FYPos As Single
    ''' <summary>
    ''' Counts the pages started since the last Initialize; NewPage increments it before anything is
    ''' drawn, so the first page reads 1.
    ''' </summary>
    Protected FPageNumber As Long = 0
    ''' <summary>
    ''' Named sets of pen, font and brush, keyed by name; the constructor fills five of them and
    ''' SetPrintTools copies one into FFont, FPen and FBrush.
    ''' </summary>
    Protected FPrintToolsList As Generic.SortedList(Of String, PrintTools)
    ''' <summary>
    ''' Name of the set last chosen by SetPrintTools; the header and footer routines save it on
    ''' entry and pass it back to SetPrintTools on exit.
    ''' </summary>
    Protected FPrintToolsName As String

    Protected FFont As Font
    Protected FPen As Pen
    Protected FBrush As Brush

    ''' <summary>
    ''' The four margins are copied from MarginBounds by NewPage and can be overridden through their
    ''' setters, but only until the next NewPage resets them.
    ''' </summary>
    Protected FMarginBottom As Single
    Protected FMarginTop As Single
    Protected FMarginLeft As Single
    Protected FMarginRight As Single

    Public ReadOnly Property PrintPageArgs As System.Drawing.Printing.PrintPageEventArgs
        Get
            Return FPrintPageArgs
        End Get
    End Property

    Public Property PageNumber As Integer
        Get
            Return FPageNumber
        End Get
        Set(value As Integer)
            FPageNumber = value
        End Set
    End Property

    Public ReadOnly Property Graphics As Drawing.Graphics
        Get
            Return FPrintPageArgs.Graphics
        End Get
    End Property

    Public Property YPos As Single
        Get
            Return FYPos
        End Get
        Set(value As Single)
            FYPos = value
        End Set
    End Property

    Public ReadOnly Property PrintToolsList As Generic.SortedList(Of String, PrintTools)
        Get
            Return FPrintToolsList
        End Get
    End Property

    Public ReadOnly Property Font As Font
        Get
            Return FFont
        End Get
    End Property

    Public ReadOnly Property Pen As Pen
        Get
            Return FPen
        End Get
    End Property

    Public ReadOnly Property Brush As Brush
        Get
            Return FBrush
        End Get
    End Property

    Public ReadOnly Property FontHeight As Single
        Get
            ' Line spacing of the current font at the page's resolution; it is the unit used by
            ' NewLine() and by the end-of-page estimate in SetEndOfPageArgs.
            Return Font.GetHeight(FPrintPageArgs.Graphics)
        End Get
    End Property

    Public ReadOnly Property PrintToolsName
        Get
            Return FPrintToolsName
        End Get
    End Property

    Public Property MarginBottom As Single
        Get
            Return FMarginBottom
        End Get
        Set(value As Single)
            FMarginBottom = value
        End Set
    End Property

    Public Property MarginTop As Single
        Get
            Return FMarginTop
        End Get
        Set(value As Single)
            FMarginTop = value
        End Set
    End Property

    Public Property MarginLeft As Single
        Get
            Return FMarginLeft
        End Get
        Set(value As Single)
            FMarginLeft = value
        End Set
    End Property

    Public Property MarginRight As Single
        Get
            Return FMarginRight
        End Get
        Set(value As Single)
            FMarginRight = value
        End Set
    End Property

    Public Function ClientWidth() As Single
        ' Width of the area between the margins; for example, Left 100 and Right 750 give 650.
        Return MarginRight - MarginLeft
    End Function

    Public Function ClientHeight() As Single
        ' Height of the area between the margins, measured the same way as ClientWidth from
        ' MarginTop to MarginBottom.
        Return MarginBottom - MarginTop
    End Function

    ''' <summary>
    ''' Builds the five standard tool sets (Default, Title, Header, Footer, Detail) and selects
    ''' Default, so Font, Pen and Brush are set as soon as the object exists.
    ''' </summary>
    Public Sub New()
        FPrintToolsList = New Generic.SortedList(Of String, PrintTools)

        'print tools default
        FPrintToolsList.Add("Default", New PrintTools(New Pen(Drawing.Color.Black), New Drawing.Font("Verdana", 10), Drawing.Brushes.Black))
        ' Selecting Default here, before any other set is added, means the public Font, Pen and
        ' Brush are never Nothing after construction.
        SetPrintTools("Default")

        FPrintToolsList.Add("Title", New PrintTools(New Pen(Drawing.Color.Black), New Drawing.Font("Arial", 16), Drawing.Brushes.Black))
        FPrintToolsList.Add("Header", New PrintTools(New Pen(Drawing.Color.Black), New Drawing.Font("Verdana", 8, Drawing.FontStyle.Bold), Drawing.Brushes.Black))
        FPrintToolsList.Add("Footer", New PrintTools(New Pen(Drawing.Color.Black), New Drawing.Font("Verdana", 8, Drawing.FontStyle.Bold), Drawing.Brushes.Black))
        FPrintToolsList.Add("Detail", New PrintTools(New Pen(Drawing.Color.Black), New Drawing.Font("Verdana", 8), Drawing.Brushes.Black))
    End Sub

    Public Sub AddPrintTools(APrintToolsName As String, APrintTools As PrintTools)
        ' SortedList.Add throws ArgumentException when the name already exists, so replacing one
        ' of the standard sets needs RemovePrintTools first.
        FPrintToolsList.Add(APrintToolsName, APrintTools)
    End Sub

    Public Sub RemovePrintTools(APrintToolsName As String)
        ' Removing the set that is currently selected leaves FFont, FPen and FBrush pointing at
        ' its objects until another SetPrintTools call.
        FPrintToolsList.Remove(APrintToolsName)
    End Sub

    ''' <summary>
    ''' Makes a named set current; the later drawing calls use the objects it copies out.
    ''' </summary>
    Public Sub SetPrintTools(APrintToolsName As String)
        Dim LPrintTools As PrintTools

        ' The SortedList indexer throws KeyNotFoundException for an unknown name, which leaves the
        ' current tools and name unchanged.
        LPrintTools = FPrintToolsList.Item(APrintToolsName)

        FPrintToolsName = APrintToolsName
        ' The set's own objects are held by reference, so changing a PrintTools property later is
        ' not seen here until SetPrintTools runs again.
        FFont = LPrintTools.Font
        FPen = LPrintTools.Pen
        FBrush = LPrintTools.Brush
    End Sub

    Public Sub Initialize()
        ' Call before each print run so that the next NewPage starts numbering at 1 again.
        FPageNumber = 0
    End Sub

    ''' <summary>
    ''' Must be called at the start of every PrintPage event: it stores the event arguments, counts
    ''' the page, puts the cursor at the top margin and reloads all four margins from MarginBounds.
    ''' </summary>
    Public Sub NewPage(ByVal APrintPageArgs As Printing.PrintPageEventArgs)
        FPrintPageArgs = APrintPageArgs
        FPageNumber += 1
        FYPos = FPrintPageArgs.MarginBounds.Top
        FMarginTop = PrintPageArgs.MarginBounds.Top
        FMarginBottom = PrintPageArgs.MarginBounds.Bottom
        FMarginLeft = PrintPageArgs.MarginBounds.Left
        FMarginRight = PrintPageArgs.MarginBounds.Right
    End Sub

    Public Sub DrawString(AXPos As Integer, AText As String)
        ' Draws from the top-left point (AXPos, current YPos) with no wrapping and does not move
        ' the cursor.
        FPrintPageArgs.Graphics.DrawString(AText, FFont, FBrush, AXPos, FYPos)
    End Sub

    Public Sub DrawString(ARectangle As RectangleF, AText As String)
        ' Text wraps inside the rectangle and is clipped to it; the cursor is ignored and left
        ' unchanged.
        FPrintPageArgs.Graphics.DrawString(AText, FFont, FBrush, ARectangle)
    End Sub

    Public Sub DrawString(ARectangle As RectangleF, AText As String, AStringFormat As StringFormat)
        FPrintPageArgs.Graphics.DrawString(AText, Font, Brush, ARectangle, AStringFormat)
    End Sub

    Public Sub DrawString(AXPos As Integer, AText As String, AStringFormat As StringFormat)
        FPrintPageArgs.Graphics.DrawString(AText, Font, Brush, AXPos, FYPos, AStringFormat)
    End Sub

    ''' <summary>
    ''' The rectangle is exactly one line of the current font high at the cursor, so the format's
    ''' alignment applies inside that single line and text beyond it is cut off.
    ''' </summary>
    Public Sub DrawString(AXPos As Integer, AWidth As Integer, AText As String, AStringFormat As StringFormat)
        Dim LRectangle As New RectangleF(AXPos, FYPos, AWidth, FontHeight)
        DrawString(LRectangle, AText, AStringFormat)
    End Sub

    ''' <summary>
    ''' Draws wrapped text in a column of the given width at the cursor and returns the height it
    ''' used, which is never less than one line; the cursor is not moved, so the caller passes the
    ''' result to NewLine.
    ''' </summary>
    Public Function DrawString(AXPos As Single, AWidth As Single, AText As String) As Single
        Dim lSize As New SizeF(PrintPageArgs.Graphics.MeasureString(AText, Font, CInt(AWidth)))
        ' An empty string or one very short measurement can come back smaller than a line; with
        ' FontHeight 14 and a measured height of 0 the returned height becomes 14.
        If lSize.Height < FontHeight Then
            lSize.Height = FontHeight
        End If
        Dim lRectangle As New RectangleF(AXPos, FYPos, AWidth, lSize.Height)
        DrawString(lRectangle, AText)
        Return lSize.Height
    End Function

    Public Sub DrawSeparatorLine()
        ' Uses the current pen across the margin width at the cursor and does not advance it.
        PrintPageArgs.Graphics.DrawLine(Pen, MarginLeft, YPos, MarginRight, YPos)
    End Sub

    ''' <summary>
    ''' Imprime um cabeçalho padrão com titulo, sub-titulo e imagem
    ''' </summary>
    ''' <param name="ATitle">Titulo principal</param>
    ''' <param name="ASubTitle">Sub titulo</param>
    ''' <param name="AImage">Imagem</param>
    ''' <remarks>
    ''' Imprime um cabeçalho padrão com titulo, sub-titulo e imagem, sendo ela do lado 
    ''' esquerdo centralizada.</remarks>
    Public Sub PrintHeader(ATitle As String, ASubTitle As String, AImage As Image)
        ' Delegates to the PrintUtils overload without columns, which places the title at the top
        ' margin and leaves the current tool set as it found it.
        PrintUtils.PrintHeader(ATitle, ASubTitle, AImage, Me)
    End Sub

    ''' <summary>
    ''' Prints the column headings at the left margin and the cursor with the current tool set, then
    ''' advances the cursor by the height they took.
    ''' </summary>
    Public Function PrintColumnsHeader(APrintColumns As PrintColumns) As Single
        Dim LHeight As Single

        LHeight = APrintColumns.PrintHeader(PrintPageArgs, Font, Brush, MarginLeft, YPos)
        NewLine(LHeight)

        Return LHeight
    End Function

    Public Sub PrintFooter()
        ' Draws at MarginBounds.Bottom, which lies below the body area checked by EndOfPage and
        ' IsPrintable.
        PrintUtils.PrintFooter(Me)
    End Sub

    Public Sub NewLine()
        ' Moves down one line of the current font, so the step changes whenever SetPrintTools
        ' picks a different font.
        FYPos += FontHeight
    End Sub

    Public Sub NewLine(ASize As Integer)
        FYPos += ASize
    End Sub

    Public Sub NewLine(ASize As Single)
        FYPos += ASize
    End Sub

    Public Sub NewLine(ASize As Double)
        ' The Double step is added to the Single cursor, so the sum is stored with Single
        ' precision.
        FYPos += ASize
    End Sub

    Public Function EndOfPage() As Boolean
        ' True once the cursor has reached or passed the bottom margin; a cursor exactly on
        ' MarginBottom already counts as the end.
        Return FYPos >= FMarginBottom
    End Function

    Public Function IsPrintable(AHeight As Single) As Boolean
        ' Strict comparison: with YPos 1000, MarginBottom 1050 and a height of 50 the block is not
        ' printable, because 1050 is not less than 1050.
        Return FYPos + AHeight < MarginBottom
    End Function

    Public Sub SetEndOfPageArgs(ByRef Args As Output.TestEndOfPageEventArgs, APrintColumns As PrintColumns)
        SetEndOfPageArgs(Args, APrintColumns, 0)
    End Sub

    ''' <summary>
    ''' Estimates the height the next row needs and sets Args.EndOfPage when it would not fit; the
    ''' row's text is first loaded into the columns, which also measures it.
    ''' </summary>
    Public Sub SetEndOfPageArgs(ByRef Args As Output.TestEndOfPageEventArgs, APrintColumns As PrintColumns, ALines As Integer)
        Dim LHeight As Single

        LHeight = APrintColumns.SetTextFromRow(Args.Row, PrintPageArgs.Graphics)
        ' Each pending level and each break after the row reserve one line of the current font.
        LHeight = LHeight + (Args.LevelsLeft * FontHeight)
        LHeight = LHeight + (Args.BreaksAfter * FontHeight)

        If Args.BreaksAfter > 0 Then
            ' The extra lines count only when a break follows; with a row height of 20, FontHeight
            ' 15, LevelsLeft 2, BreaksAfter 1 and ALines 3 the estimate is 20 + 30 + 15 + 45 =
            ' 110.
            LHeight = LHeight + (ALines * FontHeight)
        End If

        Args.EndOfPage = Not (IsPrintable(LHeight))
    End Sub
End Class
#End Region

#Region "PrintTextBox"
''' <summary>
''' A framed box drawn at a fixed position, with a small label near its top and the value text below
''' it; each DrawTextBox overload stores its arguments on the instance before drawing.
''' </summary>
Public Class PrintTextBox
    Private FPosition As Point
    Private FHeight As Single
    Private FWidth As Single
    Private FLabel As String
    Private FText As String
    Private FTextFont As Font
    Private FLabelFont As Font
    Private FTextStringFormat As StringFormat
    Private FLabelStringFormat As StringFormat
    Private FTextRectangleF As RectangleF
    Private FLabelRectangleF As RectangleF
    ''' <summary>
    ''' Number of label lines reserved above the text; zero removes the label area so the text fills
    ''' the whole box.
    ''' </summary>
    Private FLabelLines As Decimal
    Private FPen As Pen

    Public Sub New()
        'set default properties
        Me.Position = New Point(0, 0)
        Me.Height = 40
        Me.Width = 100
        Me.Label = ""
        Me.Text = ""
        Me.TextFont = New Font("Arial", 10)
        Me.LabelFont = New Font("Arial", 8, FontStyle.Bold)
        Me.Pen = New Pen(Color.Black, 1)
        Me.LabelLines = 1

        'construct string format
        Me.TextStringFormat = New StringFormat
        Me.LabelStringFormat = New StringFormat

        Me.TextStringFormat.LineAlignment = StringAlignment.Center
        Me.LabelStringFormat.LineAlignment = StringAlignment.Near
    End Sub

    Public Property Position As Point
        Get
            Return FPosition
        End Get
        Set(value As Point)
            FPosition = value
        End Set
    End Property

    Public Property Height As Single
        Get
            Return FHeight
        End Get
        Set(value As Single)
            FHeight = value
        End Set
    End Property

    Public Property Width As Single
        Get
            Return FWidth
        End Get
        Set(value As Single)
            FWidth = value
        End Set
    End Property

    Public Property Label As String
        Get
            Return FLabel
        End Get
        Set(value As String)
            FLabel = value
        End Set
    End Property

    Public Property Text As String
        Get
            Return FText
        End Get
        Set(value As String)
            FText = value
        End Set
    End Property

    Public Property LabelFont As Font
        Get
            Return FLabelFont
        End Get
        Set(value As Font)
            FLabelFont = value
        End Set
    End Property

    Public Property TextFont As Font
        Get
            Return FTextFont
        End Get
        Set(value As Font)
            FTextFont = value
        End Set
    End Property

    Public Property TextStringFormat As StringFormat
        Get
            Return FTextStringFormat
        End Get
        Set(value As StringFormat)
            FTextStringFormat = value
        End Set
    End Property

    Public Property LabelStringFormat As StringFormat
        Get
            Return FLabelStringFormat
        End Get
        Set(value As StringFormat)
            FLabelStringFormat = value
        End Set
    End Property

    Public Property Pen As Pen
        Get
            Return FPen
        End Get
        Set(value As Pen)
            FPen = value
        End Set
    End Property

    Public Property LabelLines As Decimal
        Get
            Return FLabelLines
        End Get
        Set(value As Decimal)
            FLabelLines = value
        End Set
    End Property

    ''' <summary>
    ''' Recomputes both rectangles from the current properties on every call, so changes to
    ''' position, size, fonts or LabelLines take effect at the next draw.
    ''' </summary>
    Public Sub DrawTextBox(e As System.Drawing.Printing.PrintPageEventArgs)
        'calculate rectangles
        Me.GetRectangles()

        'draw textbox
        e.Graphics.DrawRectangle(Me.Pen, Me.Position.X, Me.Position.Y, Me.Width, Me.Height)
        'label 
        e.Graphics.DrawString(Me.Label, Me.LabelFont, Brushes.Black, Me.FLabelRectangleF, Me.LabelStringFormat)
        'text 
        e.Graphics.DrawString(Me.Text, Me.TextFont, Brushes.Black, Me.FTextRectangleF, Me.TextStringFormat)
    End Sub

    ''' <summary>
    ''' The values given here stay on the instance, so a later call to the parameterless DrawTextBox
    ''' reuses them.
    ''' </summary>
    Public Sub DrawTextBox(e As System.Drawing.Printing.PrintPageEventArgs, _
                             AX As Integer, AY As Integer, AWidth As Single, AHeight As Single, _
                             ALabel As String, AText As String, Optional ALabelLines As Decimal = 1)

        Me.SetPosition(AX, AY)
        Me.Width = AWidth
        Me.Height = AHeight
        Me.Label = ALabel
        Me.Text = AText
        Me.LabelLines = ALabelLines

        Me.DrawTextBox(e)
    End Sub

    Public Sub DrawTextBox(e As System.Drawing.Printing.PrintPageEventArgs, _
                             AX As Integer, AY As Integer, AWidth As Single, AHeight As Single, _
                             ALabel As String, AText As String, ATextStringFormat As StringFormat, _
                             Optional ALabelLines As Decimal = 1)

        Me.SetPosition(AX, AY)
        Me.Width = AWidth
        Me.Height = AHeight
        Me.Label = ALabel
        Me.Text = AText
        ' This overload replaces TextStringFormat for good, so the first overload keeps drawing
        ' with this format afterwards instead of the centred one from the constructor.
        Me.TextStringFormat = ATextStringFormat
        Me.LabelLines = ALabelLines

        Me.DrawTextBox(e)
    End Sub

    'set position
    Public Sub SetPosition(AX As Integer, AY As Integer)
        Me.Position = New System.Drawing.Point(AX, AY)
    End Sub

    ''' <summary>
    ''' Fills FLabelRectangleF and FTextRectangleF; both are inset 5 units on each side, so they are
    ''' 10 narrower than the box.
    ''' </summary>
    Private Sub GetRectangles()
        Dim lLabelHeight As Single

        'define dimensions and get value rectangle
        If Me.LabelLines > 0 Then
            ' Measured without the page's Graphics, so the label height does not depend on the
            ' printer resolution.
            lLabelHeight = Me.LabelFont.GetHeight()
            ' With Position (0,0), Width 100, one label line and a label font height of 12, the
            ' label area is (5, 5, 90, 22).
            Me.FLabelRectangleF = New RectangleF(Me.Position.X + 5, Me.Position.Y + 5, Me.Width - 10, lLabelHeight * Me.LabelLines + 10)
        Else
            ' An empty rectangle has height 0, so the text area below starts at the top of the
            ' box.
            Me.FLabelRectangleF = New RectangleF(0, 0, 0, 0)
            lLabelHeight = 0
        End If

        'define text rectangles
        If Me.TextStringFormat.LineAlignment = StringAlignment.Center Then
            'vertical é simetrico
            Me.FTextRectangleF = New RectangleF(Me.Position.X + 5, Me.Position.Y + Me.FLabelRectangleF.Height, Me.Width - 10, Me.Height - Me.FLabelRectangleF.Height)
        Else
            ' For any alignment other than centre the text area is 5 units shorter; with the box
            ' above (height 40, label 22) it is (5, 22, 90, 13), while centred text gets (5, 22,
            ' 90, 18).
            Me.FTextRectangleF = New RectangleF(Me.Position.X + 5, Me.Position.Y + Me.FLabelRectangleF.Height, Me.Width - 10, Me.Height - 5 - Me.FLabelRectangleF.Height)
        End If
    End Sub
End Class
#End Region

#Region "PrintTools"
''' <summary>
''' Holds the pen, font and brush used together for one kind of text; PrintPage keeps these sets by
''' name and switches among them.
''' </summary>
Public Class PrintTools
    Private FPen As Pen
    Private FFont As Font
    Private FBrush As Brush

    ''' <summary>
    ''' Default set: black pen, Verdana 10 and the shared black brush.
    ''' </summary>
    Public Sub New()
        FPen = New Pen(Drawing.Color.Black)
        FFont = New Drawing.Font("Verdana", 10)
        FBrush = Drawing.Brushes.Black
    End Sub

    Public Sub New(APen As Pen, AFont As Font, ABrush As Brush)
        FPen = APen
        FFont = AFont
        FBrush = ABrush
    End Sub

    Public Property Pen As Pen
        Get
            Return FPen
        End Get
        Set(value As Pen)
            FPen = value
        End Set
    End Property

    Public Property Font As Font
        Get
            Return FFont
        End Get
        Set(value As Font)
            FFont = value
        End Set
    End Property

    Public Property Brush As Brush
        Get
            Return FBrush
        End Get
        Set(value As Brush)
            FBrush = value
        End Set
    End Property
End Class
#End Region

#Region "PrintUtils"
''' <summary>
''' Shared routines that draw standard page headers and footers through a PrintPage, switching its
''' tool set and moving its cursor as they go.
''' </summary>
Public Class PrintUtils
    ''' <summary>
    ''' Imprime um cabeçalho padrão com titulo, sub-titulo e imagem
    ''' </summary>
    ''' <param name="ATitle">Titulo principal</param>
    ''' <param name="ASubTitle">Sub titulo</param>
    ''' <param name="AImage">Imagem</param>
    ''' <remarks>
    ''' Imprime um cabeçalho padrão com titulo, sub-titulo e imagem, sendo ela do lado 
    ''' esquerdo centralizada.
    ''' </remarks>
    Public Shared Sub PrintHeader(ATitle As String, ASubTitle As String, AImage As Image, ByRef APrintPage As PrintPage)
        Dim LImageRect As RectangleF
        Dim LTitleRect As RectangleF
        Dim LSubTitleRect As RectangleF
        Dim LStringFormat As New StringFormat()

        ' Fixed image box of 130 by 65; the text beside it uses the remaining margin width, and
        ' half the box height (32.5) is the base height for each text band.
        Dim LImageSize As New SizeF(130I, 65I)
        Dim LTitleHeight As Single = LImageSize.Height / 2
        ' Saved so the caller's tool set can be restored at the end; the routine changes it to
        ' Title and Header along the way.
        Dim LPrintTools As String = APrintPage.PrintToolsName

        With APrintPage
            LImageRect = New RectangleF(.PrintPageArgs.MarginBounds.Left, .YPos, LImageSize.Width, LImageSize.Height)
            ' The title is placed at the top margin, not at the cursor, while the image and
            ' subtitle follow YPos.
            LTitleRect = New RectangleF(.PrintPageArgs.MarginBounds.Left + LImageSize.Width, _
                                                    APrintPage.PrintPageArgs.MarginBounds.Top, _
                                                    .PrintPageArgs.MarginBounds.Width - LImageSize.Width, _
                                                    LTitleHeight)
            ' With MarginBounds Left 100, Width 650 and YPos 100, the title box is (230, 100, 520,
            ' 32.5) and the subtitle box is (230, 142.5, 520, 22.5).
            LSubTitleRect = New RectangleF(.PrintPageArgs.MarginBounds.Left + LImageSize.Width, _
                                            .YPos + 10I + LTitleHeight, _
                                            .PrintPageArgs.MarginBounds.Width - LImageSize.Width, _
                                            LTitleHeight - 10I)
            LStringFormat.Alignment = StringAlignment.Center

            If Not IsNothing(AImage) Then
                .PrintPageArgs.Graphics.DrawImage(AImage, LImageRect)
            End If

            .SetPrintTools("Title")
            .DrawString(LTitleRect, ATitle, LStringFormat)
            .SetPrintTools("Header")
            .DrawString(LSubTitleRect, ASubTitle, LStringFormat)
            ' Moves the cursor below the image plus a 5 unit gap (70 in total), and the rule is
            ' drawn at that new position.
            .NewLine(LImageSize.Height + 5I)
            .PrintPageArgs.Graphics.DrawLine(Pens.Black, _
                                             .PrintPageArgs.MarginBounds.Left, .YPos, _
                                             .PrintPageArgs.MarginBounds.Right, .YPos)

            .SetPrintTools(LPrintTools)
        End With
    End Sub

    ''' <summary>
    ''' Same layout, but the title height is measured from its text and the column headings are
    ''' printed after the header rule, each step advancing the cursor.
    ''' </summary>
    Public Shared Sub PrintHeader(ATitle As String, ASubTitle As String, AImage As Image, ByRef APrintPage As PrintPage, APrintColumns As PrintColumns)
        Dim LImageRect As RectangleF
        Dim LTitleRect As RectangleF
        Dim LSubTitleRect As RectangleF
        Dim LStringFormat As New StringFormat()

        Dim LImageSize As New SizeF(130I, 65I)
        Dim LTitleHeight As Single = LImageSize.Height / 2
        Dim LTitleSize As SizeF
        Dim LPrintTools As String = APrintPage.PrintToolsName

        With APrintPage
            'monta retangulo da imagem do cabecalho
            LImageRect = New RectangleF(.PrintPageArgs.MarginBounds.Left, .YPos, LImageSize.Width, LImageSize.Height)
            'monta retangulo do titulo do cabecalho
            LTitleSize = .Graphics.MeasureString(ATitle, .PrintToolsList.Item("Title").Font, CInt(.PrintPageArgs.MarginBounds.Width - LImageSize.Width))
            LTitleRect = New RectangleF(.PrintPageArgs.MarginBounds.Left + LImageSize.Width, _
                                        .YPos + 10I, _
                                        .PrintPageArgs.MarginBounds.Width - LImageSize.Width, _
                                        LTitleSize.Height)
            'monta retangulo do subtitulo do cabecalho
            LSubTitleRect = New RectangleF(.PrintPageArgs.MarginBounds.Left + LImageSize.Width, _
                                            .YPos + 10I + LTitleSize.Height, _
                                            .PrintPageArgs.MarginBounds.Width - LImageSize.Width, _
                                            LTitleHeight - 10I)
            LStringFormat.Alignment = StringAlignment.Center

            'imprime imagem
            If Not IsNothing(AImage) Then
                .PrintPageArgs.Graphics.DrawImage(AImage, LImageRect)
            End If

            'imprime titulo
            .SetPrintTools("Title")
            .DrawString(LTitleRect, ATitle, LStringFormat)
            ' Advances by the measured title height first, then by 70 more below, so the total
            ' header advance is title height plus 70; with YPos 100 and a title 25 high, the rule
            ' lands at 195.
            .NewLine(LTitleRect.Height)

            'imprime subtitulo
            .SetPrintTools("Header")
            .DrawString(LSubTitleRect, ASubTitle, LStringFormat)
            .NewLine(LImageSize.Height + 5I)

            .PrintPageArgs.Graphics.DrawLine(Pens.Black, _
                                             .PrintPageArgs.MarginBounds.Left, .YPos, _
                                             .PrintPageArgs.MarginBounds.Right, .YPos)

            ' A 10 unit gap before the column headings; in the example above they start at 205.
            APrintPage.NewLine(10I)

            'imprime colunas
            .SetPrintTools("Header")
            ' The column headings are drawn with the Header set's font and brush and the cursor
            ' advances by the height they return; a return of 15 puts the second rule at 220 and
            ' the cursor ends at 225.
            APrintPage.NewLine(APrintColumns.PrintHeader(APrintPage.PrintPageArgs, _
                                                           APrintPage.PrintToolsList.Item("Header").Font, _
                                                           APrintPage.PrintToolsList.Item("Header").Brush, _
                                                           APrintPage.PrintPageArgs.MarginBounds.Left, _
                                                           APrintPage.YPos))

            APrintPage.PrintPageArgs.Graphics.DrawLine(Pens.Black, _
                                                         APrintPage.PrintPageArgs.MarginBounds.Left, APrintPage.YPos, _
                                                         APrintPage.PrintPageArgs.MarginBounds.Right, APrintPage.YPos)

            APrintPage.NewLine(5I)

            .SetPrintTools(LPrintTools)
        End With
    End Sub

    ''' <summary>
    ''' Imprime um cabeçalho padrão com titulo, sub-titulo, imagem e dados do 
    ''' estabelecimento.
    ''' </summary>
    ''' <remarks>
    ''' Imprime um cabeçalho padrão com titulo, sub-titulo, imagem e dados do 
    ''' estabelecimento.
    ''' </remarks>
    Public Shared Sub PrintHeader(ATitle As String, ASubTitle As String, AImage As Image, ByRef APrintPage As PrintPage, _
                      ADesEstabelecimento As String, Optional ADrawLine As Boolean = True)
        Dim LImageRect As RectangleF
        Dim LTitleRect As RectangleF
        Dim LSubTitleRect As RectangleF
        Dim LEstabelecimentoRect As RectangleF
        Dim LStringFormat As New StringFormat()

        Dim LImageSize As New SizeF(130I, 65I)
        Dim LTitleHeight As Single = LImageSize.Height / 2
        Dim LPrintTools As String = APrintPage.PrintToolsName

        With APrintPage
            LImageRect = New RectangleF(.PrintPageArgs.MarginBounds.Left, .YPos, LImageSize.Width, LImageSize.Height)

            LTitleRect = New RectangleF(.PrintPageArgs.MarginBounds.Left + LImageSize.Width, _
                .PrintPageArgs.MarginBounds.Top, _
                .PrintPageArgs.MarginBounds.Width - LImageSize.Width, _
                LTitleHeight)

            ' The bands step down from the top margin: title at Top, subtitle at Top + 29.5 and
            ' establishment at Top + 48.75, each text band below the title being 22.5 high.
            LSubTitleRect = New RectangleF(.PrintPageArgs.MarginBounds.Left + LImageSize.Width, _
                                            .PrintPageArgs.MarginBounds.Top + LTitleHeight - 3I, _
                                            .PrintPageArgs.MarginBounds.Width - LImageSize.Width, _
                                            LTitleHeight - 10I)

            LEstabelecimentoRect = New RectangleF(.PrintPageArgs.MarginBounds.Left + LImageSize.Width, _
                                                    CSng(.PrintPageArgs.MarginBounds.Top + (LTitleHeight * 1.5)), _
                                                    .PrintPageArgs.MarginBounds.Width - LImageSize.Width, _
                                                    LTitleHeight - 10I)

            LStringFormat.Alignment = StringAlignment.Center

            If Not IsNothing(AImage) Then
                .PrintPageArgs.Graphics.DrawImage(AImage, LImageRect)
            End If

            .SetPrintTools("Title")
            .DrawString(LTitleRect, ATitle, LStringFormat)
            .SetPrintTools("Header")
            ' Establishment and subtitle both use the Header set, and the establishment text is
            ' drawn first.
            .DrawString(LEstabelecimentoRect, ADesEstabelecimento, LStringFormat)
            .DrawString(LSubTitleRect, ASubTitle, LStringFormat)
            .NewLine(LImageSize.Height + 5I)

            If ADrawLine Then
                .PrintPageArgs.Graphics.DrawLine(Pens.Black, .PrintPageArgs.MarginBounds.Left, .YPos, .PrintPageArgs.MarginBounds.Right, .YPos)
            End If

            .SetPrintTools(LPrintTools)
        End With
    End Sub


    ''' <summary>
    ''' Combines the three-band layout of the previous overload with the column headings block of
    ''' the second one; the rule before the headings is always drawn.
    ''' </summary>
    Public Shared Sub PrintHeader(ATitle As String, ASubTitle As String, AImage As Image, ByRef APrintPage As PrintPage, _
                      ADesEstabelecimento As String, APrintColumns As PrintColumns)
        Dim LImageRect As RectangleF
        Dim LTitleRect As RectangleF
        Dim LSubTitleRect As RectangleF
        Dim LEstabelecimentoRect As RectangleF
        Dim LStringFormat As New StringFormat()

        Dim LImageSize As New SizeF(130I, 65I)
        Dim LTitleHeight As Single = LImageSize.Height / 2
        Dim LPrintTools As String = APrintPage.PrintToolsName

        With APrintPage
            LImageRect = New RectangleF(.PrintPageArgs.MarginBounds.Left, .YPos, LImageSize.Width, LImageSize.Height)

            LTitleRect = New RectangleF(.PrintPageArgs.MarginBounds.Left + LImageSize.Width, _
                .PrintPageArgs.MarginBounds.Top, _
                .PrintPageArgs.MarginBounds.Width - LImageSize.Width, _
                LTitleHeight)

            LSubTitleRect = New RectangleF(.PrintPageArgs.MarginBounds.Left + LImageSize.Width, _
                                            .PrintPageArgs.MarginBounds.Top + LTitleHeight - 3I, _
                                            .PrintPageArgs.MarginBounds.Width - LImageSize.Width, _
                                            LTitleHeight - 10I)

            LEstabelecimentoRect = New RectangleF(.PrintPageArgs.MarginBounds.Left + LImageSize.Width, _
                                                    CSng(.PrintPageArgs.MarginBounds.Top + (LTitleHeight * 1.5)), _
                                                    .PrintPageArgs.MarginBounds.Width - LImageSize.Width, _
                                                    LTitleHeight - 10I)

            LStringFormat.Alignment = StringAlignment.Center

            If Not IsNothing(AImage) Then
                .PrintPageArgs.Graphics.DrawImage(AImage, LImageRect)
            End If

            .SetPrintTools("Title")
            .DrawString(LTitleRect, ATitle, LStringFormat)
            .SetPrintTools("Header")
            .DrawString(LEstabelecimentoRect, ADesEstabelecimento, LStringFormat)
            .DrawString(LSubTitleRect, ASubTitle, LStringFormat)
            .NewLine(LImageSize.Height + 5I)

            .PrintPageArgs.Graphics.DrawLine(Pens.Black, _
                                             .PrintPageArgs.MarginBounds.Left, .YPos, _
                                             .PrintPageArgs.MarginBounds.Right, .YPos)

            APrintPage.NewLine(10I)

            'imprime colunas
            .SetPrintTools("Header")
            ' Same heading step as the second overload: Header font and brush at the left margin,
            ' cursor advanced by the returned height, then a rule and a 5 unit gap.
            APrintPage.NewLine(APrintColumns.PrintHeader(APrintPage.PrintPageArgs, _
                                                           APrintPage.PrintToolsList.Item("Header").Font, _
                                                           APrintPage.PrintToolsList.Item("Header").Brush, _
                                                           APrintPage.PrintPageArgs.MarginBounds.Left, _
                                                           APrintPage.YPos))

            APrintPage.PrintPageArgs.Graphics.DrawLine(Pens.Black, _
                                                         APrintPage.PrintPageArgs.MarginBounds.Left, APrintPage.YPos, _
                                                         APrintPage.PrintPageArgs.MarginBounds.Right, APrintPage.YPos)

            APrintPage.NewLine(5I)

            .SetPrintTools(LPrintTools)
        End With
    End Sub

    ''' <summary>
    ''' Imprime rodapé padrão com numeração de pagina e data corrente.
    ''' </summary>
    ''' <remarks>
    ''' Imprime rodapé padrão com numeração de pagina e data corrente.
    ''' </remarks>
    Public Shared Sub PrintFooter(ByRef APrintPage As PrintPage)
        Dim LPrintTools As String = APrintPage.PrintToolsName
        With APrintPage
            .SetPrintTools("Footer")
            .PrintPageArgs.Graphics.DrawLine(Pens.Black, .PrintPageArgs.MarginBounds.Left, .PrintPageArgs.MarginBounds.Bottom, _
                                            .PrintPageArgs.MarginBounds.Right, .PrintPageArgs.MarginBounds.Bottom)
            ' The current date and time are converted to text with the current culture; only the
            ' font comes from the Footer set, while the colour is always the shared black brush.
            .PrintPageArgs.Graphics.DrawString(Date.Now, .Font, Brushes.Black, .PrintPageArgs.MarginBounds.Left, .PrintPageArgs.MarginBounds.Bottom)
            ' Left-aligned at 50 units inside the right margin, so a long page label can run past
            ' MarginBounds.Right.
            .PrintPageArgs.Graphics.DrawString("Pág. " & .PageNumber.ToString, .Font, Brushes.Black, .PrintPageArgs.MarginBounds.Right - 50, .PrintPageArgs.MarginBounds.Bottom)
            .SetPrintTools(LPrintTools)
        End With
    End Sub

    ''' <summary>
    ''' imprime rodapé com numero de pagina definido e data corrente.
    ''' </summary>
    ''' <param name="APrintPage">pagina atual de impressão</param>
    ''' <param name="APageNumber">numero da pagina a ser impressa</param>
    Public Shared Sub PrintFooter(ByRef APrintPage As PrintPage, APageNumber As Integer)
        Dim LPrintTools As String = APrintPage.PrintToolsName
        With APrintPage
            .SetPrintTools("Footer")
            .PrintPageArgs.Graphics.DrawLine(Pens.Black, .PrintPageArgs.MarginBounds.Left, .PrintPageArgs.MarginBounds.Bottom, _
                                            .PrintPageArgs.MarginBounds.Right, .PrintPageArgs.MarginBounds.Bottom)
            .PrintPageArgs.Graphics.DrawString(Date.Now, .Font, Brushes.Black, .PrintPageArgs.MarginBounds.Left, .PrintPageArgs.MarginBounds.Bottom)
            .PrintPageArgs.Graphics.DrawString("Pág. " & APageNumber.ToString, .Font, Brushes.Black, .PrintPageArgs.MarginBounds.Right - 50, .PrintPageArgs.MarginBounds.Bottom)
            .SetPrintTools(LPrintTools)
        End With
    End Sub

    ''' <summary>
    ''' imprime rodapé com informações do estabelecimento
    ''' </summary>
    ''' <param name="APrintPage">pagina atual de impressão</param>
    ''' <param name="ADesEstabelecimento">descrição estabelecimento</param>
    ''' <param name="ADesTelefone">telefone do estabelecimento</param>
    ''' <param name="ADesEndereco">endereço do estabelecimento</param>
    Public Shared Sub PrintFooter(ByRef APrintPage As PrintPage, ADesEstabelecimento As String, _
                                  ADesTelefone As String, ADesEndereco As String, _
                                  Optional APosition As Single = Nothing)

        Dim LStringFormat As New StringFormat
        ' Far alignment with a point origin makes the text end at the given X, which right-aligns
        ' the telephone and page number on the right margin.
        LStringFormat.Alignment = StringAlignment.Far
        Dim LPrintTools As String = APrintPage.PrintToolsName

        ' An omitted Single argument is 0, and so is an explicit 0, so passing 0 also places the
        ' footer at MarginBounds.Bottom.
        If APosition = Nothing Then
            APosition = APrintPage.PrintPageArgs.MarginBounds.Bottom
        End If

        With APrintPage
            .SetPrintTools("Footer")

            'linha separador rodapé
            .PrintPageArgs.Graphics.DrawLine(Pens.Black, .PrintPageArgs.MarginBounds.Left, APosition, .PrintPageArgs.MarginBounds.Right, APosition)

            'descrição estabelecimento
            .PrintPageArgs.Graphics.DrawString(ADesEstabelecimento, .Font, Brushes.Black, .PrintPageArgs.MarginBounds.Left, APosition)

            'telefone
            .PrintPageArgs.Graphics.DrawString(ADesTelefone, .Font, Brushes.Black, .PrintPageArgs.MarginBounds.Right, APosition + .FontHeight, LStringFormat)

            'numero pagina
            .PrintPageArgs.Graphics.DrawString("Página " & APrintPage.PageNumber.ToString, .Font, Brushes.Black, .PrintPageArgs.MarginBounds.Right, APosition, LStringFormat)

            'endereço estabelecimento
            .PrintPageArgs.Graphics.DrawString(ADesEndereco, .Font, Brushes.Black, .PrintPageArgs.MarginBounds.Left, APosition + .Font.GetHeight(.PrintPageArgs.Graphics))

            .SetPrintTools(LPrintTools)
        End With
    End Sub

    ''' <summary>
    ''' set properties to ARectangleF
    ''' </summary>
    ''' <param name="ARectangleF">RectangleF</param>
    ''' <param name="AX">Left point</param>
    ''' <param name="AY">Top point</param>
    ''' <param name="AHeight">Height dimension</param>
    ''' <param name="AWidth">Width dimension</param>
    Public Shared Sub SetRectangleF(ByRef ARectangleF As RectangleF, AX As Single, AY As Single, AHeight As Single, AWidth As Single)
        ARectangleF.X = AX
        ARectangleF.Y = AY
        ARectangleF.Height = AHeight
        ARectangleF.Width = AWidth
    End Sub
End Class
#End Region
End Namespace
