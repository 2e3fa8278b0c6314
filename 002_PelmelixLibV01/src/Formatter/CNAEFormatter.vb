Namespace Formatter
    ''' <summary>
    ''' Formats a CNAE.
    ''' </summary>
    Public Class CNAEFormatter
        Inherits MaskedFormatterBase

        ''' <summary>
        ''' Initializes a new instance.
        ''' </summary>
        Public Sub New()
            ' 4 + 1 + 2 = 7 digit places, with a quoted hyphen and slash between them.
            MyBase.New("####'-'#'/'##")
        End Sub

    End Class
End Namespace
