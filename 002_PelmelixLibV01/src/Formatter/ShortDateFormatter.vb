' Prints only the day and month of a Date, or of text parsed with the shared Culture and read as
' local time.
Namespace Formatter
Public Class ShortDateFormatter : Inherits ValueFormaterBase
    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty
        Dim dateValue As Date

        If TypeOf AObject Is Date Then
            dateValue = CDate(AObject)
        Else
            Date.TryParse(AObject.ToString(), Culture, Globalization.DateTimeStyles.AssumeLocal, dateValue)
        End If

        ' The escaped slash prints literally, whatever the culture's date separator is.
        Return dateValue.ToString("dd\/MM")
    End Function
End Class
End Namespace
