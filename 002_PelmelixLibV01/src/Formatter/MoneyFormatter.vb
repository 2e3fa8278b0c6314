Namespace Formatter
''' <summary>
''' Formata monetario
''' </summary>
''' <remarks>utilize variavel: Culture quando esta classe for utilizada para formatar numeros reais</remarks>
Public Class MoneyFormatter : Inherits ValueFormaterBase
    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty
        Dim decimalValue As Decimal

        If TypeOf AObject Is Decimal Then
            decimalValue = CDec(AObject)
        Else
            Decimal.TryParse(AObject.ToString.Trim(), Globalization.NumberStyles.Any, Culture, decimalValue)
        End If

        ' Positives print plainly, negatives in parentheses without a minus sign, and zero as
        ' 0.00. Under en-US, -1234.5 prints (1,234.50), and unparsable text prints 0.00.
        Return decimalValue.ToString("#,##0.00;(#,##0.00);0.00", Culture)
    End Function
End Class
End Namespace
