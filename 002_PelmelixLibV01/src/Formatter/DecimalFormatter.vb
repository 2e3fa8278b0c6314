Namespace Formatter
Public Class DecimalFormatter : Inherits ValueFormaterBase

    Public Property CasasDecimais As Integer = 2
    Public Property DefaultIfBlank As String = String.Empty

    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return DefaultIfBlank
        Dim tmp As Decimal

        If TypeOf AObject Is Decimal Then
            tmp = CDec(AObject)
        Else
            ' Unparsable text formats as zero. NumberStyles.Any also accepts currency symbols,
            ' group separators and parentheses.
            Decimal.TryParse(AObject.ToString.Trim(), Globalization.NumberStyles.Any, Culture, tmp)
        End If

        ' No provider is passed here, so separators follow the current thread culture.
        Return tmp.ToString(String.Format("N{0}", CasasDecimais))
    End Function
End Class
End Namespace
