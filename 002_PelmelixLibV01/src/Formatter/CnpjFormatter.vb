Namespace Formatter
''' <summary>
''' Formata CNPJ
''' </summary>
''' <remarks></remarks>
Public Class CNPJFormatter : Inherits MaskedFormatterBase
    Sub New()
        ' This is a fixed CNPJ mask. The base derives a width of 18 from it and needs digits-only
        ' input.
        MyBase.new("##'.'###'.'###'/'####'-'##")
    End Sub
End Class
End Namespace
