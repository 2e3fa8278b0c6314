Namespace Formatter
Public Class MunicipioFormatter : Inherits FormatterBase
    Public Overrides Function Format(ByVal AObject As Object) As String
        Dim temp As Double
        If AObject Is Nothing Then Return String.Empty
        ' Unparsable text leaves temp at 0 before the mask is applied.
        Double.TryParse(AObject.ToString(), temp)
        Return temp.ToString(MaskUtils.GetMaskForCodCidadeDV())
    End Function
End Class
End Namespace
