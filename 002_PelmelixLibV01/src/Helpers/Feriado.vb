' Tells whether a date falls on one of eight fixed-date yearly national holidays. Each year's list
' is built on first request and cached in a shared dictionary keyed by year for later calls.
Namespace Helpers
    Public Class Feriado
        Public Property DesFeriado As String
        Public Property DatFeriado As DateTime

        ''' <summary>
        ''' Each year's list is created once and the same instance is returned afterwards, so a
        ''' caller that edits a returned list changes later answers for that year.
        ''' </summary>
        Private Shared FFeriadosAnos As New Dictionary(Of Integer, List(Of Feriado))
        Public Shared Function VerificaFeriado(ByVal ADatRef As Date) As Boolean
            ' Comparing against the date part ignores the time of day in ADatRef, since the
            ' holiday dates are at midnight.
            If GetFeriadosFixosAno(ADatRef.Year).Any(Function(f As Feriado) f.DatFeriado = ADatRef.Date) Then
                Return True
            End If
            Return False
        End Function
        Public Shared Function GetFeriadosFixosAno(ByVal AAno As Integer) As List(Of Feriado)
            If Not FFeriadosAnos.ContainsKey(AAno) Then
                FFeriadosAnos(AAno) = New List(Of Feriado) From {
                    New Feriado With {.DesFeriado = "Confraternização Universal", .DatFeriado = New Date(AAno, 1, 1)},
                    New Feriado With {.DesFeriado = "Tiradentes", .DatFeriado = New Date(AAno, 4, 21)},
                    New Feriado With {.DesFeriado = "Dia do Trabalho", .DatFeriado = New Date(AAno, 5, 1)},
                    New Feriado With {.DesFeriado = "Independência do Brasil", .DatFeriado = New Date(AAno, 9, 7)},
                    New Feriado With {.DesFeriado = "Nossa Senhora Aparecida", .DatFeriado = New Date(AAno, 10, 12)},
                    New Feriado With {.DesFeriado = "Finados", .DatFeriado = New Date(AAno, 11, 2)},
                    New Feriado With {.DesFeriado = "Proclamação da República", .DatFeriado = New Date(AAno, 11, 15)},
                    New Feriado With {.DesFeriado = "Natal", .DatFeriado = New Date(AAno, 12, 25)}
                }
            End If
            Return FFeriadosAnos(AAno)
        End Function
    End Class
End Namespace
