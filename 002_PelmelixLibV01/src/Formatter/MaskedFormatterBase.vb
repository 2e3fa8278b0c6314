Namespace Formatter
Public Class MaskedFormatterBase : Inherits FormatterBase

    Protected FMask As String
    Protected FLength As String

    Sub New(ByVal AMask As String)
        FMask = AMask
        ' The width is the mask length minus quote, backslash and ">" characters, e.g. 14 for the
        ' CPF mask.
        FLength = (From c As Char In AMask
                   Where c <> "'"c AndAlso
                         c <> "\"c AndAlso
                         c <> ">"c).Count
    End Sub

    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty

        Dim numero As Double

        ' Text that does not parse, zero and negatives all return empty.
        If Not Double.TryParse(AObject.ToString, numero) OrElse numero < 1 Then
            Return String.Empty
        End If

        ' Each # becomes a 0 placeholder, so the leading zeros the numeric parse dropped come back in
        ' their groups: CPF 00000000191 gives 000.000.001-91.
        Return numero.ToString(FMask.Replace("#"c, "0"c)).PadLeft(CInt(FLength), "0"c)
    End Function

End Class
End Namespace
