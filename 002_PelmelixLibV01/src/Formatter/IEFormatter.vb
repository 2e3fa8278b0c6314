' Masks a number into four dot-separated groups of three digits.
Namespace Formatter
Public Class IEFormatter : Inherits MaskedFormatterBase
    Sub New()
        MyBase.New("###'.'###'.'###'.'###")
    End Sub
End Class
End Namespace
