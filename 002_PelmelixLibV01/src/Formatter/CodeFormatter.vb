' Removes every space and left-pads the text with zeros to six characters, so " 12" gives
' "000012".
Namespace Formatter
Public Class CodeFormatter : Inherits FormatterBase

    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty
        Return AObject.ToString.Trim().Replace(" ", "").PadLeft(6, "0"c)
    End Function
End Class
End Namespace
