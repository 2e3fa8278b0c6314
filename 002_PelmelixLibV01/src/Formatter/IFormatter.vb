' Formatter contract that turns any object into its display string.
Namespace Formatter
    Public Interface IFormatter
        Function Format(AObject As Object) As String
    End Interface
End Namespace
