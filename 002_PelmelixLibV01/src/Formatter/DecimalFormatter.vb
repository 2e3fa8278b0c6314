' Prints a Decimal, or text parsed with the shared Culture, with CasasDecimais decimal places.
' Null or DBNull gives DefaultIfBlank instead.
Namespace Formatter
Public Class DecimalFormatter : Inherits ValueFormaterBase

    Public Property CasasDecimais As Integer = 2
    Public Property DefaultIfBlank As String = String.Empty

    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return DefaultIfBlank
        Dim decimalValue As Decimal

        If TypeOf AObject Is Decimal Then
            decimalValue = CDec(AObject)
        Else
            Decimal.TryParse(AObject.ToString.Trim(), Globalization.NumberStyles.Any, Culture, decimalValue)
        End If

        ' The N format is given no provider, so its separators come from the thread's current
        ' culture. Text that fails to parse prints as zero.
        Return decimalValue.ToString(String.Format("N{0}", CasasDecimais))
    End Function
End Class
End Namespace
