Namespace Formatter
''' <summary>
''' Formata datas, utilize variavel: Culture quando esta classe for  
''' utilizada para formatar datas
''' </summary>
''' <remarks></remarks>
Public Class DateFormatter : Inherits ValueFormaterBase

    Public Property EmitPlaceHolder As Boolean

    Public Overrides Function Format(ByVal AObject As Object) As String
        ' The placeholder keeps the slashes and width of a blank date when EmitPlaceHolder is set.
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return IIf(EmitPlaceHolder, "   /   /      ", String.Empty)
        Dim dateValue As Date

        If TypeOf AObject Is Date Then
            dateValue = CDate(AObject)
        Else
            ' A failed parse leaves dateValue at Date.MinValue (Ticks 0), so the check below prints it
            ' as blank.
            Date.TryParse(AObject.ToString, _
                            Culture, _
                            Globalization.DateTimeStyles.AssumeLocal, _
                            dateValue)
        End If

        If dateValue.Ticks = 0 Then Return IIf(EmitPlaceHolder, "   /   /      ", String.Empty)
        ' The pattern comes from the shared Culture, not from the calling thread.
        Return dateValue.ToString(Culture.DateTimeFormat.ShortDatePattern)
    End Function
End Class
End Namespace
