Namespace Formatter
    ''' <summary>
    ''' Formats a CAT.
    ''' </summary>
    Public Class CATFormatter
        Inherits MaskedFormatterBase

        ''' <summary>
        ''' Initializes a new instance.
        ''' </summary>
        Public Sub New()
            ' 10 + 1 + 2 = 13 digit places, with the quoted '-' and '/' between them.
            MyBase.New("##########'-'#'/'##")
        End Sub

    End Class
End Namespace
