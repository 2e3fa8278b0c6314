Namespace Formatter
Public Class TelefoneFormatter : Inherits MaskedFormatterBase

    Sub New()
        MyBase.new("'('###')'####'-'####")
    End Sub

    Public Overrides Function Format(ByVal AObject As Object) As String
        Dim tmp As String = MyBase.Format(AObject)

        ' A padded zero lands outside the parenthesis and is moved inside. For example,
        ' "01234567890" masks to "(12)3456-7890", pads to "0(12)3456-7890", and becomes
        ' "(012)3456-7890".
        If tmp.StartsWith("0(") Then
            tmp = "(0" & tmp.Substring(2)
        End If

        Return tmp
    End Function
End Class
End Namespace
