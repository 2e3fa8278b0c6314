Namespace Formatter
Public Class MesFormatter : Inherits FormatterBase
    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty
        Dim mes As Int32 = 0
        ' A non-numeric value leaves mes at 0 before the month lookup.
        Int32.TryParse(CStr(AObject), mes)
        Return FormatUtils.MesesTextoLongo(mes)
    End Function
End Class
End Namespace
