' Holds the settings of one report break level. Its field names are parsed from a single string
' delimited by commas, semicolons, pipes or colons.
Namespace Output
''' <summary>
''' Implements a break level for a report
''' </summary>
''' <remarks></remarks>
Public Class BreakLevel

    Private Shared ReadOnly Separators() As Char = ",;|:".ToCharArray()

    Property OutPut As Boolean
    Property PageBreak As Boolean
    Property DoPrintFooter As Boolean
    Property BreakCount As Int32
    Property LevelName As String
    Property Fields As String()
    Property Total As ITotalLevel

    Public Sub New(ByVal ALevelName As String, ByVal AFields As String)
        Me.LevelName = ALevelName

        ' Without this step, whitespace-only text would split into one blank field, and Nothing
        ' would fail in Split.
        If String.IsNullOrWhiteSpace(AFields) Then
            AFields = String.Empty
        End If

        ' Empty entries are dropped, so "a,,b;" gives {"a", "b"}.
        Me.Fields = AFields.Split(Separators, StringSplitOptions.RemoveEmptyEntries)
    End Sub

    ''' <summary>
    ''' Chains to the field-parsing constructor before setting Total.
    ''' </summary>
    Public Sub New(ByVal ALevelName As String, ByVal AFields As String, ByVal ATotal As ITotalLevel)
        Me.New(ALevelName, AFields)
        Me.Total = ATotal
    End Sub
End Class
End Namespace
