' Combines a masked text box and a button into one edit control that carries an extra bindable
' value, BindingField, alongside the typed text. Typing clears that value when AutoCleanBindField
' is on. The BindingField setter raises a flag so that text changes made while it runs, such as
' from its event handlers, do not clear it. Button clicks and the F3 key both raise OnButtonClick,
' Enter triggers validation, and the text box's key, leave and change events are re-raised to the
' host. Size limits and padding are fixed by shared values.
Imports System.ComponentModel

Namespace Controls
Public Class ComboEdit
    Implements IComparable

    Public Event OnButtonClick(ByVal sender As Object)
    Public Event OnTextLeave(ByVal sender As Object)
    Public Event OnTextChange(ByVal sender As Object)
    Public Event OnBindingFieldChange(ByVal sender As Object)
    Public Event OnBindingFieldChanging(ByVal sender As Object, ByVal e As OnBindingFieldChangeEventArgs)
    Public Event OnTextKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
    Public Event OnTextKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

    Private FBindingField As Object
    Private FBindingFieldChanging As Boolean
    Public Property AutoCleanBindField As Boolean
    Public Property SelectedItem As Object

    Public ReadOnly Property BindingFieldChanging As Boolean
        Get
            Return Me.FBindingFieldChanging
        End Get
    End Property

    Public ReadOnly Property BindingFieldEmpty As Boolean
        Get
            ' Empty covers Nothing, DBNull and any value whose hash code is 0. For example, an
            ' Int32 key of 0 hashes to 0 and so reads as empty.
            Return ((FBindingField Is Nothing) OrElse (FBindingField.Equals(DBNull.Value))) OrElse (FBindingField.GetHashCode = 0)
        End Get
    End Property

    <Category("Data"),
       Description("Atributo para realizar um DataBinding adicional"),
       Bindable(True)>
    Public Property BindingField As Object
        Get
            Return FBindingField
        End Get
        Set(ByVal value As Object)
            ' Change is judged by hash codes, with Nothing counting as 0. Setting 7 over 7 does
            ' nothing, while 7 over 3 raises OnBindingFieldChanging with old 3 and new 7, stores
            ' 7, then raises OnBindingFieldChange. Values with equal hash codes, such as Nothing
            ' and 0, are treated as unchanged and are not stored.
            Dim old, nov As Int32
            ' Held True for the whole set so Text_TextChanged skips clearing the field if a
            ' handler rewrites the text. The Finally resets it even when a handler throws.
            Me.FBindingFieldChanging = True

            Try
                old = If(FBindingField Is Nothing, 0, FBindingField.GetHashCode)
                nov = If(value Is Nothing, 0, value.GetHashCode)

                If (nov <> old) Then
                    RaiseEvent OnBindingFieldChanging(Me, New OnBindingFieldChangeEventArgs(FBindingField, value))
                    Me.FBindingField = value
                    RaiseEvent OnBindingFieldChange(Me)
                End If
            Finally
                Me.FBindingFieldChanging = False
            End Try
        End Set
    End Property

    <Category("Appearance"),
    DefaultValue(False)>
    Public Property [ReadOnly] As Boolean
        Get
            Return Me.TextBox.ReadOnly
        End Get
        Set(value As Boolean)
            Me.TextBox.ReadOnly = value
            Me.Button.Enabled = Not value
        End Set
    End Property

    <Category("Appearance"),
     Description("Mascara da TextBox")>
    Public Property Mask As String
        Get
            Return TextBox.Mask
        End Get
        Set(value As String)
            TextBox.Mask = value
        End Set
    End Property

    Private Shared FMin As Object = New Size(50, 20)
    Private Shared FMax As Object = New Size(8000, 20)
    Private Shared FPad As Object = New Padding(0, 0, 0, 0)

    ''' <summary>
    ''' Reads return the shared 50x20 size and writes apply that size whatever value is given. The
    ''' maximum size and padding below follow the same pattern.
    ''' </summary>
    Public Overrides Property MinimumSize As System.Drawing.Size
        Get
            Return CType(FMin, Size)
        End Get
        Set(ByVal value As System.Drawing.Size)
            MyBase.MinimumSize = CType(FMin, Size)
        End Set
    End Property

    Public Overrides Property MaximumSize As System.Drawing.Size
        Get
            Return CType(FMax, Size)
        End Get
        Set(ByVal value As System.Drawing.Size)
            MyBase.MaximumSize = CType(FMax, Size)
        End Set
    End Property

    Public Overloads Property Padding As Padding
        Get
            Return CType(FPad, Padding)
        End Get
        Set(ByVal value As Padding)
            MyBase.Padding = CType(FPad, Padding)
        End Set
    End Property

    ''' <summary>
    ''' Sizes the text box to the control's width minus the button and a 5-pixel gap. For a 200-wide
    ''' control with a 25-wide button, the text box is 170 wide and the button starts at 175.
    ''' </summary>
    Private Sub TextButton_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.TextBox.Width = Me.Width - Me.Button.Width - 5
        Me.Button.Left = Me.TextBox.Width + 5
        Me.TextBox.Height = Me.Height
        Me.Button.Height = Me.Height
    End Sub

    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button.Click
        RaiseEvent OnButtonClick(sender)
        Me.TextBox.Focus()
    End Sub

    Private Sub Text_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.Leave
        RaiseEvent OnTextLeave(sender)
    End Sub

    Private Sub Text_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextChanged
        ' Skipped while BindingField is being set, so text updates made during the set neither
        ' clear the field nor raise OnTextChange.
        If Not Me.BindingFieldChanging Then
            If (AutoCleanBindField) Then
                Me.BindingField = Nothing
            End If
            RaiseEvent OnTextChange(sender)
        End If
    End Sub

    Private Sub ComboEdit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        Me.TextBox.Focus()
        Me.TextBox.SelectAll()
    End Sub

    Public Sub New()
        AutoCleanBindField = True
        Me.InitializeComponent()
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox.KeyPress
        RaiseEvent OnTextKeyPress(sender, e)
    End Sub

    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox.KeyDown
        ' F3 acts as a keyboard shortcut for the button, and Enter runs validation directly.
        ' OnTextKeyDown is raised afterwards for every key, including these two.
        If (e.KeyCode = Keys.F3) Then
            RaiseEvent OnButtonClick(sender)
        ElseIf (e.KeyCode = Keys.Enter) Then
            Me.OnValidating(New System.ComponentModel.CancelEventArgs(False))
        End If
        RaiseEvent OnTextKeyDown(sender, e)
    End Sub

    ''' <summary>
    ''' A click with no selection selects the whole text, as entering the control does.
    ''' </summary>
    Private Sub TextBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.Click
        If (Me.TextBox.SelectedText.Length = 0) Then
            Me.TextBox.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Orders controls by Name. Anything that is not a ComboEdit, including Nothing, compares as
    ''' equal.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Int32 Implements IComparable.CompareTo
        Dim compEdit As ComboEdit

        compEdit = TryCast(obj, ComboEdit)
        If (compEdit Is Nothing) Then
            Return 0
        End If
        Return Me.Name.CompareTo(compEdit.Name)
    End Function
End Class
End Namespace
