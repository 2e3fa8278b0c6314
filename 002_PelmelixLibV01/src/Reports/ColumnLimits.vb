' Holds a column's horizontal position as a left edge and a width, with the right edge derived
' from them.
Namespace Reports
Public Class ColumnLimits
    Protected FLeftLimit As Single
    Protected FWidth As Single

    Public Sub New(ByVal ALeftLimit As Single, ByVal AWidth As Single)
        FLeftLimit = ALeftLimit
        FWidth = AWidth
    End Sub

    Public Property LeftLimit() As Single
        Get
            Return FLeftLimit
        End Get
        Set(ByVal value As Single)
            FLeftLimit = value
        End Set
    End Property

    Public Property Width() As Single
        Get
            Return FWidth
        End Get
        Set(ByVal value As Single)
            FWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Computed on each read, so it follows changes to LeftLimit or Width; e.g. a left edge of 10
    ''' and a width of 25 give 35.
    ''' </summary>
    Public ReadOnly Property RightLimit() As Single
        Get
            Return FLeftLimit + FWidth
        End Get
    End Property

End Class
End Namespace
