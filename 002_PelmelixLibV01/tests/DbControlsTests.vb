Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelmelix.Lib.V01.Controls
Imports Pelmelix.Lib.V01.DB

''' <summary>
''' Controles que leem e gravam no banco num Form sob Xvfb, contra o MariaDB:
''' cada teste cria a sua tabela (teste_ + marca) e as pessoas de tpessoa com a sua marca, e digita,
''' clica e escolhe como o usuário (mensagens de janela ao controle com o foco).
''' </summary>
Public Class DbControlsTests
    Implements IDisposable

    ''' <summary>
    ''' Eight-character mark: "q" plus the first seven hex digits of a new GUID. It prefixes the
    ''' table name, the second table and every person name, so rows from parallel runs or other
    ''' tests never match this test's searches.
    ''' </summary>
    Private ReadOnly FMarca As String = "q" & Guid.NewGuid().ToString("N").Substring(0, 7)
    Private ReadOnly FTabela As String = "teste_" & FMarca
    ''' <summary>
    ''' Manual start position makes the form honour Location (0,0); the 700x400 size leaves room for
    ''' the drop-down lists and the drawn items.
    ''' </summary>
    Private ReadOnly FForm As New Form With {.Size = New Size(700, 400), .StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
    ''' <summary>
    ''' Every tpessoa id this test creates, both from NovasPessoas and from SalvarInfo, so Dispose
    ''' can delete them.
    ''' </summary>
    Private ReadOnly FPessoas As New List(Of Integer)

    ''' <summary>
    ''' Runs before each test: creates the colour table and seeds five colours, so every test starts
    ''' from the same five rows.
    ''' </summary>
    Public Sub New()
        TestDatabase.Prepare()
        TestDatabase.Execute("CREATE TABLE " & FTabela & " (NidCor INT NOT NULL PRIMARY KEY, NomCor VARCHAR(60) NOT NULL, CodCor VARCHAR(10) NULL, SigCor VARCHAR(5) NULL)")
        For Each LCor In {"1|Verde|VD", "2|Azul|AZ", "3|Vermelho|VM", "4|Amarelo|AM", "5|Violeta|VI"}
            Dim LP = LCor.Split("|"c)
            ' "3|Vermelho|VM" becomes NidCor 3, NomCor "Vermelho", CodCor "000003" (the id padded
            ' to six digits) and SigCor "VM".
            TestDatabase.Execute("INSERT INTO " & FTabela & " (NidCor, NomCor, CodCor, SigCor) VALUES (@p0, @p1, @p2, @p3)", CInt(LP(0)), LP(1), LP(0).PadLeft(6, "0"c), LP(2))
        Next
    End Sub

    ''' <summary>
    ''' Disposes the form before touching the database. The testedoc_ table exists only after the
    ''' join test, so IF EXISTS keeps the drop from failing elsewhere. The tsequence row is keyed by
    ''' the table name, as in the SuggestAppend test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        FForm.Dispose()
        TestDatabase.Execute("DROP TABLE IF EXISTS " & FTabela & ", testedoc_" & FMarca)
        TestDatabase.Execute("DELETE FROM tsequence WHERE NomSequence = @p0", FTabela)
        For Each LId In FPessoas
            TestDatabase.Execute("DELETE FROM tpessoa WHERE NidPessoa = @p0", LId)
        Next
    End Sub

    ''' <summary>
    ''' Reads each item through GetItemText, so the result is the text the control shows
    ''' (DisplayMember applied), in list order.
    ''' </summary>
    Private Shared Function Textos(ACombo As ComboBox) As List(Of String)
        Return ACombo.Items.Cast(Of Object).Select(Function(i) ACombo.GetItemText(i)).ToList()
    End Function

    ' ----------------------------------------------------------------
    <Fact>
    Public Sub AutoComplete_DigitarTresLetrasListaEEscolhe()
        ' NumberOfKeys 3 means no query until the third character; the two DisplayMembers split
        ' the drop-down width 60/40.
        Dim LAuto As New AutoCompleteComboBox With {.TableName = FTabela, .ValueMember = "NidCor", .NumberOfKeys = 3, .Width = 300, .DropDownWidth = 300}
        LAuto.DisplayMembers.Add(New DisplayMember With {.Field = "NomCor", .PercentSize = 60})
        LAuto.DisplayMembers.Add(New DisplayMember With {.Field = "SigCor", .PercentSize = 40, .DisplayHeader = "Sigla"})
        Dim LAdd As Integer = 0
        AddHandler LAuto.AddButtonClick, Sub() LAdd += 1
        Mostrar(FForm, LAuto)
        Dim LCombo = LAuto.Controls.OfType(Of ComboBox)().Single()

        ' Two characters are below NumberOfKeys, so the list stays empty.
        Teclar(LCombo, "Ve")
        Assert.Equal(0, LCombo.Items.Count)
        ' The third key makes "Ver", which loads Verde and Vermelho and opens the list without
        ' replacing the typed text.
        Teclar(LCombo, "r")
        Assert.True(LCombo.DroppedDown)
        Assert.Equal({"Verde", "Vermelho"}, Textos(LCombo))
        Assert.Equal("Ver", LCombo.Text)

        ' One Down then Enter lands on Vermelho, the second listed item, whose key is 3.
        Tecla(LCombo, Keys.Down)
        Tecla(LCombo, Keys.Enter)
        Assert.Equal(3, LAuto.SelectedValue)

        ' With an integer, LoadData loads only the row with that key: 5 gives Violeta alone.
        LAuto.LoadData(5)
        Assert.Equal({"Violeta"}, Textos(LCombo))
        ' With a SQL string, LoadData replaces the list with that query's rows in its order. The
        ' first row, Amarelo (4), becomes the selected value.
        LAuto.LoadData("SELECT NidCor, NomCor, SigCor FROM " & FTabela & " WHERE SigCor LIKE 'A%' ORDER BY NomCor")
        Assert.Equal({"Amarelo", "Azul"}, Textos(LCombo))
        Assert.Equal(4, LAuto.SelectedValue)

        ' The control's only Button raises AddButtonClick exactly once per click.
        Clicar(LAuto.Controls.OfType(Of Button)().Single())
        Assert.Equal(1, LAdd)
    End Sub

    ' ----------------------------------------------------------------
    <Fact>
    Public Sub ComboBoxButtom_CarregaEmBrancoPrimeiroOrdenadoEBotao()
        ' CarregarItens fills from TableName with a blank first item, then the names sorted
        ' alphabetically, not by key.
        Dim LCombo As New ComboBoxButtom With {.TableName = FTabela, .DisplayMember = "NomCor", .ValueMember = "NidCor"}
        Dim LCliques As New List(Of Object)
        AddHandler LCombo.OnButtonClick, Sub(s) LCliques.Add(s)
        Mostrar(FForm, LCombo)
        LCombo.CarregarItens()
        Assert.Equal({"", "Amarelo", "Azul", "Verde", "Vermelho", "Violeta"}, Textos(LCombo.ComboBox))

        LCombo.ComboBox.Focus()
        ' From the blank item, two Downs reach index 2, Azul, whose key is 2.
        Tecla(LCombo.ComboBox, Keys.Down)
        Tecla(LCombo.ComboBox, Keys.Down)
        Assert.Equal("Azul", LCombo.Text)
        Assert.Equal(2, LCombo.SelectedValue)
        ' The blank item yields SelectedValue 0, not Nothing.
        LCombo.SelectedIndex = 0
        Assert.Equal(0, LCombo.SelectedValue)

        Clicar(LCombo.Button)
        ' OnButtonClick passes the Button itself as its argument.
        Assert.Equal({LCombo.Button}, LCliques)
    End Sub

    ' ----------------------------------------------------------------
    <Theory>
    <InlineData("*")>
    <InlineData("NomCor;NidCor|SigCor")>
    <InlineData("NidCor,NomCor,SigCor,NomCorCurto")>
    Public Sub SuggestAppend_ListaComCodigoEGravaODigitado(ACampos As String)
        ' Seeds the sequence for this table at 41, so the next saved key must be 42.
        TestDatabase.Execute("INSERT INTO tsequence (NomSequence, ValSequence) VALUES (@p0, 41)", FTabela)
        ' Adds the column the third InlineData names. The three field lists ("*", ";" and "|"
        ' separators, commas) must all give the same list.
        TestDatabase.Execute("ALTER TABLE " & FTabela & " ADD NomCorCurto VARCHAR(10) NULL")
        ' The Different filter drops Azul. FieldOrder sorts by name, and a blank item comes first.
        Dim LCombo As New ComboBoxSuggestAppend With {.Table = FTabela, .FieldNid = "NidCor", .FieldDisplay = "NomCor", .FieldCod = "CodCor", .FieldsTable = ACampos,
                                                       .FieldOrder = "NomCor", .Filter = New DBFilter("NomCor", "Azul", CompareOperator.Different)}
        Mostrar(FForm, LCombo)
        LCombo.InitializeComboBox()
        Dim LLargura = LCombo.Width
        Assert.Equal({"", "Amarelo", "Verde", "Vermelho", "Violeta"}, Textos(LCombo.ComboBox))
        ' After initialization nothing is selected, not even the blank item.
        Assert.Equal(-1, LCombo.SelectedIndex)

        ' Typing an existing name is a match, not an append, so SaveAppendedItem writes nothing
        ' and returns 0.
        Teclar(LCombo.ComboBox, "Vermelho")
        Tecla(LCombo.ComboBox, Keys.Enter)
        Assert.False(LCombo.IsAppended())
        Assert.Equal(0, LCombo.SaveAppendedItem())

        ' SelectAll makes the typed "Cinza" replace "Vermelho" instead of extending it.
        LCombo.ComboBox.SelectAll()
        Teclar(LCombo.ComboBox, "Cinza")
        Tecla(LCombo.ComboBox, Keys.Enter)
        Assert.True(LCombo.IsAppended())
        ' SaveAppendedItem takes the key from tsequence (41 to 42), advances it, and stores CodCor
        ' as the key padded to six digits: "000042".
        Dim LNid = LCombo.SaveAppendedItem()
        Assert.Equal(LNid, CInt(TestDatabase.Scalar("SELECT ValSequence FROM tsequence WHERE NomSequence = @p0", FTabela)))
        Assert.Equal(42, LNid)
        Assert.Equal("Cinza|000042", TestDatabase.Scalar("SELECT CONCAT(NomCor, '|', CodCor) FROM " & FTabela & " WHERE NidCor = @p0", LNid))

        ' Recarregada, a lista traz o novo item e o controle mantém a largura
        LCombo.InitializeComboBox()
        Assert.Contains("Cinza", Textos(LCombo.ComboBox))
        Assert.Equal(LLargura, LCombo.Width)
    End Sub

    ' ----------------------------------------------------------------
    Private Shared FProximaPessoa As Integer = 1700000000 + New Random().Next(0, 100000) * 1000

    ''' <summary>Pessoas "marca nome" em tpessoa, com ids desta execução.</summary>
    Private Function NovasPessoas(ParamArray ANomes() As String) As Integer()
        ' The Shared counter starts at 1,700,000,000 plus a random multiple of 1000 (at most
        ' 1,799,999,000) and only grows within a run, staying far below Int32.MaxValue. Each name
        ' is stored as "mark name".
        Return ANomes.Select(Function(n)
                                 FProximaPessoa += 1
                                 FPessoas.Add(FProximaPessoa)
                                 TestDatabase.Execute("INSERT INTO tpessoa (NidPessoa, NomPessoa) VALUES (@p0, @p1)", FProximaPessoa, FMarca & " " & n)
                                 Return FProximaPessoa
                             End Function).ToArray()
    End Function

    <Fact>
    Public Sub ComboBoxPessoa_DigitarCarregaEscolheConfereESalva()
        ' NumberOfKeys is the mark length plus 3 (8 + 3 = 11), so the search fires on exactly mark
        ' + " Ma". Ana never matches.
        Dim LIds = NovasPessoas("Maria", "Marcos", "Ana")
        Dim LPessoa As New ComboBoxPessoa With {.NumberOfKeys = FMarca.Length + 3}
        Mostrar(FForm, LPessoa)
        LPessoa.InitializeComboBox()

        Teclar(LPessoa.ComboBox, FMarca & " Ma")
        Assert.Equal({FMarca & " Maria", FMarca & " Marcos"}, Textos(LPessoa.ComboBox))
        Assert.Equal(FMarca & " Ma", LPessoa.Texto)
        ' The typed text matches two names by prefix and none exactly, so the person counts as not
        ' registered.
        Assert.Equal(2, LPessoa.NumCoincidencias())
        Assert.Equal(0, LPessoa.NumIgualdades())
        Assert.False(LPessoa.IsCadastrado())

        ' Two Downs select Marcos. Value, Texto and the DataRow's NidPessoa then agree, and the
        ' text now equals one name exactly.
        Tecla(LPessoa.ComboBox, Keys.Down)
        Tecla(LPessoa.ComboBox, Keys.Down)
        Assert.Equal(LIds(1), LPessoa.Value)
        Assert.Equal(FMarca & " Marcos", LPessoa.Texto)
        Assert.Equal(LIds(1), LPessoa.DataRow("NidPessoa"))
        Assert.Equal(1, LPessoa.NumIgualdades())
        Assert.True(LPessoa.IsCadastrado())

        ' Loads a person straight by key, without typing.
        LPessoa.CarregaPessoaByNid(LIds(2))
        Assert.Equal(LIds(2), LPessoa.Value)
        Assert.Equal(FMarca & " Ana", LPessoa.Texto)

        ' The text has a trailing space. SalvarInfo stores it trimmed, as asserted below, and
        ' returns the new key.
        LPessoa.Texto = FMarca & " Zélia "
        Assert.Equal(0, LPessoa.NumCoincidencias())
        Assert.False(LPessoa.IsCadastrado())
        ' Reads the tpessoa sequence before saving; with no row it counts as 0. The new key must
        ' exceed it.
        Dim LAntes = CInt(If(TestDatabase.Scalar("SELECT ValSequence FROM tsequence WHERE NomSequence = 'tpessoa'"), 0))
        Dim LNova = LPessoa.SalvarInfo()
        ' Registered for cleanup before the assertions, so a failure still removes the row.
        FPessoas.Add(LNova)
        Assert.True(LNova > LAntes)
        Assert.Equal(FMarca & " Zélia", TestDatabase.Scalar("SELECT NomPessoa FROM tpessoa WHERE NidPessoa = @p0", LNova))
        LPessoa.Texto = FMarca & " Zélia"
        Assert.True(LPessoa.IsCadastrado())
    End Sub

    <Fact>
    Public Sub ComboBoxPessoa_BuscaOTextoDigitadoComATeclaFinal()
        NovasPessoas("Joana", "Jonas", "Júlia")
        Dim LPessoa As New ComboBoxPessoa With {.NumberOfKeys = FMarca.Length + 3, .HabilitarInsertButton = True}
        Mostrar(FForm, LPessoa)
        ' Calling InitializeComboBox twice must not change the width.
        LPessoa.InitializeComboBox()
        Dim LLargura = LPessoa.Width
        LPessoa.InitializeComboBox()
        Assert.Equal(LLargura, LPessoa.Width)

        ' At 11 characters the search lists Joana and Jonas; Júlia is excluded.
        Teclar(LPessoa.ComboBox, FMarca & " Jo")
        Assert.Equal({FMarca & " Joana", FMarca & " Jonas"}, Textos(LPessoa.ComboBox))
        ' Depois da busca, as letras seguintes vão para o fim do texto
        Teclar(LPessoa.ComboBox, "na")
        Assert.Equal(FMarca & " Jona", LPessoa.Texto)
    End Sub

    ''' <summary>Desenha o item AIndex da lista num bitmap do tamanho do item; diz se há tinta nas colunas AXs.</summary>
    Private Shared Function TintaNoItem(ACombo As ComboBox, AIndex As Integer, AXs As IEnumerable(Of Integer)) As Boolean
        ' Draws one item into a white bitmap as wide as the combo and 16 px high. OnDrawItem is
        ' protected, so it is invoked through reflection. Any pixel in the given columns with red
        ' below 128 counts as ink. The columns must lie inside the combo's width.
        Using LBmp As New Bitmap(ACombo.Width, 16), LG = Graphics.FromImage(LBmp)
            LG.Clear(Color.White)
            GetType(ComboBox).GetMethod("OnDrawItem", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ACombo,
                New Object() {New DrawItemEventArgs(LG, ACombo.Font, New Rectangle(0, 0, ACombo.Width, 16), AIndex, DrawItemState.None)})
            Return AXs.Any(Function(x) Enumerable.Range(0, 16).Any(Function(y) LBmp.GetPixel(x, y).R < 128))
        End Using
    End Function

    <Fact>
    Public Sub ComboBoxPessoa_JuncaoEEtiquetaDoDiferenciador()
        ' Maria gets a CPF, Marcos an empty string, and Mário no row in the joined table.
        Dim LIds = NovasPessoas("Maria", "Marcos", "Mário")
        TestDatabase.Execute("CREATE TABLE testedoc_" & FMarca & " (NidDocPessoa INT NOT NULL PRIMARY KEY, DesCpf VARCHAR(20) NULL)")
        TestDatabase.Execute("INSERT INTO testedoc_" & FMarca & " VALUES (@p0, '12345678900'), (@p1, '')", LIds(0), LIds(1))
        ' Joins tpessoa.NidPessoa to NidDocPessoa and draws DesCpf with the "CPF " label as the
        ' differentiator.
        Dim LPessoa As New ComboBoxPessoa With {.NumberOfKeys = FMarca.Length + 3, .TableJoin = "testedoc_" & FMarca, .FieldJoinMaster = "NidPessoa",
                                                .FieldJoinDetail = "NidDocPessoa", .CampoDiferenciador = "DesCpf", .EtiquetaDiferenciador = "CPF "}
        Mostrar(FForm, LPessoa)
        LPessoa.InitializeComboBox()

        Teclar(LPessoa.ComboBox, FMarca & " Ma")
        Assert.Equal({FMarca & " Maria", FMarca & " Marcos"}, Textos(LPessoa.ComboBox))
        ' The right-hand band of the item runs from 120 px before the right edge for 100 px; at
        ' width 300 that is columns 180 to 279.
        Dim LDireita = Enumerable.Range(LPessoa.ComboBox.Width - 15 * 8, 15 * 8 - 20)
        ' Maria's CPF is drawn in that band. Marcos's empty CPF leaves it blank, yet his name
        ' still inks the first 60 columns.
        Assert.True(TintaNoItem(LPessoa.ComboBox, 0, LDireita))
        Assert.False(TintaNoItem(LPessoa.ComboBox, 1, LDireita))
        Assert.True(TintaNoItem(LPessoa.ComboBox, 1, Enumerable.Range(0, 60)))

        ' Listas de junção desiguais: o erro chega a quem inicializa
        Dim LDesigual As New ComboBoxPessoa With {.TableJoin = "testedoc_" & FMarca, .FieldJoinMaster = "NidPessoa;NomPessoa", .FieldJoinDetail = "NidDocPessoa"}
        ' Two master fields against one detail field make the error surface from
        ' InitializeComboBox; this control is never shown.
        Assert.Throws(Of IndexOutOfRangeException)(Sub() LDesigual.InitializeComboBox())
    End Sub

    ' ----------------------------------------------------------------
    <Fact>
    Public Sub ValueComboBox_PopulaPorTabelaEPorConsultaComEmBranco()
        Dim LCombo As New ValueComboBox With {.Width = 200}
        Mostrar(FForm, LCombo)

        ' Popula by table: display field, value field, and a leading blank item.
        LCombo.Popula(FTabela, "NomCor", "NidCor", AAddRegistroVazio:=True)
        Assert.Equal({"", "Amarelo", "Azul", "Verde", "Vermelho", "Violeta"}, Textos(LCombo))
        LCombo.Focus()
        ' The blank item's value is Nothing, not 0; the next Down reaches Amarelo, key 4.
        Tecla(LCombo, Keys.Down)
        Assert.Null(LCombo.SelectedItemValue)
        Tecla(LCombo, Keys.Down)
        Assert.Equal(4, LCombo.SelectedItemValue)
        Assert.Equal("Amarelo", LCombo.Text)

        ' The fourth argument is the ORDER BY text: keys 5 down to 1 give the abbreviations VI,
        ' AM, VM, AZ, VD.
        LCombo.Popula(FTabela, "SigCor", "NidCor", "NidCor DESC")
        Assert.Equal({"VI", "AM", "VM", "AZ", "VD"}, Textos(LCombo))

        ' The query builder keeps names starting with "V", sorted by name, so Azul and Amarelo are
        ' excluded.
        Dim LConsulta As New DBQueryBuilder(FTabela)
        LConsulta.AddFilter("NomCor", "V", CompareOperator.Starts)
        LConsulta.AddSort("NomCor")
        LCombo.Popula(LConsulta, "NomCor", "NidCor")
        Assert.Equal({"Verde", "Vermelho", "Violeta"}, Textos(LCombo))
        ' This overload builds each item's text from its row, e.g. "VD - Verde", and still adds
        ' the blank first.
        LCombo.Popula(LConsulta, "NidCor", Function(r) r("SigCor") & " - " & r("NomCor"), AAddRegistroVazio:=True)
        Assert.Equal({"", "VD - Verde", "VM - Vermelho", "VI - Violeta"}, Textos(LCombo))
        ' Setting the value selects the item whose value matches, so the text follows.
        LCombo.SelectedItemValue = 3
        Assert.Equal("VM - Vermelho", LCombo.Text)
    End Sub

    ' ----------------------------------------------------------------
    ''' <summary>A subclasse do programa: busca a linha pela coluna chave ao validar a caixa.</summary>
    Private Class SelecaoDeCores
        Inherits ComboSelectionEntity
        ''' <summary>
        ''' The key lookup reads this table; it is set once in the constructor.
        ''' </summary>
        Private ReadOnly FTabela As String

        Public Sub New(ATabela As String)
            FTabela = ATabela
            ' The two DataColumns define the rows the selection keeps: key and name.
            ConfigDataTable({New DataColumn("NidCor", GetType(Integer)), New DataColumn("NomCor", GetType(String))})
        End Sub

        ''' <summary>
        ''' On validation, GetDataRow looks up the typed text as NidCor in the table.
        ''' </summary>
        Private Sub Validando(sender As Object) Handles MyBase.ComboEditValidating
            GetDataRow(FTabela, "NidCor")
        End Sub

        Public ReadOnly Property Botao(ATexto As String) As Button
            Get
                ' Picks a button by caption. Single throws if none, or more than one, has that
                ' text.
                Return pnlButtons.Controls.OfType(Of Button)().Single(Function(b) b.Text = ATexto)
            End Get
        End Property
    End Class

    <Fact>
    Public Sub ComboSelectionEntity_ChaveDigitadaPoeALinhaNaLista()
        Dim LSel As New SelecaoDeCores(FTabela)
        Mostrar(FForm, LSel)

        ' Typing a key and clicking ">" adds its row. After two adds the list holds 3 and 5 with
        ' their names, and the edit box is cleared.
        Teclar(LSel.ComboEdit.TextBox, "3")
        Clicar(LSel.Botao(">"))
        Teclar(LSel.ComboEdit.TextBox, "5")
        Clicar(LSel.Botao(">"))
        Assert.Equal({3, 5}, LSel.GetList())
        Assert.Equal({"Vermelho", "Violeta"}, LSel.DataTable.Rows.Cast(Of DataRow).Select(Function(r) r("NomCor")))
        Assert.Equal("", LSel.ComboEdit.TextBox.Text)

        ' Key 99 has no row, so ChosenRow stays Nothing and the list is unchanged.
        Teclar(LSel.ComboEdit.TextBox, "99")
        Clicar(LSel.Botao(">"))
        Assert.Null(LSel.ChosenRow)
        Assert.Equal({3, 5}, LSel.GetList())
        ' The filter text lists a 0 before the chosen keys: "NidCor IN(0,3,5)".
        Assert.Equal("NidCor IN(0,3,5)", LSel.GetSQLFilter("NidCor"))
    End Sub

End Class
