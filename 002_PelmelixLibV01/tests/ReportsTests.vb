Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Pelmelix.Lib.V01.Controls
Imports Pelmelix.Lib.V01.Formatter
Imports Pelmelix.Lib.V01.Reports

Public Class ReportsTests

    ''' <summary>Um documento de 3 páginas; a página n leva a marca n e o texto "Página n".</summary>
    Private Function DocumentoDeTresPaginas(ANome As String) As PrintDocument
        Dim LDoc As New PrintDocument With {.DocumentName = ANome}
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
    ''' L36: o preview mostra as 3 páginas e imprime repetindo as suas imagens: pelo botão
    ''' imprimir, ou pelo de configurar impressora com cópias e intervalo de páginas.
    ''' </summary>
    <Theory>
    <InlineData(0, 0, 0, "1,2,3")>
    <InlineData(2, 0, 0, "1,2,3,1,2,3")>
    <InlineData(1, 2, 3, "2,3")>
    Public Sub L36_PreviewImprimeRepetindoAsPaginas(ACopias As Integer, ADe As Integer, AAte As Integer, AEsperado As String)
        Using LDoc = DocumentoDeTresPaginas(NomeUnico("L36")), LDialogo As New PrintPreviewDialogPlus With {.Document = LDoc}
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

End Class
