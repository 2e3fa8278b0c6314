Imports System.ComponentModel
Imports System.Drawing
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Pelmelix.Lib.V01.Controls

''' <summary>
''' Controles sem banco num Form, sob Xvfb, com teclas e cliques mandados como
''' mensagens de janela (WM_KEYDOWN/WM_CHAR/WM_KEYUP, WM_LBUTTONDOWN/UP) ao controle com o foco.
''' </summary>
Public Class ControlsTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own form, because xUnit builds a new instance of the class for every
    ''' test. The size keeps the spare box at the bottom right on the form, away from the controls
    ''' placed near the top left.
    ''' </summary>
    Private ReadOnly FForm As New Form With {.Size = New Size(700, 500)}
    ''' <summary>
    ''' This second focusable control is where Sair sends the focus. Taking focus away makes the
    ''' control under test leave, and several tests rely on that to trigger formatting, masking or
    ''' clearing on leave.
    ''' </summary>
    Private ReadOnly FOutro As New TextBox With {.Location = New Point(600, 440)}

    Public Sub New()
        FForm.Controls.Add(FOutro)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing the form also disposes every control the tests added to it, FOutro included.
        FForm.Dispose()
    End Sub

    ''' <summary>
    ''' Calls a non-public instance method by name through reflection. The overload is picked by the
    ''' runtime types of the arguments, so every argument must be non-null. OnDrawItem is invoked
    ''' this way with a hand-built DrawItemEventArgs.
    ''' </summary>
    Private Shared Sub Protegido(AAlvo As Object, ANome As String, ParamArray AArgs() As Object)
        AAlvo.GetType().GetMethod(ANome, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing,
                                  AArgs.Select(Function(a) a.GetType()).ToArray(), Nothing).Invoke(AAlvo, AArgs)
    End Sub

    Private Sub Sair()
        FOutro.Focus()
        ' Processes the queued focus messages, so the leave handlers of the control under test
        ' have run before the next assertion reads its state.
        Application.DoEvents()
    End Sub

    ' ----------------------------------------------------------------
    <Fact>
    Public Sub DateTextBox_OitoDigitosDaoBindingDataEEvento()
        ' LEventos counts each OnBindingDataChanged. The asserts expect one raise for every
        ' committed date, whether it is valid or not.
        Dim LData As New DateTextBox, LEventos As Integer = 0
        AddHandler LData.OnBindingDataChanged, Sub() LEventos += 1
        Mostrar(FForm, LData)

        ' Eight digits fill the day, month and year parts of the mask: "25122023" reads as day 25,
        ' month 12, year 2023.
        Teclar(LData.MaskedBox, "25122023")
        Assert.Equal(New Date(2023, 12, 25), LData.BindingData)
        Assert.Equal(1, LEventos)

        ' Selecting everything first makes the next digits overwrite the whole mask instead of
        ' being added after the current date.
        LData.MaskedBox.SelectAll()
        ' There is no 31 February, so BindingData becomes Date.MinValue. The change is still
        ' raised, which takes the count to 2.
        Teclar(LData.MaskedBox, "31022023")
        Assert.Equal(Date.MinValue, LData.BindingData)
        Assert.Equal(2, LEventos)

        ' Setting BindingData writes the date back into the mask, day first and digits only: 2
        ' January 2024 gives "02012024".
        LData.BindingData = New Date(2024, 1, 2)
        Assert.Equal("02012024", LData.MaskedBox.Text)
    End Sub

    <Fact>
    Public Sub CalendarTextBox_CalendarioDataInvalidaEF2()
        Dim LCal As New CalendarTextBox With {.LockOnKeyPress = True}, LEventos As Integer = 0
        AddHandler LCal.OnBindingDataChanged, Sub() LEventos += 1
        Mostrar(FForm, LCal)

        ' The picker is the single DateTimePicker among the control's children. Single fails
        ' unless there is exactly one.
        Dim LPicker = LCal.Controls.OfType(Of DateTimePicker)().Single()
        ' Setting the picker value flows into BindingData and into the mask. This is the first
        ' change event.
        LPicker.Value = New Date(2024, 3, 15)
        Assert.Equal(New Date(2024, 3, 15), LCal.BindingData)
        Assert.Equal("15032024", LCal.MaskedBox.Text)

        LCal.MaskedBox.SelectAll()
        ' A typed date flows the other way, into the picker, and raises the second event. Reading
        ' Value.Date ignores any time part the picker keeps.
        Teclar(LCal.MaskedBox, "10112022")
        Assert.Equal(New Date(2022, 11, 10), LCal.BindingData)
        Assert.Equal(New Date(2022, 11, 10), LPicker.Value.Date)
        Assert.Equal(2, LEventos)

        LCal.MaskedBox.SelectAll()
        Teclar(LCal.MaskedBox, "31022023")
        ' Lets queued messages run before the field is read after an invalid date.
        Application.DoEvents()
        LCal.MaskedBox.SelectAll()
        ' Trimming spaces and slashes reduces a mask with no digits to "", so this assert checks
        ' that no digit is left.
        Assert.Equal("", LCal.MaskedBox.SelectedText.Trim(" "c, "/"c))
        Assert.Equal(Date.MinValue, LCal.BindingData)

        ' The first F2 makes the box read-only and disables the picker. The second F2 makes it
        ' editable again.
        Tecla(LCal.MaskedBox, Keys.F2)
        Assert.True(LCal.ReadOnly)
        Assert.False(LPicker.Enabled)
        Tecla(LCal.MaskedBox, Keys.F2)
        Assert.False(LCal.ReadOnly)
    End Sub

    <Fact>
    Public Sub CalendarTextBoxTravadoEDateTextBoxSoLeituraNaoAceitamDigitos()
        Dim LCal As New CalendarTextBox With {.LockOnKeyPress = True}
        Dim LData As New DateTextBox With {.Top = 40, .ReadOnly = True}
        ' Both controls go on the form at once. The date box sits 40 pixels lower so the two do
        ' not overlap.
        Mostrar(FForm, LCal, LData)
        LCal.BindingData = New Date(2024, 3, 15)

        ' After F2 the calendar box is read-only, so the digits typed next must leave the date at
        ' 15 March 2024.
        Tecla(LCal.MaskedBox, Keys.F2)
        LCal.MaskedBox.SelectAll()
        Teclar(LCal.MaskedBox, "01012000")
        Assert.Equal(New Date(2024, 3, 15), LCal.BindingData)
        ' A DateTextBox created with ReadOnly = True takes no digits, so its mask trims down to
        ' "".
        Teclar(LData.MaskedBox, "01012000")
        Assert.Equal("", LData.MaskedBox.Text.Trim(" "c, "/"c))
    End Sub

    ' ----------------------------------------------------------------
    <Fact>
    Public Sub DecimalTextBox_FiltraTeclasCasasSinalEFormataAoSair()
        ' LRecusadas collects each character that OnDecimalKeyPress reports as handled, which is
        ' how a refused key shows up.
        Dim LDec As New DecimalTextBox With {.AllowNegative = True}, LRecusadas As New List(Of Char)
        AddHandler LDec.OnDecimalKeyPress, Sub(s, e) If e.Handled Then LRecusadas.Add(e.KeyChar)
        Dim LFonte As New DataTable
        LFonte.Columns.Add("Valor", GetType(Decimal))
        LFonte.Rows.Add(98765.432D)
        ' Binding BindingDecimal to the Valor column makes the table both the source of the first
        ' text and the place the value is written back to on leave.
        LDec.DataBindings.Add("BindingDecimal", LFonte, "Valor")
        Mostrar(FForm, LDec)
        ' 98765.432 is shown with dot thousands separators, a comma decimal point and two
        ' decimals, so the third decimal is dropped: "98.765,43".
        Assert.Equal("98.765,43", LDec.Text)

        LDec.TextBox.SelectAll()
        ' Trace: "1" is kept, "a" refused, "234" kept, "," starts the decimals, "56" fill both
        ' places, and "7" is refused as a third decimal. "-" is reported as handled, yet the text
        ' still ends up negative: "-1234,56".
        Teclar(LDec.TextBox, "1a234,567-")
        ' Ctrl+C, Ctrl+X e Ctrl+Z chegam como os caracteres 3, 24 e 26 e não são recusados.
        For Each LCtrl In {3, 24, 26}
            Mensagem(LDec.TextBox, &H102, LCtrl)
        Next
        Assert.Equal("-1234,56", LDec.Text)
        Assert.Equal({"a"c, "7"c, "-"c}, LRecusadas)
        ' Leaving adds the thousands separator and pushes -1234.56 into the bound DataTable row.
        Sair()
        Assert.Equal("-1.234,56", LDec.Text)
        Assert.Equal(-1234.56D, LFonte.Rows(0)("Valor"))
    End Sub

    <Fact>
    Public Sub ControlEnabledDecimalBox_PontoViraVirgulaEFormataAoSair()
        Dim LDec As New ControlEnabledDecimalBox
        Mostrar(FForm, LDec)

        ' Trace: "12" is kept and "x" dropped. The first "." becomes ",", and the second is
        ' dropped because a separator is already there. "5" and "9" fill the two decimals, "1" is
        ' dropped, and "-" makes the value negative: "-12,59".
        Teclar(LDec.TextBox, "12x.5.91-")
        Assert.Equal("-12,59", LDec.Text)
        Sair()
        Assert.Equal("-12,59", LDec.Text)
        Assert.Equal(-12.59D, LDec.BindingDecimal)

        ' With zero decimal places the comma is not taken, so "7,5" becomes "75".
        LDec.CasasDecimais = 0
        LDec.Text = ""
        Teclar(LDec.TextBox, "7,5")
        Assert.Equal("75", LDec.Text)
    End Sub

    ' ----------------------------------------------------------------
    <Theory>
    <InlineData("12345678901", Document.CPF, "123.456.789-01", False)>
    <InlineData("12345678000195", Document.CNPJ, "12.345.678/0001-95", False)>
    <InlineData("1234a5", Document.Nulo, "12345", True)>
    Public Sub DocTextBox_MascaraPeloNumeroDeDigitos(ADigitado As String, ATipo As Document, AMostrado As String, AErro As Boolean)
        ' On leave the mask follows the digit count. Eleven digits give CPF and fourteen give
        ' CNPJ. Any other count gives Nulo with HasError set, as with the five digits left once
        ' "a" is dropped.
        Dim LDoc As New DocTextBox
        Mostrar(FForm, LDoc)

        Teclar(LDoc.MaskedBox, ADigitado)
        Sair()
        Assert.Equal(ATipo, LDoc.DocType)
        Assert.Equal(AErro, LDoc.HasError)
        ' Text holds only the digits, whatever mask is on display.
        Assert.Equal(ADigitado.Replace("a", ""), LDoc.Text)
        ' When the control has a mask provider, its display string shows the formatted document;
        ' otherwise the plain Text is compared.
        Assert.Equal(AMostrado, If(LDoc.MaskedBox.MaskedTextProvider?.ToDisplayString(), LDoc.MaskedBox.Text))

        ' Voltar ao campo tira a máscara; sair de novo a põe outra vez
        LDoc.MaskedBox.Focus()
        Application.DoEvents()
        Assert.Equal(ADigitado.Replace("a", ""), LDoc.Text)
        Sair()
        Assert.Equal(ATipo, LDoc.DocType)
    End Sub

    <Fact>
    Public Sub DocTextBox_CopiaSoOsDigitos()
        Dim LDoc As New DocTextBox
        Mostrar(FForm, LDoc)
        ' Setting Text directly applies the mask as well: 14 digits select CNPJ without any change
        ' of focus.
        LDoc.Text = "12345678000195"
        Assert.Equal(Document.CNPJ, LDoc.DocType)

        LDoc.MaskedBox.SelectAll()
        ' Copy puts only digits on the clipboard. The whole field gives the 14 digits without the
        ' dots, slash and dash.
        LDoc.Copy()
        Assert.Equal("12345678000195", Clipboard.GetText())
        ' The first six masked characters are "12.345". Dropping the dot leaves five digits,
        ' "12345".
        LDoc.MaskedBox.Select(0, 6)
        LDoc.Copy()
        Assert.Equal("12345", Clipboard.GetText())

        ' No campo, Ctrl+C e Ctrl+X levam só os dígitos selecionados; os outros ficam.
        LDoc.MaskedBox.Focus()
        Application.DoEvents()
        ' Once focused, the field has no mask, so positions count digits only: Select(2, 3) on
        ' "12345678000195" is "345".
        LDoc.MaskedBox.Select(2, 3)
        Tecla(LDoc.MaskedBox, Keys.Control Or Keys.C)
        Assert.Equal("345", Clipboard.GetText())
        LDoc.MaskedBox.Select(0, 2)
        ' Ctrl+X on the first two digits puts "12" on the clipboard and removes them, leaving 12
        ' digits in the field.
        Tecla(LDoc.MaskedBox, Keys.Control Or Keys.X)
        Assert.Equal("12", Clipboard.GetText())
        Assert.Equal("345678000195", LDoc.Text)
    End Sub

    ' ----------------------------------------------------------------
    <Theory>
    <InlineData("7", "07:00")>
    <InlineData("123", "12:30")>
    <InlineData("2500", "")>
    <InlineData("0760", "")>
    Public Sub HourTextBox_CompletaAoSair(ADigitado As String, AEsperado As String)
        ' "7" becomes 07:00. "123" is hour 12 plus one minute digit 3, completed to 30. "2500" has
        ' hour 25 and "0760" has minute 60, so both are cleared on leave.
        Dim LHora As New HourTextBox
        Mostrar(FForm, LHora)

        Teclar(LHora, ADigitado)
        Sair()
        ' Trimming spaces and colons turns a cleared mask into "", which is the expected value for
        ' the out-of-range cases.
        Assert.Equal(AEsperado, LHora.Text.Trim(" "c, ":"c))
    End Sub

    <Fact>
    Public Sub HourTextBox_DigitarAposCliqueOuTabSubstituiAHora()
        Dim LHora As New HourTextBox
        Mostrar(FForm, LHora)

        ' After a click puts the caret in the field, typed digits fill the whole hour.
        Clicar(LHora)
        Teclar(LHora, "0930")
        Assert.Equal("09:30", LHora.Text)
        Sair()
        ' SelectNextControl starts at FOutro and wraps forward, so the hour box is entered by
        ' tabbing. The digits typed next must replace the 09:30 already there.
        FForm.SelectNextControl(FOutro, True, True, True, True)
        Application.DoEvents()
        Teclar(LHora, "1015")
        Assert.Equal("10:15", LHora.Text)
    End Sub

    ' ----------------------------------------------------------------
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub EnabledTextBox_F2AlternaReadOnly(AFlag As Boolean)
        ' FlagReadOnly decides what the first F2 does. With True the box becomes read-only; with
        ' False it stays editable. The second F2 leaves it editable in both cases.
        Dim LTexto As New EnabledTextBox With {.FlagReadOnly = AFlag}
        Mostrar(FForm, LTexto)

        Tecla(LTexto, Keys.F2)
        Assert.Equal(AFlag, LTexto.ReadOnly)
        Tecla(LTexto, Keys.F2)
        Assert.False(LTexto.ReadOnly)
    End Sub

    ' ----------------------------------------------------------------
    <Fact>
    Public Sub ComboEdit_BotaoF3EBindingField()
        ' LMudancas records the old value on each BindingFieldChanging and the new value on each
        ' BindingFieldChange, so the list alternates between the two.
        Dim LCombo As New ComboEdit, LCliques As New List(Of Object), LMudancas As New List(Of Object)
        AddHandler LCombo.OnButtonClick, Sub(s) LCliques.Add(s)
        AddHandler LCombo.OnBindingFieldChanging, Sub(s, e) LMudancas.Add(e.OldValue)
        AddHandler LCombo.OnBindingFieldChange, Sub(s) LMudancas.Add(LCombo.BindingField)
        Mostrar(FForm, LCombo)

        LCombo.BindingField = 42
        ' PerformClick raises OnButtonClick with the Button as sender. F3 in the text box raises
        ' the same event with the TextBox as sender.
        LCombo.Button.PerformClick()
        Assert.Same(LCombo.Button, LCliques.Single())
        Tecla(LCombo.TextBox, Keys.F3)
        Assert.Same(LCombo.TextBox, LCliques(1))

        ' Typing clears the bound value. The assignment recorded Nothing then 42, and the typing
        ' records 42 then Nothing, giving {Nothing, 42, 42, Nothing}.
        Teclar(LCombo.TextBox, "x")
        Assert.Equal("x", LCombo.TextBox.Text)
        Assert.True(LCombo.BindingFieldEmpty)
        Assert.Equal(New Object() {Nothing, 42, 42, Nothing}, LMudancas)
    End Sub

    <Fact>
    Public Sub TextButton_BotaoTextoEErro()
        Dim LTb As New TextButton With {.Width = 150, .ErrorMessage = "Informe o código"}
        Dim LCliques As New List(Of Object), LTextos As Integer = 0
        AddHandler LTb.OnButtonClick, Sub(s) LCliques.Add(s)
        AddHandler LTb.OnTextBoxTextChanged, Sub(s) LTextos += 1
        Mostrar(FForm, LTb)

        ' The editable part is the single MaskedTextBox child. Typing two characters raises
        ' OnTextBoxTextChanged once for each.
        Teclar(LTb.Controls.OfType(Of MaskedTextBox)().Single(), "ab")
        Assert.Equal("ab", LTb.Text)
        Assert.Equal(2, LTextos)
        Dim LBotao = LTb.Controls.OfType(Of Button)().Single()
        LBotao.PerformClick()
        Assert.Same(LBotao, LCliques.Single())

        ' The ErrorProvider is held in a private field, which is read through reflection so the
        ' message it attaches can be checked.
        Dim LErros = DirectCast(GetType(TextButton).GetField("FErrorProvider", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(LTb), ErrorProvider)
        ' HasError = True attaches ErrorMessage to the control, and False clears it back to "".
        LTb.HasError = True
        Assert.Equal("Informe o código", LErros.GetError(LTb))
        LTb.HasError = False
        Assert.Equal("", LErros.GetError(LTb))
    End Sub

    ' ----------------------------------------------------------------
    Private Shared Function Quadrado(ACor As Color) As Bitmap
        ' A 16 by 15 bitmap filled with one color. The pixel sampled at (8, 7) in DesenharItem
        ' falls inside it.
        Dim LBmp As New Bitmap(16, 15)
        Using LG = Graphics.FromImage(LBmp)
            LG.Clear(ACor)
        End Using
        Return LBmp
    End Function

    ''' <summary>Desenha o item AIndex num bitmap; devolve a cor da imagem e se há texto à direita.</summary>
    Private Shared Function DesenharItem(ACombo As ComboBox, AIndex As Integer) As Tuple(Of Color, Boolean)
        Using LBmp As New Bitmap(120, 16), LG = Graphics.FromImage(LBmp)
            LG.Clear(Color.White)
            ' The combo's item drawing is invoked directly through Protegido on a white 120 by 16
            ' canvas, with no real paint cycle.
            Protegido(ACombo, "OnDrawItem", New DrawItemEventArgs(LG, ACombo.Font, New Rectangle(0, 0, 120, 16), AIndex, DrawItemState.None))
            ' Text is looked for in columns 21 to 119, since Range(21, 99) starts at 21, and in
            ' every row to the right of the image. Any pixel with red below 128 counts as dark
            ' text on the white background.
            Dim LTexto = Enumerable.Range(21, 99).Any(Function(x) Enumerable.Range(0, 16).Any(Function(y) LBmp.GetPixel(x, y).R < 128))
            ' Pixel (8, 7) lies in the image area at the left of the item, so its color shows
            ' which image was drawn.
            Return Tuple.Create(LBmp.GetPixel(8, 7), LTexto)
        End Using
    End Function

    ''' <summary>Desenha o item AIndex selecionado e com o foco; diz se há letra clara sobre o destaque.</summary>
    Private Shared Function LetraClaraSelecionado(ACombo As ComboBox, AIndex As Integer) As Boolean
        Using LBmp As New Bitmap(120, 16), LG = Graphics.FromImage(LBmp)
            ' The canvas is not cleared here, so it starts transparent and only what the combo
            ' paints shows. A pixel to the right of the image with brightness above 0.9 means
            ' light text was drawn.
            Protegido(ACombo, "OnDrawItem", New DrawItemEventArgs(LG, ACombo.Font, New Rectangle(0, 0, 120, 16), AIndex, DrawItemState.Selected Or DrawItemState.Focus))
            Return Enumerable.Range(21, 99).Any(Function(x) Enumerable.Range(0, 16).Any(Function(y) LBmp.GetPixel(x, y).GetBrightness() > 0.9))
        End Using
    End Function

    <Fact>
    Public Sub ComboBoxImage_ImagemDeCadaValorPadraoENulo()
        Dim LTabela As New DataTable
        LTabela.Columns.Add("Id", GetType(Integer))
        LTabela.Columns.Add("Nome", GetType(String))
        LTabela.Rows.Add(1, "Um")
        LTabela.Rows.Add(2, "Dois")
        LTabela.Rows.Add(DBNull.Value, "Nada")
        ' Item 0 (Id 1) has its own red ImageValue. Item 1 (Id 2) has none and takes DefaultImage,
        ' which is blue. Item 2 has a DBNull Id and takes DBNullImage, which is lime.
        Dim LCombo As New ComboBoxImage With {.ComparacaoMember = "Id", .DisplayMember = "Nome", .ValueMember = "Id",
            .DefaultImage = Quadrado(Color.Blue), .DBNullImage = Quadrado(Color.Lime), .DBNulltext = "nulo"}
        LCombo.Add(New ImageValue(Quadrado(Color.Red), 1))
        Mostrar(FForm, LCombo)
        LCombo.DataSource = LTabela

        ' The expected colors are built with FromArgb because GetPixel returns plain ARGB colors,
        ' and a named color such as Color.Red does not compare equal to those.
        Assert.Equal(Tuple.Create(Color.FromArgb(255, 0, 0), True), DesenharItem(LCombo, 0))
        Assert.Equal(Tuple.Create(Color.FromArgb(0, 0, 255), True), DesenharItem(LCombo, 1))
        Assert.Equal(Tuple.Create(Color.FromArgb(0, 255, 0), True), DesenharItem(LCombo, 2))
        ' Selecionado com o foco: a letra selecionada (branca) sobre o destaque, com imagem própria ou padrão
        Assert.True(LetraClaraSelecionado(LCombo, 0))
        Assert.True(LetraClaraSelecionado(LCombo, 1))

        ' Sem ImageValues cada valor leva a imagem padrão e o texto; sem DBNullImage o nulo também
        Dim LSemLista As New ComboBoxImage With {.ComparacaoMember = "Id", .DisplayMember = "Nome", .DefaultImage = Quadrado(Color.Blue)}
        Mostrar(FForm, LSemLista)
        LSemLista.DataSource = LTabela
        Assert.Equal(Tuple.Create(Color.FromArgb(0, 0, 255), True), DesenharItem(LSemLista, 0))
        Assert.Equal(Tuple.Create(Color.FromArgb(0, 0, 255), True), DesenharItem(LSemLista, 2))
    End Sub

    ' ----------------------------------------------------------------
    <Fact>
    Public Sub ValueComboBox_ItensPorValorTextoECancelamento()
        ' The SelectedIndexChanging handler reads LCancelar at each change, so the test can switch
        ' cancelling on and off between key presses.
        Dim LCombo As New ValueComboBox, LCancelar As Boolean = False, LMudou As Integer = 0
        AddHandler LCombo.SelectedIndexChanging, Sub(s, e) e.Cancel = LCancelar
        AddHandler LCombo.SelectedIndexChanged, Sub() LMudou += 1
        LCombo.AddItem("Um", 1)
        LCombo.AddItem("Dois", 2)
        LCombo.AddItem("Três", 3)
        Mostrar(FForm, LCombo)

        ' Selecting by value 2 and then by the text "Três" each change the selection once,
        ' bringing LMudou to 2.
        LCombo.SelectedItemValue = 2
        Assert.Equal("Dois", LCombo.SelectedItemText)
        LCombo.SelectItemByText("Três")
        Assert.Equal(3, LCombo.SelectedItemValue)
        Assert.Equal(2, LMudou)

        LCancelar = True
        ' Up would move from index 2 to index 1. With the change cancelled, the index stays at 2
        ' and SelectedIndexChanged is not raised.
        Tecla(LCombo, Keys.Up)
        Assert.Equal(2, LCombo.SelectedIndex)
        Assert.Equal(2, LMudou)
        LCancelar = False
        Tecla(LCombo, Keys.Up)
        Assert.Equal(1, LCombo.SelectedIndex)
        Assert.Equal(3, LMudou)

        ' Um valor que nenhum item tem não muda a seleção nem o valor do item selecionado
        LCombo.SelectedItemValue = 99
        Assert.Equal(1, LCombo.SelectedIndex)
        ' Also checks that assigning 99 left the values stored in the items untouched.
        Assert.Equal({1, 2, 3}, Enumerable.Range(0, 3).Select(Function(i) CInt(LCombo.ItemValue(i))))

        ' Nothing (o em branco ou um campo nulo pelo binding) escolhe o item de valor Nothing, se houver
        LCombo.SelectedItemValue = Nothing
        Assert.Equal(1, LCombo.SelectedIndex)
        ' This blank item goes in at index 3 with value Nothing, and it is the item the next
        ' Nothing assignment selects.
        LCombo.AddItem("", Nothing)
        LCombo.SelectedItemValue = Nothing
        Assert.Equal(3, LCombo.SelectedIndex)

        ' Com imagens na lista, o item selecionado com o foco leva a letra selecionada (branca)
        LCombo.UseImageOnList = True
        Assert.True(LetraClaraSelecionado(LCombo, 0))
    End Sub

    ' ----------------------------------------------------------------
    <Fact>
    Public Sub CustomSelectionEntity_PassaLinhasEntrePaineisEFiltra()
        Dim LSel As New CustomSelectionEntity
        Mostrar(FForm, LSel)
        ' ConfigDataTable gives the grid of chosen rows its columns. The source table has matching
        ' ID and Nome columns.
        LSel.ConfigDataTable({New DataColumn("ID", GetType(Integer)), New DataColumn("Nome", GetType(String))})
        Dim LOrigem As New DataTable
        LOrigem.Columns.Add("ID", GetType(Integer))
        LOrigem.Columns.Add("Nome", GetType(String))
        ' The buttons are found by name inside the pnlButtons panel.
        Dim LBotoes = LSel.Controls("pnlButtons").Controls
        For Each LLinha In {LOrigem.Rows.Add(5, "Cinco"), LOrigem.Rows.Add(7, "D'Ávila"), LOrigem.Rows.Add(9, "Nove")}
            ' Each source row becomes ChosenRow and is passed across by the Add button. The source
            ' table still holds all 3 rows afterwards, so rows are copied rather than taken out of
            ' it.
            LSel.ChosenRow = LLinha
            DirectCast(LBotoes("btnAdd"), Button).PerformClick()
        Next
        Application.DoEvents()
        Assert.Equal(3, LSel.DataGrid.Rows.Count)
        ' The filter puts a 0 ahead of the chosen keys and prefixes the field with the table alias
        ' when one is given. Text values are quoted, with the apostrophe in D'Ávila doubled.
        Assert.Equal("T.ID IN(0,5,7,9)", LSel.GetSQLFilter("ID", "T"))
        Assert.Equal("Nome IN('0','Cinco','D''Ávila','Nove')", LSel.GetSQLFilter("Nome"))

        ' Putting CurrentCell on row 1 (ID 7) picks the row that Remove takes out, leaving 5 and
        ' 9.
        LSel.DataGrid.CurrentCell = LSel.DataGrid.Rows(1).Cells(0)
        DirectCast(LBotoes("btnRemove"), Button).PerformClick()
        Assert.Equal(New Object() {5, 9}, LSel.GetKeyValues("ID").ToArray())
        DirectCast(LBotoes("btnRemoveAll"), Button).PerformClick()
        ' With no rows left, the filter is an empty string.
        Assert.Equal("", LSel.GetSQLFilter("ID"))
        Assert.Equal(3, LOrigem.Rows.Count)
    End Sub

    ' ----------------------------------------------------------------
    <Fact>
    Public Sub MultiStateToggleButton_CliqueAvancaEMenuEscolhe()
        Dim LBotao As New MultiStateToggleButton
        For Each LCor In {Color.Red, Color.Lime, Color.Blue}
            ' Three states, each with its value and text set to the color name and a square image
            ' of that color.
            LBotao.StateList.Add(New ToggleState With {.Value = LCor.Name, .Text = LCor.Name, .Image = Quadrado(LCor)})
        Next
        Mostrar(FForm, LBotao)
        ' The first state is selected as soon as the button is shown.
        Assert.Equal("Red", LBotao.SelectedValue)

        ' Each click moves on by one state. Red goes to Lime, then Lime to Blue, and Blue wraps
        ' back to Red at index 0.
        Clicar(LBotao, 5, 5)
        Assert.Equal("Lime", LBotao.SelectedValue)
        Clicar(LBotao, 5, 5)
        Clicar(LBotao, 5, 5)
        Assert.Equal(0, LBotao.SelectedIndex)

        ' The context menu has one item per state. Clicking the third selects Blue and shows that
        ' state's own image instance as BackgroundImage.
        LBotao.ContextMenuStrip.Items(2).PerformClick()
        Assert.Equal("Blue", LBotao.SelectedValue)
        Assert.Same(LBotao.StateList(2).Image, LBotao.BackgroundImage)

        ' Sem estados, o índice 0 não mostra nada
        Dim LVazio As New MultiStateToggleButton
        Mostrar(FForm, LVazio)
        ' With an empty StateList there is no state at index 0, so the value and the image both
        ' stay Nothing.
        LVazio.SelectedIndex = 0
        Assert.Null(LVazio.SelectedValue)
        Assert.Null(LVazio.BackgroundImage)
    End Sub

    ' ----------------------------------------------------------------
    Private Shared Sub ClicarCaixa(AArvore As TreeView, ANo As TreeNode)
        ' Clicks 8 pixels left of the node's label at half its height, where the node's check box
        ' is drawn. DoEvents lets the tree handle the click before the states are read.
        Clicar(AArvore, ANo.Bounds.Left - 8, ANo.Bounds.Top + ANo.Bounds.Height \ 2)
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub TreeViewPlus_CliqueEspalhaParaFilhosEPais()
        Dim LFilho1 As New TreeNodePlus("Filho 1"), LNeto As New TreeNodePlus("Neto")
        Dim LFilho2 As New TreeNodePlus("Filho 2", {LNeto})
        Dim LPai As New TreeNodePlus("Pai", {LFilho1, LFilho2})
        Dim LArvore As New TreeViewPlus With {.CheckBoxes = True, .Size = New Size(200, 200)}
        LArvore.Nodes.Add(LPai)
        LArvore.ExpandAll()
        Mostrar(FForm, LArvore)

        ' Checking one of two children leaves the parent Indeterminate, while its Checked flag is
        ' True.
        ClicarCaixa(LArvore, LFilho1)
        Assert.Equal(CheckBoxState.Checked, LFilho1.Estado)
        Assert.Equal(CheckBoxState.Indeterminate, LPai.Estado)
        Assert.True(LPai.Checked)

        ' Checking Filho 2 also checks its child Neto. With both children checked, the parent
        ' becomes Checked.
        ClicarCaixa(LArvore, LFilho2)
        Assert.Equal({CheckBoxState.Checked, CheckBoxState.Checked, CheckBoxState.Checked}, {LNeto.Estado, LFilho2.Estado, LPai.Estado})

        ' Clicking the checked parent unchecks it together with every node below it.
        ClicarCaixa(LArvore, LPai)
        Assert.Equal({False, False, False}, {LFilho1.Checked, LNeto.Checked, LPai.Checked})
        Assert.Equal(CheckBoxState.Unchecked, LNeto.Estado)

        ' A barra de espaço no nó selecionado também espalha, e o clique seguinte o desmarca.
        LArvore.Focus()
        LArvore.SelectedNode = LFilho1
        Tecla(LArvore, Keys.Space)
        Assert.Equal({CheckBoxState.Checked, CheckBoxState.Indeterminate}, {LFilho1.Estado, LPai.Estado})
        ClicarCaixa(LArvore, LFilho1)
        Assert.Equal({False, False}, {LFilho1.Checked, LPai.Checked})
        Assert.Equal(CheckBoxState.Unchecked, LFilho1.Estado)
    End Sub

    <Fact>
    Public Sub TreeNodePlus_NosEArvoresComunsSaoIgnorados()
        Dim LFilho As New TreeNodePlus("Filho"), LIrmao As New TreeNodePlus("Irmão")
        Dim LPai As New TreeNodePlus("Pai", {LFilho, LIrmao})
        ' A plain TreeNode sits among the TreeNodePlus children, and the tree's root is a plain
        ' TreeNode too. Checking Filho still makes Pai Indeterminate, and the plain root stays
        ' unchecked.
        LPai.Nodes.Insert(1, New TreeNode("Simples"))
        Dim LComum As New TreeNode("Comum", {LPai})
        Dim LArvore As New TreeViewPlus With {.CheckBoxes = True, .Size = New Size(200, 200)}
        LArvore.Nodes.Add(LComum)
        LArvore.ExpandAll()
        Mostrar(FForm, LArvore)

        ClicarCaixa(LArvore, LFilho)
        Assert.Equal(CheckBoxState.Indeterminate, LPai.Estado)
        Assert.False(LComum.Checked)

        ' A TreeNodePlus inside an ordinary TreeView still changes its own state through
        ' MudarEstado.
        Dim LSolto As New TreeNodePlus("Solto")
        Dim LComumTV As New TreeView With {.CheckBoxes = True}
        LComumTV.Nodes.Add(LSolto)
        LSolto.MudarEstado()
        Assert.Equal(CheckBoxState.Checked, LSolto.Estado)
    End Sub

    ' ----------------------------------------------------------------
    Private Shared Function Trabalho(AThreads As List(Of Integer), APassos As Integer) As DoWorkEventHandler
        ' The DoWork handler records the worker thread id and then counts QtdProcessados up to
        ' APassos. It reports progress and sleeps 30 ms after each step, and stops early once
        ' Interromper is set, so 10 steps take about 300 ms.
        Return Sub(s, e)
                   Dim LEstado = DirectCast(e.Argument, BackgroundTaskState)
                   AThreads.Add(Thread.CurrentThread.ManagedThreadId)
                   While Not LEstado.Interromper AndAlso LEstado.QtdProcessados < APassos
                       LEstado.QtdProcessados += 1
                       DirectCast(s, BackgroundWorker).ReportProgress(LEstado.Progresso, LEstado)
                       Thread.Sleep(30)
                   End While
               End Sub
    End Function

    ''' <summary>
    ''' Pumps messages every 10 ms so the progress and completion callbacks reach this thread, for
    ''' 20 seconds at most. It returns the condition's last value, so a timeout shows up as a failed
    ''' assertion.
    ''' </summary>
    Private Shared Function Esperar(ACondicao As Func(Of Boolean)) As Boolean
        Dim LFim = Date.Now.AddSeconds(20)
        While Not ACondicao() AndAlso Date.Now < LFim
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return ACondicao()
    End Function

    <Fact>
    Public Sub BackgroundTaskRunner_TrabalhaEmSegundoPlanoMostraProgressoEFecha()
        ' BackgroundWorker raises its progress and completion events through the current
        ' SynchronizationContext. Installing the Windows Forms one makes them run on this thread
        ' whenever messages are pumped.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim LThreads As New List(Of Integer), LEstado As New BackgroundTaskState With {.QtdTotal = 10}
        Dim LRunner As New BackgroundTaskRunner("Cópia", LEstado, Trabalho(LThreads, 10))
        LRunner.StartTask()
        ' With False the progress dialog opens and the call returns, so the test keeps control and
        ' polls with Esperar.
        LRunner.ShowCurrentProgress(False)
        Dim LDialogo = Application.OpenForms.OfType(Of ProgressBarDialog)().Single()
        Assert.Equal("Processando: Cópia", LDialogo.lblTitle.Text)

        ' Item 5 of 10 means QtdProcessados is 5, which shows as 50% on both the bar and the
        ' label.
        Assert.True(Esperar(Function() LDialogo.lblSubTitle.Text = "Processando Item 5 de 10 Itens"))
        Assert.Equal(50, LDialogo.ProgressBar.Value)
        Assert.Equal("50% Concluído", LDialogo.lblProgress.Text)

        ' Once the work ends, the runner stops and disposes its dialog.
        Assert.True(Esperar(Function() Not LRunner.IsRunning))
        Assert.True(LDialogo.IsDisposed)
        Assert.Equal(10, LEstado.QtdProcessados)
        ' DoWork ran exactly once, on a thread other than the test thread.
        Assert.NotEqual(Thread.CurrentThread.ManagedThreadId, LThreads.Single())
    End Sub

    <Fact>
    Public Sub ProgressBarDialog_CancelarPerguntaEInterrompe()
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        ' 1000 steps of 30 ms last about 30 seconds, so the cancel comes well before the work
        ' ends.
        Dim LEstado As New BackgroundTaskState With {.QtdTotal = 1000}
        Dim LRunner As New BackgroundTaskRunner("Longa", LEstado, Trabalho(New List(Of Integer), 1000))
        LRunner.StartTask()
        LRunner.ShowCurrentProgress(False)
        Dim LDialogo = Application.OpenForms.OfType(Of ProgressBarDialog)().Single()
        Assert.True(Esperar(Function() LEstado.QtdProcessados >= 2))

        Dim LPerguntas As New List(Of String), LResposta As DialogResult = DialogResult.No
        ' The confirmation box is modal, and its message loop keeps this timer ticking. Each tick
        ' answers every open modal form with LResposta and records its title.
        Using LTimer As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler LTimer.Tick,
                Sub()
                    For Each LCaixa In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                        LPerguntas.Add(LCaixa.Text)
                        LCaixa.DialogResult = LResposta
                    Next
                End Sub
            LTimer.Start()
            ' The first confirmation is answered No, so the work keeps running. The second click
            ' is answered Yes, which sets Interromper and stops the work before 1000 steps.
            LDialogo.btnCancel.PerformClick()
            Assert.True(LRunner.IsRunning)
            LResposta = DialogResult.Yes
            LDialogo.btnCancel.PerformClick()
        End Using

        ' There is one question per click, and both carry the title "Cancelar Processo".
        Assert.Equal({"Cancelar Processo", "Cancelar Processo"}, LPerguntas)
        Assert.False(LRunner.IsRunning)
        Assert.True(LEstado.Interromper)
        Assert.True(LDialogo.IsDisposed)
        Assert.True(LEstado.QtdProcessados < 1000)
    End Sub

    <Fact>
    Public Sub BackgroundTaskRunner_CancelarNoProgressoModalRetorna()
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim LEstado As New BackgroundTaskState With {.QtdTotal = 1000}
        Dim LRunner As New BackgroundTaskRunner("Longa", LEstado, Trabalho(New List(Of Integer), 1000))
        ' Here ShowCurrentProgress(True) holds the test inside a modal loop, so all interaction
        ' comes from this timer ticking within that loop.
        Dim LClicado As Boolean = False, LLimite = Date.Now.AddSeconds(20)
        Using LTimer As New System.Windows.Forms.Timer With {.Interval = 100}
            ' Clica "Cancelar", responde "Sim"; se ShowCurrentProgress não voltar, a exceção o tira do laço.
            AddHandler LTimer.Tick,
                Sub()
                    Dim LDialogo = Application.OpenForms.OfType(Of ProgressBarDialog)().SingleOrDefault()
                    ' The confirmation box is found by the name of its form type.
                    Dim LCaixa = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                    If Date.Now > LLimite Then
                        LTimer.Stop()
                        ' Throwing from the tick breaks out of the modal loop if
                        ' ShowCurrentProgress never returns.
                        Throw New TimeoutException("ShowCurrentProgress não voltou")
                    ElseIf LCaixa IsNot Nothing Then
                        LCaixa.DialogResult = DialogResult.Yes
                    ElseIf Not LClicado AndAlso LDialogo IsNot Nothing AndAlso LEstado.QtdProcessados >= 2 Then
                        LClicado = True
                        ' BeginInvoke posts the click to the dialog's message queue, so it runs
                        ' after the tick returns instead of inside it. LClicado limits it to one
                        ' click.
                        LDialogo.BeginInvoke(New Action(Sub() Clicar(LDialogo.btnCancel)))
                    End If
                End Sub
            LTimer.Start()
            LRunner.StartTask()
            ' This returns once the Yes answer stops the work. The asserts then check that the
            ' runner stopped with Interromper set.
            LRunner.ShowCurrentProgress(True)
        End Using

        Assert.False(LRunner.IsRunning)
        Assert.True(LEstado.Interromper)
        Assert.True(LEstado.QtdProcessados < 1000)
    End Sub

    ' ----------------------------------------------------------------
    <Fact>
    Public Sub ProgressBarPlusWaitPanelEMenuItemPrivilegio()
        ' LAvisos records each Progress reported through OnProgressChanged.
        Dim LBarra As New ProgressBarPlus, LAvisos As New List(Of Integer)
        AddHandler LBarra.OnProgressChanged, Sub(s, e) LAvisos.Add(e.Progress)
        Dim LEspera As New WaitPanel With {.Location = New Point(0, 40)}
        Dim LMenu As New MenuStrip, LItem As New MenuItemPrivilegio With {.Text = "Cadastro", .Privilegio = 7, .Grupo = 2}
        Dim LClicado As MenuItemPrivilegio = Nothing
        AddHandler LItem.Click, Sub(s, e) LClicado = DirectCast(s, MenuItemPrivilegio)
        LMenu.Items.Add(LItem)
        Mostrar(FForm, LBarra, LEspera, LMenu)

        LBarra.SetProgress(40)
        Assert.Equal(40, LBarra.Value)
        ' 101 is out of range and throws without raising the event, so the only notice recorded is
        ' 40.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() LBarra.SetProgress(101))
        Assert.Equal({40}, LAvisos)

        ' The WaitPanel's first child holds a single PictureBox, and its image is 16 by 16.
        Dim LImagem = LEspera.Controls(0).Controls.OfType(Of PictureBox)().Single().Image
        Assert.Equal(New Size(16, 16), LImagem.Size)

        ' The Click sender is the MenuItemPrivilegio itself, still carrying Privilegio 7.
        LItem.PerformClick()
        Assert.Equal(7, LClicado.Privilegio)
    End Sub

End Class
