' Formats values for display: codes are zero-padded, money and decimals go through the shared
' ValueFormaterBase.Culture, durations become hours:minutes, year-month keys are rearranged or
' turned into month labels, ages are counted in whole years, and inactive grid rows are grayed.
' The methods are independent of each other. Their only shared state is the two read-only
' month-name arrays, which are indexed by month number.
Imports Pelmelix.Lib.V01.Formatter
Public Class FormatUtils
    ''' <summary>
    ''' Index 0 is a placeholder, so months 1 to 12 index directly.
    ''' </summary>
    Public Shared ReadOnly MesesTextoCurto() As String = {"N/A", "Jan", "Fev", "Mar", "Abr", "Mai", "Jun", "Jul", "Ago", "Set", "Out", "Nov", "Dez"}
    Public Shared ReadOnly MesesTextoLongo() As String = {"Indefinido", "Janeiro", "Fevereiro", "Março", "Abril", "Maio", "Junho", "Julho", "Agosto", "Setembro", "Outubro", "Novembro", "Dezembro"}

    Public Shared Function FormateCode(ByRef ACode As String, Optional ByVal ACodeLength As Integer = 6) As String
        Dim lRetorno As String = ""
        ' VB string equality treats Nothing as empty, so both give "". Input " 12 3" becomes
        ' "000123", and a code longer than ACodeLength is not cut.
        If Not ACode = "" Then
            lRetorno = ACode.Replace(" ", "")
            lRetorno = lRetorno.PadLeft(ACodeLength, "0"c)
        End If
        Return lRetorno
    End Function
    Public Shared Function FormatMoney(ByVal AVal1 As Decimal, ByVal AShowCifrao As Boolean) As String
        If AShowCifrao Then
            Return AVal1.ToString("C2", ValueFormaterBase.Culture)
        Else
            ' Only the exact text "R$ " is removed, so the symbol disappears only if the culture's
            ' currency output contains that prefix.
            Return AVal1.ToString("C2", ValueFormaterBase.Culture).Replace("R$ ", "")
        End If
    End Function
    Public Shared Sub FormatInactiveRow(ByRef ARow As DataGridViewRow, ByRef ADataRow As DataRow, ByVal ARowName As String)
        If String.IsNullOrWhiteSpace(ARowName) Then Exit Sub
        ' Only a value whose text is exactly "0" grays the row; any other value leaves the style
        ' untouched.
        If Not ADataRow(ARowName).ToString.Equals("0") Then Exit Sub

        ARow.DefaultCellStyle.ForeColor = Color.Gray
        ARow.DefaultCellStyle.SelectionBackColor = Color.Gray
        ARow.DefaultCellStyle.SelectionForeColor = Color.DarkGray
    End Sub
    Public Shared Function FormatDecimal(ByVal AVal1 As Decimal, ByVal ACasasDecimais As Integer) As String
        ' The precision goes into the currency format string, e.g. 3 gives "C3", so the culture's
        ' grouping and decimal symbols still apply.
        Return AVal1.ToString("C" & ACasasDecimais, ValueFormaterBase.Culture).Replace("R$ ", "")
    End Function
    Public Shared Function FormatDecimal(ByRef AValue As Double) As String
        Return AValue.ToString("C2", ValueFormaterBase.Culture).Replace("R$ ", "")
    End Function
    Public Shared Function FormatTime(ByVal ATime As TimeSpan) As String
        ' TotalHours is truncated rather than wrapped at 24, so 1 day 2 hours 5 minutes gives
        ' "26:05".
        Return String.Concat(Math.Truncate(ATime.TotalHours).ToString.PadLeft(2, "0"c), ":", ATime.Minutes.ToString.PadLeft(2, "0"c))
    End Function
    Public Shared Function GetFormatedAnoMes(ByVal AString As String) As String
        ' Reads characters 0-1 as the month and 3-6 as the year, turning MM/AAAA into AAAAMM.
        ' Input shorter than seven characters throws.
        Dim lAno As String = AString.Substring(3, 4)
        Dim lMes As String = AString.Substring(0, 2)
        Return String.Concat(lAno, lMes)
    End Function
    Public Shared Function GetFormatedMesAno(ByVal AString As String) As String
        ' Short or empty input returns "" instead of throwing. Otherwise AAAAMM becomes MMAAAA.
        If String.IsNullOrEmpty(AString) OrElse AString.Length < 6 Then
            Return ""
        End If

        Dim lAno As String = AString.Substring(0, 4)
        Dim lMes As String = AString.Substring(4, 2)
        Return String.Concat(lMes, lAno)
    End Function
    ''' <summary>
    ''' Transforma uma string AAME (Ano e mês no formato AAAAMM como 200901 para Jan/2009)
    ''' </summary>
    ''' <param name="AAme">Chave a ser convertida</param>
    ''' <returns>String formatada no padrão (Mmm/AAAA)</returns>
    Public Shared Function GetAmeCalc(ByVal AAme As Object) As String
        Dim lLinha As String = AAme.ToString()
        Dim lAno As String = lLinha.Substring(0, 4)
        ' A month of 00 yields "N/A" from index 0, and a month above 12 falls outside the array
        ' and throws.
        Dim lMes As Integer = CInt(lLinha.Substring(4, 2))
        Return String.Concat(MesesTextoCurto(lMes), "/", lAno)
    End Function
    Public Shared Function FormatAge(ByVal ADateStart As DateTime) As String
        Return FormatAge(DateTime.Today, ADateStart)
    End Function
    Public Shared Function FormatAge(ByVal ADateRef As DateTime, ByVal ADateStart As DateTime) As String
        Dim Anos As Integer = ADateRef.Year - ADateStart.Year
        ' Subtracts one while this year's anniversary is still ahead, e.g. 24 calendar years apart
        ' but one day short gives 23.
        If ADateStart.Date.AddYears(Anos) > ADateRef.Date Then Anos -= 1

        Return Anos.ToString()
    End Function

End Class
