Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelmelix.Lib.V01.Controls
Imports Pelmelix.Lib.V01.DB

''' <summary>
''' Controles que leem e gravam no banco (L20-L23, L25, L26) num Form sob Xvfb, contra o MariaDB:
''' cada teste cria a sua tabela (i7_ + marca) e as pessoas de tpessoa com a sua marca, e digita,
''' clica e escolhe como o usuário (mensagens de janela ao controle com o foco).
''' </summary>
Public Class DbControlsTests
    Implements IDisposable

    Private ReadOnly FMarca As String = "q" & Guid.NewGuid().ToString("N").Substring(0, 7)
    Private ReadOnly FTabela As String = "i7_" & FMarca
    Private ReadOnly FForm As New Form With {.Size = New Size(700, 400), .StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
    Private ReadOnly FPessoas As New List(Of Integer)

    Public Sub New()
        TestDatabase.Prepare()
        TestDatabase.Execute("CREATE TABLE " & FTabela & " (NidCor INT NOT NULL PRIMARY KEY, NomCor VARCHAR(60) NOT NULL, CodCor VARCHAR(10) NULL, SigCor VARCHAR(5) NULL)")
        For Each LCor In {"1|Verde|VD", "2|Azul|AZ", "3|Vermelho|VM", "4|Amarelo|AM", "5|Violeta|VI"}
            Dim LP = LCor.Split("|"c)
            TestDatabase.Execute("INSERT INTO " & FTabela & " (NidCor, NomCor, CodCor, SigCor) VALUES (@p0, @p1, @p2, @p3)", CInt(LP(0)), LP(1), LP(0).PadLeft(6, "0"c), LP(2))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        FForm.Dispose()
        TestDatabase.Execute("DROP TABLE IF EXISTS " & FTabela)
        TestDatabase.Execute("DELETE FROM tsequence WHERE NomSequence = @p0", FTabela)
        For Each LId In FPessoas
            TestDatabase.Execute("DELETE FROM tpessoa WHERE NidPessoa = @p0", LId)
        Next
    End Sub

    Private Sub Mostrar(ParamArray AControles() As Control)
        FForm.Controls.AddRange(AControles)
        FForm.Show()
        Application.DoEvents()
    End Sub

    Private Shared Sub Mensagem(AControle As Control, AMsg As Integer, AWParam As Integer, Optional ALParam As Integer = 0)
        GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(AControle,
            New Object() {Message.Create(AControle.Handle, AMsg, New IntPtr(AWParam), New IntPtr(ALParam))})
    End Sub

    ''' <summary>Digita como o teclado: KEYDOWN, CHAR e KEYUP por caractere.</summary>
    Private Shared Sub Teclar(AControle As Control, ATexto As String)
        AControle.Focus()
        For Each LC As Char In ATexto
            Dim LVk As Integer = AscW(Char.ToUpper(LC))
            Mensagem(AControle, &H100, LVk)
            Mensagem(AControle, &H102, AscW(LC))
            Mensagem(AControle, &H101, LVk)
            Application.DoEvents()
        Next
    End Sub

    Private Shared Sub Tecla(AControle As Control, AKey As Keys)
        Mensagem(AControle, &H100, AKey)
        Mensagem(AControle, &H101, AKey)
        Application.DoEvents()
    End Sub

    Private Shared Sub Clicar(AControle As Control)
        Mensagem(AControle, &H201, 1, (5 << 16) Or 5)
        Mensagem(AControle, &H202, 0, (5 << 16) Or 5)
        Application.DoEvents()
    End Sub

    Private Shared Function Textos(ACombo As ComboBox) As List(Of String)
        Return ACombo.Items.Cast(Of Object).Select(Function(i) ACombo.GetItemText(i)).ToList()
    End Function

    ' ---------------------------------------------------------------- L20
    <Fact>
    Public Sub L20_AutoComplete_DigitarTresLetrasListaEEscolhe()
        Dim LAuto As New AutoCompleteComboBox With {.TableName = FTabela, .ValueMember = "NidCor", .NumberOfKeys = 3, .Width = 300, .DropDownWidth = 300}
        LAuto.DisplayMembers.Add(New DisplayMember With {.Field = "NomCor", .PercentSize = 60})
        LAuto.DisplayMembers.Add(New DisplayMember With {.Field = "SigCor", .PercentSize = 40, .DisplayHeader = "Sigla"})
        Dim LAdd As Integer = 0
        AddHandler LAuto.AddButtonClick, Sub() LAdd += 1
        Mostrar(LAuto)
        Dim LCombo = LAuto.Controls.OfType(Of ComboBox)().Single()

        Teclar(LCombo, "Ve")
        Assert.Equal(0, LCombo.Items.Count)
        Teclar(LCombo, "r")
        Assert.True(LCombo.DroppedDown)
        Assert.Equal({"Verde", "Vermelho"}, Textos(LCombo))
        Assert.Equal("Ver", LCombo.Text)

        Tecla(LCombo, Keys.Down)
        Tecla(LCombo, Keys.Enter)
        Assert.Equal(3, LAuto.SelectedValue)

        LAuto.LoadData(5)
        Assert.Equal({"Violeta"}, Textos(LCombo))
        LAuto.LoadData("SELECT NidCor, NomCor, SigCor FROM " & FTabela & " WHERE SigCor LIKE 'A%' ORDER BY NomCor")
        Assert.Equal({"Amarelo", "Azul"}, Textos(LCombo))
        Assert.Equal(4, LAuto.SelectedValue)

        Clicar(LAuto.Controls.OfType(Of Button)().Single())
        Assert.Equal(1, LAdd)
    End Sub

    ' ---------------------------------------------------------------- L21
    <Fact>
    Public Sub L21_ComboBoxButtom_CarregaEmBrancoPrimeiroOrdenadoEBotao()
        Dim LCombo As New ComboBoxButtom With {.TableName = FTabela, .DisplayMember = "NomCor", .ValueMember = "NidCor"}
        Dim LCliques As New List(Of Object)
        AddHandler LCombo.OnButtonClick, Sub(s) LCliques.Add(s)
        Mostrar(LCombo)
        LCombo.CarregarItens()
        Assert.Equal({"", "Amarelo", "Azul", "Verde", "Vermelho", "Violeta"}, Textos(LCombo.ComboBox))

        LCombo.ComboBox.Focus()
        Tecla(LCombo.ComboBox, Keys.Down)
        Tecla(LCombo.ComboBox, Keys.Down)
        Assert.Equal("Azul", LCombo.Text)
        Assert.Equal(2, LCombo.SelectedValue)
        LCombo.SelectedIndex = 0
        Assert.Equal(0, LCombo.SelectedValue)

        Clicar(LCombo.Button)
        Assert.Equal({LCombo.Button}, LCliques)
    End Sub

    ' ---------------------------------------------------------------- L22
    <Theory>
    <InlineData("*")>
    <InlineData("NomCor;NidCor|SigCor")>
    Public Sub L22_SuggestAppend_ListaComCodigoEGravaODigitado(ACampos As String)
        TestDatabase.Execute("INSERT INTO tsequence (NomSequence, ValSequence) VALUES (@p0, 41)", FTabela)
        Dim LCombo As New ComboBoxSuggestAppend With {.Table = FTabela, .FieldNid = "NidCor", .FieldDisplay = "NomCor", .FieldCod = "CodCor", .FieldsTable = ACampos,
                                                       .FieldOrder = "NomCor", .Filter = New DBFilter("NomCor", "Azul", CompareOperator.Different)}
        Mostrar(LCombo)
        LCombo.InitializeComboBox()
        Assert.Equal({"", "Amarelo", "Verde", "Vermelho", "Violeta"}, Textos(LCombo.ComboBox))
        Assert.Equal(-1, LCombo.SelectedIndex)

        Teclar(LCombo.ComboBox, "Vermelho")
        Tecla(LCombo.ComboBox, Keys.Enter)
        Assert.False(LCombo.IsAppended())
        Assert.Equal(0, LCombo.SaveAppendedItem())

        LCombo.ComboBox.SelectAll()
        Teclar(LCombo.ComboBox, "Cinza")
        Tecla(LCombo.ComboBox, Keys.Enter)
        Assert.True(LCombo.IsAppended())
        Dim LNid = LCombo.SaveAppendedItem()
        Assert.Equal(LNid, CInt(TestDatabase.Scalar("SELECT ValSequence FROM tsequence WHERE NomSequence = @p0", FTabela)))
        Assert.Equal(42, LNid)
        Assert.Equal("Cinza|000042", TestDatabase.Scalar("SELECT CONCAT(NomCor, '|', CodCor) FROM " & FTabela & " WHERE NidCor = @p0", LNid))
    End Sub

End Class
