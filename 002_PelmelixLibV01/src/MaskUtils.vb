''' <summary>
''' Returns input masks in the Windows Forms masked-text syntax; fixed masks are literals, and the
''' sized variants build a run of one mask character by padding. In that syntax 9 is an optional
''' digit, 0 a required digit, # a digit or sign, &amp; any required character, and A a required
''' alphanumeric. A &gt; upper-cases what follows, a backslash makes the next character literal, and
''' ',', '/', ':' and '.' are culture-dependent separators.
''' </summary>
Public Class MaskUtils
    Public Shared Function GetMaskForRG() As String
        Return ">&&&&&&&&&&&&&&&&&&&&"
    End Function
    Public Shared Function GetMaskForUpper(ByVal ASize As Integer) As String
        ' PadRight pads to a total width, so ASize 5 gives ">&&&&&", any ASize of 1 or less keeps
        ' a single "&", and a negative size throws.
        Return ">" + "&".PadRight(ASize, "&"c)
    End Function
    Public Shared Function GetMaskForLiteral(ByVal ASize As Integer) As String
        Return "&".PadRight(ASize, "&"c)
    End Function
    Public Shared Function GetMaskForCodMunicipioSIAFI() As String
        Return "####"
    End Function
    Public Shared Function GetMaskForCNPJ() As String
        Return "99,999,999/9999-99"
    End Function
    Public Shared Function GetMaskForCAEPF() As String
        Return "999,999,999/999-99"
    End Function
    Public Shared Function GetMaskForCEI() As String
        Return "99,999,99999/99"
    End Function

    Public Shared Function GetMaskForCNPJCEI() As String
        Return "99999999999999"
    End Function
    Public Shared Function GetMaskForIE() As String
        Return "999,999,999,999"
    End Function
    Public Shared Function GetMaskForNit() As String
        Return "999,99999,99,9"
    End Function
    Public Shared Function GetMaskForNumero() As String
        Return "999999"
    End Function
    Public Shared Function GetMaskForTelefone() As String
        Return "(999)9999-9999"
    End Function
    Public Shared Function GetMaskForCPF() As String
        Return "999,999,999-99"
    End Function
    Public Shared Function GetMaskForCEP() As String
        Return "99999-999"
    End Function
    Public Shared Function GetMaskForCodigo() As String
        Return "999999"
    End Function
    Public Shared Function GetMaskForCNAE() As String
        Return "9999-9/99"
    End Function
    Public Shared Function GetMaskForCBO() As String
        Return "9999,99"
    End Function
    Public Shared Function GetMaskForCID() As String
        Return ">A99,9"
    End Function
    Public Shared Function GetMaskForLiteralUpper(ByVal ASize As Integer) As String
        Dim lMask As String = "A"
        ' Follows the same padding rule with A, e.g. ASize 3 gives ">AAA".
        Return ">" & lMask.PadRight(ASize, CChar(lMask))
    End Function
    Public Shared Function GetMaskForOptionalDigits(ByVal ASize As Integer) As String
        Dim lMask As String = "9"
        Return lMask.PadRight(ASize, CChar(lMask))
    End Function
    Public Shared Function GetMaskForRequiredDigits(ByVal ASize As Integer) As String
        ' Here 0 marks required digits, where the 9 in GetMaskForOptionalDigits allows blanks.
        Dim lMask As String = "0"
        Return lMask.PadRight(ASize, CChar(lMask))
    End Function
    Public Shared Function GetMaskForCAT() As String
        Return "9999999999-9/99"
    End Function
    Public Shared Function GetMaskForCodCFOP() As String
        ' The dot is escaped so it stays a literal dot instead of becoming the culture's decimal
        ' separator.
        Return "#\.###"
    End Function
    Public Shared Function GetMaskForCodCompensacao() As String
        Return "###"
    End Function
    Public Shared Function GetMaskForHora() As String
        Return "99:99"
    End Function
    Public Shared Function GetMaskForPlaca() As String
        Return ">AAA-9999"
    End Function
    Public Shared Function GetMaskForSituacaoTributaria() As String
        Return "999"
    End Function
    Public Shared Function GetMaskForNCM() As String
        Return "####\.##\.##"
    End Function
    Public Shared Function GetMaskForCAEPI() As String
        Return "99999"
    End Function
    Public Shared Function GetMaskForCodCidadeDV() As String
        Return "######-#"
    End Function
    Public Shared Function GetMaskForNCM(ByVal ALength As Integer) As String
        Dim lMask As String = ""
        ' A length of 0 is treated as the default of 8.
        If ALength = 0 Then ALength = 8

        Select Case ALength
            Case 8
                lMask = "####\.##\.##"
            Case Else
                ' Escaped dots follow the 4th and 6th digits, e.g. ALength 10 gives
                ' "####\.##\.####". A length of 4 or 6 leaves a dot at the end, and a negative
                ' length returns an empty mask.
                For i As Integer = 0 To ALength - 1
                    lMask &= "#"

                    If i = 3 Or i = 5 Then
                        lMask &= "\."
                    End If
                Next
        End Select

        Return lMask
    End Function

End Class
