' Gives each formatter a single Format(object) entry point and exposes it to String.Format.
' GetFormat returns this instance when a custom formatter is requested, and the ICustomFormatter
' overload ignores the format string and provider.
Namespace Formatter
''' <summary>
''' Classe abstrata generica para implementação de formatadores personalizados.
''' </summary>
''' <remarks></remarks>
Public MustInherit Class FormatterBase : Implements IFormatter, IFormatProvider, ICustomFormatter
    Public MustOverride Function Format(ByVal AObject As Object) As String Implements IFormatter.Format

    Public Function Format(ByVal AFmt As String, ByVal AObject As Object, ByVal AProvider As System.IFormatProvider) As String Implements System.ICustomFormatter.Format
        Return Format(AObject)
    End Function

    Public Function GetFormat(ByVal AFormatType As System.Type) As Object Implements System.IFormatProvider.GetFormat
        ' Other requested types get Nothing, so the caller falls back to default formatting.
        If AFormatType Is GetType(ICustomFormatter) Then Return Me
        Return Nothing
    End Function

End Class
End Namespace
