Namespace Formatter
    ''' <summary>
    ''' Formats a CEP.
    ''' </summary>
    Public Class CEPFormatter
        Inherits MaskedFormatterBase

        ''' <summary>
        ''' Initializes a new instance.
        ''' </summary>
        Public Sub New()
            ' 5 + 3 = 8 digit places, with a quoted hyphen after the fifth.
            MyBase.New("#####'-'###")
        End Sub

    End Class
End Namespace
