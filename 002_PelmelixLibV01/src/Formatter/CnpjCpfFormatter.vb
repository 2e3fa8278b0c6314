' Removes every non-digit from the value and formats the digits through MaskedFormatterBase:
' exactly 11 digits get the CPF mask, and any other count gets the CNPJ mask. FMask and FLength
' are set on the instance before each call to the base Format, which reads them.
Namespace Formatter
Public Class CNPJCPFFormatter : Inherits MaskedFormatterBase

    Public Const CPF_SIZE As Integer = 15

    Sub New()
        MyBase.new(String.Empty)
    End Sub

    Public Overrides Function Format(ByVal AObject As Object) As String

        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty

        Dim strNumber As String = AObject.ToString

        Dim strDigits As String = New String((From c As Char In strNumber
                                        Where Char.IsDigit(c)).ToArray())

        'Com 11 digitos formata como CPF, senão como CNPJ
        Select Case strDigits.Length
            Case 11
                FMask = "###'.'###'.'###'-'##"
                ' 11 digits plus 3 literal separators gives 14 characters.
                FLength = 14
            Case Else
                FMask = "##'.'###'.'###'/'####'-'##"
                ' 14 digits plus 4 literal separators gives 18 characters.
                FLength = 18
        End Select

        Return MyBase.Format(strDigits)

    End Function

End Class
End Namespace
