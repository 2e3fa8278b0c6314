' A picture button that moves through a list of states, each of which supplies an image, tooltip
' text and a value. A left click moves to the next state and wraps around to the first. At run
' time, loading builds a context menu with one item per state, in the same order, so that choosing
' a menu item jumps straight to that state. Every change goes through the SelectedIndex setter.
' That setter checks the range and calls UpdateImageIndex, which shows the current state.
' SelectedValue looks a state up by its value.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Controls
Public Class MultiStateToggleButton
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' This starts at 0, the default for Integer, before any state is added.
    ''' </summary>
    Private FSelectedIndex As Integer
    Private FStateList As New Generic.List(Of ToggleState)

    Private Sub UpdateImageIndex()
        ' An index outside the states falls back to the first state when any exist, so the
        ' getter reports 0 after -1 was set. With no states nothing is shown.
        If FSelectedIndex > -1 AndAlso FSelectedIndex < FStateList.Count Then
            Me.BackgroundImage = FStateList(FSelectedIndex).Image
            ttpCurrentStatus.SetToolTip(Me, FStateList(FSelectedIndex).Text)
        ElseIf FStateList.Count > 0 Then
            Me.BackgroundImage = FStateList(0).Image
            ttpCurrentStatus.SetToolTip(Me, FStateList(0).Text)
            FSelectedIndex = 0
        End If
    End Sub

    <DefaultValue(-1)> _
    Public Property SelectedIndex() As Integer
        Get
            Return FSelectedIndex
        End Get
        Set(ByVal value As Integer)
            ' The setter always accepts -1 and 0, even when there are no states. Example: with
            ' three states, the values -1, 0, 1 and 2 are accepted, while 3 or -2 throws.
            If value < -1 OrElse (value > 0 AndAlso value >= FStateList.Count) Then
                Throw New ArgumentOutOfRangeException("SelectedIndex")
            ElseIf FSelectedIndex <> value Then
                FSelectedIndex = value
                UpdateImageIndex()
            End If
        End Set
    End Property

    Public Property SelectedValue() As Object
        Get
            If SelectedIndex < 0 OrElse FStateList.Count = 0 Then
                Return Nothing
            Else
                Return FStateList(SelectedIndex).Value
            End If
        End Get
        Set(ByVal value As Object)
            If value IsNot Nothing Then
                ' FindIndex returns -1 when no state matches. The setter accepts -1, and the
                ' display then falls back to the first state. Setting Nothing is ignored.
                SelectedIndex = FStateList.FindIndex( _
                    Function(t As ToggleState) t.Value.Equals(value))
            End If
        End Set
    End Property

    ''' <summary>
    ''' This returns the list itself, so callers add states to it directly. The context menu is
    ''' built only once, at load, so states added later do not appear in it.
    ''' </summary>
    Public ReadOnly Property StateList() As Generic.List(Of ToggleState)
        Get
            Return FStateList
        End Get
    End Property

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' In design mode no menu is built, and the stored index is left as it is.
        If Not Me.DesignMode Then
            RunTimeInit()
        End If
    End Sub

    Private Sub RunTimeInit()
        If FStateList.Count = 0 Then
            Me.SelectedIndex = -1
        Else
            ' The menu items are added in the same order as the states, so each menu index equals
            ' a state index, which mnuItem_Click relies on.
            For Each tsMain As ToggleState In FStateList
                Dim tsiMenu As New ToolStripMenuItem(tsMain.Text, tsMain.Image)
                AddHandler tsiMenu.Click, New EventHandler(AddressOf mnuItem_Click)
                cmsStates.Items.Add(tsiMenu)
            Next
            Me.ContextMenuStrip = cmsStates
            UpdateImageIndex()
        End If
    End Sub

    Private Sub MultiStateToggleButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.Click
        If FStateList.Count = 0 Then
            Exit Sub
        End If
        ' Example with three states: a click moves 0 to 1, 1 to 2, and 2 back to 0.
        If Me.SelectedIndex = FStateList.Count - 1 Then
            Me.SelectedIndex = 0
        Else
            Me.SelectedIndex += 1
        End If
    End Sub

    Private Sub mnuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.SelectedIndex = cmsStates.Items.IndexOf(DirectCast(sender, ToolStripItem))
    End Sub
End Class

End Namespace
