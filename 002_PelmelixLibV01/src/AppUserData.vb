''' <summary>
''' Keeps per-user settings in the tappuserdata table, one row per NOMKEY, scoped to the user id
''' given to the constructor. The Dao property opens the table and loads that user's rows once, on
''' first access. SetData and GetData work on those in-memory rows, and SaveAppData writes them
''' back.
''' </summary>
Public Class AppUserData
  Inherits CustomData

  Private FDao As DB.DBLiveDao
  Private ReadOnly Property Dao() As DB.DBLiveDao
    Get
      If FDao Is Nothing Then
        FDao = New DB.DBLiveDao("")
        FDao.OpenEmptyTable("tappuserdata")
        FDao.CreateDBCommands("tappuserdata")
        LoadAppData()
      End If
      Return FDao
    End Get
  End Property
  Private FNidUsuario As Integer
  Public Sub New(ByVal ANidUsuario As Integer)
    FNidUsuario = ANidUsuario
  End Sub
  Public Overrides Sub SetData(ByVal AParamName As String, ByVal AField As String, ByVal AValue As Object)
    Dim ADataRow As DataRow
    ADataRow = GetAppDataRow(AParamName)
    If ADataRow Is Nothing Then
      ADataRow = Dao.DataTable.NewRow
      ADataRow.Item("NIDAPPUSERDATA") = DB.DBSequence.GetSequence("tappuserdata")
      ' New rows are stamped with the constructor's user id, the same value LoadAppData passes to
      ' Fill.
      ADataRow.Item("NIDUSUARIO") = FNidUsuario
      ADataRow.Item("NOMKEY") = AParamName
      ADataRow.Item(AField) = AValue
      Dao.Append(ADataRow)
    End If
    ADataRow.Item(AField) = AValue
  End Sub
  Public Overrides Function GetData(ByVal AParamName As String, ByVal AField As String) As Object
    Dim ADataRow As DataRow = GetAppDataRow(AParamName)
    If ADataRow Is Nothing Then
      Return Nothing
    Else
      Dim AValue As Object = ADataRow.Item(AField)
      Return IIf(DBNull.Value.Equals(AValue), Nothing, AValue)
    End If
  End Function
  Public Function GetAppDataRow(ByVal AKey As String) As DataRow
    ' Apostrophes are doubled so the key is a valid quoted literal for DataTable.Select, turning
    ' O'Brien into 'O''Brien'. Only the first matching row is returned.
    AKey = "'" & Replace(AKey, "'", "''") & "'"
    Dim FoundRows() As DataRow = Dao.DataTable.Select("NOMKEY = " & AKey)
    If FoundRows.Length > 0 Then
      Return FoundRows(0)
    Else
      Return Nothing
    End If
  End Function
  Public Sub LoadAppData()
    Dao.Fill("tappuserdata", "*", "NidUsuario", New Object() {FNidUsuario})
  End Sub
  Public Sub SaveAppData()
    Dao.Update()
  End Sub
End Class
