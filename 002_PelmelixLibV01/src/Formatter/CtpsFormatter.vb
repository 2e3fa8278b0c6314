' Turns a trimmed value with exactly three dot-separated parts, "a.b.c", into "a/b-c". Any other
' value is returned trimmed and otherwise unchanged.
Namespace Formatter
Public Class CTPSFormatter : Inherits FormatterBase

    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty
        Dim strNumber As String = AObject.ToString.Trim()
        Dim parts() As String = strNumber.Split("."c)

        If parts.Length <> 3 Then Return strNumber

        Return parts(0) & "/" & parts(1) & "-" & parts(2)
    End Function

End Class
End Namespace
