' Hands out numbers from named counters stored as rows of the tsequence table, with the name in
' NomSequence and the last value in ValSequence. Each call reads the row inside its own
' transaction, creates the row at 0 when none is found, adds the increment, writes it back and
' commits before returning the new value.
Imports System.Data
Namespace DB
    Public Class DBSequence

        Public Shared Function GetSequence(ByVal AName As String) As Integer
            Return GetSequence(AName, 1, "")
        End Function

        Public Shared Function GetSequence(ByVal AName As String, ByVal AConnectionName As String) As Integer
            Return GetSequence(AName, 1, AConnectionName)
        End Function

        ''' <summary>
        ''' Example: a stored ValSequence of 41 with AIncrement 1 is saved as 42 and 42 is returned;
        ''' a name with no row gets a new row and returns 1.
        ''' </summary>
        Public Shared Function GetSequence(ByVal AName As String, ByVal AIncrement As Integer, Optional ByVal AConnectionName As String = "") As Integer
            Dim forcedClosing As Boolean = False
            Dim tryAgain As Boolean = False
            Dim result As Integer = 0
            Dim connection As IDbConnection
            Dim transaction As IDbTransaction
            Dim cadSeq As New DBLiveDao(AConnectionName)

            If AConnectionName = "" Then
                connection = DBConnection.newConnection(DBConnection.ConnectionString)
            Else
                connection = DBConnection.newCustomConnection(AConnectionName)
            End If

            Dim cQuery As New DBQueryBuilder(AConnectionName, "tsequence")
            cQuery.AddFilter("NomSequence", AName, CompareOperator.Equals, LogicOperator.And)
            ' The second filter also matches the name in upper case, so rows stored in either form
            ' are found.
            cQuery.AddFilter("NomSequence", AName.ToUpperInvariant, CompareOperator.Equals, LogicOperator.Or)

            connection.Open()
            Try
                ' A concurrency failure on Update rolls back and runs the loop again, refilling
                ' the row so the next try starts from the value another caller saved.
                Do
                    tryAgain = False
                    transaction = connection.BeginTransaction
                    cadSeq.Transaction = transaction
                    Try

                        cadSeq.Fill(cQuery)
                        ' Where both forms are stored, the row with the name as given is the one used.
                        cadSeq.Locate("NomSequence", AName)

                        If cadSeq.IsEmpty Then
                            cadSeq.Append()
                            cadSeq.Field("NomSequence") = AName
                            cadSeq.Field("ValSequence") = 0
                        End If

                        result = cadSeq.Field("ValSequence") + AIncrement
                        cadSeq.Field("ValSequence") = result
                        cadSeq.Update()
                        transaction.Commit()
                    Catch ex As DBConcurrencyException
                        transaction.Rollback()
                        tryAgain = True
                    Catch ex As Exception
                        transaction.Rollback()
                        Throw ex
                    End Try
                Loop While tryAgain
            Finally
                connection.Close()
            End Try

            Return result
        End Function
    End Class
End Namespace
