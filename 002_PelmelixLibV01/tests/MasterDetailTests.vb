Imports System.Drawing
Imports System.Drawing.Printing
Imports Pelmelix.Lib.V01.DB
Imports Pelmelix.Lib.V01.Reports

''' <summary>
''' PrintMasterDetail com pedidos (mestre) lidos do MariaDB e a consulta dos itens (detalhe)
''' feita por pedido, lido de volta nas imagens das páginas que o PrintDocument produz. (Impresso na
''' fila PDF, o texto some sob Mono: libgdiplus põe o texto em pontos e não nas unidades da página.)
''' </summary>
Public Class MasterDetailTests
    Implements IDisposable

    Private ReadOnly FMarca As String = "pedido" & Guid.NewGuid().ToString("N").Substring(0, 8)

    Public Sub New()
        TestDatabase.Prepare()
        TestDatabase.Execute("CREATE TABLE " & FMarca & "p (NidPedido INT NOT NULL PRIMARY KEY, NomCliente VARCHAR(60) NOT NULL)")
        TestDatabase.Execute("CREATE TABLE " & FMarca & "i (NidItem INT NOT NULL PRIMARY KEY, NidPedido INT NOT NULL, DesItem VARCHAR(60) NOT NULL, QtdItem INT NOT NULL)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestDatabase.Execute("DROP TABLE IF EXISTS " & FMarca & "p, " & FMarca & "i")
    End Sub

    Private Sub Pedido(ANid As Integer, ACliente As String, ParamArray AItens() As String)
        TestDatabase.Execute("INSERT INTO " & FMarca & "p VALUES (@p0, @p1)", ANid, ACliente)
        For I = 0 To AItens.Length - 1
            TestDatabase.Execute("INSERT INTO " & FMarca & "i VALUES (@p0, @p1, @p2, @p3)", ANid * 1000 + I, ANid, AItens(I), I + 1)
        Next
    End Sub

    ''' <summary>O relatório como um programa o monta: mestre do banco, detalhe por ?NidPedido.</summary>
    Private Function Relatorio() As PrintMasterDetail
        Dim LMestre As New DBDao("")
        LMestre.Fill("SELECT NidPedido, NomCliente FROM " & FMarca & "p ORDER BY NidPedido")
        Dim LRel As New PrintMasterDetail With {.Title = FMarca, .SubTitle = "Pedidos e itens", .DataTableMaster = LMestre.DataTable,
            .DetailCommandText = "SELECT DesItem, QtdItem FROM " & FMarca & "i WHERE NidPedido = ?NidPedido ORDER BY NidItem",
            .DetailKeyFields = "NidPedido", .MasterFields = "NidPedido"}
        LRel.PrintColumnsMaster.Add(New PrintColumn("Pedido", 100, "NidPedido"))
        LRel.PrintColumnsMaster.Add(New PrintColumn("Cliente", 300, "NomCliente"))
        LRel.PrintColumnsDetail.Add(New PrintColumn("Item", 300, "DesItem"))
        LRel.PrintColumnsDetail.Add(New PrintColumn("Qtd", 60, "QtdItem"))
        Return LRel
    End Function

    ''' <summary>
    ''' As páginas que o PrintDocument do relatório produz (PreviewPrintController, como faz a
    ''' pré-visualização), cada uma lida como a sequência das suas linhas de corpo: "M" para uma linha
    ''' que começa na margem (mestre), "D" para uma que começa RecuoDoDetalhe adiante (detalhe).
    ''' </summary>
    Private Shared Function Paginas(ARel As PrintMasterDetail) As List(Of String)
        Dim LControle As New PreviewPrintController()
        ARel.PrintDocument.PrintController = LControle
        ARel.Print()
        Dim LEsquerda = ARel.PageSettings.Margins.Left
        Return LControle.GetPreviewPageInfo().Select(Function(p) Linhas(CType(p.Image, Bitmap), LEsquerda, ARel.RecuoDoDetalhe)).ToList()
    End Function

    Private Shared Function Linhas(APagina As Bitmap, AEsquerda As Integer, ARecuo As Integer) As String
        Dim LTinta = Enumerable.Range(0, APagina.Height).Select(Function(y) Enumerable.Range(0, APagina.Width).Where(Function(x) APagina.GetPixel(x, y).GetBrightness() < 0.5F).ToList()).ToList()
        ' Os fios de largura toda: sob o logotipo, sob os cabeçalhos das colunas e o do rodapé.
        Dim LFios = Enumerable.Range(0, APagina.Height).Where(Function(y) LTinta(y).Count > APagina.Width \ 2 AndAlso (y = 0 OrElse LTinta(y - 1).Count <= APagina.Width \ 2)).ToList()
        Dim LResultado As New System.Text.StringBuilder
        Dim LY = LFios(1) + 2
        Do While LY < LFios(2)
            If LTinta(LY).Count > 0 Then
                Dim LInicio = LY, LX = Integer.MaxValue
                Do While LTinta(LY).Count > 0
                    LX = Math.Min(LX, LTinta(LY).Min())
                    LY += 1
                Loop
                ' O primeiro glifo começa 1 a 3 pontos depois do início da coluna.
                Dim LDesvio = LX - AEsquerda
                LResultado.Append(If(LDesvio >= 0 AndAlso LDesvio < ARecuo \ 2, "M", If(LDesvio >= ARecuo AndAlso LDesvio < ARecuo * 3 \ 2, "D", "?")))
            End If
            LY += 1
        Loop
        Return LResultado.ToString()
    End Function

    <Fact>
    Public Sub ItensDeCadaPedidoSobOPedido()
        Pedido(1, "Ana Souza", "Caneta azul", "Caderno")
        Pedido(2, "Bruno Lima")
        Pedido(3, "Carla Dias", "Borracha")
        Assert.Equal({"MDDMMD"}, Paginas(Relatorio()))
    End Sub

    <Fact>
    Public Sub DetalhesContinuamNaPaginaSeguinteEQuebraPorMestre()
        Pedido(1, "Ana Souza", Enumerable.Range(1, 100).Select(Function(i) "Item " & i).ToArray())
        Pedido(2, "Bruno Lima", "Borracha")
        Dim LPaginas = Paginas(Relatorio())
        Assert.Equal(2, LPaginas.Count)
        Assert.StartsWith("M", LPaginas(0))
        Assert.Equal("D", LPaginas(1).Substring(0, 1))
        Assert.Equal("M" & New String("D"c, 100) & "MD", String.Concat(LPaginas))

        Dim LQuebra = Relatorio()
        LQuebra.MasterPageBreak = True
        LPaginas = Paginas(LQuebra)
        Assert.Equal(3, LPaginas.Count)
        Assert.Equal("MD", LPaginas(2))
    End Sub

    ''' <summary>
    ''' Um item mais alto que a página vazia (uma descrição de 200 linhas) segue o seu pedido na
    ''' página seguinte, sem repetir o pedido, e sai numa página só; o relatório não gera páginas sem fim.
    ''' </summary>
    <Fact>
    Public Sub ItemMaisAltoQueAPaginaNaoPrendeORelatorio()
        TestDatabase.Execute("ALTER TABLE " & FMarca & "i MODIFY DesItem TEXT NOT NULL")
        Pedido(1, "Ana Souza", String.Join(vbLf, Enumerable.Range(1, 200)), "Borracha")
        Dim LRel = Relatorio()
        Dim LContadas = ContarPaginasAteDez(LRel.PrintDocument)
        Dim LPaginas = Paginas(LRel)
        Assert.Equal(3, LContadas())
        Assert.Equal({"M", "D"}, {LPaginas(0), LPaginas(2)})
        Assert.DoesNotContain("M", LPaginas(1))
    End Sub

    <Fact>
    Public Sub ImprimeDoPreview()
        Dim LToken = NomeUnico()
        Pedido(1, "Ana Souza", "Caneta " & LToken)
        Dim LArq = ImprimirPeloPreview(Sub() Relatorio().ShowPriviewDialog(), LToken)
        Assert.Matches("Ana Souza\s+Caneta " & LToken & " 1", TextoDoPdf(LArq)(0))
        IO.File.Delete(LArq)
    End Sub

End Class
