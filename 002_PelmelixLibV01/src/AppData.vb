''' <summary>
''' Stores application-wide key/value settings as rows of the tappdata table, one row per NomKey, on
''' top of the CustomData accessors. The Dao property opens the table and loads its rows on first
''' use. GetAppDataRow finds the row for a key, and SetData adds or edits rows in memory. Nothing
''' reaches the database until SaveAppData runs.
''' </summary>
Public Class AppData
  Inherits CustomData

  Private FDao As DB.DBLiveDao
  Private ReadOnly Property Dao() As DB.DBLiveDao
    Get
      If FDao Is Nothing Then
        ' FDao is set before LoadAppData runs, so the Dao access inside LoadAppData returns it
        ' instead of entering this block again.
        FDao = New DB.DBLiveDao("")
        FDao.OpenEmptyTable("tappdata")
        FDao.CreateDBCommands("tappdata")
        LoadAppData()
      End If
      Return FDao
    End Get
  End Property
  Public Overrides Sub SetData(ByVal AKeyName As String, ByVal AColumnName As String, ByVal AValue As Object)
    Dim ADataRow As DataRow
    ADataRow = GetAppDataRow(AKeyName)
    If ADataRow Is Nothing Then
      ADataRow = Dao.DataTable.NewRow
      ADataRow.Item("NidAppData") = DB.DBSequence.GetSequence("tappdata")
      ADataRow.Item("NomKey") = AKeyName
      ADataRow.Item(AColumnName) = AValue
      Dao.Append(ADataRow)
    End If
    ADataRow.Item(AColumnName) = AValue
  End Sub
  Public Overrides Function GetData(ByVal AKeyName As String, ByVal AField As String) As Object
    Dim ADataRow As DataRow = GetAppDataRow(AKeyName)
    If ADataRow Is Nothing Then
      Return Nothing
    Else
      Dim AValue As Object = ADataRow.Item(AField)
      Return IIf(DBNull.Value.Equals(AValue), Nothing, AValue)
    End If
  End Function
  Public Function GetAppDataRow(ByVal AKey As String) As DataRow
    AKey = "'" & Replace(AKey, "'", "''") & "'"
    Dim FoundRows() As DataRow = Dao.DataTable.Select("NomKey = " & AKey)
    If FoundRows.Length > 0 Then
      Return FoundRows(0)
    Else
      Return Nothing
    End If
  End Function
  Public Sub LoadAppData()
    Dao.Fill("tappdata", "*")
  End Sub
  Public Sub SaveAppData()
    Dao.Update()
  End Sub
End Class
