' A TextBox in which the F2 key switches ReadOnly on and off, but only while FlagReadOnly is True,
' which is its starting value.
Imports System.Windows.Forms

Namespace Controls
Public Class EnabledTextBox
    Inherits TextBox

    Private FFlagReadOnly As Boolean = True
    Public Property FlagReadOnly() As Boolean
        Get
            Return FFlagReadOnly
        End Get
        Set(ByVal value As Boolean)
            FFlagReadOnly = value
        End Set
    End Property

    Public Sub New()
    End Sub

    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F2 Then
            ' When FlagReadOnly is False, F2 does nothing, and ReadOnly keeps whatever value it
            ' has.
            If Me.FFlagReadOnly Then Me.ReadOnly = Not Me.ReadOnly
        End If
    End Sub

End Class
End Namespace
