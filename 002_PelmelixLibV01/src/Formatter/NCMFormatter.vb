Namespace Formatter
Public Class NCMFormatter : Inherits FormatterBase

    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty
        Dim asInt As Int32 = 0
        Dim asString As String = AObject.ToString().Trim()

        ' The mask is chosen by the trimmed text's length, and its # print as 0, so the leading
        ' zero of chapters 01-09 is kept: "01012100" gives "0101.21.00".
        If Int32.TryParse(asString, asInt) Then
            Return asInt.ToString(MaskUtils.GetMaskForNCM(asString.Length).Replace("#"c, "0"c))
        ElseIf asString.Length > 0 AndAlso asString.Substring(0, 1) = "0" Then
            Return "0" & asString
        End If

        Return asString
    End Function

End Class
End Namespace
