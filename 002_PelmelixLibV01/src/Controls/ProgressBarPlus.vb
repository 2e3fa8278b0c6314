' A progress bar whose SetProgress sets Value and then raises OnProgressChanged with the same
' number, so listeners hear only of changes made through SetProgress.
Namespace Controls
Public Class ProgressBarPlus
    Inherits Windows.Forms.ProgressBar

    Public Sub SetProgress(ByVal AProgress As Integer)
        ' Value outside Minimum to Maximum throws ArgumentOutOfRangeException here, and the event
        ' is then not raised.
        Me.Value = AProgress
        RaiseEvent OnProgressChanged(Me, New OnProgressChangedEventArgs(AProgress))
    End Sub
    Public Event OnProgressChanged(ByVal sender As System.Object, ByVal e As OnProgressChangedEventArgs)
    Public Class OnProgressChangedEventArgs
        Private FProgress As Integer

        Public ReadOnly Property Progress() As Integer
            Get
                Return FProgress
            End Get
        End Property

        Public Sub New(ByVal AProgress As Integer)
            Me.FProgress = AProgress
        End Sub

    End Class
End Class
End Namespace
