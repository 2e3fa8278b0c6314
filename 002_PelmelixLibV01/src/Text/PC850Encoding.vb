Namespace Text

    ''' <summary>
    ''' Codificação da página de código 850 (DOS Latin 1), a das impressoras ESC/P. O trabalho é
    ''' feito pela página 850 do framework.
    ''' </summary>
    Public Class PC850Encoding
        Inherits System.Text.Encoding

        ''' <summary>
        ''' Because the field is Shared and ReadOnly, the code page 850 encoding is fetched once,
        ''' when the type is first used, and every instance forwards to it.
        ''' </summary>
        Private Shared ReadOnly FEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(850)

        Public Sub New()
            ' Passing 850 to the base makes CodePage report 850 for this wrapper too.
            MyBase.New(850)
        End Sub

        ''' <summary>
        ''' Each override passes its arguments on unchanged, so counts, bytes and characters are
        ''' exactly those of the framework encoding.
        ''' </summary>
        Public Overrides Function GetByteCount(AChars() As Char, AIndex As Integer, ACount As Integer) As Integer
            Return FEncoding.GetByteCount(AChars, AIndex, ACount)
        End Function

        Public Overrides Function GetBytes(AChars() As Char, ACharIndex As Integer, ACharCount As Integer, ABytes() As Byte, AByteIndex As Integer) As Integer
            Return FEncoding.GetBytes(AChars, ACharIndex, ACharCount, ABytes, AByteIndex)
        End Function

        Public Overrides Function GetCharCount(ABytes() As Byte, AIndex As Integer, ACount As Integer) As Integer
            Return FEncoding.GetCharCount(ABytes, AIndex, ACount)
        End Function

        Public Overrides Function GetChars(ABytes() As Byte, AByteIndex As Integer, AByteCount As Integer, AChars() As Char, ACharIndex As Integer) As Integer
            Return FEncoding.GetChars(ABytes, AByteIndex, AByteCount, AChars, ACharIndex)
        End Function

        ''' <summary>
        ''' Forwarding the maximum keeps the buffers that callers size from it in step with the
        ''' encoding that fills them.
        ''' </summary>
        Public Overrides Function GetMaxByteCount(ACharCount As Integer) As Integer
            Return FEncoding.GetMaxByteCount(ACharCount)
        End Function

        Public Overrides Function GetMaxCharCount(AByteCount As Integer) As Integer
            Return FEncoding.GetMaxCharCount(AByteCount)
        End Function

    End Class

End Namespace
