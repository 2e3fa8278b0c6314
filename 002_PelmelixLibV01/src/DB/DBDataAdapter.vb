' Creates data adapters from the factory that DBFactory.Instance returns for a connection name.
' The second form also attaches the given select command, keeping that command's transaction.
Namespace DB
    Public Class DBDataAdapter

        Public Overloads Shared Function newDataAdapter(Optional ByVal AConnectionName As String = "") As IDbDataAdapter
            Return DBFactory.Instance(AConnectionName).CreateDataAdapter()
        End Function

        Public Overloads Shared Function newDataAdapter(ByVal ASelectCommand As IDbCommand, Optional ByVal AConnectionName As String = "") As IDbDataAdapter
            Dim selAdapter As IDbDataAdapter = DBFactory.Instance(AConnectionName).CreateDataAdapter()
            selAdapter.SelectCommand = ASelectCommand
            If Not IsNothing(ASelectCommand.Transaction) Then selAdapter.SelectCommand.Transaction = ASelectCommand.Transaction
            Return selAdapter
        End Function

    End Class
End Namespace
