' Computes sub-period ends and labels for a date range grouped by AgrupamentoEnum. GetAvanco gives
' the number of days to add to a sub-period's start to reach its last day, capped at the overall
' end. GetDesSubPeriodo labels the resulting start/end pair. DayOfWeekToInt supplies the
' Monday-first weekday number that the weekly case needs.
Namespace Helpers
Public Class ConsultaHelper
    Public Shared Function GetDesSubPeriodo(ByVal ATipo As AgrupamentoEnum, ByVal ADatInicio As DateTime, ByVal ADatFim As DateTime) As String
        Dim DESFORDat As String = "dd/MM/yyyy"
        Dim DESFORAno As String = "yyyy"
        Select Case ATipo
            Case AgrupamentoEnum.DIARIO
                Return ADatInicio.ToString(DESFORDat)
            Case AgrupamentoEnum.SEMANAL
                Return ADatInicio.ToString(DESFORDat)
            Case AgrupamentoEnum.QUINZENAL
                ' An end on day 15 or earlier is the first fortnight, labelled by the start month.
                ' Any later end is the second fortnight, labelled by the end month.
                If ADatFim.Day < 16 Then
                    Return String.Concat("1ª Quin ", ADatInicio.ToString("MMM yyyy"))
                Else
                    Return String.Concat("2ª Quin ", ADatFim.ToString("MMM yyyy"))
                End If
            Case AgrupamentoEnum.TRIMESTRAL
                ' In VB " \n" is the two characters backslash and n, not a line break.
                Return String.Concat(ADatInicio.ToString("MMM yyyy"), " \n", ADatFim.ToString("MMM yyyy"))
            Case AgrupamentoEnum.MENSAL
                Return ADatInicio.ToString("MMM yyyy")
            Case AgrupamentoEnum.SEMESTRAL
                ' The half is chosen by the end month, but the label always uses the start year.
                If ADatFim.Month < 7 Then
                    Return String.Concat("1º Sem ", ADatInicio.ToString(DESFORAno))
                Else
                    Return String.Concat("2º Sem ", ADatInicio.ToString(DESFORAno))
                End If
            Case AgrupamentoEnum.ANUAL
                Return ADatFim.ToString(DESFORAno)
            Case Else
                Return String.Concat(ADatInicio.ToString(DESFORDat), " \n", ADatFim.ToString(DESFORDat))
        End Select
    End Function
    Public Shared Function GetAvanco(ByVal ADatInicioSubPeriodo As DateTime, ByVal ADatFinalGeral As DateTime, ByVal ATipoAgrupamento As AgrupamentoEnum) As Integer
        Dim lAvanco = 0
        Select Case ATipoAgrupamento
            Case AgrupamentoEnum.DIARIO
                lAvanco = 0
            Case AgrupamentoEnum.SEMANAL
                ' A Monday start gives 6, ending on Sunday, and a Sunday start gives 0.
                lAvanco = 7 - DayOfWeekToInt(ADatInicioSubPeriodo.DayOfWeek)
            Case AgrupamentoEnum.QUINZENAL
                Dim lDatRef1 As New Date(ADatInicioSubPeriodo.Year, ADatInicioSubPeriodo.Month, 15)
                Dim lDatFinalMes As New DateTime(ADatInicioSubPeriodo.Year, ADatInicioSubPeriodo.Month, DateTime.DaysInMonth(ADatInicioSubPeriodo.Year, ADatInicioSubPeriodo.Month))

                ' Counts the days to the 15th, e.g. day 3 gives 12. A time of day on the start
                ' lowers this by one.
                If ADatInicioSubPeriodo.Date.Day < 15 Then
                    lAvanco = (lDatRef1 - ADatInicioSubPeriodo).Days
                End If

                ' A start on day 15 itself, or on the month's last day, matches neither test and
                ' keeps 0.
                If ADatInicioSubPeriodo.Date.Day > 15 And ADatInicioSubPeriodo.Date.CompareTo(lDatFinalMes.Date) < 0 Then
                    lAvanco = (lDatFinalMes - ADatInicioSubPeriodo).Days
                End If

            Case AgrupamentoEnum.MENSAL
                ' E.g. a start on day 10 of a 30-day month gives 20, ending on the 30th.
                lAvanco = DateTime.DaysInMonth(ADatInicioSubPeriodo.Year, ADatInicioSubPeriodo.Month) - ADatInicioSubPeriodo.Day

            Case AgrupamentoEnum.SEMESTRAL
                Dim DatFinal6Meses As DateTime
                If ADatInicioSubPeriodo.Month <= 6 Then
                    DatFinal6Meses = New Date(ADatInicioSubPeriodo.Year, 6, DateTime.DaysInMonth(ADatInicioSubPeriodo.Year, 6))
                Else
                    DatFinal6Meses = New Date(ADatInicioSubPeriodo.Year, 12, DateTime.DaysInMonth(ADatInicioSubPeriodo.Year, 12))
                    ' Only the second-half end is capped here; the general check below caps every
                    ' case.
                    If DatFinal6Meses.CompareTo(ADatFinalGeral) > 0 Then
                        DatFinal6Meses = ADatFinalGeral
                    End If
                End If

                lAvanco = (DatFinal6Meses.Date - ADatInicioSubPeriodo.Date).Days

            Case AgrupamentoEnum.TRIMESTRAL, AgrupamentoEnum.ANUAL
                Dim NumMeses As Integer = 0
                Select Case ATipoAgrupamento
                    Case AgrupamentoEnum.TRIMESTRAL
                        NumMeses = 3
                    Case AgrupamentoEnum.ANUAL
                        NumMeses = 12
                End Select
                ' Adding the months and then stepping back a day ends the block the day before the
                ' same day-of-month, e.g. a 90-day span gives 89.
                Dim DatAproximada As TimeSpan = ADatInicioSubPeriodo.Date.AddMonths(NumMeses) - ADatInicioSubPeriodo.Date
                Dim Diferenca As Integer = DatAproximada.Days - 1
                lAvanco += Diferenca
        End Select

        Dim DatTest As DateTime = ADatInicioSubPeriodo.AddDays(lAvanco).Date
        ' The excess is removed so the end lands on ADatFinalGeral. A start already past that date
        ' gives a negative result.
        If DatTest.CompareTo(ADatFinalGeral.Date) > 0 Then
            Dim DiferencaTeste = DatTest - ADatFinalGeral.Date
            lAvanco = lAvanco - DiferencaTeste.Days
        End If

        ' An annual block that still crosses into the next year is cut at 31 December of the start
        ' year.
        If ATipoAgrupamento = AgrupamentoEnum.ANUAL And ADatInicioSubPeriodo.AddDays(lAvanco).Date.Year > ADatInicioSubPeriodo.Date.Year Then
            Dim FinalAno As Date = New Date(ADatInicioSubPeriodo.Year, 12, DateTime.DaysInMonth(ADatInicioSubPeriodo.Year, 12))
            Dim DifFinalAno As TimeSpan = FinalAno - ADatInicioSubPeriodo
            lAvanco = DifFinalAno.Days
        End If

        Return lAvanco
    End Function
    Public Shared Function DayOfWeekToInt(ByVal ADiaDaSemana As DayOfWeek) As Integer
        Select Case ADiaDaSemana
            Case DayOfWeek.Monday : Return 1
            Case DayOfWeek.Tuesday : Return 2
            Case DayOfWeek.Wednesday : Return 3
            Case DayOfWeek.Thursday : Return 4
            Case DayOfWeek.Friday : Return 5
            Case DayOfWeek.Saturday : Return 6
            ' Only Sunday remains, so weeks run Monday (1) to Sunday (7).
            Case Else : Return 7
        End Select
    End Function
End Class
End Namespace
