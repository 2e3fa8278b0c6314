' Shares one Culture across all value formatters, taken when the class is first initialized.
Namespace Formatter
Public MustInherit Class ValueFormaterBase : Inherits FormatterBase
    Public Shared Culture As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

End Class
End Namespace
