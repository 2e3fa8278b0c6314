Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Pelmelix.Lib.V01.Controls

''' <summary>
''' Lê de volta o que a fila PDF do CUPS imprimiu e as imagens de página do preview; trata
''' diálogos modais a partir de um timer.
''' </summary>
Friend Module ImpressaoTeste

    Private ReadOnly FPastaPdf As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
    Private FErro As Exception
    Private FTimer As Timer

    ''' <summary>Marca o documento de um teste, para achar o seu PDF entre os de outros.</summary>
    Function NomeUnico() As String
        ' Só algarismos de 2 a 9, numa palavra própria: o OCR não os confunde com letras nem separa.
        Dim LSorteio As New Random()
        Return String.Concat(Enumerable.Range(0, 7).Select(Function(i) LSorteio.Next(2, 10)))
    End Function

    Function Executar(AProg As String, AArgs As String) As String
        Dim LInfo As New ProcessStartInfo(AProg, AArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = System.Text.Encoding.UTF8}
        LInfo.EnvironmentVariables("OMP_THREAD_LIMIT") = "1"
        Using LProc = Process.Start(LInfo)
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

    ''' <summary>
    ''' Lê de volta o texto das páginas impressas: cada página do PDF a 300 dpi pelo OCR
    ''' (tesseract, português). Devolve as palavras, com a página e a posição em centésimos de
    ''' polegada (as páginas repetidas do preview são imagens a 100 dpi). AModo: o --psm do tesseract,
    ''' 6 para um bloco de linhas (tabelas), 11 para texto esparso (layouts).
    ''' </summary>
    Function PalavrasDoPdf(AArq As String, Optional APaginas As Integer = 999, Optional AModo As Integer = 6) As List(Of PalavraLida)
        Dim LPasta = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetFileNameWithoutExtension(AArq) & "_ocr")
        IO.Directory.CreateDirectory(LPasta)
        Executar("pdftoppm", "-r 300 -gray -png -l " & APaginas & " " & Aspas(AArq) & " " & Aspas(IO.Path.Combine(LPasta, "p")))
        Dim LPalavras As New List(Of PalavraLida)
        Dim LPagina = 0
        For Each LImagem In IO.Directory.GetFiles(LPasta, "*.png").OrderBy(Function(f) f.Length).ThenBy(Function(f) f)
            LPagina += 1
            For Each LLinha In Executar("tesseract", Aspas(LImagem) & " - -l por --psm " & AModo & " tsv").Split(ControlChars.Lf).Skip(1)
                Dim LCampos = LLinha.Split(ControlChars.Tab)
                If LCampos.Length < 12 OrElse LCampos(11).Trim() = "" Then Continue For
                LPalavras.Add(New PalavraLida With {.Pagina = LPagina, .Linha = LCampos(2) & "." & LCampos(3) & "." & LCampos(4),
                                                    .X = CInt(LCampos(6)) \ 3, .Y = CInt(LCampos(7)) \ 3, .Texto = LCampos(11).Trim()})
            Next
        Next
        IO.Directory.Delete(LPasta, True)
        Return LPalavras
    End Function

    ''' <summary>O texto lido de cada página: uma linha de texto por linha que o OCR achou.</summary>
    Function TextoDoPdf(AArq As String) As String()
        Dim LPalavras = PalavrasDoPdf(AArq)
        Return Enumerable.Range(1, If(LPalavras.Count = 0, 0, LPalavras.Max(Function(p) p.Pagina))).
            Select(Function(n) String.Join(ControlChars.Lf, LPalavras.Where(Function(p) p.Pagina = n).GroupBy(Function(p) p.Linha).
                Select(Function(l) String.Join(" ", l.Select(Function(p) p.Texto))))).ToArray()
    End Function

    ''' <summary>
    ''' Abre o preview com AMostrar (modal); quando ele tem as páginas, passa as imagens a AoVer,
    ''' clica imprimir (repetição das imagens) e o fecha. Devolve o PDF impresso que traz AToken.
    ''' </summary>
    Function ImprimirPeloPreview(AMostrar As Action, AToken As String, Optional AoVer As Action(Of Image()) = Nothing) As String
        Return ImprimirPdf(Sub()
                               AoAbrir(Function(f) TypeOf f Is PrintPreviewDialogPlus,
                                       Sub(f)
                                           Dim LImagens = ImagensDoPreview(f)
                                           AoVer?.Invoke(LImagens)
                                           ClicarNaBarra(f, "Imprimir")
                                           f.Close()
                                       End Sub)
                               AMostrar()
                               VerificarErro()
                           End Sub,
                           Function(a) Executar("pdfimages", "-list " & Aspas(a)).Contains("image") AndAlso
                                       PalavrasDoPdf(a, 1).Any(Function(p) p.Texto.Contains(AToken)))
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

    ''' <summary>Um clique do botão esquerdo do mouse no ponto AX, AY do controle.</summary>
    Sub ClicarComOMouse(AControle As Control, AX As Integer, AY As Integer)
        Dim LClique As New MouseEventArgs(MouseButtons.Left, 1, AX, AY, 0)
        For Each LEvento In {"OnMouseDown", "OnMouseUp"}
            AControle.GetType().GetMethod(LEvento, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(AControle, {LClique})
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Clica, como o usuário, o botão de dica ATexto da barra do preview.</summary>
    Sub ClicarNaBarra(ADialogo As PrintPreviewDialog, ATexto As String)
        Dim LBarra = ADialogo.Controls.OfType(Of ToolBar)().First()
        Dim LBotao = LBarra.Buttons.Cast(Of ToolBarButton)().Single(Function(b) b.ToolTipText = ATexto).Rectangle
        ClicarComOMouse(LBarra, LBotao.X + LBotao.Width \ 2, LBotao.Y + LBotao.Height \ 2)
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

    ''' <summary>
    ''' Conta as páginas que ADocumento imprime e devolve quem as lê; um relatório preso para na
    ''' 10ª página, em vez de gerar páginas sem fim.
    ''' </summary>
    Function ContarPaginasAteDez(ADocumento As PrintDocument) As Func(Of Integer)
        Dim LPaginas = 0
        AddHandler ADocumento.PrintPage, Sub(s, e)
                                             LPaginas += 1
                                             e.Cancel = LPaginas >= 10
                                         End Sub
        Return Function() LPaginas
    End Function

End Module

Friend Class PalavraLida
    Public Pagina, X, Y As Integer
    Public Linha, Texto As String
End Class
