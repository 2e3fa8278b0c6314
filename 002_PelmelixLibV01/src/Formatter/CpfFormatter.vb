Namespace Formatter
''' <summary>
''' Formata CPF
''' </summary>
''' <remarks></remarks>
Public Class CPFFormatter : Inherits MaskedFormatterBase
    Sub New()
        MyBase.new("###'.'###'.'###'-'##")
    End Sub
End Class
End Namespace
