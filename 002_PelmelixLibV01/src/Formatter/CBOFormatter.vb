Namespace Formatter
    ''' <summary>
    ''' Formats a CBO.
    ''' </summary>
    Public Class CBOFormatter
        Inherits MaskedFormatterBase

        ''' <summary>
        ''' Initializes a new instance.
        ''' </summary>
        Public Sub New()
            ' 4 + 2 = 6 digit places, with a quoted dot after the fourth.
            MyBase.New("####'.'##")
        End Sub

    End Class
End Namespace
