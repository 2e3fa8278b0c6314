' Prints a duration as whole hours and minutes. Decimal, Double and Int32 values are read as
' hours, and TimeSpan values are used as they are. Other types, zero and negative durations give
' empty text.
Namespace Formatter
Public Class TimeFormatter : Inherits FormatterBase

#Region " Overrides"
    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty

        Dim ts As TimeSpan = TimeSpan.Zero

        If TypeOf AObject Is Decimal Or TypeOf AObject Is Double Or TypeOf AObject Is Int32 Then
            ts = TimeSpan.FromHours(CDbl(AObject))
        ElseIf TypeOf AObject Is TimeSpan Then
            ts = CType(AObject, TimeSpan)
        End If

        'se existir 
        If ts.Ticks > 0 Then
            ' Hours do not wrap at a day, so 26.25 prints "26:15".
            Return Math.Truncate(ts.TotalHours).ToString & ":" & ts.Minutes.ToString.PadLeft(2, "0"c)
        Else
            Return String.Empty
        End If

    End Function
#End Region

End Class
End Namespace
