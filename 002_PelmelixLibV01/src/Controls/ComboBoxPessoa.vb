' Wraps a WinForms ComboBox, with an optional button beside it, that looks up rows of one table,
' optionally joined to another, by a display column and keeps a numeric key column as each item's
' value. InitializeComboBox must run after the table, field and join properties are set, since it
' builds the fixed query prefix that every later lookup appends one condition to. The key handlers
' work as one sequence: KeyDown decides whether this keystroke triggers a search, KeyPress
' swallows the typed character, and KeyUp runs a prefix search and writes the text back. Items are
' drawn by hand, with an optional second column right-aligned on each line. Count and existence
' checks use a second DAO, and SalvarInfo inserts the typed text as a new row under a generated
' key.
Imports System.Data.SqlClient
Imports Pelmelix.Lib.V01.DB

Namespace Controls
Public Class ComboBoxPessoa
#Region " Membros Privados "
    ''' <summary>
    ''' Holds the rows shown in the list. InitializeComboBox binds BindingSource to its dataset, and
    ''' every load, search and Clear refills it.
    ''' </summary>
    Private FDao As DBLiveDao = New DBLiveDao("")
    ''' <summary>
    ''' Separate DAO for the count and existence queries, so checking the typed text never replaces
    ''' the rows in the list.
    ''' </summary>
    Private FDaoPesquisa As DBDao = New DBDao("")
    ''' <summary>
    ''' Set in KeyDown and read in KeyPress and KeyUp. When True, the current keystroke runs a
    ''' database search instead of being typed normally.
    ''' </summary>
    Private FAutoWorks As Boolean = False
    Private FNoCorrectChar As Boolean = False
    Private FLoaded As Boolean = False
    Private FPaste As Boolean = False
    ''' <summary>
    ''' Length the text must reach for a search to fire; the constructor sets it to 2.
    ''' </summary>
    Private FNumKeys As Integer
    Private FTable As String = "tpessoa"
    Private FTableJoin As String = ""
    Private FFieldDisplay As String = "NomPessoa"
    Private FFieldNid As String = "NidPessoa"
    Private FFieldJoinMaster As String = ""
    Private FFieldJoinDetail As String = ""
    Private FFieldDiference As String = "" 'Campo que será pré impresso na lista
    Private FFieldSelect As String = "" 'Campo que serão impressos no SQL
    Private FLabelDiference As String = "" 'String de apresentação do campo diferenciador
    ''' <summary>
    ''' Text plus the character just typed, saved in KeyPress and written back into the combo by
    ''' KeyUp after the reload.
    ''' </summary>
    Private FBeginOfText As String = ""
    Private FBrushes As Brush = Brushes.Black
    Private FBrushesSelecionada As Brush = Brushes.White
    Private FSelectString As String = ""
    ''' <summary>
    ''' Query prefix built once by InitializeComboBox. It always ends where one more condition can
    ''' be appended, so callers just add "field = value".
    ''' </summary>
    Private FFinalSelectString As String = ""
    Private FHabilitarBotao As Boolean = False

    ''' <summary>
    ''' No return type is declared, so Invoke returns Object. KeyUp assigns the boxed Boolean from
    ''' CarregaPessoas to FLoaded.
    ''' </summary>
    Delegate Function OnCarregarPessoas(ANomPessoa As String)

    ''' <summary>
    ''' Refills the list with rows whose display field starts with the given text. Returns True when
    ''' at least one row came back, and False when none did or when the query fails, because the
    ''' empty Catch leaves the default False.
    ''' </summary>
    Private Function CarregaPessoas(ANomPessoa As String) As Boolean
        Try
            FComboBox.BeginUpdate()
            ' Single quotes are doubled so the text stays inside the SQL literal. For example,
            ' "D'Ar" with the default settings gives "SELECT * FROM tpessoa WHERE 1 = 1 AND
            ' NomPessoa LIKE 'D''Ar%'".
            Dim ASql As String = FFinalSelectString + Me.FFieldDisplay + " LIKE '" + ANomPessoa.Replace("'", "''") + "%'"
            FDao.Fill(ASql)
            If Not FDao.IsEmpty Then
                ' Clears the selection after the refill so no matched row is picked automatically
                ' while the user is still typing.
                FComboBox.SelectedIndex = -1
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function

#End Region

#Region " Membros Publicos "
    ''' <summary>
    ''' Builds FFinalSelectString from the properties and binds the combo to the DAO's empty result.
    ''' Changing Tabela, SelectString or the join properties afterwards has no effect until this
    ''' runs again. Unlike the load methods, it lets errors reach the caller.
    ''' </summary>
    Public Sub InitializeComboBox()
        Try
            ' The control is sized to the inner combo, and the button beside it when shown,
            ' before any query runs.
            Me.Width = FComboBox.Width + If(FHabilitarBotao, Button.Width + 5, 0)
            Me.Height = FComboBox.Height
            'If the sql isn't default, is this
            If FSelectString <> "" Then
                'Incialize com a seleção informada
                FFinalSelectString = FSelectString
            Else 'Se foi informado uma tabela de ligação a query deve ser grande
                ' Without a join, "1 = 1 AND" gives the WHERE a first term, so later methods can
                ' always append a single condition after it.
                If FTableJoin = "" Then
                    If FFieldSelect = "" Then
                        ' Default case. With no properties changed, the prefix is "SELECT * FROM
                        ' tpessoa WHERE 1 = 1 AND ".
                        FFinalSelectString = "SELECT * FROM " + FTable + " WHERE 1 = 1 AND "
                    Else 'Há um campo chave e foi informado um FFieldSelect
                        FFinalSelectString = "SELECT " + FFieldSelect + " FROM " + FTable + " WHERE 1 = 1 AND "
                    End If
                Else 'Há tabela de ligação
                    If FFieldSelect = "" Then
                        ' With a join, the WHERE is left open and filled by the join pairs below.
                        ' Each pair ends in " AND ", so the prefix still ends ready for one more
                        ' condition.
                        FFinalSelectString = "SELECT * FROM " + FTable + ", " + FTableJoin + " WHERE "
                    Else
                        FFinalSelectString = "SELECT " + FFieldSelect + " FROM " + FTable + ", " + FTableJoin + " WHERE "
                    End If
                    Dim AMestreSplit() As String = FFieldJoinMaster.Split(";")
                    Dim ADetailSplit() As String = FFieldJoinDetail.Split(";")
                    ' Pairs are matched by position, so FieldJoinDetail needs at least as many ";"
                    ' entries as FieldJoinMaster. Otherwise the index fails and, as when the query
                    ' below fails, the error goes to the caller. For example, master "a;b" and detail
                    ' "x;y" add "join.x = table.a AND join.y = table.b AND ".
                    For i As Integer = 0 To AMestreSplit.Length - 1
                        FFinalSelectString += FTableJoin + "." + ADetailSplit(i) + " = " + FTable + "." + AMestreSplit(i) + " AND "
                    Next i
                End If
            End If
            ' "0 = 1" returns no rows but still brings back the columns, so the binding and the
            ' Display/Value members can be set against a real, empty table. A custom SelectString
            ' is used as-is, so it must also end where a condition can follow, as in "... WHERE x
            ' = 1 AND ".
            FDao.Fill(FFinalSelectString + " 0 = 1")
            ' Every later Fill on FDao refreshes the rows reached through this BindingSource.
            BindingSource.DataSource = FDao.DataSet
            BindingSource.DataMember = FDao.DataTableName
            ' Both names must be columns returned by the query. That matters when SelectFields or
            ' SelectString limits the columns.
            FComboBox.DisplayMember = FFieldDisplay
            FComboBox.ValueMember = FFieldNid
        Catch ex As Exception
            ' Rethrows with the original stack trace, so a bad table name or join error shows up
            ' where the control is set up.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads the row whose key equals the given number and selects it. If nothing matches, the list
    ''' ends up empty. Query errors are swallowed.
    ''' </summary>
    Public Sub CarregaPessoaByNid(ANidPessoa As Integer)
        Try
            ' The key is appended without quotes, so the key column is expected to be numeric. For
            ' example, 15 gives "... AND NidPessoa = 15".
            FDao.Fill(FFinalSelectString + FFieldNid + " = " + ANidPessoa.ToString)
            If Not FDao.IsEmpty Then
                ' The key should match at most one row, so selecting index 0 picks that row and
                ' sets Value and the text.
                FComboBox.SelectedIndex = 0
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads the rows whose display field equals the combo's current text exactly, and selects the
    ''' first one. Errors are swallowed. TextChanged calls it after a paste.
    ''' </summary>
    Public Sub CarregaPessoaByNome(ANomPessoa As String)
        Try
            Dim AText As String = FFinalSelectString & FFieldDisplay & " = '" & FComboBox.Text.Replace("'", "''") & "'"
            ' The values go inline into the SQL, so any parameters left on the shared select
            ' command are removed before the fill.
            FDao.SelectCommand.Parameters.Clear()
            FDao.Fill(AText)
            If Not FDao.IsEmpty Then
                FComboBox.SelectedIndex = 0
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Eventos Customizados"
    ''' <exception cref="Exception">Lança esta exceção quando não há nenhum texto preenchido no combo.</exception>
    Public Function SalvarInfo() As Integer
        ' Errors raised here and by the insert both reach the caller.
        Try
            ' Throws only when nothing is selected and the text is also empty. Typed text with no
            ' selection is still saved.
            If FComboBox.SelectedIndex < 0 And FComboBox.Text = "" Then
                Throw New Exception("Impossivel salvar o conteúdo da ComboBox pois esta se encontra vazia")
            End If
            ' The typed text is inserted as a new row; the generated key is returned.
            Return SalvarInfoSimples(FComboBox.Text)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Relays the inner combo's selection change to users of the control.
    ''' </summary>
    Public Event OnSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    Private Sub FComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FComboBox.SelectedIndexChanged
        RaiseEvent OnSelectedIndexChanged(sender, e)
    End Sub

    ''' <example>Necessário para reconhecer a mudança no texto.
    ''' <code>'Com os campos preenchidos, salvar a situação no banco.
    ''' Private Sub Pessoa1_OnTextoChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pessoa1.OnTextoChanged
    '''        TextoOld = Pessoa1.Texto
    '''End Sub</code></example>
    Public Event OnTextoChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raises OnTextoChanged for every change. When the change came from Ctrl+V and left some text,
    ''' the pasted text is looked up by exact name and the paste flag is reset.
    ''' </summary>
    Private Sub FComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FComboBox.TextChanged
        RaiseEvent OnTextoChanged(sender, e)
        ' FPaste also blocks the KeyUp search, so pasted text gets an exact lookup instead of the
        ' prefix search.
        If FPaste Then
            If FComboBox.Text <> "" Then
                CarregaPessoaByNome(FComboBox.Text)
            End If
            FPaste = False
        End If
    End Sub

#End Region

#Region "Sobrecargas"
    Public Event OnKeyPressed(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
    Public Event OnComboKeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
#End Region

#Region "Manipuladores"
    ''' <summary>
    ''' First of the three key handlers. It decides whether this keystroke starts a search and
    ''' records the text and paste state that KeyPress and KeyUp use.
    ''' </summary>
    Private Sub ComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FComboBox.KeyDown
        'Verifica se a tecla foi de backspace ou delete para não trabalhar em cima disto
        If (e.KeyCode = Keys.Back) Or (e.KeyCode = Keys.Delete) Or e.KeyCode = Keys.Enter Then
            ' Deleting or confirming never triggers a search, so removing characters doesn't
            ' reload the list.
            FAutoWorks = False
        Else 'Senão for nada disto
            'Verifica se a quantidade de caracteres no combo é a mesma da quantidade de teclas necessária para buscar no banco
            If FComboBox.Text.Length + 1 = FNumKeys Then
                FAutoWorks = True
            Else
                FAutoWorks = False
            End If
            FLoaded = False
            FBeginOfText = FComboBox.Text
            ' Ctrl+V marks a paste. Any key without Ctrl clears the mark, while other Ctrl
            ' combinations leave it as it was.
            If e.Control Then
                If e.KeyCode = Keys.V Then
                    FPaste = True
                End If
            Else
                FPaste = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' When a search is due, the character is swallowed here and kept in FBeginOfText. It reaches
    ''' the combo only when KeyUp writes FBeginOfText back.
    ''' </summary>
    Private Sub FComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FComboBox.KeyPress
        If FAutoWorks And Not FPaste Then
            ' Marking the key handled stops the combo from inserting the character itself, so the
            ' text is set only once, in KeyUp.
            e.Handled = True
            FBeginOfText = FComboBox.Text + e.KeyChar.ToString
        End If
        RaiseEvent OnKeyPressed(sender, e)
    End Sub

    ''' <summary>
    ''' Runs the prefix search for the text saved in KeyPress, then raises OnComboKeyDown for every
    ''' key, whether or not a search ran.
    ''' </summary>
    Private Sub ComboBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FComboBox.KeyUp
        If Not FPaste Then
            Dim AText As String = ""
            If FAutoWorks Then
                ' If the key produced no KeyPress, FBeginOfText still holds the text saved in
                ' KeyDown, and that is what gets searched.
                Dim ACarregar As OnCarregarPessoas = AddressOf CarregaPessoas
                AText = FBeginOfText
                FLoaded = ACarregar.Invoke(AText)
                ' Filling the bound list can replace the edit text, so the text saved in KeyPress
                ' is written back after the reload, with the caret at its end.
                FComboBox.Text = FBeginOfText
                FComboBox.Select(FComboBox.Text.Length, 0)
            End If
        End If
        RaiseEvent OnComboKeyDown(sender, e)
    End Sub

    ''' <summary>
    ''' Lays out the children whenever the control is resized. The HabilitarInsertButton setter also
    ''' calls it directly.
    ''' </summary>
    Private Sub FComboBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If FHabilitarBotao Then
            ' The button sits 5 pixels right of the combo. For example, width 200 with a 23-pixel
            ' button gives a combo 172 wide and the button at left 177.
            Me.ComboBox.Width = Me.Width - Button.Width - 5
            Me.Button.Left = Me.ComboBox.Width + 5
        Else
            Me.ComboBox.Width = Me.Width
        End If
        Me.ComboBox.Height = Me.Height
        Me.Button.Height = Me.Height
    End Sub

    Public Event OnButtonClick(sender As Object)
    Private Sub Button_Click(sender As Object, e As System.EventArgs) Handles Button.Click
        RaiseEvent OnButtonClick(sender)
    End Sub

    ''' <summary>
    ''' Draws each list row by hand. The display field goes at the left and, when CampoDiferenciador
    ''' is set and non-empty for the row, EtiquetaDiferenciador plus that value goes near the right
    ''' edge. Drawing errors are swallowed.
    ''' </summary>
    Private Sub FComboBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles FComboBox.DrawItem
        Try
            ' At design time there are no data rows to cast, so nothing is drawn.
            If Me.DesignMode Then
                Return
            End If
            Dim bSelec, bSelecOut As Boolean 'Caso não seja informado valor algum para ela
            bSelec = False
            bSelecOut = False
            ' Index -1 is the edit area with no item behind it, so there is no row to read.
            If e.Index = -1 Then
                Return
            End If
            ' Each item must be a DataRowView, which holds because the list is bound to the DAO's
            ' table.
            Dim ARowView As DataRowView = DirectCast(FComboBox.Items(e.Index), DataRowView)
            'fundo do combo original   
            e.DrawBackground()
            ' Any state with Selected, such as Selected Or Focus, is drawn with CorDaLetraSelecionada.
            ' Other states match their exact value, and those that combine flags fall to Case Else
            ' and are drawn with CorDaLetra.
            Select Case If(e.State.HasFlag(DrawItemState.Selected), DrawItemState.Selected, e.State)
                ' Default, None, Disabled and the combined states all draw with CorDaLetra, and
                ' Selected and HotLight with CorDaLetraSelecionada. Only the brush differs between
                ' cases.
                Case DrawItemState.Default
                    e.Graphics.DrawString(DBUtils.ColumnAsString(ARowView.Row, FFieldDisplay), Me.Font, FBrushes, e.Bounds.Left, e.Bounds.Top)
                    If FFieldDiference <> String.Empty Then
                        If DBUtils.ColumnAsString(ARowView.Row, FFieldDiference) <> String.Empty Then
                            ' X position is Right − (value length + label length) × 8 + 1. For
                            ' example, label "Cod: " (5) and value "1234" (4) give 9 × 8 = 72, so
                            ' the text starts at Right − 71.
                            e.Graphics.DrawString(FLabelDiference + DBUtils.ColumnAsString(ARowView.Row, FFieldDiference), Me.Font, FBrushes, e.Bounds.Right - (DBUtils.ColumnAsString(ARowView.Row, FFieldDiference).Length + FLabelDiference.Length) * 8 + 1, e.Bounds.Top)
                        End If
                    End If
                Case DrawItemState.Selected
                    e.Graphics.DrawString(DBUtils.ColumnAsString(ARowView.Row, FFieldDisplay), Me.Font, FBrushesSelecionada, e.Bounds.Left, e.Bounds.Top)
                    If FFieldDiference <> String.Empty Then
                        If DBUtils.ColumnAsString(ARowView.Row, FFieldDiference) <> String.Empty Then
                            e.Graphics.DrawString(FLabelDiference + DBUtils.ColumnAsString(ARowView.Row, FFieldDiference), Me.Font, FBrushesSelecionada, e.Bounds.Right - (DBUtils.ColumnAsString(ARowView.Row, FFieldDiference).Length + FLabelDiference.Length) * 8 + 1, e.Bounds.Top)
                        End If
                    End If
                ' Hot-tracked rows use the selected-text brush, the same as selected rows.
                Case DrawItemState.HotLight
                    e.Graphics.DrawString(DBUtils.ColumnAsString(ARowView.Row, FFieldDisplay), Me.Font, FBrushesSelecionada, e.Bounds.Left, e.Bounds.Top)
                    If FFieldDiference <> String.Empty Then
                        If DBUtils.ColumnAsString(ARowView.Row, FFieldDiference) <> String.Empty Then
                            e.Graphics.DrawString(FLabelDiference + DBUtils.ColumnAsString(ARowView.Row, FFieldDiference), Me.Font, FBrushesSelecionada, e.Bounds.Right - (DBUtils.ColumnAsString(ARowView.Row, FFieldDiference).Length + FLabelDiference.Length) * 8 + 1, e.Bounds.Top)
                        End If
                    End If
                Case DrawItemState.None
                    e.Graphics.DrawString(DBUtils.ColumnAsString(ARowView.Row, FFieldDisplay), Me.Font, FBrushes, e.Bounds.Left, e.Bounds.Top)
                    If FFieldDiference <> String.Empty Then
                        If DBUtils.ColumnAsString(ARowView.Row, FFieldDiference) <> String.Empty Then
                            e.Graphics.DrawString(FLabelDiference + DBUtils.ColumnAsString(ARowView.Row, FFieldDiference), Me.Font, FBrushes, e.Bounds.Right - (DBUtils.ColumnAsString(ARowView.Row, FFieldDiference).Length + FLabelDiference.Length) * 8 + 1, e.Bounds.Top)
                        End If
                    End If
                Case DrawItemState.Disabled
                    e.Graphics.DrawString(DBUtils.ColumnAsString(ARowView.Row, FFieldDisplay), Me.Font, FBrushes, e.Bounds.Left, e.Bounds.Top)
                    If FFieldDiference <> String.Empty Then
                        If DBUtils.ColumnAsString(ARowView.Row, FFieldDiference) <> String.Empty Then
                            e.Graphics.DrawString(FLabelDiference + DBUtils.ColumnAsString(ARowView.Row, FFieldDiference), Me.Font, FBrushes, e.Bounds.Right - (DBUtils.ColumnAsString(ARowView.Row, FFieldDiference).Length + FLabelDiference.Length) * 8 + 1, e.Bounds.Top)
                        End If
                    End If
                Case Else
                    e.Graphics.DrawString(DBUtils.ColumnAsString(ARowView.Row, FFieldDisplay), Me.Font, FBrushes, e.Bounds.Left, e.Bounds.Top)
                    If FFieldDiference <> String.Empty Then
                        If DBUtils.ColumnAsString(ARowView.Row, FFieldDiference) <> String.Empty Then
                            e.Graphics.DrawString(FLabelDiference + DBUtils.ColumnAsString(ARowView.Row, FFieldDiference), Me.Font, FBrushes, e.Bounds.Right - (DBUtils.ColumnAsString(ARowView.Row, FFieldDiference).Length + FLabelDiference.Length) * 8 + 1, e.Bounds.Top)
                        End If
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region " Membros Publicos "
    '____________________________________________________________
    'Propriedades das tabelas e campos de consulta na tabela
    <ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Description("Define apartir de quantas letras ele fara a pesquisa no banco.")> _
    Public Property NumberOfKeys() As Integer
        Get
            Return FNumKeys
        End Get
        Set(ByVal value As Integer)
            ' Read only in KeyDown, so a new value applies from the next keystroke.
            FNumKeys = value
        End Set
    End Property

    <ComponentModel.Category("Behavior")> _
   <System.ComponentModel.Description("Define o tamanho máximo do combobox")> _
   Public Property MaxLenght() As Integer
        Get
            Return FComboBox.MaxLength
        End Get
        Set(ByVal value As Integer)
            FComboBox.MaxLength = value
        End Set
    End Property

    ''' <summary>
    ''' Read by InitializeComboBox to build the query and by SalvarInfoSimples as the insert target.
    ''' </summary>
    <ComponentModel.Category("Data")> _
    <System.ComponentModel.Description("Define de qual tabela será feita a pesquisa")> _
    Public Property Tabela() As String
        Get
            Return FTable
        End Get
        Set(ByVal value As String)
            FTable = value
        End Set
    End Property

    <ComponentModel.Category("Data")> _
    <System.ComponentModel.Description("Define qual será o campo de base da pesquisa")> _
    Public Property CampoValor() As String
        Get
            Return Me.FFieldNid
        End Get
        Set(ByVal value As String)
            Me.FFieldNid = value
        End Set
    End Property

    <ComponentModel.Category("Data")> _
    <System.ComponentModel.Description("Define qual será o campo de base da pesquisa")> _
    Public Property CampoDisplay() As String
        Get
            Return Me.FFieldDisplay
        End Get
        Set(ByVal value As String)
            Me.FFieldDisplay = value
        End Set
    End Property

    <ComponentModel.Category("Data")> _
    <System.ComponentModel.Description("Define qual será o campo de diferenciação do resultado")> _
    Public Property CampoDiferenciador() As String
        Get
            Return Me.FFieldDiference
        End Get
        Set(ByVal value As String)
            Me.FFieldDiference = value
        End Set
    End Property

    <ComponentModel.Category("Data")> _
    <System.ComponentModel.Description("Define qual será o campo de em frente da diferenciação do resultado")> _
    Public Property EtiquetaDiferenciador() As String
        Get
            Return Me.FLabelDiference
        End Get
        Set(ByVal value As String)
            Me.FLabelDiference = value
        End Set
    End Property

    <ComponentModel.Category("Box")> _
    <System.ComponentModel.Description("ComboBox referente ao componente")> _
    Public ReadOnly Property ComboBox() As System.Windows.Forms.ComboBox
        Get
            Return FComboBox
        End Get
    End Property

    ''' <summary>
    ''' Key of the selected row, taken from the CampoValor column.
    ''' </summary>
    <System.ComponentModel.Description("Retorna informação corrente do CampoValor selecionada no combo.")> _
    Public ReadOnly Property Value() As Integer
        Get
            ' An empty list returns 0 without touching SelectedValue.
            If Me.FComboBox.Items.Count = 0 Then
                Return 0 'retorna 0, pois a lista está vazia.
            Else
                ' With rows but no selection, SelectedValue is Nothing and CInt(Nothing) gives 0,
                ' so 0 also means "nothing picked".
                Return CInt(FComboBox.SelectedValue)
            End If
        End Get
    End Property

    <System.ComponentModel.Description("Atribui ou recupera o texto escrito na ComboBox.")> _
    Public Property Texto() As String
        Get
            Return Me.FComboBox.Text
        End Get
        Set(ByVal value As String)
            Me.FComboBox.Text = value
        End Set
    End Property

    <System.ComponentModel.Description("Atribui ou recupera o SelectIndex da ComboBox")> _
    Public Property Index() As Integer
        Get
            Return FComboBox.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            FComboBox.SelectedIndex = value
        End Set
    End Property

    <System.ComponentModel.Category("Design")> _
    <System.ComponentModel.Description("Define a cor em que o texto na combobox terá")> _
    <System.ComponentModel.DefaultValue(GetType(Brush), "Brushes.Black")> _
    Public Property CorDaLetra() As Brush
        Get
            Return FBrushes
        End Get
        Set(ByVal value As Brush)
            FBrushes = value
        End Set
    End Property

    <System.ComponentModel.Category("Design")> _
    <System.ComponentModel.Description("Define a cor em que o texto na combobox terá")> _
    <System.ComponentModel.DefaultValue(GetType(Brush), "Brushes.White")> _
    Public Property CorDaLetraSelecionada() As Brush
        Get
            Return FBrushesSelecionada
        End Get
        Set(ByVal value As Brush)
            FBrushesSelecionada = value
        End Set
    End Property

    ''' <summary>
    ''' Only one join table is supported. Its link columns come from FieldJoinMaster and
    ''' FieldJoinDetail.
    ''' </summary>
    <ComponentModel.Category("Data")> _
    <System.ComponentModel.Description("Caso necessite de uma unica ligação na tabela principal, informe a mesma aqui.")> _
    Public Property TableJoin() As String
        Get
            Return FTableJoin
        End Get
        Set(ByVal value As String)
            FTableJoin = value
        End Set
    End Property

    <ComponentModel.Category("Data")> _
    <System.ComponentModel.Description("Define quais serão os campos carregados pelo select, não esquecer que esses também devem ter o campo valor e display listados.")> _
    Public Property SelectFields() As String
        Get
            Return FFieldSelect
        End Get
        Set(ByVal value As String)
            FFieldSelect = value
        End Set
    End Property

    ''' <summary>
    ''' Entries are paired by position with FieldJoinDetail when InitializeComboBox builds the
    ''' WHERE.
    ''' </summary>
    <ComponentModel.Category("Data")> _
    <System.ComponentModel.Description("Informe os campos do mestre que irão fazer o join, separe por ;.")> _
    Public Property FieldJoinMaster() As String
        Get
            Return FFieldJoinMaster
        End Get
        Set(ByVal value As String)
            FFieldJoinMaster = value
        End Set
    End Property

    <ComponentModel.Category("Data")> _
   <System.ComponentModel.Description("Informe os campos do Detalhe que irão fazer o join, separe por ;.")> _
   Public Property FieldJoinDetail() As String
        Get
            Return FFieldJoinDetail
        End Get
        Set(ByVal value As String)
            FFieldJoinDetail = value
        End Set
    End Property

    ''' <summary>
    ''' Caso precise de um select espefico para a listagem por favor insira aqui. Por favor insira também pelo menos um critério de "Where" para que funcionamento do sistema seja pleno
    ''' As Propriedades: CampoValor, CampoDisplay e CampoDiferenciador ainda precisam ser preenchidas, logo insira campos que estejam no seu select. 
    ''' </summary>
    ''' <value>String contendo a sintaxe do SQL de preenchimento</value>
    <ComponentModel.Category("Data")> _
   <System.ComponentModel.Description("Caso precise de um select espefico para a listagem por favor insira aqui. Por favor insira também pelo menos um critério de ""Where"" para que funcionamento do sistema seja pleno As Propriedades: CampoValor, CampoDisplay e CampoDiferenciador ainda precisam ser preenchidas, logo insira campos que estejam no seu select. ")> _
 Public Property SelectString() As String
        Get
            ' When non-empty, this replaces the whole generated prefix, so the table and join
            ' properties are ignored by queries.
            Return FSelectString
        End Get
        Set(ByVal value As String)
            FSelectString = value
        End Set
    End Property

    ''' <summary>
    ''' Swapping the DAO after InitializeComboBox leaves BindingSource pointing at the old DAO's
    ''' dataset.
    ''' </summary>
    Public Property Dao() As DBDao
        Get
            Return FDao
        End Get
        Set(ByVal value As DBDao)
            FDao = value
        End Set
    End Property

    ''' <summary>
    ''' Used only by NumCoincidencias, NumIgualdades and IsCadastrado.
    ''' </summary>
    Public Property DaoPesquisa() As DBDao
        Get
            Return FDaoPesquisa
        End Get
        Set(ByVal value As DBDao)
            FDaoPesquisa = value
        End Set
    End Property

    Public ReadOnly Property DataRow() As DataRow
        Get
            ' Late-bound: Current must be a DataRowView. The property needs a current item, since
            ' Current is Nothing on an empty list.
            Return BindingSource.Current.Row
        End Get
    End Property

    ''' <summary>
    ''' Showing or hiding the button also re-runs the layout, so the combo grows into the freed
    ''' space or shrinks to make room.
    ''' </summary>
    <ComponentModel.Description("Habilita ou desabilita o botão de Inserção. Setá-lo ao verificar permissão de inserção")> _
    Public Property HabilitarInsertButton() As Boolean
        Get
            Return FHabilitarBotao
        End Get
        Set(value As Boolean)
            FHabilitarBotao = value
            Me.Button.Visible = FHabilitarBotao
            ' Called directly because changing the button's visibility doesn't resize the control
            ' itself.
            FComboBox_Resize(FComboBox, System.EventArgs.Empty)
        End Set
    End Property

    ''' <summary>
    ''' Empties the list with the same "0 = 1" trick used at initialization, keeping the columns
    ''' bound. It needs the prefix, so InitializeComboBox must have run.
    ''' </summary>
    Public Sub Clear()
        Dim ASql As String = FFinalSelectString & " 0 = 1"
        FDao.Fill(ASql)
    End Sub

    Public Sub ClearOnlyValues()
        ' Emptying the bound list can change the edit text, so the text is saved first and
        ' restored after the clear.
        Dim ATextForClear As String = FComboBox.Text
        Me.Clear()
        FComboBox.Text = ATextForClear
    End Sub

    ''' <summary>
    ''' Counts rows whose display field starts with the current text, using the search DAO so the
    ''' visible list stays unchanged.
    ''' </summary>
    Public Function NumCoincidencias() As Integer
        Dim ASql As String = FFinalSelectString + FFieldDisplay + " LIKE '" + FComboBox.Text.Replace("'", "''") + "%'"
        FDaoPesquisa.SelectCommand.Parameters.Clear()
        FDaoPesquisa.Fill(ASql)
        Return FDaoPesquisa.RowCount
    End Function

    Public Function NumIgualdades() As Integer
        ' LIKE without "%" matches the whole text, but any "%" or "_" the user typed still act as
        ' wildcards, unlike the "=" comparison in IsCadastrado.
        Dim ASql As String = FFinalSelectString + FFieldDisplay + " LIKE '" + FComboBox.Text.Replace("'", "''") + "'"
        FDaoPesquisa.SelectCommand.Parameters.Clear()
        FDaoPesquisa.Fill(ASql)
        Return FDaoPesquisa.RowCount
    End Function

    Public Function IsCadastrado() As Boolean
        ' Exact equality on the display field. True when at least one row has that exact text.
        Dim ASql As String = FFinalSelectString & FFieldDisplay & " = '" & FComboBox.Text.Replace("'", "''") & "'"
        FDaoPesquisa.SelectCommand.Parameters.Clear()
        FDaoPesquisa.Fill(ASql)
        Return Not FDaoPesquisa.IsEmpty
    End Function

    ''' <summary>
    ''' True only when there is text and an item is selected. Typed text that matches no chosen row
    ''' returns False.
    ''' </summary>
    Public Function InformationExists() As Boolean
        InformationExists = True
        If FComboBox.Text = "" Then
            InformationExists = False
        End If
        If FComboBox.SelectedIndex < 0 Then
            InformationExists = False
        End If
    End Function

    ''' <summary>
    ''' Selects the list item whose display text equals the typed text once spaces are removed, so
    ''' "Ana Maria" matches "AnaMaria". The loop doesn't stop at the first hit, so with several
    ''' matches the last one stays selected.
    ''' </summary>
    Public Function HasItemInList() As Boolean
        'Given that would happen, search the next in list and adjust to that item.
        Dim AText As String = FComboBox.Text
        Dim ACompleteText As Boolean = False
        'Faz a verificação pela string que está sendo colocada, no local
        For i As Integer = 0 To FComboBox.Items.Count - 1
            ' Items are read late-bound as DataRowView, and every space is stripped from both
            ' sides before comparing.
            If DBUtils.ColumnAsString(FComboBox.Items.Item(i).Row, FFieldDisplay).Replace(" ", "") = AText.Replace(" ", "") Then
                ' Selecting the item also fires OnSelectedIndexChanged and replaces the text with
                ' the row's own spelling.
                FComboBox.SelectedIndex = i
                ACompleteText = True
            End If
        Next
        Return ACompleteText
    End Function

    ''' <exception cref="Exception">Lança esta exceção quando não há nenhum texto preenchido no combo.</exception>
    Private Function SalvarInfoSimples(ANome As String) As Integer
        ' Inserts a row that sets only the key and display columns. Other columns of the table
        ' must accept being left unset.
        Try
            Dim DaoInsert As New DBLiveDao("")
            ' Opens the target table with no rows, so the insert happens without loading existing
            ' data.
            DaoInsert.OpenEmptyTable(Tabela)
            DaoInsert.Append()
            ' The new key comes from DBSequence for this table rather than from the database on
            ' insert, and it is returned so the caller can select the row with CarregaPessoaByNid.
            Dim NewId As Integer = DBSequence.GetSequence(Tabela)
            DaoInsert.FieldAsInteger(FFieldNid) = NewId
            ' Leading and trailing spaces are trimmed before saving, so " Ana " is stored as
            ' "Ana".
            DaoInsert.FieldAsString(FFieldDisplay) = ANome.Trim
            DaoInsert.Update()
            Return NewId
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Sets the defaults that the other members depend on before the host form sets any properties.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Set through the property so the button is hidden and the combo fills the full width from
        ' the start.
        Me.HabilitarInsertButton = False
        FNumKeys = 2
        ' Owner drawing is required for the DrawItem handler to paint the rows.
        Me.FComboBox.DrawMode = DrawMode.OwnerDrawVariable
    End Sub
End Class
End Namespace
