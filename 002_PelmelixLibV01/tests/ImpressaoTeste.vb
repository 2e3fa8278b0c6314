Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

''' <summary>
''' Lê de volta o que a fila PDF do CUPS imprimiu e as imagens de página do preview; trata
''' diálogos modais a partir de um timer.
''' </summary>
Friend Module ImpressaoTeste

    Private ReadOnly FPastaPdf As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
    Private FErro As Exception
    Private FTimer As Timer

    Function NomeUnico(AJob As String) As String
        Return "i8" & AJob & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    Function Executar(AProg As String, AArgs As String) As String
        Using LProc = Process.Start(New ProcessStartInfo(AProg, AArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim LSaida = LProc.StandardOutput.ReadToEnd()
            LProc.WaitForExit()
            Return LSaida
        End Using
    End Function

    Private Function ArquivosPdf() As String()
        Return If(IO.Directory.Exists(FPastaPdf), IO.Directory.GetFiles(FPastaPdf, "*.pdf"), New String() {})
    End Function

    ''' <summary>
    ''' Imprime com AImprimir e devolve o PDF que a fila fez dele: um arquivo novo em ~/PDF, já
    ''' completo, de que AEhMeu diz ser este (outros imprimem na mesma fila, e o Mono não manda
    ''' título ao CUPS, então o nome do arquivo não serve).
    ''' </summary>
    Function ImprimirPdf(AImprimir As Action, AEhMeu As Func(Of String, Boolean)) As String
        Dim LVistos As New HashSet(Of String)(ArquivosPdf())
        Dim LTamanhos As New Dictionary(Of String, Long)
        AImprimir()
        Dim LFim = Date.Now.AddSeconds(90)
        Do
            For Each LArq In ArquivosPdf().Where(Function(a) Not LVistos.Contains(a)).ToList()
                Dim LTamanho = New IO.FileInfo(LArq).Length
                Dim LAnterior As Long = -1
                LTamanhos.TryGetValue(LArq, LAnterior)
                LTamanhos(LArq) = LTamanho
                If LTamanho <> LAnterior OrElse Not Executar("pdfinfo", Aspas(LArq)).Contains("Pages:") Then Continue For
                LVistos.Add(LArq)
                If AEhMeu(LArq) Then Return LArq
            Next
            Application.DoEvents()
            Threading.Thread.Sleep(300)
        Loop While Date.Now < LFim
        Throw New TimeoutException("A fila PDF não produziu o documento impresso")
    End Function

    Private Function Aspas(ATexto As String) As String
        Return ControlChars.Quote & ATexto & ControlChars.Quote
    End Function

    ''' <summary>O texto de cada página do PDF (pdftotext).</summary>
    Function TextoDasPaginas(AArq As String) As String()
        Dim LTexto = Executar("pdftotext", "-layout " & Aspas(AArq) & " -")
        Return LTexto.Split(ControlChars.FormFeed).Reverse().Skip(1).Reverse().ToArray()
    End Function

    ''' <summary>Imprime e devolve o texto de cada página do PDF que traz AToken.</summary>
    Function ImprimirTexto(AImprimir As Action, AToken As String) As String()
        Dim LArq = ImprimirPdf(AImprimir, Function(a) TextoDasPaginas(a).Any(Function(t) t.Contains(AToken)))
        Dim LPaginas = TextoDasPaginas(LArq)
        IO.File.Delete(LArq)
        Return LPaginas
    End Function

    ''' <summary>Cada página do PDF como imagem, a ADpi pontos por polegada (pdftoppm).</summary>
    Function ImagensDasPaginas(AArq As String, ADpi As Integer) As Bitmap()
        Dim LPasta = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetFileNameWithoutExtension(AArq) & "_" & ADpi)
        IO.Directory.CreateDirectory(LPasta)
        Executar("pdftoppm", "-r " & ADpi & " -png " & Aspas(AArq) & " " & Aspas(IO.Path.Combine(LPasta, "p")))
        Return IO.Directory.GetFiles(LPasta, "*.png").OrderBy(Function(f) f.Length).ThenBy(Function(f) f).Select(Function(f) New Bitmap(f)).ToArray()
    End Function

    ''' <summary>Imprime um documento de páginas marcadas e devolve a marca de cada página impressa.</summary>
    Function ImprimirMarcas(AImprimir As Action) As Integer()
        Dim LArq = ImprimirPdf(AImprimir, Function(a) ImagensDasPaginas(a, 20).All(Function(b) Marca(b, 0.2) > 0))
        Dim LMarcas = ImagensDasPaginas(LArq, 50).Select(Function(b) Marca(b, 0.5)).ToArray()
        IO.File.Delete(LArq)
        Return LMarcas
    End Function

    ''' <summary>As imagens de página que o preview gerou (campo privado do PrintPreviewControl).</summary>
    Function ImagensDoPreview(ADialogo As PrintPreviewDialog) As Image()
        Dim LCampo = If(GetType(PrintPreviewControl).GetField("pageInfo", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic),
                        GetType(PrintPreviewControl).GetField("page_infos", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic))
        Dim LFim = Date.Now.AddSeconds(30)
        Do
            Application.DoEvents()
            Dim LPaginas As PreviewPageInfo() = LCampo.GetValue(ADialogo.PrintPreviewControl)
            If LPaginas IsNot Nothing Then Return LPaginas.Select(Function(p) p.Image).ToArray()
            Threading.Thread.Sleep(100)
        Loop While Date.Now < LFim
        Throw New TimeoutException("O preview não gerou páginas")
    End Function

    ''' <summary>
    ''' Quando abrir um form visível que satisfaça AQual, roda AAcao nele (de um timer, pois o form
    ''' pode ser modal). Um erro na ação fecha o form; se em 60 s algo seguir aberto (uma
    ''' mensagem), fecha o que abriu. O erro volta em VerificarErro.
    ''' </summary>
    Sub AoAbrir(AQual As Func(Of Form, Boolean), AAcao As Action(Of Form))
        Dim LAntes = Application.OpenForms.Cast(Of Form)().ToList()
        Dim LFeito = False
        Dim LFim = Date.Now.AddSeconds(60)
        FTimer = New Timer With {.Interval = 200}
        AddHandler FTimer.Tick, Sub(t, e)
                                    If Date.Now > LFim Then
                                        FTimer.Stop()
                                        FErro = If(FErro, New TimeoutException("Form não tratado a tempo"))
                                        For Each LForm In Application.OpenForms.Cast(Of Form)().Except(LAntes).ToList()
                                            FErro = New Exception(FErro.Message & " [" & String.Join(" ", Controles(LForm).Select(Function(c) c.Text)) & "]", FErro)
                                            LForm.Close()
                                        Next
                                    End If
                                    If LFeito Then Return
                                    Dim LAberto = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso AQual(f))
                                    If LAberto Is Nothing Then Return
                                    LFeito = True
                                    Try
                                        AAcao(LAberto)
                                    Catch ex As Exception
                                        FErro = ex
                                        LAberto.Close()
                                    End Try
                                End Sub
        FTimer.Start()
    End Sub

    Sub VerificarErro()
        FTimer.Stop()
        FTimer.Dispose()
        Dim LErro = FErro
        FErro = Nothing
        If LErro IsNot Nothing Then Throw New Exception("Falha no form: " & LErro.Message, LErro)
    End Sub

    Function Controles(AControle As Control) As IEnumerable(Of Control)
        Return AControle.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Controles(c)))
    End Function

    ''' <summary>Clica, como o usuário, o botão de dica ATexto da barra do preview.</summary>
    Sub ClicarNaBarra(ADialogo As PrintPreviewDialog, ATexto As String)
        Dim LBarra = ADialogo.Controls.OfType(Of ToolBar)().First()
        Dim LBotao = LBarra.Buttons.Cast(Of ToolBarButton)().Single(Function(b) b.ToolTipText = ATexto AndAlso b.Visible)
        GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(LBarra, {New ToolBarButtonClickEventArgs(LBotao)})
    End Sub

    ''' <summary>
    ''' Lê a marca de uma página de teste: um bloco preto a 100 + 150 * n centésimos de polegada do
    ''' topo, na coluna de 150, identifica a página n. AEscala: pixels por centésimo de polegada.
    ''' </summary>
    Function Marca(AImagem As Image, AEscala As Single) As Integer
        Dim LBitmap = New Bitmap(AImagem)
        Dim LX = CInt(150 * AEscala)
        For LY = 0 To LBitmap.Height - 1
            If LBitmap.GetPixel(LX, LY).GetBrightness() < 0.3 Then Return CInt((LY / AEscala - 100) / 150)
        Next
        Return 0
    End Function

    Sub DesenharMarca(e As PrintPageEventArgs, APagina As Integer)
        e.Graphics.FillRectangle(Brushes.Black, 100, 100 + 150 * APagina, 100, 60)
    End Sub

End Module
