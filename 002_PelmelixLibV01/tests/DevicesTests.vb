Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelmelix.Lib.V01.Devices.Cam
Imports Pelmelix.Lib.V01.Devices.Printer
Imports Pelmelix.Lib.V01.Devices.Scanner

''' <summary>
''' Each test gets a fresh instance with its own temporary folder and a known page image. The
''' constructor writes the page and points WIA_STANDIN_PAGE at it. Dispose clears that variable and
''' removes the folder.
''' </summary>
Public Class DevicesTests
    Implements IDisposable

    ''' <summary>
    ''' The "N" format gives the GUID as 32 hex digits with no hyphens, so every instance gets its
    ''' own folder and no two tests share files.
    ''' </summary>
    Private ReadOnly FPasta As String = Path.Combine(Path.GetTempPath(), "devices_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly FPagina As String

    ' A page of four coloured quarters, fed to the WIA stand-in's scanner.
    Public Sub New()
        Directory.CreateDirectory(FPasta)
        FPagina = Path.Combine(FPasta, "pagina.png")
        ' The 64×48 page is four 32×24 quarters. ConferePagina samples their centres: (16,12) red,
        ' (48,12) lime, (16,36) blue and (48,36) white.
        Using LPagina As New Bitmap(64, 48), LG As Graphics = Graphics.FromImage(LPagina)
            LG.FillRectangle(Brushes.Red, 0, 0, 32, 24)
            LG.FillRectangle(Brushes.Lime, 32, 0, 32, 24)
            LG.FillRectangle(Brushes.Blue, 0, 24, 32, 24)
            LG.FillRectangle(Brushes.White, 32, 24, 32, 24)
            LPagina.Save(FPagina, ImageFormat.Png)
        End Using
        ' The variable is process-wide, so the path must be set before a test scans.
        ' SemScannerAvisaEDevolveNothing replaces it with a path to a file that is never written.
        Environment.SetEnvironmentVariable("WIA_STANDIN_PAGE", FPagina)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clearing the variable keeps later tests in the process from seeing a path into a folder
        ' that is about to be deleted.
        Environment.SetEnvironmentVariable("WIA_STANDIN_PAGE", Nothing)
        ' A failure to delete the folder is swallowed, so cleanup never fails a test that already
        ' passed.
        Try
            Directory.Delete(FPasta, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Checks the encoder through RawFormat's Guid, then the size, then each quarter's colour. The
    ''' colour check sums the absolute channel differences and needs less than 30, which lets lossy
    ''' formats pass. For example, red read back as (250,5,3) gives 5+5+3=13.
    ''' </summary>
    Private Shared Sub ConferePagina(AImagem As Image, AFormato As ImageFormat)
        Assert.Equal(AFormato.Guid, AImagem.RawFormat.Guid)
        Assert.Equal(New Size(64, 48), AImagem.Size)
        ' Copying into a Bitmap lets GetPixel work whatever Image subclass the scanner returned.
        Dim LBmp As New Bitmap(AImagem)
        For Each LPonto In {(16, 12, Color.Red), (48, 12, Color.Lime), (16, 36, Color.Blue), (48, 36, Color.White)}
            Dim LCor As Color = LBmp.GetPixel(LPonto.Item1, LPonto.Item2)
            Assert.True(Math.Abs(CInt(LCor.R) - LPonto.Item3.R) + Math.Abs(CInt(LCor.G) - LPonto.Item3.G) + Math.Abs(CInt(LCor.B) - LPonto.Item3.B) < 30, $"{LCor} em {LPonto.Item1},{LPonto.Item2}")
        Next
    End Sub

    Private Shared Function Ler(AArquivo As String) As Image
        ' Loading from an in-memory copy leaves the file unlocked, so Dispose can still delete the
        ' folder.
        Return Image.FromStream(New MemoryStream(File.ReadAllBytes(AArquivo)))
    End Function

    ''' <summary>
    ''' Runs AAcao while a timer answers what it shows, as a user would: a save dialog gets
    ''' AArquivo typed over its proposed name and Save clicked; a message box is read and
    ''' answered with its default button (OK, Yes). Returns the proposed names and the messages seen.
    ''' </summary>
    Private Shared Function Responder(AAcao As Action, Optional AArquivo As String = Nothing) As List(Of String)
        Dim LVistos As New List(Of String)
        ' Forms already handled are skipped on later ticks. This stops a dialog whose posted click
        ' is still pending from being answered twice.
        Dim LRespondidos As New HashSet(Of Form)
        Using LTimer As New Timer With {.Interval = 150}
            ' The click is posted, not made in the tick, so a dialog it opens (the overwrite
            ' question) is answered by a later tick.
            AddHandler LTimer.Tick,
                Sub()
                    ' The list is copied first, because clicking closes forms and changes
                    ' OpenForms while it is being enumerated.
                    For Each LForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If Not LForm.Visible OrElse Not LRespondidos.Add(LForm) Then Continue For
                        ' The exact-type check keeps only a plain editable ComboBox, which is
                        ' where a save dialog takes the file name. Subclasses of ComboBox are
                        ' ignored.
                        Dim LNome = LForm.Controls.OfType(Of ComboBox).FirstOrDefault(Function(C) C.GetType() Is GetType(ComboBox) AndAlso C.DropDownStyle = ComboBoxStyle.DropDown)
                        If LNome IsNot Nothing AndAlso AArquivo IsNot Nothing Then
                            LVistos.Add(LNome.Text)
                            LNome.Text = AArquivo
                        ElseIf LForm.GetType().Name = "MessageBoxForm" Then
                            ' The message box text is read from the private field msgbox_text and
                            ' recorded as "title: text".
                            LVistos.Add(LForm.Text & ": " & CStr(LForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(LForm)))
                        Else
                            ' Other forms were still added to LRespondidos, so later ticks never
                            ' look at them again.
                            Continue For
                        End If
                        ' This assumes every answered form has a Button as its AcceptButton.
                        LForm.BeginInvoke(New Action(AddressOf CType(LForm.AcceptButton, Button).PerformClick))
                    Next
                End Sub
            LTimer.Start()
            ' Modal dialogs opened by AAcao run their own message loop on this thread, and that
            ' loop is what keeps the timer ticking.
            AAcao()
        End Using
        Return LVistos
    End Function

    <Theory>
    <InlineData(TipoImagem.BMP, False)>
    <InlineData(TipoImagem.JPEG, True)>
    <InlineData(TipoImagem.PNG, False)>
    <InlineData(TipoImagem.GIF, True)>
    <InlineData(TipoImagem.TIFF, False)>
    Public Sub ScanImageDaAPaginaNoFormatoEscolhido(ATipo As TipoImagem, ASetPath As Boolean)
        ' The array is indexed by the enum value, so TipoImagem must run BMP, JPEG, PNG, GIF, TIFF
        ' from 0.
        Dim LFormato = {ImageFormat.Bmp, ImageFormat.Jpeg, ImageFormat.Png, ImageFormat.Gif, ImageFormat.Tiff}(ATipo)
        Dim LScanner As New Scanner(ATipo)
        If ASetPath Then LScanner.SetPath(Path.Combine(FPasta, "digitalizada.img"))

        Dim LImagem As Image = LScanner.ScanImage()

        ConferePagina(LImagem, LFormato)
        ' The scanner must keep the same instance it returned, not a copy.
        Assert.Same(LImagem, LScanner.ImagemScan)
    End Sub

    <Fact>
    Public Sub ClearApagaOArquivoDigitalizado()
        Dim LScanner As New Scanner(TipoImagem.PNG)
        Dim LArquivo = Path.Combine(FPasta, "limpar.png")
        LScanner.SetPath(LArquivo)
        LScanner.ScanImage()
        Assert.True(File.Exists(LArquivo))

        ' Clear must delete the file at the path given to SetPath and reset ImagemScan to Nothing.
        LScanner.Clear()

        Assert.False(File.Exists(LArquivo))
        Assert.Null(LScanner.ImagemScan)
    End Sub

    <Fact>
    Public Sub ScanImageOnDiskGravaOndeODialogoAponta()
        Dim LArquivo = Path.Combine(FPasta, "escolhido.gif")
        ' The target already exists, so saving brings up the overwrite question, which Responder
        ' answers with Yes.
        File.WriteAllText(LArquivo, "arquivo antigo")
        Dim LScanner As New Scanner(TipoImagem.GIF)
        Dim LDevolvido As String = Nothing

        Dim LVistos = Responder(Sub() LDevolvido = LScanner.ScanImageOnDisk(), LArquivo)

        ' The first name seen is the one the dialog proposed, and its extension follows the
        ' scanner's TipoImagem.
        Assert.Equal("Imagem.gif", LVistos(0))
        Assert.Equal(LArquivo, LDevolvido)
        ConferePagina(Ler(LArquivo), ImageFormat.Gif)
    End Sub

    <Fact>
    Public Sub SaveImagemGravaAImagemDigitalizadaNoSeuFormato()
        Dim LScanner As New Scanner(TipoImagem.TIFF)
        LScanner.SetPath(Path.Combine(FPasta, "memoria.tiff"))
        LScanner.ScanImage()
        Dim LArquivo = Path.Combine(FPasta, "salva.png")

        Dim LVistos = Responder(Sub() LScanner.SaveImagem(), LArquivo)

        Assert.Equal("Imagem.png", LVistos(0))
        ' The file is named .png, but its content must keep the TIFF format of the scan.
        ConferePagina(Ler(LArquivo), ImageFormat.Tiff)
    End Sub

    <Theory>
    <InlineData(NameOf(Scanner.ScanImage))>
    <InlineData(NameOf(Scanner.ScanImageOnDisk))>
    Public Sub SemScannerAvisaEDevolveNothing(AMetodo As String)
        Environment.SetEnvironmentVariable("WIA_STANDIN_PAGE", Path.Combine(FPasta, "desligado.png"))
        Dim LScanner As New Scanner
        ' The sentinel shows that the call ran and returned Nothing, rather than never being made.
        Dim LResultado As Object = "não chamado"

        Dim LVistos = Responder(Sub() LResultado = CallByName(LScanner, AMetodo, CallType.Method))

        Assert.Null(LResultado)
        ' Exactly one message box must appear, recorded as its title and text joined by ": ".
        Assert.Equal({"Scanner não responde: Há um problema ao conectar-se ao Scanner" & vbCrLf & "Verifique se ele está conectado ou funcionando"}, LVistos)
    End Sub

    ''' <summary>
    ''' Puts a memory stream where BeginPrint would put the port's stream (opening the port needs
    ''' kernel32, which is not here), so what FormPrinter sends can be read back.
    ''' </summary>
    Private Shared Function Capturar(AForm As FormPrinter) As MemoryStream
        Const LPrivado = BindingFlags.NonPublic Or BindingFlags.Instance
        ' Reflection replaces the printer's private writer with a writer over memory and marks it
        ' ready, as BeginPrint would after opening the port.
        Dim LEsc = CType(GetType(FormPrinter).GetField("FEscPrinter", LPrivado).GetValue(AForm), EscPrinter)
        Dim LSaida As New MemoryStream
        GetType(EscPrinter).GetField("FFileWriter", LPrivado).SetValue(LEsc, New StreamWriter(LSaida, LEsc.Encoding))
        GetType(EscPrinter).GetField("FReady", LPrivado).SetValue(LEsc, True)
        Return LSaida
    End Function

    Private Shared Function Enviado(ASaida As MemoryStream) As String
        ' Decoding uses code page 850, so these assertions hold only while EscPrinter.Encoding
        ' writes that page.
        Return System.Text.Encoding.GetEncoding(850).GetString(ASaida.ToArray())
    End Function

    <Fact>
    Public Sub FormPrinterSemPortaFalhaNoBeginFormEDescartaOResto()
        Dim LForm As New FormPrinter With {.PortName = "LPT1"}

        ' Without a port, BeginForm throws. Later calls must not throw and must still track the
        ' head: WritePos(3,10,"Total") leaves Y at 3 and X at 10+5=15.
        Assert.ThrowsAny(Of Exception)(Sub() LForm.BeginForm())
        LForm.Bold = True
        LForm.WritePos(3, 10, "Total")
        LForm.EndForm()

        Assert.Equal(3, LForm.YPos)
        Assert.Equal(15, LForm.XPos)
    End Sub

    <Fact>
    Public Sub FormPrinterMoveACabecaPorLinhasEColunas()
        Dim LForm As New FormPrinter
        Dim LSaida = Capturar(LForm)

        LForm.LineSpacing = LineSpacing.EightPerInch
        LForm.WritePos(2, 4, "Nº")
        LForm.WritePos(2, 1, "ção")
        Assert.Equal(2, LForm.YPos)
        Assert.Equal(9, LForm.XPos)
        LForm.FormFeed()
        LForm.WritePos(1, 0, "Fim")

        ' The trace runs as follows. ESC "0" comes from the line-spacing change. Row 2 from row 0
        ' adds two CRLFs and column 4 adds four spaces, so X=6. Column 1 is behind the head and
        ' adds nothing, so "ção" follows directly and X=9. FormFeed sends CR and form feed. Row 1
        ' then adds one CRLF.
        Assert.Equal(Chr(27) & "0" & vbCrLf & vbCrLf & "    Nºção" & vbCr & Chr(12) & vbCrLf & "Fim", Enviado(LSaida))
        Assert.Equal(1, LForm.YPos)
        Assert.Equal(3, LForm.XPos)
    End Sub

    <Theory>
    <InlineData(Alignment.Left, "ABC", 10, "ABC       ")>
    <InlineData(Alignment.Right, "ABC", 10, "       ABC")>
    <InlineData(Alignment.Center, "ABC", 10, "    ABC   ")>
    <InlineData(Alignment.Center, "Descrição", 5, "Descrição")>
    Public Sub FormPrinterAlinhaNaLargura(AAlinhamento As Alignment, ATexto As String, ALargura As Integer, AEsperado As String)
        Dim LForm As New FormPrinter
        Dim LSaida = Capturar(LForm)

        LForm.WritePos(0, 2, ATexto, ALargura, AAlinhamento)

        ' Center with 7 spare columns puts 4 on the left and 3 on the right. Text longer than the
        ' width is sent whole. XPos ends at the start column plus the sent length.
        Assert.Equal("  " & AEsperado, Enviado(LSaida))
        Assert.Equal(2 + AEsperado.Length, LForm.XPos)
    End Sub

    <Fact>
    Public Sub CamConverteTaxaEAcusaCameraParada()
        Dim LCam As New Cam(320, 240)

        LCam.setFrameRate(15)
        Assert.Equal(15, LCam.FPS())
        ' A rate of zero must raise OverflowException.
        Assert.Throws(Of OverflowException)(Sub() LCam.setFrameRate(0))

        Assert.False(LCam.IsRunning)
        ' closeCam returns False when the camera was never started.
        Assert.False(LCam.closeCam())
        Dim LErro = Assert.Throws(Of Exception)(Sub() LCam.copyFrame(New RectangleF(0, 0, 10, 10)))
        Assert.Equal("Câmera não está rodando", LErro.Message)
    End Sub

End Class
