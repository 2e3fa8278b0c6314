' Extends the print preview dialog so that printing sends the already rendered preview images to
' the printer, without running the document's own page code again. Private fields of the preview
' control and of the dialog are reached through reflection, under their .NET or Mono names, to
' read the page images and to add a print button and a printer-settings button to whichever
' toolbar exists. Both buttons end in PrintButtonClick, which copies the previewed document's
' settings into a private inner PrintDocument and prints it. That document's BeginPrint,
' QueryPageSettings and PrintPage handlers walk the preview images through one shared page index,
' keep to a page range and repeat the pages once per copy. Show, ShowDialog and OnShown turn
' printer errors into message boxes.
Namespace Controls

Public Class PrintPreviewDialogPlus
    Inherits PrintPreviewDialog


    Private Const FLAGS As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic

    Private Shared FPreviewType As Type = GetType(PrintPreviewControl)
    Private Shared FDialogType As Type = GetType(PrintPreviewDialog)
    ''' <summary>
    ''' These fields are read by their private framework names through reflection: .NET's, else
    ''' Mono's (page_infos, pageUpDown). Mono has no toolStrip1 but a ToolBar.
    ''' </summary>
    Private Shared FPageInfoField As Reflection.FieldInfo = If(FPreviewType.GetField("pageInfo", FLAGS), FPreviewType.GetField("page_infos", FLAGS))


    ''' <summary>
    ''' Left Nothing on Mono, and the constructor uses that to choose the ToolBar path.
    ''' </summary>
    Private Shared FToolbarField As Reflection.FieldInfo = FDialogType.GetField("toolStrip1", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
    Private Shared FPageCounterField As Reflection.FieldInfo = If(FDialogType.GetField("pageCounter", FLAGS), FDialogType.GetField("pageUpDown", FLAGS))


    Private FDefaultPrinterName As String
    ''' <summary>
    ''' Zero-based index of the preview image that the inner document prints next, shared by its
    ''' three print handlers.
    ''' </summary>
    Private FInnerDocumentPageNumber As Int32 = 0

    ''' <summary>
    ''' One-based last page of a SomePages range, read only when the range is SomePages.
    ''' </summary>
    Private FToPage As Integer = 0
    Private FTotalPages As Integer = 0
    ''' <summary>
    ''' Copies are counted here, not by the printer: the inner document always prints one copy and
    ''' PrintPage restarts the pages until FCurrentCopy reaches this count.
    ''' </summary>
    Private FCopies As Integer = 1
    Private FCurrentCopy As Integer = 1
    Private FToolStrip As ToolStrip

    Private FInnerDocument As Printing.PrintDocument

    ''' <summary>
    ''' One-based first page to print; 0 and 1 both mean the first page.
    ''' </summary>
    Property FromPage As Integer

    Public Property DefaultPrinterName As String
        Set(value As String)
            FDefaultPrinterName = value
            ' An empty or Nothing name, or a missing Document, leaves the name stored but not
            ' applied to the printer settings.
            If If(FDefaultPrinterName?.Length, 0) = 0 Then Return
            If Document Is Nothing Then Return
            Document.PrinterSettings.PrinterName = FDefaultPrinterName
        End Set
        Get
            Return FDefaultPrinterName
        End Get
    End Property

    Public Sub New()

        InitializeComponent()
        FromPage = 1
        FInnerDocument = New Printing.PrintDocument
        AddHandler FInnerDocument.PrintPage, AddressOf InnerDocumentPrintPage
        AddHandler FInnerDocument.BeginPrint, AddressOf InnerDocumentBeginPrint
        ' Orientation is chosen per page from the image shape, so a wider-than-tall page prints
        ' landscape. It is set before the page starts: set in PrintPage it comes too late.
        AddHandler FInnerDocument.QueryPageSettings, Sub(a, b)
                                                         ' FInnerDocumentPageNumber already points at the
                                                         ' coming page here, because BeginPrint sets it for
                                                         ' the first page and each PrintPage advances it
                                                         ' before the next query.
                                                         Dim VImg As Image = GetPageImage(FInnerDocumentPageNumber)
                                                         b.PageSettings.Landscape = VImg.Width > VImg.Height
                                                     End Sub
        ' Raises the page counter's upper limit so it can show page numbers up to 9999.
        DirectCast(FPageCounterField.GetValue(Me), NumericUpDown).Maximum = 9999
        If FToolbarField Is Nothing Then
            AddToolBarButtons(Controls.OfType(Of ToolBar)().First())
            Return
        End If
        FToolStrip = FToolbarField.GetValue(Me)

        Dim VBtnConfig As New ToolStripButton
        With VBtnConfig
            .Image = My.Resources.Resources.btnPrintSettings
            .ToolTipText = "Configurar impressora"
        End With

        Dim VBtnPrint As ToolStripButton = New ToolStripButton
        With VBtnPrint
            .Image = FToolStrip.Items(0).Image
            .ToolTipText = "Imprimir"
        End With

        ' The built-in print button is hidden, not removed, so it still holds index 0 for the
        ' inserts below.
        FToolStrip.Items(0).Visible = False
        ' Config goes in at 2 before the new print button goes in at 1, which pushes config to
        ' index 3, right after the item that first stood at index 1.
        FToolStrip.Items.Insert(2, VBtnConfig)
        FToolStrip.Items.Insert(1, VBtnPrint)

        AddHandler VBtnConfig.Click, AddressOf ConfigButtonClick
        AddHandler VBtnPrint.Click, Sub(a, b) PrintButtonClick()

    End Sub

    ''' <summary>
    ''' Mono's dialog: the first button of its ToolBar prints nothing itself, so here it prints by
    ''' replay; the config button goes after zoom, as on .NET.
    ''' </summary>
    Private Sub AddToolBarButtons(AToolBar As ToolBar)
        AToolBar.ImageList.Images.Add(My.Resources.Resources.btnPrintSettings)
        Dim VBtnConfig As New ToolBarButton With {.ImageIndex = AToolBar.ImageList.Images.Count - 1, .ToolTipText = "Configurar impressora"}
        ' Add joins the button to the ToolBar, which Mono's Insert leaves out.
        AToolBar.Buttons.Add(VBtnConfig)
        AToolBar.Buttons.Remove(VBtnConfig)
        AToolBar.Buttons.Insert(2, VBtnConfig)
        AToolBar.Buttons(0).ToolTipText = "Imprimir"
        AddHandler AToolBar.ButtonClick, Sub(a, b)
                                             If b.Button Is AToolBar.Buttons(0) Then PrintButtonClick()
                                             If b.Button Is VBtnConfig Then ConfigButtonClick(a, b)
                                         End Sub
    End Sub

    ''' <summary>
    ''' Catches printer errors raised while the base dialog is shown, so a missing or broken printer
    ''' gives a message and not an unhandled exception.
    ''' </summary>
    Protected Overrides Sub OnShown(e As EventArgs)
        Try
            MyBase.OnShown(e)
        Catch ex As Printing.InvalidPrinterException
            MsgBox("Não há impressoras instaladas neste computador ou as mesmas não estão instaladas corretamente.", MsgBoxStyle.Critical, "Imprimir")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Imprimir")
        End Try
    End Sub

    ''' <summary>
    ''' Shadows, not Overrides: the catch applies only when the dialog is called through this type;
    ''' a call through a PrintPreviewDialog reference goes straight to the base method.
    ''' </summary>
    Public Shadows Sub ShowDialog()
        Try

            MyBase.ShowDialog()
        Catch ex As Printing.InvalidPrinterException
            MsgBox("Não há impressoras instaladas neste computador.", MsgBoxStyle.Critical, "Imprimir")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Imprimir")
        End Try

    End Sub

    Public Shadows Sub Show()
        Try

            MyBase.Show()
        Catch ex As Printing.InvalidPrinterException
            MsgBox("Não há impressoras instaladas neste computador.", MsgBoxStyle.Critical, "Imprimir")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Imprimir")
        End Try
    End Sub



    Private Sub ConfigButtonClick(sender As Object, e As EventArgs)


        Dim APrintDialog As PrintDialog = New PrintDialog

        APrintDialog.AllowSomePages = True
        APrintDialog.Document = Document

        ' The page limit comes from the number of preview images. FromPage 0 with FToPage at that
        ' limit covers all pages unless the user picks a range.
        APrintDialog.PrinterSettings.MaximumPage = NumberOfPages()
        FToPage = APrintDialog.PrinterSettings.MaximumPage
        FromPage = 0

        ' The document's orientation and margins are saved before its PrinterSettings are
        ' replaced, so they can be restored afterward.
        Dim VLandscape As Boolean = Document.DefaultPageSettings.Landscape
        Dim VLeft As Integer = Document.DefaultPageSettings.Margins.Left
        Dim VRight As Integer = Document.DefaultPageSettings.Margins.Right
        Dim VBottom As Integer = Document.DefaultPageSettings.Margins.Bottom
        Dim VTop As Integer = Document.DefaultPageSettings.Margins.Top

        APrintDialog.PrinterSettings.PrinterName = Document.PrinterSettings.PrinterName

        ' Uses the extended print dialog when the OS major version is above 5.
        If Environment.OSVersion.Version.Major > 5 Then
            APrintDialog.UseEXDialog = True
        End If

        APrintDialog.PrinterSettings.Copies = FCopies
        If APrintDialog.ShowDialog() = DialogResult.OK Then
            FCopies = APrintDialog.PrinterSettings.Copies
            Document.PrinterSettings = APrintDialog.PrinterSettings

            ' Only a SomePages choice overwrites the range; otherwise FromPage stays 0 and
            ' printing starts at the first image.
            If APrintDialog.PrinterSettings.PrintRange = Printing.PrintRange.SomePages Then
                FromPage = APrintDialog.PrinterSettings.FromPage
                FToPage = APrintDialog.PrinterSettings.ToPage
            End If

            Document.PrinterSettings.DefaultPageSettings.Margins.Bottom = 0
            Document.PrinterSettings.DefaultPageSettings.Margins.Top = 0
            Document.PrinterSettings.DefaultPageSettings.Margins.Left = 0
            Document.PrinterSettings.DefaultPageSettings.Margins.Right = 0

            Document.PrinterSettings.DefaultPageSettings.Landscape = VLandscape


            Document.DefaultPageSettings.Margins.Bottom = VBottom
            Document.DefaultPageSettings.Margins.Top = VTop
            Document.DefaultPageSettings.Margins.Left = VLeft
            Document.DefaultPageSettings.Margins.Right = VRight

            Document.DefaultPageSettings.Landscape = VLandscape

            ' With OK the job prints straight away, and with Cancel nothing prints.
            PrintButtonClick()

        End If

    End Sub

    Private Sub PrintButtonClick()

        ' Nothing prints when the preview holds no images, for instance before any are rendered.
        If NumberOfPages() = 0 Then Return


        Document.PrinterSettings.DefaultPageSettings.Landscape = Document.DefaultPageSettings.Landscape

        FInnerDocument.DefaultPageSettings = Document.DefaultPageSettings
        FInnerDocument.PrinterSettings = Document.PrinterSettings
        FInnerDocument.DocumentName = Document.DocumentName
        FTotalPages = 0
        ' One copy per job: PrintPage repeats the pages FCopies times itself, beginning from
        ' FCurrentCopy 1.
        FInnerDocument.PrinterSettings.Copies = 1
        FCurrentCopy = 1

        FInnerDocument.Print()

    End Sub

    Private Function GetPageImage(APageNumber As Int32) As Image
        ' Reads the preview control's private page array. The index is zero-based, and one past
        ' its end throws.
        Dim VPages As Printing.PreviewPageInfo() = FPageInfoField.GetValue(PrintPreviewControl)
        Return VPages(APageNumber).Image

    End Function

    Private Function NumberOfPages() As Integer
        Dim VPages As Printing.PreviewPageInfo() = FPageInfoField.GetValue(PrintPreviewControl)
        ' A Nothing array, with no pages rendered yet, counts as 0 pages.
        Return If(VPages?.Length, 0)
    End Function

    Private Sub InnerDocumentBeginPrint(sender As Object, e As Printing.PrintEventArgs)

        FInnerDocumentPageNumber = 0
        ' Turns the one-based FromPage into the zero-based index; FromPage 3 starts at image 2.
        If FromPage > 0 Then FInnerDocumentPageNumber = FromPage - 1

    End Sub


    Private Sub InnerDocumentPrintPage(sender As Object, e As Printing.PrintPageEventArgs)

        Dim VImg As Image = GetPageImage(FInnerDocumentPageNumber)

        ' Drawn from a copy: Mono's preview image is still the target of the preview's Graphics, and
        ' once printed, freeing the two later crashes.
        Using VCopy As Image = VImg.Clone()
            e.Graphics.DrawImage(VCopy, 0.0F, 0.0F)
        End Using

        If Document.PrinterSettings.PrintRange = Printing.PrintRange.SomePages Then
            ' Range example FromPage 2, FToPage 4: BeginPrint starts at index 1, so images 1, 2
            ' and 3 print and the stop or restart comes at index 3.
            If FInnerDocumentPageNumber < FToPage - 1 Then
                FInnerDocumentPageNumber += 1
                e.HasMorePages = True
            Else
                ' With FCopies 2, the first pass at FCurrentCopy 1 passes 1 <= 1 and restarts at
                ' the range start; the second pass at FCurrentCopy 2 fails it and ends the job.
                If FCurrentCopy <= FCopies - 1 Then
                    FInnerDocumentPageNumber = IIf(FromPage = 0, 0, FromPage - 1)
                    e.HasMorePages = True
                    FCurrentCopy += 1
                Else
                    e.HasMorePages = False
                End If
            End If
        Else

            ' All pages with 3 images and 2 copies prints 0, 1, 2, 0, 1, 2: six pages in one job.
            If FInnerDocumentPageNumber = NumberOfPages() - 1 Then
                If FCurrentCopy <= FCopies - 1 Then
                    FInnerDocumentPageNumber = IIf(FromPage = 0, 0, FromPage - 1)
                    e.HasMorePages = True
                    FCurrentCopy += 1
                Else
                    e.HasMorePages = False
                End If
            Else
                FInnerDocumentPageNumber += 1
                e.HasMorePages = True
            End If
        End If

    End Sub


End Class

End Namespace
