' Pairs a level number with a DataRow in public fields.
Namespace Output
Public Class TotalLevelAccumulateArgs
    Public Level As Int32
    Public Row As DataRow
End Class
End Namespace
