Namespace Formatter
Public Class ShortDateFormatter : Inherits ValueFormaterBase
    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty
        Dim tmp As Date

        If TypeOf AObject Is Date Then
            tmp = CDate(AObject)
        Else
            ' The "\/" escapes print a literal slash whatever the culture's separator. A failed
            ' parse prints 01/01.
            Date.TryParse(AObject.ToString(), Culture, Globalization.DateTimeStyles.AssumeLocal, tmp)
        End If

        Return tmp.ToString("dd\/MM")
    End Function
End Class
End Namespace
