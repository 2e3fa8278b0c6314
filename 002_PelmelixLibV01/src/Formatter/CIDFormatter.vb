Namespace Formatter
    ''' <summary>
    ''' Formats a CID.
    ''' </summary>
    Public Class CIDFormatter
        Inherits FormatterBase

        ''' <summary>
        ''' Returns the given valor CID formatted.
        ''' </summary>
        ''' <param name="AObject">The value to format.</param>
        ''' <returns>The value formatted.</returns>
        Public Overrides Function Format(AObject As Object) As String
            ' Null and DBNull give an empty string rather than an exception.
            If (AObject Is Nothing OrElse System.DBNull.Value.Equals(AObject)) Then
                Return String.Empty
            End If
            Dim vValue As String = AObject.ToString()

            ' Only 4-character values get a dot after the third character, so "ABCD" becomes
            ' "ABC.D". Any other length is returned as it is.
            If vValue.Length = 4 Then
                Return vValue.Chars(0) + vValue.Chars(1) + vValue.Chars(2) + "." + vValue.Chars(3)
            Else
                Return vValue
            End If

        End Function

    End Class
End Namespace
