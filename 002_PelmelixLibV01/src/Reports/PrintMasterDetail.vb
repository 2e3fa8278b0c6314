' Prints a master-detail report from a master DataTable. For each selected master row, a detail
' table is queried afresh through a parameterized command. BeginPrint selects and sorts the master
' rows and builds the named styles. Each PrintPage event draws the header, then walks the master
' rows with one cursor and their detail rows with another, fetching details through InitDetail
' whenever the previous set is used up. EndPrint drops the page controls. The cursors and the
' printed-master flag are fields, so a master whose details overflow resumes on the next page at
' the same detail row.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Data
Imports System
Imports System.Windows.Forms

Namespace Reports
Public Class PrintMasterDetail

#Region "Variables"
	''' <summary>
	''' Cursors into FSelectedRowsMaster and FSelectedRowsDetail. Both survive between PrintPage
	''' calls, so each page resumes where the previous one stopped.
	''' </summary>
	Private FRowIndexMaster As Long = 0
	Private FRowIndexDetail As Long = 0
	''' <summary>
	''' True once the current master row's line has been drawn. InitDetail clears it when the next
	''' master's details are loaded.
	''' </summary>
	Private FMasterPrinted As Boolean = False
	Private FDataTableMaster As DataTable = Nothing
	Private FDataTableDetail As DataTable = Nothing
	Private FPrintColumnsMaster As New PrintColumns
	Private FPrintColumnsDetail As New PrintColumns
	Private FFilterMaster As String
	Private FFilterDetail As String
	Private FSortMaster As String
	Private FSortDetail As String
	Private FSelectedRowsMaster() As DataRow
	Private FSelectedRowsDetail() As DataRow
	Private FPrintControls As PrintControls
	Private FPrintDocument As New PrintDocument
	Private FPrintPreviewDialog As New Pelmelix.Lib.V01.Controls.PrintPreviewDialogPlus
	Private FImage As Image = Nothing
	Private FReportIdentif As String = ""
	Private FTitle As String
	Private FSubTitle As String
	Private FMasterPageBreak As Boolean
	Private FJustifyColumnsMaster As Boolean = False
	Private FJustifyColumnsDetail As Boolean = False
	Private FDetailCommandText As String
	Private FMasterFields As String
	Private FDetailKeyFields As String
	''' <summary>
	''' A single data-access object reused for every detail query. InitDetail clears its parameters
	''' and sets its command text before each fill.
	''' </summary>
	Private FDBDaoDetail As New DB.DBDao("")
	''' <summary>
	''' Horizontal indent of the detail columns from the left margin. It is used for their header,
	''' their rows and their justification width.
	''' </summary>
	Private FRecuoDetalhe As Integer = 10
#End Region

#Region "Properties"
	Public Property RecuoDoDetalhe() As Integer
		Set(ByVal value As Integer)
			FRecuoDetalhe = value
		End Set
		Get
			Return FRecuoDetalhe
		End Get
	End Property
	Public Property DataTableMaster() As DataTable
		Set(ByVal Value As DataTable)
			FDataTableMaster = Value
		End Set
		Get
			Return FDataTableMaster
		End Get
	End Property
	''' <summary>
	''' InitDetail replaces this with each fetched detail table, so a value set here is overwritten
	''' once printing reaches the first master.
	''' </summary>
	Public Property DataTableDetail() As DataTable
		Set(ByVal Value As DataTable)
			FDataTableDetail = Value
		End Set
		Get
			Return FDataTableDetail
		End Get
	End Property
	Public ReadOnly Property PrintColumnsMaster() As PrintColumns
		Get
			Return FPrintColumnsMaster
		End Get
	End Property
	Public ReadOnly Property PrintColumnsDetail() As PrintColumns
		Get
			Return FPrintColumnsDetail
		End Get
	End Property
	Public Property FilterMaster() As String
		Set(ByVal Value As String)
			FFilterMaster = Value
		End Set
		Get
			Return FFilterMaster
		End Get
	End Property
	Public Property FilterDetail() As String
		Set(ByVal Value As String)
			FFilterDetail = Value
		End Set
		Get
			Return FFilterDetail
		End Get
	End Property
	Public Property SortMaster() As String
		Set(ByVal Value As String)
			FSortMaster = Value
		End Set
		Get
			Return FSortMaster
		End Get
	End Property
	Public Property SortDetail() As String
		Set(ByVal Value As String)
			FSortDetail = Value
		End Set
		Get
			Return FSortDetail
		End Get
	End Property
	Public Property DetailCommandText() As String
		Set(ByVal Value As String)
			FDetailCommandText = Value
		End Set
		Get
			Return FDetailCommandText
		End Get
	End Property
	Public Property DetailKeyFields() As String
		Set(ByVal Value As String)
			FDetailKeyFields = Value
		End Set
		Get
			Return FDetailKeyFields
		End Get
	End Property
	Public Property MasterFields() As String
		Set(ByVal Value As String)
			FMasterFields = Value
		End Set
		Get
			Return FMasterFields
		End Get
	End Property
	Public Property Image() As Image
		Set(ByVal Value As Image)
			FImage = Value
		End Set
		Get
			Return FImage
		End Get
	End Property
	Public Property ReportIdentif() As String
		Set(ByVal Value As String)
			FReportIdentif = Value
		End Set
		Get
			Return FReportIdentif
		End Get
	End Property
	Public Property Title() As String
		Set(ByVal Value As String)
			FTitle = Value
			' The title also becomes the document name, which the preview dialog shows as its
			' caption.
			FPrintDocument.DocumentName = Value
		End Set
		Get
			Return FTitle
		End Get
	End Property
	Public Property SubTitle() As String
		Set(ByVal Value As String)
			FSubTitle = Value
		End Set
		Get
			Return FSubTitle
		End Get
	End Property
	Public Property MasterPageBreak() As Boolean
		Set(ByVal Value As Boolean)
			FMasterPageBreak = Value
		End Set
		Get
			Return FMasterPageBreak
		End Get
	End Property
	''' <summary>
	''' Returns the document's own default settings, so margins or orientation changed through it
	''' apply to the next print.
	''' </summary>
	Public ReadOnly Property PageSettings() As PageSettings
		Get
			Return FPrintDocument.DefaultPageSettings
		End Get
	End Property
	Public ReadOnly Property PrintDocument() As PrintDocument
		Get
			Return FPrintDocument
		End Get
	End Property

	''' <summary>
	''' Sets master and detail justification together; the property has no getter.
	''' </summary>
	WriteOnly Property JustifyColumns() As Boolean
		Set(ByVal Value As Boolean)
			FJustifyColumnsDetail = Value
			FJustifyColumnsMaster = Value
		End Set
	End Property
	Property JustifyColumnsMaster() As Boolean
		Set(ByVal Value As Boolean)
			FJustifyColumnsMaster = Value
		End Set
		Get
			Return FJustifyColumnsMaster
		End Get
	End Property
	Property JustifyColumnsDetails() As Boolean
		Set(ByVal Value As Boolean)
			FJustifyColumnsDetail = Value
		End Set
		Get
			Return FJustifyColumnsDetail
		End Get
	End Property
#End Region

#Region "Public Methods"
	Public Sub New()
		MyBase.New()
		' The event handlers are wired once here, and the same PrintDocument then serves every
		' Print or preview.
		Initialize()
	End Sub
	''' <summary>
	''' The dialog is created with the object and reused on each call. It renders by running the
	''' same BeginPrint, PrintPage and EndPrint cycle.
	''' </summary>
	Public Sub ShowPriviewDialog()
		With FPrintPreviewDialog
			.Document = FPrintDocument
			.WindowState = FormWindowState.Maximized
			.PrintPreviewControl.Zoom = 1.0!
			.Text = FPrintDocument.DocumentName
			.ShowDialog
		End With
	End Sub
	Public Sub Print()
		FPrintDocument.Print()
	End Sub
#End Region

#Region "Private Methods"
	Private Sub Initialize()
		AddHandler FPrintDocument.BeginPrint, AddressOf Me.BeginPrint
		AddHandler FPrintDocument.PrintPage, AddressOf Me.PrintPage
		AddHandler FPrintDocument.EndPrint, AddressOf Me.EndPrint
	End Sub
	''' <summary>
	''' Valid only after BeginPrint has filled FSelectedRowsMaster.
	''' </summary>
	Private Function EndOfMaster() As Boolean
		Return (FRowIndexMaster >= FSelectedRowsMaster.Length)
	End Function
	''' <summary>
	''' A missing detail set counts as ended, which makes the first PrintPage call InitDetail for
	''' the first master row.
	''' </summary>
	Private Function EndOfDetail() As Boolean
		If Not FSelectedRowsDetail Is Nothing Then
			Return (FRowIndexDetail >= FSelectedRowsDetail.Length)
		Else
			Return True
		End If
	End Function
	''' <summary>
	''' Runs the detail query for the master row at FRowIndexMaster, using the fields of that row as
	''' parameter values.
	''' </summary>
	Private Sub InitDetail()
		Dim ChaveDetail() As String = Split(FDetailKeyFields, ";")
		Dim ChaveMaster() As String = Split(FMasterFields, ";")
		Dim i As Integer
		Dim Param As IDbDataParameter
		FDBDaoDetail.SelectCommand.Parameters.Clear()
		FDBDaoDetail.SelectCommand.CommandText = FDetailCommandText
		' Each detail key becomes a parameter read from the master field at the same position in
		' MasterFields. When MasterFields is shorter, or that entry is empty, the master field of
		' the same name is used. For example, detail keys "ORDER_ID;LINE" with master fields "ID"
		' bind ORDER_ID to the master's ID and LINE to the master's LINE.
		For i = 0 To ChaveDetail.Length - 1
			Dim chd As String = ChaveDetail(i)
			Dim chm As String = chd
			If i < ChaveMaster.Length AndAlso ChaveMaster(i) <> "" Then
				chm = ChaveMaster(i)
			End If
			Dim content As Object = FSelectedRowsMaster(FRowIndexMaster).Item(chm)
			Param = DB.DBDataParameter.newDataParameter(chd, content, "")
			FDBDaoDetail.SelectCommand.Parameters.Add(Param)
		Next
		' The fetched table is filtered and sorted by FilterDetail and SortDetail. The detail
		' cursor then restarts at 0 and the master is marked unprinted.
		FDBDaoDetail.Fill
		FDataTableDetail = FDBDaoDetail.DataTable
		FSelectedRowsDetail = FDataTableDetail.Select(FFilterDetail, FSortDetail)
		FRowIndexDetail = 0
		FMasterPrinted = False
	End Sub
#End Region

#Region "Printing Methods"

	Private Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
		' An empty master table cancels the print job, though the row selection below still runs.
		If DataTableMaster.Rows.Count <= 0 Then
			e.Cancel = True
		End If
		' Master rows are selected afresh for each job, so changes to the filter, sort or table
		' since the last run take effect.
		FSelectedRowsMaster = DataTableMaster.Select(FilterMaster, SortMaster)
		FRowIndexMaster = 0
		' A new PrintControls is built for each job. The style keys added here are the ones
		' PrintHeader and PrintFooter look up, so renaming one breaks those lookups.
		FPrintControls = New PrintControls
		' Add the styles to be used in the documents.
		' Style 1. Title
		FPrintControls.PrintToolsList.Add("Title", New PrintTools(New Pen(Color.Black), New Font("Arial", 16), Brushes.Black))
		' Style 2. Header
		FPrintControls.PrintToolsList.Add("Header", New PrintTools(New Pen(Color.Black), New Font("Verdana", 8, FontStyle.Bold), Brushes.Black))
		' Style 3. Footer
		FPrintControls.PrintToolsList.Add("Footer", New PrintTools(New Pen(Color.Black), New Font("Verdana", 8), Brushes.Black))
		FPrintControls.Initialize()
	End Sub
	Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
		Dim BrokePage As Boolean = False
		' Justification is redone on every page against the current margin width. The detail
		' columns get that width less the indent.
		If JustifyColumnsMaster Then
			FPrintColumnsMaster.Justify(e.MarginBounds.Width)
		End If
		If JustifyColumnsDetails Then
			FPrintColumnsDetail.Justify(e.MarginBounds.Width - FRecuoDetalhe)
		End If
		FPrintControls.NewPage(e)
		PrintHeader(e)
		' Y position just below the header. Both fit tests below use it to recognise a page on
		' which no row has been printed yet.
		Dim FirstLineYPos As Single = FPrintControls.YPos
		While Not FPrintControls.EndOfPage(e) AndAlso Not Me.EndOfMaster
			If BrokePage Then
				Exit While
			Else
				' A used-up detail set means the current master has not been started yet, so its
				' details are fetched now.
				If EndOfDetail() Then
					InitDetail()
				End If
				' The master row is measured first; if it does not fit, the page ends and the same
				' master is tried again on the next page. A row taller than an empty page, master
				' or detail, prints there anyway, as much as the page holds.
				If FPrintControls.IsPrintable( _
				FPrintColumnsMaster.SetTextFromRow( _
					FSelectedRowsMaster(FRowIndexMaster), _
					e.Graphics), e) OrElse FPrintControls.YPos = FirstLineYPos Then
					' The master line prints only once, before its first detail row, so a master
					' whose details carry over is not repeated on the next page.
					If Not FMasterPrinted Then
						PrintMaster(e)
						FMasterPrinted = True
					End If
					While Not FPrintControls.EndOfPage(e) AndAlso Not EndOfDetail()
						If FPrintControls.IsPrintable( _
						FPrintColumnsDetail.SetTextFromRow( _
							FSelectedRowsDetail(FRowIndexDetail), _
							e.Graphics), e) OrElse FPrintControls.YPos = FirstLineYPos Then
							PrintDetail(e)
							FRowIndexDetail += 1
						Else
							BrokePage = True
							Exit While
						End If
					End While
					' The master cursor advances only once all its details are printed, and a
					' master with no detail rows is passed over in the same step. With
					' MasterPageBreak set, the page then ends, so each master starts on a new
					' page.
					If EndOfDetail() Then
						FRowIndexMaster += 1
						If FMasterPageBreak = True Then
							Exit While
						End If
					End If
				Else
					' The master does not fit, so the page ends with both cursors unchanged.
					BrokePage = True
				End If
			End If
		End While
		PrintFooter(e)
		' Another page is requested while master rows remain or the current master still has
		' detail rows. After the last master's last detail both checks are ended and printing
		' stops.
		e.HasMorePages = ((EndOfMaster = False) Or (EndOfDetail = False))
	End Sub
	Private Sub EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
		' Dropping the controls makes BeginPrint build a fresh set for the next job.
		FPrintControls = Nothing
	End Sub
	Private Sub PrintHeader(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
		Dim HeaderTools As PrintTools = FPrintControls.PrintToolsList("Header")
		Dim TitleTools As PrintTools = FPrintControls.PrintToolsList("Title")

		Dim stringFormat As New StringFormat()
		' The header puts a 150 x 75 image box at the left margin. The title and subtitle are
		' centred in two 37.5-high bands to its right, starting 10 below the cursor. The cursor
		' then moves 80 down before the first rule.
		Dim ImgSize As New SizeF(150, 75)
		Dim TextSize As SizeF = New SizeF(ImgSize.Width, ImgSize.Height / 2)

		Dim imageRect As New RectangleF(e.MarginBounds.Left, FPrintControls.YPos, ImgSize.Width, ImgSize.Height)
		Dim titleRect As New RectangleF(e.MarginBounds.Left + ImgSize.Width, FPrintControls.YPos + 10, e.MarginBounds.Width - ImgSize.Width, TextSize.Height)
		Dim subTitleRect As New RectangleF(e.MarginBounds.Left + ImgSize.Width, FPrintControls.YPos + 10 + TextSize.Height, e.MarginBounds.Width - ImgSize.Width, TextSize.Height)

		stringFormat.Alignment = StringAlignment.Center

		If Not Image Is Nothing Then
			e.Graphics.DrawImage(Image, imageRect)
		End If
		e.Graphics.DrawString(Title, TitleTools.Font, TitleTools.Brush, titleRect, stringFormat)
		e.Graphics.DrawString(SubTitle, HeaderTools.Font, HeaderTools.Brush, subTitleRect, stringFormat)
		FPrintControls.NewLine(ImgSize.Height + 5)
		e.Graphics.DrawLine(HeaderTools.Pen, e.MarginBounds.Left, FPrintControls.YPos, e.MarginBounds.Right, FPrintControls.YPos)


		' Print the Report Column titles
		FPrintControls.NewLine(10)
		' Each column header call returns the height it used, which advances the cursor. The
		' detail headers are indented by the same amount as the detail rows.
		FPrintControls.NewLine(FPrintColumnsMaster.PrintHeader(e, HeaderTools.Font, HeaderTools.Brush, e.MarginBounds.Left, FPrintControls.YPos))
		FPrintControls.NewLine(FPrintColumnsDetail.PrintHeader(e, HeaderTools.Font, HeaderTools.Brush, e.MarginBounds.Left + FRecuoDetalhe, FPrintControls.YPos))
		e.Graphics.DrawLine(HeaderTools.Pen, e.MarginBounds.Left, FPrintControls.YPos, e.MarginBounds.Right, FPrintControls.YPos)
		FPrintControls.NewLine(5)
	End Sub
	Private Sub PrintMaster(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
		' Draws the row that SetTextFromRow loaded in PrintPage and advances the cursor by the
		' value the column set returns.
		FPrintControls.NewLine(FPrintColumnsMaster.PrintDetail(e, e.MarginBounds.Left, FPrintControls.YPos))
	End Sub
	Private Sub PrintDetail(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
		FPrintControls.NewLine(FPrintColumnsDetail.PrintDetail(e, e.MarginBounds.Left + FRecuoDetalhe, FPrintControls.YPos))
	End Sub
	Private Sub PrintFooter(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
		Dim FooterTools As PrintTools = FPrintControls.PrintToolsList("Footer")
		' The footer sits on the bottom margin line, regardless of how far the body reached. It
		' shows the current date and time at the left and the page number 50 units in from the
		' right edge.
		e.Graphics.DrawLine(FooterTools.Pen, e.MarginBounds.Left, e.MarginBounds.Bottom, e.MarginBounds.Right, e.MarginBounds.Bottom)
		e.Graphics.DrawString(Date.Now, FooterTools.Font, FooterTools.Brush, e.MarginBounds.Left, e.MarginBounds.Bottom)
		e.Graphics.DrawString("Pág. " & FPrintControls.PageNumber.ToString, FooterTools.Font, FooterTools.Brush, e.MarginBounds.Right - 50, e.MarginBounds.Bottom)
	End Sub
#End Region

End Class
End Namespace
