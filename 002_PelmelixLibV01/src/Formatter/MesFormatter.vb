Namespace Formatter
Public Class MesFormatter : Inherits FormatterBase
    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty
        Dim i As Int32 = 0
        ' A non-numeric value leaves i at 0 before the month lookup.
        Int32.TryParse(CStr(AObject), i)
        Return FormatUtils.MesesTextoLongo(i)
    End Function
End Class
End Namespace
