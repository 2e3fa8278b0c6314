' Callback signature that receives a connection name when the default connection changes.
Namespace DB
    Public Delegate Sub DefaultConnectionChangedHandler(AConnectionName As String)
End Namespace
