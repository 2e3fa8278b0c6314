' Masks a number of up to eleven digits into dotted groups of 3, 5, 2 and 1.
Namespace Formatter
Public Class NITFormatter : Inherits MaskedFormatterBase
    Sub New()
        MyBase.New("###'.'#####'.'##'.'#")
    End Sub

End Class
End Namespace
