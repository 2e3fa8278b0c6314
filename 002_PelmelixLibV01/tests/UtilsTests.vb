Imports System.Globalization
Imports System.Windows.Forms
Imports Pelmelix.Lib.V01.Helpers

' MaskUtils, Feriado, Agrupamentos/ConsultaHelper, TextUtils,
' Util e PathUtils, com a cultura pt-BR dos usuários.
Public Class UtilsTests

    Private Shared Function Data(ATexto As String) As Date
        ' Two exact formats are parsed with the invariant culture, so the test data reads the same
        ' under any thread culture. The form with a time lets one case check that a time part on
        ' the overall end changes nothing.
        Return Date.ParseExact(ATexto, {"yyyy-MM-dd", "yyyy-MM-dd HH:mm"}, CultureInfo.InvariantCulture, DateTimeStyles.None)
    End Function

    ' A máscara numa MaskedTextBox, com os separadores da cultura.
    <Theory>
    <InlineData("GetMaskForCPF", "01234567890", "012.345.678-90")>
    <InlineData("GetMaskForCNPJ", "00000000000191", "00.000.000/0001-91")>
    <InlineData("GetMaskForCEP", "01310100", "01310-100")>
    <InlineData("GetMaskForCID", "j189", "J18.9")>
    <InlineData("GetMaskForPlaca", "abc1234", "ABC-1234")>
    <InlineData("GetMaskForCodCFOP", "5102", "5.102")>
    Public Sub MascaraNaMaskedTextBox(AMetodo As String, ADigitado As String, AEsperado As String)
        ' The mask method is found by name and invoked as a shared method with no arguments. A
        ' name missing from MaskUtils makes GetMethod return Nothing, and the call then fails
        ' before any assertion runs.
        Dim LMascara = CStr(GetType(MaskUtils).GetMethod(AMetodo).Invoke(Nothing, Nothing))
        Using LForm As New Form(), LCaixa As New MaskedTextBox(LMascara)
            LForm.Controls.Add(LCaixa)
            LForm.Show()
            ' The typed text has no separators. The expected text shows that the mask inserts them
            ' and uppercases letters: "j189" becomes "J18.9" and "5102" becomes "5.102".
            LCaixa.Text = ADigitado
            Assert.Equal(AEsperado, LCaixa.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MascarasPorTamanho()
        ' A size of 0 must give the same mask as the 8-digit NCM.
        Assert.Equal(MaskUtils.GetMaskForNCM(8), MaskUtils.GetMaskForNCM(0))
        Assert.Equal("####\.##\.####", MaskUtils.GetMaskForNCM(10))
        Assert.Equal(">&&&&", MaskUtils.GetMaskForUpper(4))
        ' A size of 0 still gives one uppercase position, not an empty mask.
        Assert.Equal(">&", MaskUtils.GetMaskForUpper(0))
        ' Dígitos obrigatórios: a máscara só fica completa com todos.
        Using LCaixa As New MaskedTextBox(MaskUtils.GetMaskForRequiredDigits(3)) With {.Text = "12"}
            ' Two of the three required digits leave the mask incomplete. The third digit
            ' completes it.
            Assert.False(LCaixa.MaskCompleted)
            LCaixa.Text = "123"
            Assert.True(LCaixa.MaskCompleted)
        End Using
    End Sub

    ' Os feriados nacionais de data fixa de um ano.
    <Fact>
    Public Sub FeriadosDoAno()
        Dim LFeriados = Feriado.GetFeriadosFixosAno(2025)
        ' The expected dates are in calendar order. The order counts because index 0 is checked by
        ' name below.
        Assert.Equal({"01/01", "21/04", "01/05", "07/09", "12/10", "02/11", "15/11", "25/12"},
                     LFeriados.Select(Function(f) f.DatFeriado.ToString("dd/MM")).ToArray())
        Assert.All(LFeriados, Sub(f) Assert.Equal(2025, f.DatFeriado.Year))
        Assert.Contains(LFeriados, Function(f) f.DesFeriado = "Tiradentes" AndAlso f.DatFeriado = Data("2025-04-21"))
        Assert.Equal("Confraternização Universal", LFeriados(0).DesFeriado)
        ' 7 September at 15:30 still counts as a holiday, so the check ignores the time of day.
        Assert.True(Feriado.VerificaFeriado(Data("2025-09-07").AddHours(15.5)))
        Assert.False(Feriado.VerificaFeriado(Data("2025-09-08")))
        ' A second call for the same year must return the very same list instance, not an equal
        ' copy.
        Assert.Same(LFeriados, Feriado.GetFeriadosFixosAno(2025))
    End Sub

    ' Rótulo e enum de cada agrupamento, ida e volta; texto desconhecido cai em DIARIO.
    <Fact>
    Public Sub AgrupamentosIdaEVolta()
        Dim LTipos = Agrupamentos.Tipos
        ' Each label must survive label → enum → label unchanged.
        Assert.Equal(LTipos, LTipos.Select(Function(t) Agrupamentos.GetEnumDes(Agrupamentos.GetEnumType(t))))
        ' The seven labels must map to seven distinct enum values, so no two labels share a value.
        Assert.Equal(7, LTipos.Select(Function(t) Agrupamentos.GetEnumType(t)).Distinct().Count())
        Assert.Equal(AgrupamentoEnum.DIARIO, Agrupamentos.GetEnumType("diário"))
    End Sub

    ' Texto do sub-período e avanço (dias até o fim do sub-período) de cada agrupamento.
    <Theory>
    <InlineData(AgrupamentoEnum.DIARIO, "2024-02-10", "2024-02-10", "2024-12-31", "10/02/2024", 0)>
    <InlineData(AgrupamentoEnum.SEMANAL, "2024-02-07", "2024-02-11", "2024-12-31", "07/02/2024", 4)>
    <InlineData(AgrupamentoEnum.QUINZENAL, "2024-02-01", "2024-02-15", "2024-12-31", "1ª Quin fev 2024", 14)>
    <InlineData(AgrupamentoEnum.QUINZENAL, "2024-02-16", "2024-02-29", "2024-12-31", "2ª Quin fev 2024", 13)>
    <InlineData(AgrupamentoEnum.MENSAL, "2024-02-10", "2024-02-29", "2024-12-31", "fev 2024", 19)>
    <InlineData(AgrupamentoEnum.MENSAL, "2024-02-10", "2024-02-20", "2024-02-20", "fev 2024", 10)>
    <InlineData(AgrupamentoEnum.MENSAL, "2024-02-10", "2024-02-20", "2024-02-20 23:59", "fev 2024", 10)>
    <InlineData(AgrupamentoEnum.TRIMESTRAL, "2023-01-10", "2023-04-09", "2023-12-31", "jan 2023 \nabr 2023", 89)>
    <InlineData(AgrupamentoEnum.SEMESTRAL, "2024-01-01", "2024-06-30", "2024-12-31", "1º Sem 2024", 181)>
    <InlineData(AgrupamentoEnum.SEMESTRAL, "2024-07-01", "2024-10-15", "2024-10-15", "2º Sem 2024", 106)>
    <InlineData(AgrupamentoEnum.ANUAL, "2024-07-01", "2024-12-31", "2025-12-31", "2024", 183)>
    Public Sub SubPeriodoTextoEAvanco(ATipo As AgrupamentoEnum, AInicio As String, AFim As String, AFimGeral As String, ATexto As String, AAvanco As Integer)
        Assert.Equal(ATexto, ConsultaHelper.GetDesSubPeriodo(ATipo, Data(AInicio), Data(AFim)))
        ' The advance is counted in whole days from the start to the end of the sub-period, cut at
        ' the overall end. For MENSAL from 10 Feb 2024 this gives 29 − 10 = 19. With the overall
        ' end on 20 Feb it gives 10, and 20 Feb at 23:59 still gives 10. The TRIMESTRAL text holds
        ' a literal backslash and n, because VB strings have no escape sequences.
        Assert.Equal(AAvanco, ConsultaHelper.GetAvanco(Data(AInicio), Data(AFimGeral), ATipo))
    End Sub

    <Theory>
    <InlineData("Ação São José", "Acao Sao Jose")>
    <InlineData("ÁÉÍÓÚ àèìòù âêô ãõ Çç ü", "AEIOU aeiou aeo ao Cc u")>
    Public Sub RemoveAcentos(AValor As String, AEsperado As String)
        ' Accents come off while case stays, and Ç becomes C.
        Assert.Equal(AEsperado, TextUtils.RemoveAccents(AValor))
    End Sub

    ' Texto convertido pela cultura; tipo mapeado para DbType.
    <Fact>
    Public Sub ConverteTextoNoTipo()
        ' The text is in pt-BR form, with a dot for thousands and a comma for decimals.
        Assert.Equal(1234.56D, Util.ConvertObject("1.234,56", GetType(Decimal)))
        Assert.Equal(Data("2024-12-25"), Util.ConvertObject("25/12/2024", GetType(Date)))
        Assert.Equal(42, Util.ConvertObject("42", GetType(Integer)))
        ' For Double the expected result is the input text itself, not a number.
        Assert.Equal("4,2", Util.ConvertObject("4,2", GetType(Double)))
        ' Text that is not a number raises FormatException instead of returning a default.
        Assert.Throws(Of FormatException)(Function() Util.ConvertObject("abc", GetType(Integer)))
    End Sub

    <Theory>
    <InlineData(GetType(Integer), DbType.Int32)>
    <InlineData(GetType(Decimal), DbType.Decimal)>
    <InlineData(GetType(Date), DbType.Date)>
    <InlineData(GetType(Long), DbType.String)>
    Public Sub TipoParaDbType(AType As Type, AEsperado As DbType)
        ' Long is expected to map to DbType.String.
        Assert.Equal(AEsperado, Util.GetDbType(AType))
    End Sub

    ' Pasta aninhada criada, diretório de um caminho, nome limpo (o executável: RenveTra.Tests).
    <Fact>
    Public Sub CriaPastaAninhada()
        ' A GUID in the folder name keeps each run in its own temp folder.
        Dim LBase = IO.Path.Combine(IO.Path.GetTempPath(), "pathutils_" & Guid.NewGuid().ToString("N"))
        Try
            Dim LPasta = PathUtils.GetSubFolder(LBase, "Pelmelix Solutions", "Comandos Backup")
            Assert.True(IO.Directory.Exists(IO.Path.Combine(LBase, "Pelmelix Solutions", "Comandos Backup")))
            ' Calling again when the folders already exist must return the same path.
            Assert.Equal(LPasta, PathUtils.GetSubFolder(LBase, "Pelmelix Solutions", "Comandos Backup"))
        Finally
            ' A recursive delete in Finally removes the nested folders even when an assertion
            ' fails.
            IO.Directory.Delete(LBase, True)
        End Try
    End Sub

    <Theory>
    <InlineData("C:\dados\backup.sql", "C:\dados\")>
    <InlineData("C:\dados\dados", "C:\dados\")>
    <InlineData("C:\dados\", "C:\dados\")>
    <InlineData("C:\backup\bkp\bkp.bat\bkp.bat", "C:\backup\bkp\bkp.bat\")>
    Public Sub DiretorioDoCaminho(ACaminho As String, AEsperado As String)
        ' A last segment without a trailing backslash is dropped as a file name. This holds
        ' without an extension ("dados") and when it repeats its folder's name ("bkp.bat"). A
        ' trailing backslash is kept.
        Assert.Equal(AEsperado, PathUtils.ExtractDirectoryPath(ACaminho))
    End Sub

    <Fact>
    Public Sub LimpaNomeDeArquivo()
        ' Both the slash and the null character are expected to become spaces.
        Assert.Equal("backup 2024 01.sql", PathUtils.CleanFileName("backup/2024" & ChrW(0) & "01.sql"))
    End Sub

End Class
