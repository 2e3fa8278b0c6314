Namespace Output
''' <summary>
''' Break levels for reports
''' </summary>
''' <remarks></remarks>
Public Class BreakLevels : Inherits List(Of BreakLevel)
End Class
End Namespace
