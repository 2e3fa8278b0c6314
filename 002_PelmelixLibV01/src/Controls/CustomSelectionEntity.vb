' A user control that keeps a list of chosen rows in a DataTable held by a DataSet and shows them
' in a grid bound through a BindingSource. ConfigDataTable must run first to set the columns and
' the binding. After that, the add button copies ChosenRow into the table, and the remove buttons
' or a double-click drop rows. GetSQLFilter turns the key values of the listed rows into an SQL IN
' clause.
Namespace Controls
Public Class CustomSelectionEntity
    Inherits System.Windows.Forms.UserControl

    Event OnCellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)

    ''' <summary>DataSet que conterá a tabela</summary>
    Property DataSet As DataSet
    ''' <summary>Tabela a ser manipulada</summary>
    Property DataTable As DataTable

    ''' <summary>Dados escolhidos</summary>
    Property ChosenRow As DataRow

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DataSet = New DataSet(Me.Name & "DataSet")
        Me.DataTable = New DataTable(Me.Name & "DataTable")
    End Sub

    ''' <summary>
    ''' Rows are cleared before the columns and the table is detached from the DataSet before being
    ''' re-added, so a repeat call rebuilds cleanly. The column list must not be empty, since the
    ''' last grid column is set to fill.
    ''' </summary>
    Sub ConfigDataTable(AColumnList As IEnumerable(Of DataColumn))
        DataSet.Tables.Clear()
        DataTable.Clear()
        DataTable.Columns.Clear()
        DataTable.Columns.AddRange(AColumnList.ToArray)
        DataSet.Tables.Add(DataTable)
        BindingSource.DataSource = DataSet
        BindingSource.DataMember = DataTable.TableName
        DataGrid.DataSource = BindingSource.DataSource
        DataGrid.DataMember = DataTable.TableName
        DataGrid.Columns(DataGrid.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub

    Overridable Sub AddItem(ADataRow As DataRow)
        Dim wTableRow = DataTable.NewRow
        ' A new row is created from this table so it has the table's schema, then filled from the
        ' given row by DB.DBUtils.CopyData.
        DB.DBUtils.CopyData(ADataRow, wTableRow, Nothing)
        DataTable.Rows.Add(wTableRow)
        ' ClearControl is an empty overridable hook here.
        ClearControl()
    End Sub

    Overridable Sub DelItem()
        If DataGrid.CurrentRow Is Nothing Then Exit Sub
        ' DataBoundItem is late-bound to a DataRowView, whose Row is the DataRow removed from the
        ' table.
        DataTable.Rows.Remove(DataGrid.CurrentRow.DataBoundItem.Row)
    End Sub

    ''' <summary>
    ''' Example: for the string key Code with values A and O'B and the table T, the result is T.Code
    ''' IN('0','A','O''B'). The seed '0' or 0 lets every item be written with a leading comma. An
    ''' empty table returns an empty string.
    ''' </summary>
    Function GetSQLFilter(AKeyField As String, Optional ATbl As String = Nothing) As String
        If DataTable.Rows.Count = 0 Then Return String.Empty
        ' This is also true for Object columns, which are then quoted.
        Dim wIsString = DataTable.Columns(AKeyField).DataType.IsAssignableFrom(GetType(String)) 'True se campo chave String
        Dim wItemFormat = "{0}," & IIf(wIsString, "'{1}'", "{1}")
        Return String.Format("{0}{1} IN({2})", IIf(ATbl Is Nothing, "", ATbl & "."), AKeyField,
                                               GetKeyValues(AKeyField).
                                                Aggregate(IIf(wIsString, "'0'", "0"),
                                                          Function(a, i) String.Format(wItemFormat, a, If(wIsString, CObj(Convert.ToString(i).Replace("'", "''")), i))))
    End Function

    Function GetKeyValues(AKeyField As String) As IEnumerable(Of Object)
        Return (From r As DataRow In DataTable Select r(AKeyField))
    End Function

    Overridable Sub btnRemoveAll_Click(sender As Object, e As System.EventArgs) Handles btnRemoveAll.Click
        DataTable.Rows.Clear()
    End Sub

    Overridable Sub btnRemove_Click(sender As Object, e As System.EventArgs) Handles btnRemove.Click
        DelItem()
    End Sub

    Overridable Sub btnAdd_Click(sender As Object, e As System.EventArgs) Handles btnAdd.Click
        If ChosenRow IsNot Nothing Then AddItem(ChosenRow)
    End Sub

    Dim FMinWidth As Integer = 45
    Dim FMinHeight As Integer = 79

    Private Sub CustomSelectionEntity_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Dim wMessage = "Tamanho mínimo do controle excedido"
        If Me.Size.Width < FMinWidth Then
            Dim invalid As ApplicationException = New ApplicationException(wMessage)
            invalid.Source = Me.ToString
        End If
        If Me.Size.Height < FMinHeight Then
            Dim invalid As ApplicationException = New ApplicationException(wMessage)
            invalid.Source = Me.ToString
        End If

        DataGrid.Top = 0
        DataGrid.Height = Me.Size.Height
        ' With Width 500 and a 40-wide panel, the panel's left is 180, and the grid starts at 227
        ' and is 273 wide, ending at 500.
        DataGrid.Left = (Width / 5 * 2) + (pnlButtons.Width / 2) + 7
        DataGrid.Width = (Width / 5 * 3) - (pnlButtons.Width / 2) - 7

        pnlButtons.Left = (Width / 5 * 2) - (pnlButtons.Width / 2)
        pnlButtons.Top = (Height / 2) - (pnlButtons.Height / 2)

    End Sub

    Overridable Function GetFilter() As String
        Return ""
    End Function

    Overridable Sub ClearControl()
    End Sub

    ''' <summary>
    ''' Double-clicking cell content removes the current row.
    ''' </summary>
    Private Sub DataGrid_CellContentDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid.CellContentDoubleClick
        btnRemove_Click(sender, e)
    End Sub

    Private Sub DataGrid_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGrid.CellFormatting
        ' Passes the grid's cell formatting on to subscribers of OnCellFormatting.
        RaiseEvent OnCellFormatting(sender, e)
    End Sub


End Class
End Namespace
