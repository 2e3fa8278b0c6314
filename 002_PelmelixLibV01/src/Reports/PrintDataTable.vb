' Prints the rows of a DataTable as a paged column report through a PrintDocument whose
' BeginPrint, PrintPage and EndPrint events are wired in the constructor. BeginPrint takes the
' rows matching Filter in Sort order and resets the row index and page. Each PrintPage call then
' prints the header, as many rows as fit and the footer, and asks for another page while rows
' remain. FRowIndex and FSelectedRows carry the position from one page event to the next, so
' DataTable and the columns must be set before printing starts.
Option Explicit On
Option Strict On

Imports System.Drawing.Printing

Namespace Reports

	''' <summary>
	''' A PrintControl wich allows all DataColumns to be shown.
	''' The columns are aligned in itself.
	''' </summary>
	''' <remarks></remarks>
	Public Class PrintDataTable

#Region " Fields "
		''' <summary>
		''' Raised instead of the default header or footer when OverrideDefaultHeader or
		''' OverrideDefaultFooter is set, and handlers draw through the PrintPage.
		''' </summary>
		Public Event OnPrintHeader(ByRef APrintPage As PrintPage, ByRef APrintColumns As PrintColumns)
		Public Event OnPrintFooter(ByRef APrintPage As PrintPage)

		''' <summary>
		''' Position in FSelectedRows of the next row to print, reset by BeginPrint and advanced
		''' only after a row is drawn.
		''' </summary>
		Private FRowIndex As Long
		Private FDataTable As DataTable
		Private FPrintPage As PrintPage
		Private FPrintColumns As PrintColumns
		Private FPrintDocument As PrintDocument
		Private FPrintPreviewDialog As Pelmelix.Lib.V01.Controls.PrintPreviewDialogPlus
		Private FImage As Image
		Private FReportIdentif As String
		Private FTitle As String
		Private FSubTitle As String
		Private FEstabelecimento As String
		Private FFilter As String
		Private FSort As String
		Private FSelectedRows() As Object
		Private FJustify As Boolean
		Private FOverrideDefaultHeader As Boolean
		Private FOverrideDefaultFooter As Boolean
		Private FImproveView As Boolean
		''' <summary>
		''' Alternating row brush for ImproveView, which starts as Nothing, so the first striped row
		''' is light gray, then white, and so on, and it is not reset between pages.
		''' </summary>
		Private FBrush As Brush

#End Region

#Region " Constructors "

		Public Sub New()
			FRowIndex = 0
			FDataTable = Nothing
			FPrintColumns = New PrintColumns
			FPrintDocument = New PrintDocument
			FPrintPreviewDialog = New Pelmelix.Lib.V01.Controls.PrintPreviewDialogPlus
			FImage = Nothing
			FReportIdentif = ""
			FEstabelecimento = ""
			FJustify = False
			FOverrideDefaultHeader = False
			FOverrideDefaultFooter = False
			FImproveView = False

			Initialize()
		End Sub

#End Region

#Region " Properties "

		Public Property DataTable() As DataTable
			Get
				Return (FDataTable)
			End Get
			Set(ByVal value As DataTable)
				FDataTable = value
			End Set
		End Property

		Public Property Image() As Image
			Get
				Return (FImage)
			End Get
			Set(ByVal value As Image)
				FImage = value
			End Set
		End Property

		Public Property ReportIdentif() As String
			Get
				Return (FReportIdentif)
			End Get
			Set(ByVal value As String)
				FReportIdentif = value
			End Set
		End Property

		Public Property Title() As String
			Get
				Return (FTitle)
			End Get
			Set(ByVal value As String)
				' Also becomes the document name, which the preview dialog shows as its caption.
				FTitle = value
				FPrintDocument.DocumentName = value
			End Set
		End Property

		Public Property SubTitle() As String
			Get
				Return (FSubTitle)
			End Get
			Set(ByVal value As String)
				FSubTitle = value
			End Set
		End Property

		Public Property Estabelecimento() As String
			Get
				Return (FEstabelecimento)
			End Get
			Set(ByVal value As String)
				FEstabelecimento = value
			End Set
		End Property
		Public Property Filter() As String
			Get
				Return (FFilter)
			End Get
			Set(ByVal value As String)
				FFilter = value
			End Set
		End Property

		Public Property Sort() As String
			Get
				Return (FSort)
			End Get
			Set(ByVal value As String)
				FSort = value
			End Set
		End Property

		Public Property JustifyColumns() As Boolean
			Get
				Return (FJustify)
			End Get
			Set(ByVal value As Boolean)
				FJustify = value
			End Set
		End Property

		Public Property OverrideDefaultHeader() As Boolean
			Get
				Return (FOverrideDefaultHeader)
			End Get
			Set(ByVal value As Boolean)
				FOverrideDefaultHeader = value
			End Set
		End Property

		Public Property OverrideDefaultFooter() As Boolean
			Get
				Return (FOverrideDefaultFooter)
			End Get
			Set(ByVal value As Boolean)
				FOverrideDefaultFooter = value
			End Set
		End Property

		Public Property ImproveView() As Boolean
			Get
				Return (FImproveView)
			End Get
			Set(ByVal value As Boolean)
				FImproveView = value
			End Set
		End Property

		Public ReadOnly Property PrintColumns() As PrintColumns
			Get
				Return (FPrintColumns)
			End Get
		End Property

		Public ReadOnly Property PageSettings() As System.Drawing.Printing.PageSettings
			Get
				Return (FPrintDocument.DefaultPageSettings)
			End Get
		End Property

		Public ReadOnly Property PrintDocument() As PrintDocument
			Get
				Return (FPrintDocument)
			End Get
		End Property

#End Region

#Region " Methods "

		Public Sub ShowPriviewDialog()
			With FPrintPreviewDialog
				.Document = FPrintDocument
				.WindowState = FormWindowState.Maximized
				.PrintPreviewControl.Zoom = 1.0
				.Text = FPrintDocument.DocumentName
				.ShowDialog()
			End With
		End Sub

		Public Sub Print()
			FPrintDocument.Print()
		End Sub

		''' <summary>
		''' Replaces the column collection, so page printing, the default header and the header
		''' event all use the one set last.
		''' </summary>
		Public Sub SetPrintColumns(APrintColumns As PrintColumns)
			FPrintColumns = APrintColumns
		End Sub
#End Region

#Region " Private "

		Private Sub Initialize()
			AddHandler FPrintDocument.BeginPrint, AddressOf BeginPrint
			AddHandler FPrintDocument.PrintPage, AddressOf PrintPage
			AddHandler FPrintDocument.EndPrint, AddressOf EndPrint
		End Sub

		''' <summary>
		''' Only valid after BeginPrint has filled FSelectedRows.
		''' </summary>
		Private Function EndOfDataTable() As Boolean
			Return (FRowIndex >= FSelectedRows.Length)
		End Function

		Private Sub BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
			'Invoked when PrintDocument.Print() is called,
			'Initialize Print variables
			If DataTable.Rows.Count <= 0 Then
				e.Cancel = True
			End If
			' Select applies Filter as a row filter expression and Sort as the sort order.
			FSelectedRows = DataTable.Select(Filter, Sort)
			FRowIndex = 0
			FPrintPage = New PrintPage
		End Sub

		Private Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
			'Invoked when a new page is printed 
			Dim DetailHeight As Single
			FPrintPage.NewPage(e)
			If JustifyColumns Then
				' Justify runs on every page against the margin width. Example: width 600 with
				' three columns and Space 5 leaves 590, a fixed 90 column leaves 500, and autosize
				' widths 100 and 150 get ratio 2 and become 200 and 300.
				FPrintColumns.Justify(CSng(FPrintPage.PrintPageArgs.MarginBounds.Width))
			End If
			DoPrintHeader(e)
			' Y position right after the header, so equality below means no row has been printed
			' on this page yet.
			Dim FirstRowYPos As Single = FPrintPage.YPos
			Do While Not EndOfDataTable AndAlso Not FPrintPage.EndOfPage()
				' Fills each column's text from the row and returns the tallest column height as
				' this row's height.
				DetailHeight = FPrintColumns.SetTextFromRow(CType(FSelectedRows(CInt(FRowIndex)), DataRow), e.Graphics)
				' A row taller than an empty page prints there anyway, as much as the page holds,
				' so the report still moves on.
				If FPrintPage.IsPrintable(DetailHeight) OrElse FPrintPage.YPos = FirstRowYPos Then
					If ImproveView Then
						' Flip the stripe colour, then paint the row background across the client
						' width.
						FBrush = CType(IIf(FBrush Is Brushes.White, Brushes.LightGray, Brushes.White), Brush)
						Dim MyRectangle As New Rectangle(CInt(FPrintPage.MarginLeft), CInt(FPrintPage.YPos),
						                                 CInt(FPrintPage.ClientWidth), CInt(DetailHeight))
						FPrintPage.Graphics.FillRectangle(FBrush, MyRectangle)
					End If
					PrintDetail(e)
					FRowIndex = FRowIndex + 1
				Else
					' The row is left for the next page because FRowIndex is not advanced.
					Exit Do
				End If
			Loop
			DoPrintFooter(e)
			' Another PrintPage event follows while selected rows remain.
			e.HasMorePages = Not EndOfDataTable()
		End Sub

		Public Sub DoPrintHeader(e As System.Drawing.Printing.PrintPageEventArgs)
			If OverrideDefaultHeader = False Then
				' In VB a Nothing string also equals the empty string here, so either picks the
				' overload without Estabelecimento.
				If Estabelecimento = "" Then
					PrintUtils.PrintHeader(FTitle, FSubTitle, FImage, FPrintPage, FPrintColumns)
				Else
					PrintUtils.PrintHeader(FTitle, FSubTitle, FImage, FPrintPage, FEstabelecimento, FPrintColumns)
				End If
			Else
				RaiseEvent OnPrintHeader(FPrintPage, FPrintColumns)
			End If
		End Sub

		Public Sub DoPrintFooter(e As System.Drawing.Printing.PrintPageEventArgs)
			If OverrideDefaultFooter = False Then
				PrintUtils.PrintFooter(FPrintPage)
			Else
				RaiseEvent OnPrintFooter(FPrintPage)
			End If
		End Sub

		''' <summary>
		''' Drops the page object, and the next BeginPrint creates a fresh one.
		''' </summary>
		Private Sub EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
			FPrintPage = Nothing
		End Sub

		Private Sub PrintDetail(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
			' Columns are drawn from the left margin at the current Y, each with its own font and
			' brush, and the returned row height moves YPos down.
			FPrintPage.NewLine(FPrintColumns.PrintDetail(e, e.MarginBounds.Left, FPrintPage.YPos))
		End Sub
#End Region

	End Class

End Namespace
