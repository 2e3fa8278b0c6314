''' <summary>
''' Keeps settings for one establishment in the testabelecimentodata table, one row per NOMKEY,
''' using the CustomData typed accessors. Reads and writes go to an in-memory DataTable reached
''' through Dao. A new key gets a sequence-generated id, the establishment id and the key before it
''' is appended. SaveAppData pushes all pending changes to the database.
''' </summary>
Public Class EstabelecimentoData
  Inherits CustomData

  Private FDao As DB.DBLiveDao
  Private ReadOnly Property Dao() As DB.DBLiveDao
    Get
      If FDao Is Nothing Then
        ' FDao is assigned before LoadAppData runs, because the Dao access inside LoadAppData must
        ' find it already set.
        FDao = New DB.DBLiveDao("")
        FDao.OpenEmptyTable("testabelecimentodata")
        FDao.CreateDBCommands("testabelecimentodata")
        ' The rows load only once, on first access to Dao, and only for the establishment given
        ' to the constructor.
        LoadAppData()
      End If
      Return FDao
    End Get
  End Property
  Private FNidEstabelecimento As Integer
  Public Sub New(ByVal ANidEstabelecimento As Integer)
    FNidEstabelecimento = ANidEstabelecimento
  End Sub
  Public Overrides Sub SetData(ByVal AParamName As String, ByVal AField As String, ByVal AValue As Object)
    Dim ADataRow As DataRow
    ADataRow = GetAppDataRow(AParamName)
    If ADataRow Is Nothing Then
      ADataRow = Dao.DataTable.NewRow
      ADataRow.Item("NIDESTABELECIMENTODATA") = DB.DBSequence.GetSequence("testabelecimentodata")
      ADataRow.Item("NIDESTABELECIMENTO") = FNidEstabelecimento
      ADataRow.Item("NOMKEY") = AParamName
      ADataRow.Item(AField) = AValue
      Dao.Append(ADataRow)
    End If
    ' For an existing key this line alone updates the value. The DataTable marks the row Modified,
    ' so the next SaveAppData writes it.
    ADataRow.Item(AField) = AValue
  End Sub
  Public Overrides Function GetData(ByVal AParamName As String, ByVal AField As String) As Object
    Dim ADataRow As DataRow = GetAppDataRow(AParamName)
    If ADataRow Is Nothing Then
      Return Nothing
    Else
      Dim AValue As Object = ADataRow.Item(AField)
      ' DBNull is mapped to Nothing, so a null column and a missing key look the same to
      ' CustomData.
      Return IIf(DBNull.Value.Equals(AValue), Nothing, AValue)
    End If
  End Function
  Public Function GetAppDataRow(ByVal AKey As String) As DataRow
    AKey = "'" & Replace(AKey, "'", "''") & "'"
    Dim FoundRows() As DataRow = Dao.DataTable.Select("NOMKEY = " & AKey)
    If FoundRows.Length > 0 Then
      Return FoundRows(0)
    Else
      Return Nothing
    End If
  End Function
  Public Sub LoadAppData()
    ' Only rows whose NidEstabelecimento equals the constructor argument are loaded.
    Dao.Fill("testabelecimentodata", "*", "NidEstabelecimento", New Object() {FNidEstabelecimento})
  End Sub
  Public Sub SaveAppData()
    Dao.Update()
  End Sub
End Class
