' Broadcasts a change of active connection name to every handler of the shared
' ActiveConnectionChanged event.
Namespace DB
  Public Class DBDaoManager

    Public Shared Event ActiveConnectionChanged As DefaultConnectionChangedHandler

    Public Shared Sub UpdateActiveConnection(ByVal AConnectionName As String)
      RaiseEvent ActiveConnectionChanged(AConnectionName)
    End Sub

  End Class
End Namespace
