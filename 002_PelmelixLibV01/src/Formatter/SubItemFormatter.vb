' Prefixes the value's text with four spaces so that it appears indented.
Namespace Formatter
Public Class SubItemFormatter : Inherits FormatterBase

    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty
        Return "    " & AObject.ToString()
    End Function

End Class
End Namespace
