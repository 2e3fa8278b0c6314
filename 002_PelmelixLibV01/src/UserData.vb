' Keeps per-user settings in the tuserdata table, keyed by NomKey and scoped to the current
' operating-system account name. The connection name given to the constructor, empty by default,
' is passed to DBLiveDao. Dao uses it when it first opens the table and loads that account's rows.
' Changes stay in the DataTable until SaveUserData.
Imports Pelmelix.Lib.V01.DB

Public Class UserData
  Inherits CustomData


  Private FDao As DBLiveDao
  Private FConnectionName As String = ""

  Private ReadOnly Property Dao() As DBLiveDao
    Get
      If FDao Is Nothing Then
        FDao = New DBLiveDao(FConnectionName)
        FDao.OpenEmptyTable("tuserdata")
        FDao.CreateDBCommands("tuserdata")
        LoadUserData()
      End If
      Return FDao
    End Get
  End Property
  Public Sub New()
  End Sub
  Public Sub New(ByVal AConnectionName As String)
    FConnectionName = AConnectionName
  End Sub
  Public Overrides Sub SetData(ByVal AKeyName As String, ByVal AColumnName As String, ByVal AValue As Object)
    Dim ADataRow As DataRow
    ADataRow = GetAppDataRow(AKeyName)
    If ADataRow Is Nothing Then
      ADataRow = Dao.DataTable.NewRow
      ADataRow.Item("NidUserData") = DBSequence.GetSequence("tuserdata")
      ' Environment.UserName ties the row to the logged-on account, the same value LoadUserData
      ' filters on, so the row is found again on the next load.
      ADataRow.Item("DesUserName") = Environment.UserName
      ADataRow.Item("NomKey") = AKeyName
      ADataRow.Item(AColumnName) = AValue
      Dao.Append(ADataRow)
    End If
    ADataRow.Item(AColumnName) = AValue
  End Sub
  Public Function GetAppDataRow(ByVal AKeyName As String) As DataRow
    AKeyName = "'" & Replace(AKeyName, "'", "''") & "'"
    Dim FoundRows() As DataRow = Dao.DataTable.Select("NomKey = " & AKeyName)
    If FoundRows.Length > 0 Then
      Return FoundRows(0)
    Else
      Return Nothing
    End If
  End Function

  Public Overrides Function GetData(ByVal AParamName As String, ByVal AField As String) As Object
    Dim ADataRow As DataRow = GetAppDataRow(AParamName)
    If ADataRow Is Nothing Then
      Return Nothing
    Else
      Dim AValue As Object = ADataRow.Item(AField)
      ' DBNull becomes Nothing, letting CustomData treat null columns as missing.
      Return IIf(DBNull.Value.Equals(AValue), Nothing, AValue)
    End If
  End Function
  Public Sub LoadUserData()
    Dao.Fill("tuserdata", "*", "DesUserName", New Object() {Environment.UserName})
  End Sub
  Public Sub SaveUserData()
    Dao.Update()
  End Sub
End Class
