Namespace Formatter
Public Class MunicipioFormatter : Inherits FormatterBase
    Public Overrides Function Format(ByVal AObject As Object) As String
        Dim numero As Double
        If AObject Is Nothing Then Return String.Empty
        ' Unparsable text leaves numero at 0 before the mask is applied.
        Double.TryParse(AObject.ToString(), numero)
        Return numero.ToString(MaskUtils.GetMaskForCodCidadeDV())
    End Function
End Class
End Namespace
