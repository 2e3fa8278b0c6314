' A user control that pairs a ComboBox with an insert Button and fills the list from a database
' table through a DBLiveDao, using the Table, field and Filter properties. InitializeComboBox must
' be called after those properties are set; it builds a DBQueryBuilder, fills the shared FDao, can
' add a blank first row, and binds the result to the ComboBox. Most public properties and both
' events pass straight through to the inner ComboBox and Button. When the user types text that
' matches no item, IsAppended detects it and SaveAppendedItem saves it as a new row with a
' sequence key, returning that key.
Imports Pelmelix.Lib.V01.DB


Namespace Controls
Public Class ComboBoxSuggestAppend
    ''' <summary>
    ''' FDao holds the bound DataTable for the life of the control; InitializeComboBox fills it and
    ''' the ComboBox uses its DataTable directly as DataSource.
    ''' </summary>
    Private FDao As New DBLiveDao("")
#Region "Propriedades"
    Public Property OrderDescending As Boolean = False
    Public Property InsertEmptyRow As Boolean = True
    ''' <summary>
    ''' "*" selects every column; any other value is read as a column list separated by commas,
    ''' semicolons or pipes.
    ''' </summary>
    Public Property FieldsTable As String = "*"

    Public Property Table As String = String.Empty
    Public Property FieldOrder As String = String.Empty
    Public Property FieldDisplay As String = String.Empty
    Public Property FieldNid As String = String.Empty
    Public Property FieldCod As String = String.Empty
    <ComponentModel.Description("Filtro WHERE que será aplicado no select")>
    Public Property Filter As DBFilter

#End Region
#Region "Propriedades e Eventos do ComboBox"
    <System.ComponentModel.Description("Retorna ou seta o índice do ComboBox")>
    Public Property SelectedIndex As Integer
        Get
            Return ComboBox.SelectedIndex
        End Get
        Set(value As Integer)
            ComboBox.SelectedIndex = value
        End Set
    End Property

    <System.ComponentModel.Description("Retorna ou seta o item selecionado do ComboBox")>
    Public Property SelectedItem As Object
        Get
            Return ComboBox.SelectedItem
        End Get
        Set(value As Object)
            ComboBox.SelectedItem = value
        End Set
    End Property

    <System.ComponentModel.Description("Retorna ou seta o texto selecionado do ComboBox")>
    Public Property SelectedText As String
        Get
            Return ComboBox.SelectedText
        End Get
        Set(value As String)
            ComboBox.SelectedText = value
        End Set
    End Property

    <ComponentModel.Description("Retorna ou seta o valor que está associado com a propriedade ValueMember do ComboBox")>
    Public Property SelectedValue As Object
        Get
            Return ComboBox.SelectedValue
        End Get
        Set(value As Object)
            ComboBox.SelectedValue = value
        End Set
    End Property


    <System.ComponentModel.Description("Retorna a coleção de itens contidos no ComboBox")>
    Public ReadOnly Property Items As Windows.Forms.ComboBox.ObjectCollection
        Get
            Return ComboBox.Items
        End Get
    End Property


    <System.ComponentModel.Description("Seta ou retorna o texto do ComboBox")>
    Public Overrides Property Text As String
        Get
            Return ComboBox.Text
        End Get
        Set(value As String)
            ComboBox.Text = value
        End Set
    End Property

    <ComponentModel.Description("Habilita ou desabilita o botão de Inserção. Setá-lo ao verificar permissão de inserção")>
    Public Property EnabledInsertButton As Boolean
        Get
            Return Button.Enabled
        End Get
        Set(value As Boolean)
            Button.Enabled = value
        End Set
    End Property


    <System.ComponentModel.Category("Behavior")>
    <System.ComponentModel.Description("Define o tamanho máximo do combobox")>
    Public Property MaxLength() As Integer
        Get
            Return ComboBox.MaxLength
        End Get

        Set(ByVal value As Integer)
            ComboBox.MaxLength = value
        End Set
    End Property

#End Region
#Region "Auxiliar"
    Sub New()
        ' Chama o Designer
        InitializeComponent()
    End Sub

    Public Sub InitializeComboBox()
        Try
            ' Sizes the control to fit both children plus a 5 pixel gap; a changed size raises
            ' Resize, which lays the children out again.
            Width = ComboBox.Width + Button.Width + 5
            Height = ComboBox.Height
            ' Without Table and FieldDisplay nothing is queried, and without FieldNid the load is
            ' skipped, leaving the ComboBox as it was.
            If Not String.IsNullOrWhiteSpace(Table) AndAlso Not String.IsNullOrWhiteSpace(FieldDisplay) Then
                If Not String.IsNullOrWhiteSpace(FieldNid) Then

                    'Criando objeto DBQUeryBuilder Com os parâmetros iniciais
                    Dim qb As New DBQueryBuilder(Table)
                    ' With a column list, Nid and Display are always selected first. FieldsTable is
                    ' split on comma, semicolon or pipe, and the columns named exactly as Nid or
                    ' Display are skipped so they are not added twice.
                    If Not FieldsTable.Equals("*") Then
                        qb.AddField(FieldNid)
                        qb.AddField(FieldDisplay)
                        'Removendo o código e o nome da lista dos campos a serem selectados
                        For Each Field As String In FieldsTable.Split(",;|".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                            If Field.Trim <> FieldNid AndAlso Field.Trim <> FieldDisplay Then qb.AddField(Field)
                        Next
                        ' FieldCod is added explicitly only with a column list; with "*" it
                        ' already comes in with every column.
                        If Not String.IsNullOrWhiteSpace(FieldCod) Then qb.AddField(FieldCod)
                    End If
                    If Not String.IsNullOrWhiteSpace(FieldOrder) Then
                        qb.AddSort(FieldOrder, OrderDescending)
                    End If
                    'Verificando se algum filtro foi adicionado no momento do desenho
                    If Filter IsNot Nothing Then qb.AddFilter(Filter)
                    'atribuição do comando sql completo ao adapter
                    FDao.Fill(qb)

                    ' The blank row gets key 0 and empty text, plus "000000" as code when FieldCod
                    ' is set; inserting it at position 0 makes it item 0 of the list.
                    If InsertEmptyRow Then
                        Dim lDr As DataRow = FDao.DataTable.NewRow
                        With lDr
                            .Item(FieldNid) = 0
                            .Item(FieldDisplay) = String.Empty
                            If Not String.IsNullOrWhiteSpace(FieldCod) Then .Item(FieldCod) = "000000"
                            'Inserindo nova linha vazia na tabela em memória FDao.DataTable
                            FDao.InsertAt(lDr, 0)
                        End With
                    End If

                    With ComboBox
                        'Atribuição da tabela em memória ao comboBox
                        .BeginUpdate()
                        .DataSource = FDao.DataTable
                        .DisplayMember = FieldDisplay
                        .ValueMember = FieldNid
                        .EndUpdate()
                        ' Binding a DataSource selects the first row, so this clears the selection
                        ' and the control starts with nothing chosen.
                        .SelectedIndex = -1
                    End With
                Else
                    'Falta o nid
                End If
            End If
        Catch ex As Exception
            ' Rethrows the same exception so callers still see any query or fill error.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Resets FDao to an empty table of the same name and unbinds the ComboBox; any exception here
    ''' is swallowed.
    ''' </summary>
    Private Sub Clear()
        Try
            With FDao
                .SelectCommand.Parameters.Clear()
                .OpenEmptyTable(Table)
                With ComboBox
                    .DataSource = Nothing
                    .DisplayMember = String.Empty
                    .ValueMember = String.Empty
                End With
            End With
        Catch ex As Exception
        End Try
    End Sub
    Private Function GetSelectText(ByVal AFilter As String) As String
        ' Builds a raw SELECT string: semicolons in FieldsTable become commas, and AFilter is
        ' appended as given after the table name.
        Dim Sql As String = "SELECT " & IIf(Not String.IsNullOrEmpty(FieldsTable), FieldsTable.Replace(";", ","), "*") & " FROM " & Table & " " & AFilter

        Dim SqlOrder As String = String.Empty
        If Not String.IsNullOrEmpty(FieldOrder) And Not String.IsNullOrEmpty(OrderDescending) Then
            SqlOrder = " ORDER BY " & FieldOrder & " " & OrderDescending
        End If

        Sql = Sql & " " & SqlOrder
        Return Sql

    End Function
    ''' <summary>
    ''' True only when the list has items, none is selected, and Text is not empty. For example,
    ''' with 5 rows loaded and "Novo" typed, SelectedIndex is -1, so this returns True; an empty
    ''' list always returns False.
    ''' </summary>
    Public Function IsAppended() As Boolean
        If ComboBox.Items.Count > 0 Then
            Return ComboBox.SelectedIndex < 0 And ComboBox.Text <> String.Empty
        End If
        Return False
    End Function
    Public Function SaveAppendedItem() As Integer
        If Not IsAppended() Then Return 0
        Dim iDao = New DBLiveDao

        ' Item 0 is the template: all its column values are copied into the new row, then key,
        ' display text and code are overwritten. With InsertEmptyRow this is the blank row.
        Dim LDataRow As DataRowView = ComboBox.Items(0)
        iDao.OpenEmptyTable(Table)
        iDao.Append()
        DB.DBUtils.CopyData(LDataRow.Row, iDao.CurrentRow)
        ' The new key comes from the sequence for this table, not from the list.
        iDao.Field(FieldNid) = DB.DBSequence.GetSequence(Table)
        iDao.Field(FieldDisplay) = ComboBox.Text
        ' The code is the new key padded with zeros to six digits; for example, key 42 gives
        ' "000042".
        If Not String.IsNullOrWhiteSpace(FieldCod) Then iDao.Field(FieldCod) = iDao.Field(FieldNid).ToString.PadLeft(6, "0")
        iDao.Update()
        ' Returns the key that was saved; 0 means nothing had been typed that needed saving.
        Return iDao.FieldAsInteger(FieldNid)
    End Function
#End Region

#Region "Eventos"
    Private Sub ComboBoxButtom_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The ComboBox takes the width left over after the button and a 5 pixel gap; for example,
        ' a 200 wide control with a 25 wide button gives a ComboBox 170 wide and puts the button
        ' at left 175.
        ComboBox.Width = Me.Width - Button.Width - 5
        Button.Left = ComboBox.Width + 5
        ComboBox.Height = Me.Height
        Button.Height = Me.Height
    End Sub

    Public Event OnButtonClick(ByVal sender As Object)
    Private Sub Button_Click(sender As Object, e As EventArgs) Handles Button.Click
        ' Passes the inner Button as sender, not this control.
        RaiseEvent OnButtonClick(sender)
    End Sub
    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox.SelectedIndexChanged
        ' Re-raises with the inner ComboBox as sender, so handlers that cast sender get the
        ' ComboBox.
        RaiseEvent SelectedIndexChanged(sender, e)
    End Sub

#End Region
End Class
End Namespace
