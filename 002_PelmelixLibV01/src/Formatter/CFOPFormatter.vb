Namespace Formatter
    ''' <summary>
    ''' Formats a CFOP.
    ''' </summary>
    Public Class CFOPFormatter
        Inherits MaskedFormatterBase

        ''' <summary>
        ''' Initializes a new instance.
        ''' </summary>
        Public Sub New()
            ' 1 + 3 = 4 digit places, with a quoted dot after the first.
            MyBase.New("#'.'###")
        End Sub

    End Class
End Namespace
