Namespace Formatter
Public Class CompetenciaFormatter : Inherits FormatterBase
    Public Overrides Function Format(ByVal AObject As Object) As String

        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty

        ' Right-padding keeps Substring(4, 2) in range, so "20231" becomes "202310", which is
        ' month 10 of 2023.
        Dim compet As String = AObject.ToString().PadRight(6, "0"c)
        Return FormatUtils.MesesTextoCurto(CInt(compet.Substring(4, 2))) & "/" & compet.Substring(0, 4)
    End Function
End Class
End Namespace
