Public Class TextUtils

    ''' <summary>
    ''' Characters that iso-8859-8 lacks go through the encoder's default fallback, which maps many
    ''' accented letters to their base letter, for example "é" to "e". A Nothing argument makes
    ''' UTF8.GetBytes throw ArgumentNullException.
    ''' </summary>
    Public Shared Function RemoveAccents(AValue As String) As String
        Dim Codificacao As System.Text.Encoding
        Codificacao = System.Text.Encoding.GetEncoding("iso-8859-8")
        Return Codificacao.GetString(System.Text.Encoding.Convert(System.Text.Encoding.UTF8, Codificacao, System.Text.Encoding.UTF8.GetBytes(AValue)))
    End Function

End Class
