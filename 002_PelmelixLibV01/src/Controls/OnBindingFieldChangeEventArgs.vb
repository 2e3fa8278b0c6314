' Carries the previous and proposed BindingField values to OnBindingFieldChanging handlers before
' the new value is stored.
Namespace Controls
Public Class OnBindingFieldChangeEventArgs
    ReadOnly Property OldValue As Object
    ReadOnly Property NewValue As Object

    Public Sub New(AOldValue As Object, ANewValue As Object)
        Me.OldValue = AOldValue
        Me.NewValue = ANewValue
    End Sub
End Class
End Namespace
