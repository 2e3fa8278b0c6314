Public Class TextUtils

    ''' <summary>
    ''' The text is decomposed (FormD) and its combining marks dropped, so "é" becomes "e" also
    ''' where the iso-8859-8 encoder has no best-fit fallback (Mono). Other characters that
    ''' iso-8859-8 lacks go through the encoder's fallback. A Nothing argument throws.
    ''' </summary>
    Public Shared Function RemoveAccents(AValue As String) As String
        Dim Codificacao As System.Text.Encoding
        Codificacao = System.Text.Encoding.GetEncoding("iso-8859-8")
        AValue = String.Concat(AValue.Normalize(System.Text.NormalizationForm.FormD).Where(Function(c) Char.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.NonSpacingMark))
        Return Codificacao.GetString(System.Text.Encoding.Convert(System.Text.Encoding.UTF8, Codificacao, System.Text.Encoding.UTF8.GetBytes(AValue)))
    End Function

End Class
