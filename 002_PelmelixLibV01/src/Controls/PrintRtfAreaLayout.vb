' Holds four integer edges of a print area, each kept in a private field behind a property that
' does no checking.
Namespace Controls
Public Class PrintRtfAreaLayout

    ''' <summary>
    ''' Values are stored as given, and nothing relates Top to Bottom or Left to Right, so negative
    ''' or crossed edges pass through unchanged.
    ''' </summary>
    Private FTop As Integer
    Private FBottom As Integer
    Private FLeft As Integer
    Private FRight As Integer

    Public Property Top() As Integer
        Get
            Return FTop
        End Get
        Set(ByVal value As Integer)
            FTop = value
        End Set
    End Property

    Public Property Bottom() As Integer
        Get
            Return FBottom
        End Get
        Set(ByVal value As Integer)
            FBottom = value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return FLeft
        End Get
        Set(ByVal value As Integer)
            FLeft = value
        End Set
    End Property

    Public Property Right() As Integer
        Get
            Return FRight
        End Get
        Set(ByVal value As Integer)
            FRight = value
        End Set
    End Property

End Class
End Namespace
