Namespace Formatter
''' <summary>
''' Formata CPF, CEI, CNO e CNPJ
''' </summary>
''' <remarks></remarks>
Public Class CNPJCEIFormatter : Inherits MaskedFormatterBase
    Sub New()
        MyBase.new(String.Empty)
    End Sub

    Public Overrides Function Format(ByVal AObject As Object) As String
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty
        'remove toda a formatação que existir no valor
        Dim strNumber As String = AObject.ToString
        ' Every non-digit is dropped first, so an already punctuated value is formatted again
        ' rather than rejected by the numeric parse in the base.
        Dim strDigits As String = New String((From c As Char In strNumber
                                         Where Char.IsDigit(c)).ToArray())

        ' Eleven digits take the CPF mask and twelve the CEI/CNO mask. Any other count, empty
        ' included, falls to the CNPJ mask.
        Select Case strDigits.Length
            Case 11 'CPF
                FMask = "###'.'###'.'###'-'##"
                ' FLength must equal the mask's width without quotes (14 here), or the
                ' leading-zero padding comes out wrong.
                FLength = 14
            Case 12 'CEI / CNO
                FMask = "##'.'###'.'#####'/'##"
                FLength = 15
            Case Else 'CNPJ
                FMask = "##'.'###'.'###'/'####'-'##"
                FLength = 18
        End Select

        Return MyBase.Format(strDigits)
    End Function

End Class
End Namespace
