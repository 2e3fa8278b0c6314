Namespace Formatter
    ''' <summary>
    ''' Formats a CAEPF.
    ''' </summary>
    Public Class CAEPFFormatter
        Inherits MaskedFormatterBase

        ''' <summary>
        ''' Initializes a new instance.
        ''' </summary>
        Public Sub New()
            MyBase.New(String.Empty)
        End Sub

        ''' <summary>
        ''' Returns the given CAEPF value formatted.
        ''' </summary>
        ''' <param name="AObject">The value to format.</param>
        ''' <returns>The value formatted.</returns>
        Public Overrides Function Format(AObject As Object) As String
            ' Null and DBNull give an empty string rather than an exception.
            If (AObject Is Nothing OrElse System.DBNull.Value.Equals(AObject)) Then
                Return String.Empty
            End If
            Dim vInternalValue As String = AObject.ToString()
            ' Only digits are kept, so "123.456.789/001-23" and "12345678900123" both reach the
            ' mask as 14 digits.
            Dim vFormatableValue As String = New String(vInternalValue.Where(Function(c) Char.IsDigit(c)).ToArray())
            ' The constructor passes an empty mask, so mask and length are set on every call:
            ' 3+3+3+3+2 = 14 places plus 4 separators, 18 characters wide.
            Me.FMask = "###'.'###'.'###'/'###'-'##"
            Me.FLength = 18
            Return MyBase.Format(vFormatableValue)
        End Function

    End Class
End Namespace
