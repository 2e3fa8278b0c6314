Namespace Formatter
Public Class TelefoneFormatter : Inherits MaskedFormatterBase

    Sub New()
        MyBase.new("'('###')'####'-'####")
    End Sub

    Public Overrides Function Format(ByVal AObject As Object) As String
        Dim formatted As String = MyBase.Format(AObject)

        ' A zero padded outside the parenthesis is moved inside it. The base already prints
        ' "01234567890" and "1234567890" as "(012)3456-7890".
        If formatted.StartsWith("0(") Then
            formatted = "(0" & formatted.Substring(2)
        End If

        Return formatted
    End Function
End Class
End Namespace
