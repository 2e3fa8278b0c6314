Imports System.Drawing
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Pelmelix.Lib.V01
Imports Pelmelix.Lib.V01.Controls

''' <summary>
''' Editor de texto rico e RTFUtils num Form sob Xvfb: o texto digitado, as barras
''' clicadas com o mouse, os diálogos (cor, arquivo, mensagem, preview) respondidos de um timer.
''' </summary>
Public Class RTFEditorTests
    Implements IDisposable

    Private ReadOnly FForm As New Form With {.Size = New Size(900, 500)}
    Private ReadOnly FEditor As New RTFEditor With {.Dock = DockStyle.Fill}
    Private ReadOnly FCaixa As PrintRichTextBox = FEditor.RichTextBox

    Public Sub New()
        FCaixa.Font = New Font("DejaVu Sans", 10)
        FForm.Controls.Add(FEditor)
        FForm.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        FForm.Dispose()
    End Sub

    ''' <summary>Digita no controle: um WM_CHAR por caractere.</summary>
    Private Shared Sub Digitar(AControle As Control, ATexto As String)
        AControle.Focus()
        For Each LC In ATexto
            Mensagem(AControle, &H102, AscW(LC), 0)
        Next
    End Sub

    ''' <summary>Clica o item ANome de uma das barras do editor.</summary>
    Private Sub ClicarItem(ANome As String)
        Dim LItem = Item(ANome)
        Clicar(LItem.Owner, LItem.Bounds.X + LItem.Width \ 2, LItem.Bounds.Y + LItem.Height \ 2)
    End Sub

    ''' <summary>Escolhe o vermelho no ColorDialog do Mono e confirma ou cancela.</summary>
    ''' <summary>
    ''' Seleciona de AInicio até antes de AFim. O Mono avisa SelectionChanged de um Select com o
    ''' tamanho pedido antes (e, com fontes mistas, erra a posição dos caracteres para o mouse):
    ''' o segundo Select avisa a seleção inteira.
    ''' </summary>
    Private Shared Sub Selecionar(ACaixa As RichTextBox, AInicio As Integer, AFim As Integer)
        ACaixa.Select(AInicio, AFim - AInicio)
        ACaixa.Select(AInicio, AFim - AInicio)
    End Sub

    Private Function Item(ANome As String) As ToolStripItem
        Return FEditor.Controls.OfType(Of ToolStrip)().SelectMany(Function(b) b.Items.Cast(Of ToolStripItem)()).Single(Function(i) i.Name = ANome)
    End Function

    Private Shared Sub EscolherVermelho(ADialogo As Form, AConfirmar As Boolean)
        Dim LCampos = Controles(ADialogo).ToList()
        Clicar(LCampos.First(Function(c) c.GetType().Name = "SmallColorControl" AndAlso c.GetType().GetProperty("InternalColor").GetValue(c).Equals(Color.Red)), 10, 10)
        LCampos.OfType(Of Button)().Single(Function(b) b.Text = If(AConfirmar, "OK", "Cancel")).PerformClick()
    End Sub

    ''' <summary>Responde o diálogo de arquivo do Mono: digita o caminho e clica Save/Open.</summary>
    Private Shared Sub ResponderArquivo(ADialogo As Form, AArquivo As String)
        Dim LCampos = Controles(ADialogo).ToList()
        Dim LRotulo = LCampos.Single(Function(c) c.Text = "File name:")
        LCampos.OfType(Of ComboBox)().OrderBy(Function(c) Math.Abs(c.Top - LRotulo.Top)).First().Text = AArquivo
        LCampos.OfType(Of Button)().Single(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
    End Sub

    Private Shared Sub Responder(ATitulo As String, AAcao As Action(Of Form), AAbrir As Action)
        AoAbrir(Function(f) f.Text = ATitulo, AAcao)
        AAbrir()
        VerificarErro()
    End Sub

    ''' <summary>A fonte de cada caractere do intervalo: família, tamanho e estilo.</summary>
    Private Shared Function Fontes(ACaixa As RichTextBox, AInicio As Integer, AFim As Integer) As String()
        Return Enumerable.Range(AInicio, AFim - AInicio).Select(Function(i)
                                                                     ACaixa.Select(i, 1)
                                                                     Return ACaixa.SelectionFont.Name & " " & ACaixa.SelectionFont.Size & " " & ACaixa.SelectionFont.Style.ToString()
                                                                 End Function).Distinct().ToArray()
    End Function

    ''' <summary>
    ''' Digita duas palavras, muda face e tamanho da primeira pelos combos, e sobre as duas
    ''' (fontes mistas) liga negrito, itálico e sublinhado pelos botões; cada uma guarda a sua
    ''' fonte. Depois alinha pelos botões, e numa segunda linha soma estilos a uma palavra
    ''' selecionada com o mouse.
    ''' </summary>
    <Fact>
    Public Sub EditorFormataUmaSelecaoDeFontesMistas()
        Digitar(FCaixa, "Primeira Segunda." & vbCr & "Terceira linha")
        Dim LFace = "DejaVu Serif"
        Selecionar(FCaixa, 0, 8)
        FEditor.cmbFontes.SelectedItem = LFace
        FEditor.cmbTamanho.SelectedItem = "14"
        Selecionar(FCaixa, 0, 16)
        Assert.Equal(-1, FEditor.cmbFontes.SelectedIndex)
        For Each LBotao In {"btnBold", "btnItalic", "btnUnderline"}
            ClicarItem(LBotao)
        Next
        Dim LEstilo = (FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline).ToString()
        Assert.Equal({LFace & " 14 " & LEstilo}, Fontes(FCaixa, 0, 8))
        Assert.Equal({"DejaVu Sans 10 " & LEstilo}, Fontes(FCaixa, 9, 16))
        ' Numa seleção de uma fonte só, a barra mostra o seu estado, e o negrito se desliga.
        Selecionar(FCaixa, 9, 16)
        Assert.True(FEditor.btnBold.Checked AndAlso FEditor.btnItalic.Checked AndAlso FEditor.btnUnderline.Checked)
        Assert.Equal("DejaVu Sans", FEditor.cmbFontes.SelectedItem)
        ClicarItem("btnBold")
        Assert.Equal({"DejaVu Sans 10 " & (FontStyle.Italic Or FontStyle.Underline).ToString()}, Fontes(FCaixa, 9, 16))
        Assert.Equal({LFace & " 14 " & LEstilo}, Fontes(FCaixa, 0, 8))
        For Each LBotao In {("btnCenter", HorizontalAlignment.Center), ("btnRight", HorizontalAlignment.Right), ("btnLeft", HorizontalAlignment.Left)}
            ClicarItem(LBotao.Item1)
            FCaixa.Select(3, 0)
            Assert.Equal(LBotao.Item2, FCaixa.SelectionAlignment)
        Next
        ' Depois de uma seleção vazia, a palavra selecionada com o mouse mostra o seu estado na
        ' barra, e o sublinhado se soma aos outros estilos.
        Selecionar(FCaixa, 27, 32)
        ClicarItem("btnBold")
        ClicarItem("btnItalic")
        FCaixa.Select(3, 0)
        Arrastar(FCaixa, 32, 27)
        Assert.True(FEditor.btnBold.Checked AndAlso FEditor.btnItalic.Checked)
        ClicarItem("btnUnderline")
        Assert.Equal({"DejaVu Sans 10 " & LEstilo}, Fontes(FCaixa, 27, 32))
    End Sub

    ''' <summary>Arrasta o mouse, botão esquerdo apertado, do caractere ADe ao AAte.</summary>
    Private Shared Sub Arrastar(ACaixa As RichTextBox, ADe As Integer, AAte As Integer)
        Dim LDe = ACaixa.GetPositionFromCharIndex(ADe), LAte = ACaixa.GetPositionFromCharIndex(AAte)
        Mensagem(ACaixa, &H201, 1, ((LDe.Y + 3) << 16) Or LDe.X)
        Mensagem(ACaixa, &H200, 1, ((LAte.Y + 3) << 16) Or LAte.X)
        Mensagem(ACaixa, &H202, 0, ((LAte.Y + 3) << 16) Or LAte.X)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Digita duas linhas, escolhe face e tamanho nos combos para a primeira palavra,
    ''' anda com as setas, seleciona com o mouse, vai ao fim da linha e digita uma nova: nenhuma
    ''' exceção (a barra, ao mostrar a fonte, não a aplica de volta), e cada trecho guarda a fonte
    ''' escolhida.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub EditarEAndarComAsSetasSemExcecao(AUtils As Boolean)
        Dim LCaixa = FCaixa, LFontes = FEditor.cmbFontes.ComboBox, LTamanhos = FEditor.cmbTamanho.ComboBox
        If AUtils Then
            Dim LBox As New PrintRichTextBox With {.Dock = DockStyle.Bottom, .Font = New Font("DejaVu Sans", 10)}
            Dim LF As New ComboBox, LT As New ComboBox
            LF.Items.AddRange({"DejaVu Sans", "DejaVu Serif"})
            LT.Items.AddRange({"10", "14"})
            AddHandler LBox.SelectionChanged, Sub() RTFUtils.SelectionChanged(LBox, New ToolStripButton, New ToolStripButton, New ToolStripButton, LF, LT, New Label)
            AddHandler LF.SelectedIndexChanged, Sub() RTFUtils.TrocarFonte(LBox, LF)
            AddHandler LT.SelectedIndexChanged, Sub() RTFUtils.TrocarTamanho(LBox, LT)
            FForm.Controls.Add(LBox)
            LCaixa = LBox : LFontes = LF : LTamanhos = LT
        End If
        Dim LErros As New List(Of Exception)
        Dim LTratar As Threading.ThreadExceptionEventHandler = Sub(s, e) LErros.Add(e.Exception)
        AddHandler Application.ThreadException, LTratar
        Try
            Digitar(LCaixa, "Linha um" & vbCr & "Linha dois")
            Arrastar(LCaixa, 0, 5)
            LFontes.SelectedItem = "DejaVu Serif"
            LTamanhos.SelectedItem = "14"
            For Each LTecla In {Keys.Right, Keys.Right, Keys.Left, Keys.Left, Keys.Down, Keys.Up}
                Tecla(LCaixa, LTecla)
            Next
            Arrastar(LCaixa, 3, 12)
            Tecla(LCaixa, Keys.End)
            Digitar(LCaixa, vbCr & "fim")
        Finally
            RemoveHandler Application.ThreadException, LTratar
        End Try
        Assert.Empty(LErros)
        Assert.EndsWith("dois" & vbLf & "fim", LCaixa.Text)
        Assert.Equal({"DejaVu Serif 14 Regular"}, Fontes(LCaixa, 0, 5))
        Assert.Equal({"DejaVu Sans 10 Regular"}, Fontes(LCaixa, 5, LCaixa.TextLength))
    End Sub

    ''' <summary>
    ''' A cor escolhida no ColorDialog vai para a seleção e o rótulo; cancelado o diálogo,
    ''' nada muda.
    ''' </summary>
    <Theory>
    <InlineData(False, True)>
    <InlineData(False, False)>
    <InlineData(True, True)>
    <InlineData(True, False)>
    Public Sub CorDoDialogoSoQuandoConfirmada(AUtils As Boolean, AConfirmar As Boolean)
        Dim LRotulo As New Label
        Digitar(FCaixa, "Colorido")
        FCaixa.Select(0, 4)
        Responder("Color", Sub(f) EscolherVermelho(f, AConfirmar),
                  Sub()
                      If AUtils Then
                          RTFUtils.TrocarCor(FCaixa, LRotulo)
                      Else
                          ClicarItem("lblColor")
                      End If
                  End Sub)
        Dim LEsperada = If(AConfirmar, Color.Red, FCaixa.ForeColor).ToArgb()
        Assert.Equal(LEsperada, FCaixa.SelectionColor.ToArgb())
        Assert.Equal(LEsperada, If(AUtils, LRotulo.ForeColor, Item("lblColor").ForeColor).ToArgb())
    End Sub

    ''' <summary>
    ''' As macros viram um menu (os subitens, submenus); escolher uma acrescenta o seu texto;
    ''' a que só agrupa não acrescenta nada. Refeito o menu, nada se repete; sem macros, some.
    ''' </summary>
    <Fact>
    Public Sub MacroEscolhidaAcrescentaOTexto()
        Digitar(FCaixa, "Prezado ")
        FEditor.MacroItens = New List(Of RTFEditor.MacroItem) From {New RTFEditor.MacroItem("Cliente", "[NOME]"),
            New RTFEditor.MacroItem("Datas", "") With {.SubItens = New List(Of RTFEditor.MacroItem) From {New RTFEditor.MacroItem("Hoje", "[HOJE]")}}}
        FEditor.BuildMacroItens()
        FEditor.BuildMacroItens()
        Assert.True(FEditor.btnMacros.Visible)
        Assert.Equal({"Cliente", "Datas"}, FEditor.btnMacros.DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
        FEditor.btnMacros.ShowDropDown()
        FEditor.btnMacros.DropDownItems(0).PerformClick()
        Dim LDatas = DirectCast(FEditor.btnMacros.DropDownItems(1), ToolStripMenuItem)
        LDatas.PerformClick()
        LDatas.DropDownItems(0).PerformClick()
        Assert.Equal("Prezado [NOME][HOJE]", FCaixa.Text)
        FEditor.MacroItens.Clear()
        FEditor.BuildMacroItens()
        Assert.False(FEditor.btnMacros.Visible)
    End Sub

    ''' <summary>
    ''' Salva o texto formatado num .rtf, começa um novo (sem salvar), abre o arquivo de volta
    ''' com a formatação; copia uma palavra e cola no fim.
    ''' </summary>
    <Fact>
    Public Sub SalvaNovoAbreCopiaECola()
        Dim LArquivo = IO.Path.Combine(IO.Path.GetTempPath(), NomeUnico() & ".rtf")
        Digitar(FCaixa, "Texto salvo ")
        Selecionar(FCaixa, 6, 11)
        ClicarItem("btnBold")
        Responder("Save As", Sub(f) ResponderArquivo(f, LArquivo), Sub() ClicarItem("btnSave"))
        Assert.StartsWith("{\rtf", IO.File.ReadAllText(LArquivo))
        Responder("Salvar Arquivo", Sub(f) Controles(f).OfType(Of Button)().Single(Function(b) b.Text = "No").PerformClick(), Sub() ClicarItem("btnNew"))
        Assert.Equal("", FCaixa.Text)
        Responder("Open", Sub(f) ResponderArquivo(f, LArquivo), Sub() ClicarItem("btnOpen"))
        Assert.Equal("Texto salvo ", FCaixa.Text.TrimEnd(ControlChars.Lf))
        Selecionar(FCaixa, 6, 11)
        Assert.True(FCaixa.SelectionFont.Bold)
        ClicarItem("btnCopy")
        ' O Mono lê o .rtf com uma linha vazia no fim; cola-se no fim do texto.
        FCaixa.Select(12, 0)
        ClicarItem("btnPaste")
        Assert.Equal("Texto salvo salvo", FCaixa.Text.TrimEnd(ControlChars.Lf))
        IO.File.Delete(LArquivo)
    End Sub

    ''' <summary>
    ''' No Novo o usuário quer salvar, mas cancela o diálogo de arquivo: o texto fica.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub NovoNaoLimpaQuandoOSalvarECancelado(AUtils As Boolean)
        Digitar(FCaixa, "Não salvo")
        Dim LRespostas As New Queue(Of String())({New String() {"Salvar Arquivo", "Yes"}, New String() {"Save As", "Cancel"}})
        Using LTimer As New Timer With {.Interval = 100}
            AddHandler LTimer.Tick, Sub()
                                        Dim LDialogo = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso LRespostas.Count > 0 AndAlso f.Text = LRespostas.Peek()(0))
                                        If LDialogo Is Nothing Then Return
                                        Dim LBotao = LRespostas.Dequeue()(1)
                                        Controles(LDialogo).OfType(Of Button)().Single(Function(b) b.Text = LBotao).PerformClick()
                                    End Sub
            LTimer.Start()
            If AUtils Then RTFUtils.Novo(FCaixa) Else ClicarItem("btnNew")
        End Using
        Assert.Empty(LRespostas)
        Assert.Equal("Não salvo", FCaixa.Text)
    End Sub

    ''' <summary>
    ''' Um texto de 60 linhas em 14 pontos, com título centrado e linha final à direita: o
    ''' preview o divide em páginas, e o que se imprime delas traz cada linha uma vez, em ordem,
    ''' com o alinhamento de cada parágrafo.
    ''' </summary>
    <Fact>
    Public Sub ImprimeOTextoEmPaginas()
        Dim LToken = NomeUnico()
        FCaixa.Text = "Relatório " & LToken & vbLf & String.Join(vbLf, Enumerable.Range(1, 60).Select(Function(n) "Linha " & n.ToString("00") & " do texto")) & vbLf & "Fim"
        FCaixa.SelectAll()
        FEditor.cmbTamanho.SelectedItem = "14"
        FCaixa.Select(0, 0)
        ClicarItem("btnCenter")
        FCaixa.Select(FCaixa.TextLength, 0)
        ClicarItem("btnRight")
        Dim LPreview = 0
        Dim LArq = ImprimirPeloPreview(Sub() ClicarItem("btnPrint"), LToken, Sub(i) LPreview = i.Length)
        Dim LPalavras = PalavrasDoPdf(LArq)
        Assert.Equal(2, LPreview)
        Assert.Equal(2, LPalavras.Max(Function(p) p.Pagina))
        ' Margens de 60 à esquerda e à direita numa folha A4 (827) ou carta (850).
        Dim LTitulo = LPalavras.First(Function(p) p.Texto.Contains(LToken))
        Assert.True(LTitulo.Pagina = 1 AndAlso LTitulo.X > 330 AndAlso LTitulo.X < 450, "título em " & LTitulo.X)
        Dim LFim = LPalavras.First(Function(p) p.Texto = "Fim")
        Assert.True(LFim.Pagina = 2 AndAlso LFim.X > 650 AndAlso LFim.X < 790, LFim.Texto & " em " & LFim.X)
        Dim LLinhas = LPalavras.Where(Function(p) Regex.IsMatch(p.Texto, "^\d\d$")).Select(Function(p) CInt(p.Texto)).ToList()
        Assert.Equal(LLinhas.OrderBy(Function(n) n), LLinhas)
        Assert.InRange(LLinhas.Distinct().Count(), 56, 60)
        Assert.Equal(LLinhas.Count, LLinhas.Distinct().Count())
        IO.File.Delete(LArq)
    End Sub

    ''' <summary>
    ''' A palavra sublinhada pelo botão sai sublinhada na página do preview, que a impressão
    ''' repete: a última linha de tinta sob ela é um traço contínuo.
    ''' </summary>
    <Fact>
    Public Sub ImprimeOSublinhado()
        Digitar(FCaixa, "Sublinhado")
        Selecionar(FCaixa, 0, 10)
        ClicarItem("btnUnderline")
        Dim LPagina As Bitmap = Nothing
        AoAbrir(Function(f) TypeOf f Is PrintPreviewDialogPlus, Sub(f)
                                                                     LPagina = New Bitmap(ImagensDoPreview(f)(0))
                                                                     f.Close()
                                                                 End Sub)
        ClicarItem("btnPrint")
        VerificarErro()
        ' As colunas com tinta de cada linha de pixels, no topo da página, que tenha alguma.
        Dim LTinta = Enumerable.Range(0, 300).Select(Function(y) Enumerable.Range(0, LPagina.Width).Where(Function(x) LPagina.GetPixel(x, y).GetBrightness() < 0.8).ToList()).Where(Function(l) l.Count > 0).ToList()
        Dim LLargura = LTinta.Max(Function(l) l.Max()) - LTinta.Min(Function(l) l.Min())
        Assert.InRange(LTinta.Last().Count, LLargura * 9 \ 10, LLargura + 1)
    End Sub

    ''' <summary>
    ''' As chamadas de RTFUtils sobre uma PrintRichTextBox com a barra do host: estilos pelos
    ''' botões sobre fontes mistas, face e tamanho pelos combos, alinhamentos, estado da barra,
    ''' salvar, novo, abrir, copiar e colar.
    ''' </summary>
    <Fact>
    Public Sub RTFUtilsSobreUmaPrintRichTextBox()
        Dim LCaixa As New PrintRichTextBox With {.Dock = DockStyle.Bottom, .Font = New Font("DejaVu Sans", 10)}
        Dim LNegrito As New ToolStripButton, LItalico As New ToolStripButton, LSublinhado As New ToolStripButton
        Dim LFontes As New ComboBox, LTamanhos As New ComboBox, LCor As New Label, LBarra As New ToolStrip
        LFontes.Items.AddRange({"DejaVu Sans", "DejaVu Serif"})
        LTamanhos.Items.AddRange({"10", "20"})
        FForm.Controls.Add(LCaixa)
        Digitar(LCaixa, "Um Dois")
        LCaixa.Select(0, 2)
        LFontes.SelectedIndex = 1
        RTFUtils.TrocarFonte(LCaixa, LFontes)
        LTamanhos.SelectedIndex = 1
        RTFUtils.TrocarTamanho(LCaixa, LTamanhos)
        LCaixa.Select(0, 7)
        RTFUtils.SelectionChanged(LCaixa, LNegrito, LItalico, LSublinhado, LFontes, LTamanhos, LCor)
        Assert.Equal(-1, LFontes.SelectedIndex)
        RTFUtils.Negrito(LCaixa, LNegrito)
        RTFUtils.Sublinhado(LCaixa, LSublinhado)
        RTFUtils.Italico(LCaixa, LItalico)
        RTFUtils.Italico(LCaixa, LItalico)
        Assert.Equal({"DejaVu Serif 20 Bold, Underline"}, Fontes(LCaixa, 0, 2))
        Assert.Equal({"DejaVu Sans 10 Bold, Underline"}, Fontes(LCaixa, 3, 7))
        LCaixa.Select(0, 2)
        RTFUtils.SelectionChanged(LCaixa, LNegrito, LItalico, LSublinhado, LFontes, LTamanhos, LCor)
        Assert.Equal({True, False, True, 1, 1}, {LNegrito.Checked, LItalico.Checked, LSublinhado.Checked, LFontes.SelectedIndex, LTamanhos.SelectedIndex})
        RTFUtils.Centro(LCaixa, LBarra)
        Assert.Equal(HorizontalAlignment.Center, LCaixa.SelectionAlignment)
        RTFUtils.Direita(LCaixa, LBarra)
        Assert.Equal(HorizontalAlignment.Right, LCaixa.SelectionAlignment)
        RTFUtils.Esquerda(LCaixa)
        Assert.Equal(HorizontalAlignment.Left, LCaixa.SelectionAlignment)
        Dim LArquivo = IO.Path.Combine(IO.Path.GetTempPath(), NomeUnico() & ".rtf")
        Responder("Save As", Sub(f) ResponderArquivo(f, LArquivo), Sub() RTFUtils.Salvar(LCaixa))
        Responder("Salvar Arquivo", Sub(f) Controles(f).OfType(Of Button)().Single(Function(b) b.Text = "No").PerformClick(), Sub() RTFUtils.Novo(LCaixa))
        Assert.Equal("", LCaixa.Text)
        Responder("Open", Sub(f) ResponderArquivo(f, LArquivo), Sub() RTFUtils.Abrir(LCaixa))
        Assert.Equal({"DejaVu Serif 20 Bold, Underline"}, Fontes(LCaixa, 0, 2))
        LCaixa.Select(3, 4)
        RTFUtils.Copiar(LCaixa)
        LCaixa.Select(0, 0)
        RTFUtils.Colar(LCaixa)
        Assert.Equal("DoisUm Dois", LCaixa.Text.TrimEnd(ControlChars.Lf))
        IO.File.Delete(LArquivo)
    End Sub

End Class
