' Prints a fixed page layout once for each data page, either through a maximized preview dialog or
' straight to the printer. Print finds the highest page number in PageDataList and collects the
' layout's DataBlock items. On each PrintPage event it loads the current page's PrintData into
' blocks of matching Name, lets the layout draw itself and decides whether another sheet follows.
' The page and copy counters live in the handler's closure, so each Print call starts again at
' page 0. Dispose releases the dialog and document that the last Print created.
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Pelmelix.Lib.V01.DB
Imports Pelmelix.Lib.V01.Controls

Namespace Reports
Public class FixedLayoutDocument
	Implements IDisposable

	Dim FDisposing As Boolean
	Dim FPrintPreview As PrintPreviewDialogPlus
	Dim FPrintDocument As PrintDocument
	Dim FPrintPage As New PrintPage

	Public ReadOnly Property Styles() As SortedList(Of String, PrintTools)
		Get
			return FPrintPage.PrintToolsList
		End Get
	End Property
	Public Property UsePreview() As Boolean = True
	Public Property Copies() As Integer
	Public Property DocumentName() As String
	Public Property PageLayout() As IPageLayout
	Public Property PageDataList() As List(Of PrintData)

	Public Sub Print()
		FPrintDocument = New PrintDocument With {
			.DocumentName = DocumentName
		}
		If UsePreview Then
			FPrintPreview = New PrintPreviewDialogPlus With {
				.Document = FPrintDocument,
				.Text = DocumentName,
				.WindowState = FormWindowState.Maximized
			}
			FPrintPreview.PrintPreviewControl.Zoom = 1.0!
		End If
		' Pages are numbered from 0. Without PageDataList the count stays -1, and a single sheet
		' prints with no data loaded.
		Dim PageCount As Integer = -1
		If PageDataList Is Nothing = False Then
			For Each PPD As PrintData In PageDataList
				If PPD.Page > PageCount Then
					PageCount = PPD.Page
				End If
			Next
		End If
		Dim DataBlocks As List(Of DataBlock) = PageLayout.PrintItems.FindAll(Function(i) TypeOf i Is DataBlock).ConvertAll(Of DataBlock)(Function(i) CType(i, DataBlock))
		Dim Page As Integer = 0
		Dim CopyCount As Integer = 0
		' Data is loaded once per page, not once per copy. A block with no PrintData on the new
		' page keeps the text from the earlier page.
		Dim LastLoadedPage As Integer = -1 : Dim LoadPageData = Sub()
													   If PageCount > -1 AndAlso Page > LastLoadedPage Then
														   For Each PD As PrintData In PageDataList.FindAll(Function(d) d.Page = Page)
															   Dim DB As DataBlock = DataBlocks.Find(Function(d) d.Name.Equals(PD.Name))
															   If DB Is Nothing = False Then
																   DB.Data = PD
															   End If
														   Next
														   LastLoadedPage = Page
													   End If
												   End Sub
		AddHandler FPrintDocument.PrintPage, Sub(sender As Object, e As PrintPageEventArgs)
												 FPrintPage.NewPage(e)
												 LoadPageData()
												 PageLayout.Print(FPrintPage)
												 ' CopyCount counts repeats of the current page; Page
												 ' advances once the page has printed Copies times
												 ' (at least once), and then CopyCount restarts at 0.
												 If CopyCount < Copies - 1 Then
													 CopyCount += 1
												 Else
													 Page += 1
													 CopyCount = 0
												 End If
												 ' With Copies 2 and pages 0 and 1, sheets print as
												 ' 0, 0, 1, 1, and the fourth event ends the job.
												 e.HasMorePages = (CopyCount > 0) OrElse (Page <= PageCount)
											 End Sub
		If UsePreview Then
			FPrintPreview.ShowDialog
		Else
			FPrintDocument.Print
		End If
	End Sub
	Public Sub Dispose Implements IDisposable.Dispose
		If FDisposing Then Exit Sub
		FDisposing = True
		If FPrintPreview Is Nothing = False Then
			FPrintPreview.Dispose
			FPrintPreview = Nothing
		End If
		If Not FPrintDocument Is Nothing Then
			FPrintDocument.Dispose
			FPrintDocument = Nothing
		End If
	End Sub

End Class
End Namespace
