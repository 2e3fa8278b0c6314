' Holds a background job's progress: processed and total counts, a stop flag, and a percentage
' derived from them.
Namespace Controls
Public Class BackgroundTaskState
    Public Property Interromper As Boolean
    Public Property QtdProcessados As Integer
    Public Property QtdTotal As Integer
    Public ReadOnly Property Progresso As Integer
        Get
            If QtdTotal = 0 Then
                Return 0
            Else
                If QtdProcessados > QtdTotal Then
                    Return 100
                Else
                    ' For example, 3 of 8 gives 37.5, which becomes 38 as Integer.
                    Return 100! * QtdProcessados / QtdTotal
                End If
            End If
        End Get
    End Property
End Class
End Namespace
