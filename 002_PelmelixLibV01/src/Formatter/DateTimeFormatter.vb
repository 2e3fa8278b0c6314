' Prints a Date, or text parsed with the thread's current culture rather than the shared Culture,
' as day/month/year with 24-hour time.
Namespace Formatter
Public Class DateTimeFormatter : Inherits ValueFormaterBase
    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty
        Dim dateValue As Date

        If TypeOf AObject Is Date Then
            dateValue = CDate(AObject)
        Else
            Date.TryParse(AObject.ToString(), dateValue)
        End If

        ' The escaped slashes print literally, whatever the culture's date separator is.
        Return dateValue.ToString("dd\/MM\/yyyy HH:mm")
    End Function
End Class
End Namespace
