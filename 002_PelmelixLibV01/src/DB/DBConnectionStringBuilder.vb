Imports System.Data.Common

Namespace DB
  Public Class DBConnectionStringBuilder
    Public Shared Function newConnectionStringBuilder() As DbConnectionStringBuilder
      ' The factory is looked up with the name "", the same name the settings classes pass to
      ' DBLiveDao.
      Dim AFactory As DBFactory = DBFactory.Instance("")
      Return AFactory.CreateConnectionStringBuilder()
    End Function
  End Class
End Namespace
