Option Explicit On
Option Strict On

Namespace Reports

	''' <summary>
	''' A collecion of PrintColumns
	''' </summary>
	''' <remarks>It handles AutoSizing, when Justified, the Join of print columns.
	''' AlignAddLine is used whenever next line is to be printed in multile lines mode.
	''' </remarks>
	Public Class PrintColumns
		Inherits Generic.List(Of PrintColumn)

#Region " Constructor "

		''' <summary>
		''' The default gap between columns is 5 page units.
		''' </summary>
		Public Sub New()
			MyBase.New()
			FSpace = 5
		End Sub

#End Region

#Region " Fields "

		Private FSpace As Single 'Separation
		Private FAlternateGrayBackground As Boolean = False
		Private FGrayBackground As Boolean = False
		Private FBrush As Brush = Brushes.White
#End Region

#Region " Properties "
		Public Property AlternateGrayBackGround() As Boolean
			Get
				Return (FAlternateGrayBackground)
			End Get

			Set(ByVal Value As Boolean)
				FAlternateGrayBackground = Value
			End Set
		End Property

		Public Property GrayBackground() As Boolean
			Get
				Return (FGrayBackground)
			End Get

			Set(ByVal Value As Boolean)
				FGrayBackground = Value
			End Set
		End Property

		Public Property Space() As Single
			Get
				Return (FSpace)
			End Get
			Set(ByVal Value As Single)
				FSpace = Value
			End Set
		End Property

#End Region

#Region " Methods "
		''' <summary>
		''' Each column takes its text and size from the row; the tallest column sets the row
		''' height.
		''' </summary>
		Public Function SetTextFromRow(ByVal ADataRow As DataRow,
                                       ByRef AGraphics As System.Drawing.Graphics) As Single
			Dim ContentPrintColumn As PrintColumn
			Dim DetailHeight As Single = 0

			For Each ContentPrintColumn In Me
				ContentPrintColumn.SetTextFromRow(ADataRow, AGraphics)
				If ContentPrintColumn.SizeF.Height > DetailHeight Then
					DetailHeight = ContentPrintColumn.SizeF.Height
				End If
			Next

			Return (DetailHeight)
		End Function
		''' <summary>
		''' This overload draws every column with one font and brush; the other uses each column's
		''' own font and brush.
		''' </summary>
		Public Function PrintDetail(ByRef e As System.Drawing.Printing.PrintPageEventArgs,
                                    ByVal AFont As Font,
                                    ByVal ABrush As Brush,
                                    ByVal AXPos As Single,
                                    ByVal AYPos As Single) As Single
			Dim ContentPrintColumn As PrintColumn
			Dim AFontContent As Font
			Dim ABrushContent As Brush
			Dim AXPosContent As Single
			Dim AYPosContent As Single
			Dim AText As String
			Dim AWidth As Single
			Dim AStringFormat As System.Drawing.StringFormat
			Dim ASizeF As SizeF
			Dim ARectangleF As RectangleF
			Dim DetailHeight As Single = 0

			AFontContent = AFont
			ABrushContent = ABrush
			AXPosContent = AXPos
			AYPosContent = AYPos
			' Reset on every call, so the toggle below never carries to the next row; what
			' alternates between rows is FBrush, which keeps its value and starts white, so the
			' first shaded row is light gray.
			FGrayBackground = FAlternateGrayBackground

			For Each ContentPrintColumn In Me
				ASizeF = ContentPrintColumn.SizeF
				If ASizeF.Height > DetailHeight Then
					DetailHeight = ASizeF.Height
				End If
			Next

			If AlternateGrayBackGround Then
				If FGrayBackground Then
					FBrush = CType(IIf(FBrush Is Brushes.LightGray, Brushes.White, Brushes.LightGray), Brush)
					' Spans from AXPos to the right margin: margin left 100, width 650 and AXPos
					' 100 give a width of 650.
					Dim RectangleColor As Rectangle = New Rectangle(CInt(AXPos), CInt(AYPos),
					                                                CInt(e.MarginBounds.Width - AXPos + e.MarginBounds.Left),
					                                                CInt(DetailHeight))
					' Filled before the text so the text stays visible on top.
					e.Graphics.FillRectangle(FBrush, RectangleColor)
					FGrayBackground = Not FGrayBackground
				End If
			End If

			Dim ContentPrintColumnEnumerator As Generic.List(Of PrintColumn).Enumerator
			ContentPrintColumnEnumerator = MyBase.GetEnumerator()
			Do While ContentPrintColumnEnumerator.MoveNext()
				'Next to Insure LineFeed, however fails on programmer. 
				'Yet it is assumed that the set function returned the correct
				'number of lines to be printed in multiline mode.
				ContentPrintColumn = ContentPrintColumnEnumerator.Current()
				'With Block:
				AText = ContentPrintColumn.Text
				AWidth = ContentPrintColumn.ColumnWidth
				AStringFormat = ContentPrintColumn.StringFormat
				ASizeF = ContentPrintColumn.SizeF
				' Each cell is drawn in a rectangle its column's width wide; the next column
				' starts at ColumnWidth + FSpace to the right.
				ARectangleF = New RectangleF(AXPosContent, AYPosContent, AWidth, ASizeF.Height)
				e.Graphics.DrawString(AText, AFontContent, ABrushContent, ARectangleF, AStringFormat)
				'END With block
				AXPosContent += ContentPrintColumn.ColumnWidth + FSpace
			Loop
			Return (DetailHeight)
		End Function

		Public Function PrintDetail(ByRef e As System.Drawing.Printing.PrintPageEventArgs,
                                    ByVal AXPos As Single,
                                    ByVal AYPos As Single) As Single
			Dim ContentPrintColumn As PrintColumn
			Dim AFontContent As Font
			Dim ABrushContent As Brush
			Dim AXPosContent As Single
			Dim AYPosContent As Single
			Dim AText As String
			Dim AWidth As Single
			Dim AStringFormat As System.Drawing.StringFormat
			Dim ASizeF As SizeF
			Dim ARectangleF As RectangleF
			Dim DetailHeight As Single = 0

			AXPosContent = AXPos
			AYPosContent = AYPos
			FGrayBackground = FAlternateGrayBackground

			For Each ContentPrintColumn In Me
				ASizeF = ContentPrintColumn.SizeF
				If ASizeF.Height > DetailHeight Then
					DetailHeight = ASizeF.Height
				End If
			Next

			If AlternateGrayBackGround Then
				If FGrayBackground Then
					FBrush = CType(IIf(FBrush Is Brushes.LightGray, Brushes.White, Brushes.LightGray), Brush)
					Dim RectangleColor As Rectangle = New Rectangle(CInt(AXPos), CInt(AYPos),
					                                                CInt(e.MarginBounds.Width - AXPos + e.MarginBounds.Left),
					                                                CInt(DetailHeight))
					e.Graphics.FillRectangle(FBrush, RectangleColor)
					FGrayBackground = Not FGrayBackground
				End If
			End If

			Dim ContentPrintColumnEnumerator As Generic.List(Of PrintColumn).Enumerator
			ContentPrintColumnEnumerator = MyBase.GetEnumerator()
			Do While ContentPrintColumnEnumerator.MoveNext()
				'Next to Insure LineFeed, however fails on programmer. 
				'Yet it is assumed that the set function returned the correct
				'number of lines to be printed in multiline mode.
				ContentPrintColumn = ContentPrintColumnEnumerator.Current()
				'With Block:
				AText = ContentPrintColumn.Text
				' This overload draws each column with its own font and brush.
				AFontContent = ContentPrintColumn.Font
				ABrushContent = ContentPrintColumn.Brush
				AWidth = ContentPrintColumn.ColumnWidth
				AStringFormat = ContentPrintColumn.StringFormat
				ASizeF = ContentPrintColumn.SizeF
				ARectangleF = New RectangleF(AXPosContent, AYPosContent, AWidth, ASizeF.Height)
				e.Graphics.DrawString(AText, AFontContent, ABrushContent, ARectangleF, AStringFormat)
				'END With block
				AXPosContent += ContentPrintColumn.ColumnWidth + FSpace
			Loop
			Return (DetailHeight)
		End Function

		''' <summary>
		''' Returns the tallest header height, so headers that wrap push the first detail row down.
		''' </summary>
		Public Function PrintHeader(ByRef e As System.Drawing.Printing.PrintPageEventArgs,
                                    ByVal AFont As Font,
                                    ByVal ABrush As Brush,
                                    ByVal AXPos As Single,
                                    ByVal AYPos As Single) As Single

			Dim ContentPrintColumn As PrintColumn
			Dim AFontHeader As Font
			Dim ABrushHeader As Brush
			Dim AXPosHeader As Single
			Dim AYPosHeader As Single
			Dim AHeaderText As String
			Dim AWidth As Single
			Dim AStringFormat As System.Drawing.StringFormat
			Dim ASizeF As SizeF
			Dim ARectangleF As RectangleF
			Dim HeaderHeight As Single = 0

			AFontHeader = AFont
			ABrushHeader = ABrush
			AXPosHeader = AXPos
			AYPosHeader = AYPos

			Dim ContentPrintColumnEnumerator As Generic.List(Of PrintColumn).Enumerator
			ContentPrintColumnEnumerator = MyBase.GetEnumerator()
			Do While ContentPrintColumnEnumerator.MoveNext()
				'Next to Insure LineFeed, however fails on programmer. 
				'Yet it is assumed that the set function returned the correct
				'number of lines to be printed in multiline mode.
				ContentPrintColumn = ContentPrintColumnEnumerator.Current()
				'With Block:
				AHeaderText = ContentPrintColumn.HeaderText
				AWidth = ContentPrintColumn.ColumnWidth
				AStringFormat = ContentPrintColumn.HeaderStringFormat
				' Passing the width makes MeasureString wrap the header at the column width, so
				' the height covers every wrapped line.
				ASizeF = e.Graphics.MeasureString(AHeaderText, AFontHeader, CInt(AWidth), AStringFormat)
				ARectangleF = New RectangleF(AXPosHeader, AYPosHeader, AWidth, ASizeF.Height)
				If ASizeF.Height > HeaderHeight Then
					HeaderHeight = ASizeF.Height
				End If
				e.Graphics.DrawString(AHeaderText, AFontHeader, ABrushHeader, ARectangleF, AStringFormat)
				'END With Block.
				AXPosHeader += ContentPrintColumn.ColumnWidth + FSpace
			Loop
			Return (HeaderHeight)
		End Function

		''' <summary>
		''' Adjust the width of all columnd, invoked Justified
		''' </summary>
		''' <param name="AWidth">The value to which the sum of all columns is adjusted</param>
		''' <remarks></remarks>
		Public Sub Justify(AWidth As Single)
			Dim ContentPrintColumn As PrintColumn
			Dim WidthOfAllDataColumns As Single = 0
			' n columns have n - 1 gaps: 4 columns, a gap of 5 and a width of 650 leave 635.
			AWidth -= (Count - 1) * FSpace

			Dim ContentPrintColumnEnumerator As Generic.List(Of PrintColumn).Enumerator
			ContentPrintColumnEnumerator = MyBase.GetEnumerator()
			Do While ContentPrintColumnEnumerator.MoveNext()
				ContentPrintColumn = ContentPrintColumnEnumerator.Current()
				' Fixed-width columns keep their width and take it off the total; only AutoSize
				' columns share what is left.
				If ContentPrintColumn.AutoSize Then
					WidthOfAllDataColumns += ContentPrintColumn.ColumnWidth
				Else
					AWidth -= ContentPrintColumn.ColumnWidth
				End If
			Loop
			' With no AutoSize width there is nothing to scale, and this also avoids dividing by
			' zero.
			If WidthOfAllDataColumns = 0 Then Return
			' Example: 635 left, fixed columns 135, AutoSize total 400, so the ratio is 500 / 400
			' = 1.25 and a column of 80 becomes 100.
			Dim Ratio As Decimal = CDec(AWidth / WidthOfAllDataColumns)
			Dim ContentPrintColumnEnumerator2 As Generic.List(Of PrintColumn).Enumerator
			ContentPrintColumnEnumerator2 = MyBase.GetEnumerator()
			Do While ContentPrintColumnEnumerator2.MoveNext()
				' for Loop do Expand or contract Column with of each datacolumn WithData
				'and then return all widths adjusted to obtain a full AWidth.
				ContentPrintColumn = ContentPrintColumnEnumerator2.Current()
				If ContentPrintColumn.AutoSize Then
					' CInt rounds each width, so the sum can miss the target by a unit or so per
					' column.
					ContentPrintColumn.ColumnWidth = CInt(CDec(ContentPrintColumn.ColumnWidth) * Ratio)
				End If
			Loop
		End Sub

		''' <summary>
		''' Invokes Justify with Width = Line Width
		''' </summary>
		''' <param name="APageSettings"></param>
		''' <remarks>PageSettings object from PrintControl</remarks>
		Public Sub Justify(APageSettings As System.Drawing.Printing.PageSettings)
			Dim AWidth As Single
			If APageSettings.Landscape Then
				' PaperSize is given in portrait orientation, so in landscape the line width comes
				' from the paper height.
				AWidth = CSng(APageSettings.PaperSize.Height - APageSettings.Margins.Left - APageSettings.Margins.Right)
			Else
				AWidth = CSng(APageSettings.PaperSize.Width - APageSettings.Margins.Left - APageSettings.Margins.Right)
			End If
			Justify(AWidth)
		End Sub

		''' <summary>
		''' Obtains the margins for a given column
		''' </summary>
		''' <param name="AColumnIndex"></param>
		''' <param name="AMargin"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetColumnLimits(AColumnIndex As Integer,
                                        AMargin As Single) As ColumnLimits
			'Get the x position of the left margin of a given data column
			Dim ContentPrintColumn As PrintColumn = Nothing
			Dim LeftMargin As Single = AMargin

			' An empty list gives Nothing, and callers must check for it; AColumnIndex must also
			' be in range for the indexer below.
			If Me.Count = 0 Then Return (Nothing)

			' Example: margin 100, widths 80 and 120, gap 5, index 2 gives a left edge of 100 + 85
			' + 125 = 310.
			For DrawColumnIndex As Integer = 0 To AColumnIndex - 1
				LeftMargin += Me(DrawColumnIndex).ColumnWidth + FSpace
			Next
			Return (New ColumnLimits(LeftMargin, Me(AColumnIndex).ColumnWidth))
		End Function

#End Region

	End Class

End Namespace
