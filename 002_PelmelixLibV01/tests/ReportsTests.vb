Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Pelmelix.Lib.V01.Controls
Imports Pelmelix.Lib.V01.Formatter
Imports Pelmelix.Lib.V01.Output
Imports Pelmelix.Lib.V01.Reports

''' <summary>
''' Relatórios e impressão. Sob o Mono um PrintDocument impresso
''' direto na fila põe o texto fora do lugar (libgdiplus), então os relatórios são impressos como
''' o host faz: pelo preview, que repete as imagens das páginas; o texto impresso é lido pelo OCR.
''' </summary>
Public Class ReportsTests

    ''' <summary>Um documento de 3 páginas; a página n leva a marca n e o texto "Página n".</summary>
    Private Function DocumentoDeTresPaginas() As PrintDocument
        Dim LDoc As New PrintDocument
        Dim LPagina = 0
        AddHandler LDoc.BeginPrint, Sub() LPagina = 0
        AddHandler LDoc.PrintPage, Sub(s, e)
                                       LPagina += 1
                                       DesenharMarca(e, LPagina)
                                       e.Graphics.DrawString("Página " & LPagina, New Font("Arial", 20), Brushes.Black, 400, 100)
                                       e.HasMorePages = LPagina < 3
                                   End Sub
        Return LDoc
    End Function

    ''' <summary>
    ''' O preview mostra as 3 páginas e imprime repetindo as suas imagens: pelo botão
    ''' imprimir, ou pelo de configurar impressora com cópias e intervalo de páginas.
    ''' </summary>
    <Theory>
    <InlineData(0, 0, 0, "1,2,3")>
    <InlineData(2, 0, 0, "1,2,3,1,2,3")>
    <InlineData(1, 2, 3, "2,3")>
    Public Sub PreviewImprimeRepetindoAsPaginas(ACopias As Integer, ADe As Integer, AAte As Integer, AEsperado As String)
        Using LDoc = DocumentoDeTresPaginas(), LDialogo As New PrintPreviewDialogPlus With {.Document = LDoc}
            Assert.True(LDialogo.UseAntiAlias)
            LDialogo.Show()
            Assert.Equal({1, 2, 3}, ImagensDoPreview(LDialogo).Select(Function(i) Marca(i, 1)))
            Dim LMarcas = ImprimirMarcas(Sub()
                                             If ACopias = 0 Then
                                                 ClicarNaBarra(LDialogo, "Imprimir")
                                                 Return
                                             End If
                                             AoAbrir(Function(f) f.Text = "Print" AndAlso Controles(f).OfType(Of RadioButton).Any(),
                                                     Sub(f) PreencherPrintDialog(f, ACopias, ADe, AAte))
                                             ClicarNaBarra(LDialogo, "Configurar impressora")
                                             VerificarErro()
                                         End Sub)
            Assert.Equal(AEsperado, String.Join(",", LMarcas))
            LDialogo.Close()
        End Using
    End Sub

    ''' <summary>
    ''' O botão imprimir, clicado antes que o preview tenha páginas (logo ao abrir), não faz
    ''' nada e não dá erro; o preview segue e mostra as 3 páginas.
    ''' </summary>
    <Fact>
    Public Sub ImprimirAntesDasPaginasNaoFazNada()
        Using LDoc = DocumentoDeTresPaginas(), LDialogo As New PrintPreviewDialogPlus With {.Document = LDoc}
            LDialogo.Show()
            ClicarNaBarra(LDialogo, "Imprimir")
            Assert.Equal({1, 2, 3}, ImagensDoPreview(LDialogo).Select(Function(i) Marca(i, 1)))
            LDialogo.Close()
        End Using
    End Sub

    ''' <summary>Preenche o diálogo de impressão como o usuário: cópias, páginas de/até, OK.</summary>
    Private Sub PreencherPrintDialog(ADialogo As Form, ACopias As Integer, ADe As Integer, AAte As Integer)
        Dim LCampos = Controles(ADialogo).ToList()
        LCampos.OfType(Of NumericUpDown).Single().Value = ACopias
        If ADe > 0 Then
            Dim LPaginas = LCampos.OfType(Of RadioButton).Single(Function(r) r.Text = "Pa&ges")
            LPaginas.PerformClick()
            Dim LDeAte = LPaginas.Parent.Controls.OfType(Of TextBox).OrderBy(Function(t) t.Left).ToList()
            LDeAte(0).Text = ADe.ToString()
            LDeAte(1).Text = AAte.ToString()
        End If
        LCampos.OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
    End Sub

    Private Class MaisDezPorCento : Implements ICalculator
        Public Function Calculate(ARow As DataRow) As Object Implements ICalculator.Calculate
            Return CDec(ARow("Valor")) * 1.1D
        End Function
    End Class

    ''' <summary>
    ''' PrintDataTable com título, subtítulo, colunas com formatadores e uma calculada, filtro,
    ''' ordem e sombreado: o preview tem várias páginas, e o que se imprime delas traz cabeçalho,
    ''' só as linhas do filtro, na ordem pedida, e o rodapé com o número de cada página.
    ''' </summary>
    <Fact>
    Public Sub PrintDataTableMostraEImprimeAsPaginas()
        Dim LToken = NomeUnico()
        Dim LTabela As New DataTable
        LTabela.Columns.Add("Codigo", GetType(Integer))
        LTabela.Columns.Add("Nome", GetType(String))
        LTabela.Columns.Add("CPF", GetType(Long))
        LTabela.Columns.Add("Valor", GetType(Decimal))
        LTabela.Columns.Add("Ativo", GetType(Boolean))
        For LCodigo = 1 To 120
            LTabela.Rows.Add(LCodigo, "Cliente " & LCodigo.ToString("000"), 12345678900L + LCodigo, 1000.5D * LCodigo, LCodigo Mod 5 <> 0)
        Next
        Dim LRelatorio As New PrintDataTable With {.DataTable = LTabela, .Title = "Clientes " & LToken, .SubTitle = "Ativos por nome",
                                                   .Filter = "Ativo = True", .Sort = "Nome DESC", .ImproveView = True}
        LRelatorio.PrintColumns.Add(New PrintColumn("Código", 60, "Codigo"))
        LRelatorio.PrintColumns.Add(New PrintColumn("Nome", 200, "Nome"))
        LRelatorio.PrintColumns.Add(New PrintColumn("CPF", 120, "CPF", New CPFFormatter))
        LRelatorio.PrintColumns.Add(New PrintColumn("Valor", 100, "Valor", New MoneyFormatter))
        LRelatorio.PrintColumns.Add(New PrintColumn("Com 10%", 100, New MaisDezPorCento, New MoneyFormatter))
        Dim LPreview = 0
        Dim LCinzas = 0
        ' O sombreado alterna linhas cinza-claro e brancas até a margem direita.
        Dim LArq = ImprimirPeloPreview(Sub() LRelatorio.ShowPriviewDialog(), LToken,
                                       Sub(i)
                                           LPreview = i.Length
                                           Dim LPrimeira = New Bitmap(i(0))
                                           LCinzas = Enumerable.Range(300, 600).Count(Function(y) LPrimeira.GetPixel(720, y).ToArgb() = Color.LightGray.ToArgb())
                                       End Sub)

        Dim LPaginas = TextoDoPdf(LArq)
        Assert.True(LPreview >= 2)
        Assert.Equal(LPreview, LPaginas.Length)
        For LPagina = 1 To LPaginas.Length
            Assert.Contains("Clientes " & LToken, LPaginas(LPagina - 1))
            Assert.Matches("Nome\s+CPF\s+Valor\s+Com 10%", LPaginas(LPagina - 1))
            Assert.Matches("P[áa]g\. " & LPagina & "\b", LPaginas(LPagina - 1))
        Next
        Assert.Contains("Ativos por nome", LPaginas(0))
        Assert.Contains("119 Cliente 119 123.456.790-19 119.059,50 130.965,45", LPaginas(0))
        ' Só os ativos (um em cada cinco não é), em ordem decrescente de nome. O OCR erra um
        ' dígito aqui e ali: contam as linhas em que o código e o nome lidos concordam.
        Dim LCodigos = LPaginas.SelectMany(Function(p) Regex.Matches(p, "(?m)^(\d+) Cliente (\d{3}) ").Cast(Of Match)()).
            Where(Function(m) CInt(m.Groups(1).Value) = CInt(m.Groups(2).Value)).Select(Function(m) CInt(m.Groups(1).Value)).ToList()
        Assert.Equal(LCodigos.OrderByDescending(Function(c) c), LCodigos)
        Assert.DoesNotContain(LCodigos, Function(c) c Mod 5 = 0)
        Assert.InRange(LCodigos.Distinct().Count(), 80, 96)
        Assert.InRange(LCinzas, 200, 400)
        IO.File.Delete(LArq)
    End Sub

    ''' <summary>
    ''' Uma linha mais alta que a página vazia (uma observação de 200 linhas) sai cortada numa
    ''' página só, e a linha seguinte na próxima; o relatório não gera páginas sem fim.
    ''' </summary>
    <Fact>
    Public Sub LinhaMaisAltaQueAPaginaNaoPrendeORelatorio()
        Dim LTabela As New DataTable
        LTabela.Columns.Add("Obs", GetType(String))
        LTabela.Rows.Add(String.Join(vbLf, Enumerable.Range(1, 200)))
        LTabela.Rows.Add("Fim")
        Dim LRelatorio As New PrintDataTable With {.DataTable = LTabela, .Title = "Observações"}
        LRelatorio.PrintColumns.Add(New PrintColumn("Obs", 300, "Obs"))
        LRelatorio.PrintDocument.PrintController = New PreviewPrintController
        Dim LPaginas = ContarPaginasAteDez(LRelatorio.PrintDocument)
        LRelatorio.Print()
        Assert.Equal(2, LPaginas())
    End Sub

    ''' <summary>Dados de 3 páginas: o cliente e o valor (com formatador) de cada uma.</summary>
    Private Function DadosDeTresPaginas() As List(Of PrintData)
        Return {"Ana", "Bruno", "Carla"}.SelectMany(Function(n, i) {New PrintData With {.Page = i, .Name = "Cliente", .Value = n},
                                                                   New PrintData With {.Page = i, .Name = "Valor", .Value = 1000.5D * (i + 1), .Formatter = New MoneyFormatter}}).ToList()
    End Function

    Private Function Preto() As Bitmap
        Dim LImagem As New Bitmap(20, 20)
        Graphics.FromImage(LImagem).Clear(Color.Black)
        Return LImagem
    End Function

    ''' <summary>Se o ponto (em centésimos de polegada) de uma página lida a 50 dpi é escuro.</summary>
    Private Function Escuro(AImagem As Bitmap, AX As Integer, AY As Integer) As Boolean
        Return AImagem.GetPixel(AX \ 2, AY \ 2).GetBrightness() < 0.3
    End Function

    Private Function Clientes(APalavras As List(Of PalavraLida)) As String
        Return String.Join(",", APalavras.Select(Function(p) Regex.Match(p.Texto, "(Ana|Bruno|Carla)$").Value).Where(Function(c) c <> ""))
    End Function

    ''' <summary>
    ''' Layout fixo de blocos de texto, dados e figura sobre 3 páginas de dados; cada página
    ''' sai Copies vezes (uma vez com Copies 0), todas com o mesmo número de cópias.
    ''' </summary>
    <Theory>
    <InlineData(0, "Ana,Bruno,Carla")>
    <InlineData(1, "Ana,Bruno,Carla")>
    <InlineData(2, "Ana,Ana,Bruno,Bruno,Carla,Carla")>
    Public Sub LayoutFixoImprimeCadaPaginaComAsCopias(ACopias As Integer, AEsperado As String)
        Dim LToken = NomeUnico()
        Dim LLayout As New PrintPageLayout
        LLayout.PrintItems.Add(New TextBlock With {.Rect = New Rectangle(100, 100, 600, 40), .Label = "Empresa:", .Text = LToken})
        LLayout.PrintItems.Add(New DataBlock With {.Name = "Cliente", .Rect = New Rectangle(100, 150, 600, 40), .Label = "Cliente:"})
        LLayout.PrintItems.Add(New DataBlock With {.Name = "Valor", .Rect = New Rectangle(100, 200, 600, 40), .Label = "Valor:"})
        LLayout.PrintItems.Add(New PictureBlock With {.Picture = Preto(), .Rect = New Rectangle(100, 300, 200, 100)})
        Using LDoc As New FixedLayoutDocument With {.Copies = ACopias, .DocumentName = LToken, .PageLayout = LLayout, .PageDataList = DadosDeTresPaginas()}
            Dim LArq = ImprimirPeloPreview(Sub() LDoc.Print(), LToken)
            Dim LPalavras = PalavrasDoPdf(LArq, AModo:=11)
            Assert.Equal(AEsperado, Clientes(LPalavras))
            Assert.Contains(LPalavras, Function(p) p.Texto.EndsWith("3.001,50") AndAlso p.Pagina = AEsperado.Split(","c).Length)
            Assert.All(ImagensDasPaginas(LArq, 50), Sub(i) Assert.True(Escuro(i, 200, 350) AndAlso Not Escuro(i, 400, 350)))
            IO.File.Delete(LArq)
        End Using
    End Sub

    ''' <summary>
    ''' Um layout de tabela posiciona suas células na grade (4 colunas de 200, linhas de 100),
    ''' o documento preenche as de dados a cada página, e são elas as impressas.
    ''' </summary>
    <Fact>
    Public Sub LayoutDeTabelaPosicionaPreencheEImprimeAsCelulas()
        Dim LToken = NomeUnico()
        Dim LLayout As New PrintTableLayout(800, 1000, 4, 10)
        LLayout.PrintItems.Add(New TextCell With {.Column = 0, .Row = 0, .ColSpan = 2, .RowSpan = 1, .Label = "Empresa:", .Text = LToken})
        LLayout.PrintItems.Add(New DataCell With {.Name = "Cliente", .Column = 2, .Row = 1, .ColSpan = 2, .RowSpan = 1})
        LLayout.PrintItems.Add(New PictureCell With {.Picture = Preto(), .Column = 1, .Row = 2, .ColSpan = 1, .RowSpan = 2})
        Using LDoc As New FixedLayoutDocument With {.DocumentName = LToken, .PageLayout = LLayout, .PageDataList = DadosDeTresPaginas()}
            Dim LArq = ImprimirPeloPreview(Sub() LDoc.Print(), LToken)
            Dim LPalavras = PalavrasDoPdf(LArq, AModo:=11)
            Assert.Equal("Ana,Bruno,Carla", Clientes(LPalavras))
            Assert.All(LPalavras.Where(Function(p) {"Ana", "Bruno", "Carla"}.Contains(p.Texto)),
                       Sub(p) Assert.True(p.X >= 400 AndAlso p.X < 420 AndAlso p.Y >= 100 AndAlso p.Y < 125, p.Texto & " em " & p.X & "," & p.Y))
            Assert.All(ImagensDasPaginas(LArq, 50), Sub(i) Assert.True(Escuro(i, 300, 300) AndAlso Not Escuro(i, 100, 300)))
            IO.File.Delete(LArq)
        End Using
    End Sub

    ''' <summary>
    ''' O PrintPage do próprio host usa PrintPage, PrintUtils (cabeçalho e rodapé),
    ''' PrintColumns e PrintTextBox; o que o preview imprime traz tudo, em duas páginas.
    ''' </summary>
    <Fact>
    Public Sub HostImprimeComOsAuxiliaresDePagina()
        Dim LToken = NomeUnico()
        Dim LTabela As New DataTable
        LTabela.Columns.Add("Produto", GetType(String))
        LTabela.Columns.Add("Preco", GetType(Decimal))
        For LItem = 1 To 90
            LTabela.Rows.Add("Produto " & LItem.ToString("00"), 10.25D * LItem)
        Next
        Dim LColunas As New PrintColumns From {New PrintColumn("Produto", 300, "Produto"), New PrintColumn("Preço", 150, "Preco", New MoneyFormatter)}
        Dim LPagina As New PrintPage
        Dim LLinha = 0
        Using LDoc As New PrintDocument, LDialogo As New PrintPreviewDialogPlus With {.Document = LDoc}
            AddHandler LDoc.BeginPrint, Sub()
                                            LLinha = 0
                                            LPagina.Initialize()
                                        End Sub
            AddHandler LDoc.PrintPage, Sub(s, e)
                                           LPagina.NewPage(e)
                                           PrintUtils.PrintHeader("Produtos " & LToken, "Tabela de preços", Nothing, LPagina, LColunas)
                                           ' Guarda lugar para a caixa de observação no fim.
                                           Do While LLinha < LTabela.Rows.Count AndAlso LPagina.IsPrintable(LColunas.SetTextFromRow(LTabela.Rows(LLinha), e.Graphics) + 100)
                                               LPagina.NewLine(LColunas.PrintDetail(e, LPagina.MarginLeft, LPagina.YPos))
                                               LLinha += 1
                                           Loop
                                           If LLinha = LTabela.Rows.Count Then
                                               Call New PrintTextBox().DrawTextBox(e, CInt(LPagina.MarginLeft), CInt(LPagina.YPos) + 20, 400, 60, "Observação", "Preços em reais")
                                           End If
                                           PrintUtils.PrintFooter(LPagina)
                                           e.HasMorePages = LLinha < LTabela.Rows.Count
                                       End Sub
            Dim LArq = ImprimirPeloPreview(Sub() LDialogo.ShowDialog(), LToken)
            Dim LPaginas = TextoDoPdf(LArq)
            Assert.Equal(2, LPaginas.Length)
            For LNumero = 1 To 2
                Assert.Contains("Produtos " & LToken, LPaginas(LNumero - 1))
                Assert.Matches("Tabela de pre.os", LPaginas(LNumero - 1))
                Assert.Matches("Produto\s+Pre.o", LPaginas(LNumero - 1))
                Assert.Matches("P.g\. " & LNumero & "\b", LPaginas(LNumero - 1))
            Next
            Assert.Contains("Produto 01 10,25", LPaginas(0))
            Assert.Contains("Produto 90 922,50", LPaginas(1))
            Assert.DoesNotMatch("Pre.os em reais", LPaginas(0))
            Assert.Matches("Observa..o\s+Pre.os em reais", LPaginas(1))
            ' Os itens seguem em ordem e nenhum se perde na virada de página.
            Dim LItens = LPaginas.SelectMany(Function(p) Regex.Matches(p, "Produto (\d\d) ").Cast(Of Match)()).Select(Function(m) CInt(m.Groups(1).Value)).ToList()
            Assert.Equal(LItens.OrderBy(Function(i) i), LItens)
            Assert.InRange(LItens.Distinct().Count(), 85, 90)
            IO.File.Delete(LArq)
        End Using
    End Sub

    ''' <summary>O total que o chamador passa a OutputManager: soma a coluna Valor.</summary>
    Private Class SomaDoValor : Implements ITotalLevel
        Public Soma As Decimal
        Public Sub Initialize() Implements ITotalLevel.Initialize
            Soma = 0
        End Sub
        Public Sub Accumulate(AArgs As TotalLevelAccumulateArgs) Implements ITotalLevel.Accumulate
            Soma += CDec(AArgs.Row("Valor"))
        End Sub
        Public Sub PrintTotais() Implements ITotalLevel.PrintTotais
        End Sub
        Public Sub ZeraTotais() Implements ITotalLevel.ZeraTotais
            Soma = 0
        End Sub
    End Class

    ''' <summary>
    ''' Sobre uma tabela ordenada, com quebra por estado (que muda de página) e por cidade, o
    ''' host recebe cabeçalho, linhas e rodapé de cada grupo, com os totais de cada nível; o rodapé
    ''' do estado só sai quando ele tem mais de uma cidade.
    ''' </summary>
    <Fact>
    Public Sub OutputManagerEmiteCadaGrupoComTotaisEQuebraDePagina()
        Dim LTabela As New DataTable
        LTabela.Columns.Add("Estado", GetType(String))
        LTabela.Columns.Add("Cidade", GetType(String))
        LTabela.Columns.Add("Valor", GetType(Decimal))
        For Each LLinha In {"RJ;Niterói;7", "RJ;Niterói;3", "SP;Campinas;10", "SP;Campinas;20", "SP;Santos;5"}
            LTabela.Rows.Add(LLinha.Split(";"c))
        Next
        Dim LGerente As New OutputManager With {.DataTable = LTabela, .BreakLevels = New BreakLevels From {
            New BreakLevel("Estado", "Estado", New SomaDoValor) With {.PageBreak = True}, New BreakLevel("Cidade", "Estado,Cidade", New SomaDoValor)}}
        Dim LPagina As New PrintPage
        Dim LColunas As New PrintColumns From {New PrintColumn("Cidade", 200, "Cidade"), New PrintColumn("Valor", 100, "Valor")}
        Dim LSaida As New List(Of String)
        Dim Emitir = Sub(ATexto As String)
                         LSaida.Add(LPagina.PageNumber & " " & ATexto)
                         LPagina.DrawString(CInt(LPagina.MarginLeft), ATexto)
                         LPagina.NewLine()
                     End Sub
        AddHandler LGerente.OnTestEndOfPage, Sub(a) LPagina.SetEndOfPageArgs(a, LColunas)
        AddHandler LGerente.OnHeaderOutput, Sub(a) Emitir("H" & a.Level & " " & a.Row(a.LevelName).ToString())
        AddHandler LGerente.OnRowOutput, Sub(a) Emitir("R " & a.Row("Cidade").ToString() & " " & a.Row("Valor").ToString())
        AddHandler LGerente.OnFooterOutput, Sub(a) Emitir("F" & a.Level & " " & a.Row(a.LevelName).ToString() & " " & DirectCast(a.TotalLevel, SomaDoValor).Soma)
        Dim LPreview As New PreviewPrintController
        Using LDoc As New PrintDocument With {.PrintController = LPreview}
            AddHandler LDoc.BeginPrint, Sub() LGerente.Initialize()
            AddHandler LDoc.PrintPage, Sub(s, e)
                                           LPagina.NewPage(e)
                                           LGerente.NewPage()
                                           LGerente.Output()
                                           e.HasMorePages = Not LGerente.EndOfDataTable
                                       End Sub
            LDoc.Print()
        End Using
        Assert.Equal({"1 H0 RJ", "1 H1 Niterói", "1 R Niterói 7", "1 R Niterói 3", "1 F1 Niterói 10",
                      "2 H0 SP", "2 H1 Campinas", "2 R Campinas 10", "2 R Campinas 20", "2 F1 Campinas 30",
                      "2 H1 Santos", "2 R Santos 5", "2 F1 Santos 5", "2 F0 SP 35"}, LSaida)
        Assert.Equal(2, LPreview.GetPreviewPageInfo().Length)
    End Sub

    ''' <summary>
    ''' O usuário clica os links para montar a cadeia de quebras (no máximo 3; clicar de novo
    ''' tira o nível), e dela saem os BreakLevels e o ORDER BY.
    ''' </summary>
    <Fact>
    Public Sub UsuarioMontaAsQuebrasPelosLinks()
        Using LForm As New Form, LEntidade As New OutputBreakNodeEntity With {.Dock = DockStyle.Fill}
            LForm.Controls.Add(LEntidade)
            Dim LTotal As New SomaDoValor
            LEntidade.AddOutputBreakNode(New OutputBreakNode("Estado", "Estado", "Estado", "Por estado", LTotal))
            LEntidade.AddOutputBreakNode(New OutputBreakNode("Cidade", "Estado;Cidade", "Estado;Cidade", "Por cidade", Nothing))
            LEntidade.AddOutputBreakNode(New OutputBreakNode("Vendedor", "Vendedor", "Vendedor", "Por vendedor", Nothing))
            LEntidade.AddOutputBreakNode(New OutputBreakNode("Produto", "Produto", "Produto", "Por produto", Nothing))
            LForm.Show()
            For Each LNivel In {"Estado", "Cidade", "Vendedor", "Produto", "Estado"}
                Dim LLink = DirectCast(LEntidade.Controls.Find(LNivel, True).Single(), LinkLabel)
                ClicarComOMouse(LLink, 5, LLink.Height \ 2)
            Next
            ' Produto passou do máximo e foi ignorado; o segundo clique em Estado o tirou da cadeia.
            Dim LNiveis As New BreakLevels
            LEntidade.ConfigBreakLevels(LNiveis)
            Assert.Equal({"Cidade: Estado Cidade", "Vendedor: Vendedor"}, LNiveis.Select(Function(n) n.LevelName & ": " & String.Join(" ", n.Fields)))
            Assert.Equal(" ORDER BY Estado,Cidade,Vendedor", LEntidade.GetOrderBy())
            LEntidade.ConfigBreakLevelsWithTotal(LNiveis, LTotal)
            Assert.Equal({"Total", "Cidade", "Vendedor"}, LNiveis.Select(Function(n) n.LevelName))
            Assert.Same(LTotal, LNiveis(0).Total)
            ' Tirado um nível do meio, os links abaixo sobem e o novo vem depois do último.
            LEntidade.RemoveOutputBreakNode("Cidade")
            LEntidade.AddOutputBreakNode(New OutputBreakNode("Cliente", "Cliente", "Cliente", "Por cliente", Nothing))
            Dim LLinks = Controles(LEntidade).OfType(Of LinkLabel)().OrderBy(Function(l) l.Top).ToList()
            Assert.Equal({"Estado", "Vendedor", "Produto", "Cliente"}, LLinks.Select(Function(l) l.Name))
            Assert.Equal({22, 22, 22}, LLinks.Skip(1).Select(Function(l, i) l.Top - LLinks(i).Top))
            ' Limpos os níveis, não sobra link que os ponha de volta na cadeia.
            LEntidade.ClearOutputBreakNodes()
            For Each LLink In Controles(LEntidade).OfType(Of LinkLabel)().ToList()
                ClicarComOMouse(LLink, 5, LLink.Height \ 2)
            Next
            Assert.Equal("", LEntidade.GetOrderBy())
        End Using
    End Sub

    ''' <summary>CarregarImpressoras enche o combo com as filas do CUPS e escolhe a primeira.</summary>
    <Fact>
    Public Sub CarregarImpressorasListaAsFilasDoCups()
        Using LCombo As New ComboBox
            PrinterUtils.CarregarImpressoras(LCombo)
            Dim LFilas = Executar("lpstat", "-e").Split(ControlChars.Lf).Where(Function(l) l <> "").ToList()
            Assert.Contains("PDF", LFilas)
            Assert.Equal(LFilas.OrderBy(Function(f) f), LCombo.Items.Cast(Of String)().OrderBy(Function(f) f))
            Assert.Equal(0, LCombo.SelectedIndex)
        End Using
    End Sub

End Class
