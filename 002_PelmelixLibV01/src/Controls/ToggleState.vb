' One toggle state, holding its value plus the text and image shown for it.
Namespace Controls
Public Class ToggleState
    Public Property Value() As Object
    Public Property Text() As String
    Public Property Image() As Image
End Class
End Namespace
