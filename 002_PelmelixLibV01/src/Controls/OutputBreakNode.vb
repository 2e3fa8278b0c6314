' Holds the settings for one break level: its name, key fields, sort fields, display label and
' total level, all set by the constructor and kept as writable properties.
Imports Pelmelix.Lib.V01.Output

Namespace Controls
Public Class OutputBreakNode
    Public Property LevelName() As String
    Public Property KeyFields() As String
    Public Property SortFields() As String
    Public Property Label() As String
    Public Property TotalLevel() As ITotalLevel

    Public Sub New(ByVal ALevelName As String, ByVal AKeyFields As String, ByVal ASortFields As String, ByVal ALabel As String, ByVal ATotalLevel As ITotalLevel)
        Me.LevelName = ALevelName
        Me.KeyFields = AKeyFields
        Me.SortFields = ASortFields
        Me.Label = ALabel
        Me.TotalLevel = ATotalLevel
    End Sub

End Class
End Namespace
