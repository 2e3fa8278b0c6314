' Splits text of exactly IE_SIZE (12) characters into four dot-separated groups of three. Text of
' any other length is returned unchanged.
Namespace Formatter
Public Class IERGFormatter : Inherits FormatterBase

    Public Const IE_SIZE As Integer = 12

    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty

        Dim strNumber As String = AObject.ToString

        ' All characters count, so an already dotted value passes through as is.
        If strNumber.Length <> IE_SIZE Then
            Return strNumber
        Else
            Return Left(strNumber, 3) & "." & Mid(strNumber, 4, 3) & "." & Mid(strNumber, 7, 3) & "." & Right(strNumber, 3)
        End If

    End Function
End Class
End Namespace
