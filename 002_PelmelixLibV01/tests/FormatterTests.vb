Imports System.Globalization
Imports System.Windows.Forms
Imports Pelmelix.Lib.V01.Formatter

' Formatter/* e FormatUtils, com a cultura pt-BR dos usuários.
Public Class FormatterTests

    Private Shared Function Formatador(AClasse As String) As FormatterBase
        ' With throwOnError set to True, a misspelled class name fails here instead of producing
        ' Nothing. The class needs a public parameterless constructor.
        Return CType(Activator.CreateInstance(GetType(FormatterBase).Assembly.GetType("Pelmelix.Lib.V01.Formatter." & AClasse, True)), FormatterBase)
    End Function

    Private Shared Function Data(ATexto As String) As Date
        ' Parsing with the invariant culture keeps the inline dates independent of the test
        ' machine's culture.
        Return Date.ParseExact(ATexto, "yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Function

    ' Cada formatador como IFormatProvider de String.Format; documentos com zeros à esquerda.
    <Theory>
    <InlineData("CPFFormatter", "01234567890", "012.345.678-90")>
    <InlineData("CPFFormatter", "00000000191", "000.000.001-91")>
    <InlineData("CNPJFormatter", "00000000000191", "00.000.000/0001-91")>
    <InlineData("CAEPFFormatter", "01234567890123", "012.345.678/901-23")>
    <InlineData("CAEPFFormatter", "001.234.567/890-12", "001.234.567/890-12")>
    <InlineData("CATFormatter", "0123456789012", "0123456789-0/12")>
    <InlineData("CBOFormatter", "011105", "0111.05")>
    <InlineData("CEPFormatter", "01310100", "01310-100")>
    <InlineData("CFOPFormatter", "5102", "5.102")>
    <InlineData("CNAEFormatter", "0111301", "0111-3/01")>
    <InlineData("IEFormatter", "012345678901", "012.345.678.901")>
    <InlineData("NITFormatter", "01234567890", "012.34567.89.0")>
    <InlineData("TelefoneFormatter", "01134567890", "(011)3456-7890")>
    <InlineData("TelefoneFormatter", "1134567890", "(011)3456-7890")>
    <InlineData("IERGFormatter", "012345678901", "012.345.678.901")>
    <InlineData("IERGFormatter", "MG-12.345.678", "MG-12.345.678")>
    <InlineData("CIDFormatter", "J189", "J18.9")>
    <InlineData("CIDFormatter", "A09", "A09")>
    <InlineData("CTPSFormatter", " 0012345.12.3 ", "0012345/12-3")>
    <InlineData("CodeFormatter", " 12 34", "001234")>
    <InlineData("CompetenciaFormatter", "202403", "Mar/2024")>
    <InlineData("CompetenciaFormatter", "2024", "N/A/2024")>
    <InlineData("MesFormatter", "3", "Março")>
    <InlineData("MunicipioFormatter", "3550308", "355030-8")>
    <InlineData("NCMFormatter", "01012100", "0101.21.00")>
    <InlineData("NCMFormatter", "84713012", "8471.30.12")>
    <InlineData("NCMFormatter", "0101210010", "0101.21.0010")>
    <InlineData("SubItemFormatter", "Parafuso", "    Parafuso")>
    <InlineData("DateFormatter", "25/12/2024", "25/12/2024")>
    <InlineData("DateTimeFormatter", "25/12/2024 14:30:59", "25/12/2024 14:30")>
    <InlineData("ShortDateFormatter", "07/09/2024", "07/09")>
    <InlineData("DecimalFormatter", "1234,5", "1.234,50")>
    <InlineData("MoneyFormatter", "-1234,5", "(1.234,50)")>
    Public Sub FormataDadosBrasileirosViaStringFormat(AClasse As String, AValor As String, AEsperado As String)
        ' String.Format hands each value to the provider's formatter. Short input is completed:
        ' TelefoneFormatter gives the 10-digit "1134567890" the same "(011)" as the 11-digit form,
        ' and CompetenciaFormatter writes "N/A" for the missing month of "2024".
        Assert.Equal(AEsperado, String.Format(Formatador(AClasse), "{0}", AValor))
    End Sub

    ' Um CID lido de uma coluna numérica; o município Nothing dá vazio, como nos demais formatadores.
    <Fact>
    Public Sub CIDNumericoEMunicipioNada()
        ' The number 1234 goes through the CID layout as "1234" and gains a dot after the third
        ' character.
        Assert.Equal("123.4", New CIDFormatter().Format(1234))
        Assert.Equal("", New MunicipioFormatter().Format(Nothing))
    End Sub

    <Theory>
    <InlineData(TipoFone.IncluiDDD, "1134567890", "(11) 3456-7890")>
    <InlineData(TipoFone.Internacional, "0551134567890", "+055 (11) 3456-7890")>
    <InlineData(TipoFone.SomenteNumero, "34567890", "3456-7890")>
    Public Sub FoneFormatterPorTipo(ATipo As TipoFone, AValor As String, AEsperado As String)
        ' FormatoFone chooses the layout. For Internacional, the 13 digits split 3+2+8: "055",
        ' "11", "34567890".
        Assert.Equal(AEsperado, String.Format(New FoneFormatter With {.FormatoFone = ATipo}, "{0:x}", AValor))
    End Sub

    ' CPF com 11 dígitos, CEI com 12, CNPJ com qualquer outra contagem; pontuação é ignorada.
    <Theory>
    <InlineData("CNPJCPFFormatter", "123.456.789-09", "123.456.789-09")>
    <InlineData("CNPJCPFFormatter", "00000000191", "000.000.001-91")>
    <InlineData("CNPJCPFFormatter", "11.222.333/0001-81", "11.222.333/0001-81")>
    <InlineData("CNPJCPFFormatter", "191", "00.000.000/0001-91")>
    <InlineData("CNPJCEIFormatter", "00000000191", "000.000.001-91")>
    <InlineData("CNPJCEIFormatter", "011234567890", "01.123.45678/90")>
    <InlineData("CNPJCEIFormatter", "00.000.000/0001-91", "00.000.000/0001-91")>
    Public Sub EscolheCpfCeiOuCnpjPeloTamanho(AClasse As String, AValor As String, AEsperado As String)
        ' "191" has 3 digits, which is neither 11 nor 12, so it is padded to 14 as a CNPJ. The
        ' 12-digit "011234567890" takes the CEI layout.
        Assert.Equal(AEsperado, Formatador(AClasse).Format(AValor))
    End Sub

    ' Nothing e DBNull dão vazio; texto vazio e texto não numérico, o que cada família define.
    <Theory>
    <InlineData("CPFFormatter", "", "")>
    <InlineData("CNPJCPFFormatter", "", "")>
    <InlineData("CAEPFFormatter", "", "")>
    <InlineData("TelefoneFormatter", "", "")>
    <InlineData("NCMFormatter", "", "abc")>
    <InlineData("CIDFormatter", "", "abc")>
    <InlineData("MesFormatter", "Indefinido", "Indefinido")>
    <InlineData("DateFormatter", "", "")>
    <InlineData("DateTimeFormatter", "01/01/0001 00:00", "01/01/0001 00:00")>
    <InlineData("ShortDateFormatter", "01/01", "01/01")>
    <InlineData("DecimalFormatter", "0,00", "0,00")>
    <InlineData("MoneyFormatter", "0,00", "0,00")>
    <InlineData("TimeFormatter", "", "")>
    Public Sub NadaVazioEInvalido(AClasse As String, AVazio As String, AInvalido As String)
        Dim LFormatador = Formatador(AClasse)
        ' Nothing and DBNull must give "" for every formatter. Empty text and "abc" follow the
        ' row's own columns; for example, NCM and CID return "abc" unchanged.
        Assert.Equal("", LFormatador.Format(Nothing))
        Assert.Equal("", LFormatador.Format(DBNull.Value))
        Assert.Equal(AVazio, LFormatador.Format(""))
        Assert.Equal(AInvalido, LFormatador.Format("abc"))
    End Sub

    <Fact>
    Public Sub DataVaziaComMarcadorEDecimalComPadrao()
        Dim LData As New DateFormatter With {.EmitPlaceHolder = True}
        ' There is no 31 February, so EmitPlaceHolder returns the blank mask of spaces and slashes
        ' instead of "".
        Assert.Equal("   /   /      ", LData.Format("31/02/2024"))
        Assert.Equal("01/03/2024", LData.Format(Data("2024-03-01")))
        ' DefaultIfBlank is what DBNull yields. Three decimal places round 1234.5678 to 1.234,568.
        Dim LDecimal As New DecimalFormatter With {.CasasDecimais = 3, .DefaultIfBlank = "-"}
        Assert.Equal("-", LDecimal.Format(DBNull.Value))
        Assert.Equal("1.234,568", LDecimal.Format(1234.5678D))
    End Sub

    ' Texto de dinheiro e decimal na cultura pt-BR.
    <Fact>
    Public Sub DinheiroEDecimalNaCultura()
        ' The second argument alone decides whether the "R$ " prefix is written.
        Assert.Equal("R$ 1.234,50", FormatUtils.FormatMoney(1234.5D, True))
        Assert.Equal("1.234,50", FormatUtils.FormatMoney(1234.5D, False))
        Assert.Equal("1.234,568", FormatUtils.FormatDecimal(1234.5678D, 3))
        Assert.Equal("0,50", FormatUtils.FormatDecimal(0.5R))
        ' Text that already carries the currency symbol and one decimal is reformatted with two
        ' decimals.
        Assert.Equal("1.234,50", New MoneyFormatter().Format("R$ 1.234,5"))
        Assert.Equal("0,00", New MoneyFormatter().Format(0D))
    End Sub

    ' Horas decimais e TimeSpan: o formatador não quebra em 24 h e deixa zero em branco.
    <Theory>
    <InlineData(1.5, "1:30", "01:30")>
    <InlineData(26.25, "26:15", "26:15")>
    <InlineData(0.0, "", "00:00")>
    Public Sub HoraDeHorasDecimaisETimeSpan(AHoras As Double, AEsperado As String, AEsperadoFormatTime As String)
        Dim LFormatador As New TimeFormatter()
        Assert.Equal(AEsperado, LFormatador.Format(CDec(AHoras)))
        Assert.Equal(AEsperado, LFormatador.Format(AHoras))
        ' A TimeSpan of 26.25 hours is one day and 2:15, and it must still give "26:15". Zero
        ' hours gives "" here, but FormatTime writes "00:00".
        Assert.Equal(AEsperado, String.Format(LFormatador, "{0}", TimeSpan.FromHours(AHoras)))
        Assert.Equal(AEsperadoFormatTime, FormatUtils.FormatTime(TimeSpan.FromHours(AHoras)))
    End Sub

    ' Nomes dos meses e ano/mês.
    <Fact>
    Public Sub MesesEAnoMes()
        ' GetAmeCalc takes yyyyMM as a number or as text. Month 00 gives "N/A".
        Assert.Equal("Jan/2009", FormatUtils.GetAmeCalc(200901))
        Assert.Equal("Dez/2024", FormatUtils.GetAmeCalc("202412"))
        Assert.Equal("N/A/2024", FormatUtils.GetAmeCalc("202400"))
        Assert.Equal("Dezembro", New MesFormatter().Format(12))
        Assert.Equal("Indefinido", New MesFormatter().Format(0))
        ' GetFormatedAnoMes turns MM/yyyy into yyyyMM. GetFormatedMesAno turns yyyyMM into MMyyyy,
        ' and gives "" for the 4-character input.
        Assert.Equal("202403", FormatUtils.GetFormatedAnoMes("03/2024"))
        Assert.Equal("032024", FormatUtils.GetFormatedMesAno("202403"))
        Assert.Equal("", FormatUtils.GetFormatedMesAno("2024"))
        ' Spaces are removed and the digits left-padded to six: " 12 3" becomes "123", then
        ' "000123".
        Assert.Equal("000123", FormatUtils.FormateCode(" 12 3"))
        Assert.Equal("", FormatUtils.FormateCode(""))
    End Sub

    ' Linhas inativas de uma grade ligada a uma tabela ficam cinza.
    <Fact>
    Public Sub LinhaInativaDaGradeFicaCinza()
        Dim LTabela As New DataTable()
        LTabela.Columns.Add("Nome", GetType(String))
        LTabela.Columns.Add("Ativo", GetType(Integer))
        LTabela.Rows.Add("Ana", 1)
        LTabela.Rows.Add("Bruno", 0)
        Using LForm As New Form(), LGrade As New DataGridView With {.Dock = DockStyle.Fill, .DataSource = LTabela}
            LForm.Controls.Add(LGrade)
            ' The form is shown and its messages pumped so the grid creates its rows from the
            ' bound table before they are styled.
            LForm.Show()
            Application.DoEvents()
            For i As Integer = 0 To LTabela.Rows.Count - 1
                FormatUtils.FormatInactiveRow(LGrade.Rows(i), LTabela.Rows(i), "Ativo")
                ' Calling with an empty column name must leave the row's style as the first call
                ' set it.
                FormatUtils.FormatInactiveRow(LGrade.Rows(i), LTabela.Rows(i), "")
            Next
            Application.DoEvents()
            Assert.NotEqual(Drawing.Color.Gray, LGrade.Rows(0).DefaultCellStyle.ForeColor)
            Assert.Equal(Drawing.Color.Gray, LGrade.Rows(1).DefaultCellStyle.ForeColor)
            Assert.Equal(Drawing.Color.DarkGray, LGrade.Rows(1).DefaultCellStyle.SelectionForeColor)
        End Using
    End Sub

    ' Idade em anos completos, como texto.
    <Theory>
    <InlineData("2024-03-01", "2000-03-01", "24")>
    <InlineData("2024-02-29", "2000-03-01", "23")>
    <InlineData("2003-03-01", "2000-03-01", "3")>
    <InlineData("2024-03-01", "2024-01-15", "0")>
    Public Sub IdadeEmAnos(ARef As String, AInicio As String, AEsperado As String)
        ' Only whole years count. From 2000-03-01 to 2024-02-29 is 23, because the March birthday
        ' has not yet come.
        Assert.Equal(AEsperado, FormatUtils.FormatAge(Data(ARef), Data(AInicio)))
        ' The one-argument overload measures up to Date.Today.
        Assert.Equal("30", FormatUtils.FormatAge(Date.Today.AddYears(-30)))
    End Sub

End Class
