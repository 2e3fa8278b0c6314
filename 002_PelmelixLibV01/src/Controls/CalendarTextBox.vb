' A date entry control that pairs a masked text box with a date picker and exposes the date as a
' bindable DateTime. Typed digits are parsed in the box's TextChanged handler into the internal
' date, which then sets the picker and raises OnBindingDataChanged. Picking a date writes the
' formatted text back into the box, which runs the same parse. A flag raised during parsing stops
' the picker's ValueChanged from rewriting the text mid-parse. A configurable key can toggle
' read-only, which disables the picker and blocks typed digits.
Namespace Controls
<System.ComponentModel.DefaultBindingProperty("BindingData")> _
Public Class CalendarTextBox

    Private FDateChanging As Boolean
    ''' <summary>
    ''' Nothing gives DateTime its default of zero ticks, which the BindingData setter shows as an
    ''' empty box.
    ''' </summary>
    Private FDataInterna As DateTime = Nothing

    Public Event OnBindingDataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event OnDateKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event OnDateKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    <System.ComponentModel.Category("Behavior"), _
    System.ComponentModel.Description("Determina se o componente ficara no ReadOnly ao apertar um tecla.")> _
    Public Property LockOnKeyPress As Boolean

    <System.ComponentModel.Category("Behavior"), _
    System.ComponentModel.DefaultValue(GetType(Keys), "Keys.F2"), _
    System.ComponentModel.Description("Determina se o componente ficara no ReadOnly ao apertar um tecla.")> _
    Public Property LockKey As Keys = Keys.F2

    <System.ComponentModel.Category("Data"), _
     System.ComponentModel.Description("Campo que fará o Binding da Data com o Banco"), _
     System.ComponentModel.Bindable(True)> _
    Public Property BindingData As DateTime
        Get
            Return FDataInterna
        End Get
        Set(ByVal value As DateTime)
            If value = FDataInterna Then
                Return
            End If
            FDataInterna = value
            ' Setting the text fires MaskedBox_TextChanged, which parses it back into FDataInterna
            ' and raises OnBindingDataChanged.
            MaskedBox.Text = IIf(value.Ticks > 0, String.Format("{0:dd\/MM\/yyyy}", value), String.Empty)
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), System.ComponentModel.DefaultValue(False)> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return MaskedBox.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            MaskedBox.ReadOnly = value
            ' The picker is disabled too, so a read-only control cannot change its date through
            ' the calendar.
            DateTimePicker.Enabled = Not value
        End Set
    End Property
    Public Sub Clear()
        ' Only the internal date is reset; the box text and the picker keep their current values.
        Me.FDataInterna = Nothing
    End Sub
    Private Sub DateTextBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    End Sub

    Public Sub New()
        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        Me.MinimumSize = New System.Drawing.Size(80, 20)
    End Sub

    Private Sub DateTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        MaskedBox.Focus()
        MaskedBox.SelectAll()
    End Sub

    Private Sub MaskedBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedBox.Click
        If Me.MaskedBox.SelectedText.Length = 0 Then
            MaskedBox.SelectAll()
        End If
    End Sub

    Private Sub MaskedBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedBox.TextChanged
        ' The provider gives the digits also where Mono's Text is the displayed "dd/MM/yyyy".
        Dim lDate As String = MaskedBox.MaskedTextProvider.ToString(False, False).Trim
        ' Set before DateTimePicker.Value changes so DateTimePicker_ValueChanged returns early
        ' instead of rewriting the text being parsed.
        FDateChanging = True
        ' An incomplete entry clears the date and resets the picker to now, without raising
        ' OnBindingDataChanged.
        If lDate.Length < 8 Then
            Me.DateTimePicker.Value = DateTime.Now
            FDataInterna = Nothing
            FDateChanging = False
            Return
        End If

        Dim lDia As Integer = Integer.Parse(lDate.Substring(0, 2))
        Dim lMes As Integer = Integer.Parse(lDate.Substring(2, 2))
        Dim lAno As Integer = Integer.Parse(lDate.Substring(4, 4))

        ' OrElse short-circuits, so Date.DaysInMonth only runs once the year lies within the
        ' picker's range and the month is 1 to 12; day 31 with month 4 fails because that month
        ' has 30 days.
        If lAno > DateTimePicker.MaxDateTime.Year OrElse lAno < DateTimePicker.MinDateTime.Year OrElse _
            lMes > 12 OrElse lMes < 1 OrElse _
            lDia > Date.DaysInMonth(lAno, lMes) OrElse lDia < 1 Then
            ' Cleared after this handler: Mono's box keeps showing a text set inside TextChanged.
            MaskedBox.BeginInvoke(New MethodInvoker(AddressOf MaskedBox.Clear))
            FDateChanging = False
            Return
        End If
        FDataInterna = New DateTime(lAno, lMes, lDia)
        DateTimePicker.Value = FDataInterna
        RaiseEvent OnBindingDataChanged(sender, e)
        FDateChanging = False
    End Sub

    Private Sub MaskedBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MaskedBox.KeyPress
        RaiseEvent OnDateKeyPress(sender, e)
    End Sub

    Private Sub MaskedBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MaskedBox.KeyDown
        ' The lock key toggles read-only only when LockOnKeyPress is set.
        If e.KeyCode = LockKey Then
            If LockOnKeyPress Then
                [ReadOnly] = Not [ReadOnly]
            End If
        End If
        ' Mono's MaskedTextBox takes typed digits even when ReadOnly: they are stopped here.
        If [ReadOnly] AndAlso (Char.IsDigit(ChrW(e.KeyCode)) OrElse (e.KeyCode >= Keys.NumPad0 AndAlso e.KeyCode <= Keys.NumPad9)) Then e.SuppressKeyPress = True
        ' Raised after the suppression check, so subscribers see SuppressKeyPress already set for
        ' blocked digits.
        RaiseEvent OnDateKeyDown(sender, e)
    End Sub

    Private Sub MaskedBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Width = MaskedBox.Width - 2
        Me.Height = MaskedBox.Height
    End Sub

    ''' <summary>
    ''' Keeps the control sized to the box, two pixels narrower, when a font change resizes it.
    ''' </summary>
    Private Sub MaskedBox_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedBox.FontChanged
        Me.Width = MaskedBox.Width - 2
        Me.Height = MaskedBox.Height
    End Sub

    Private Sub DateTimePicker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        DateTimePicker.ValueChanged
        ' Skipped while MaskedBox_TextChanged is setting the picker from the typed text.
        If FDateChanging Then
            Return
        End If
        ' This text change runs MaskedBox_TextChanged, which stores the picked date and raises
        ' OnBindingDataChanged.
        MaskedBox.Text = String.Format("{0:dd\/MM\/yyyy}", DateTimePicker.Value)
    End Sub

    Private Sub DateTimePicker_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker.CloseUp
        ' Focus returns to the box with its text selected, so typing after closing the calendar
        ' replaces the whole date.
        MaskedBox.Focus()
        MaskedBox.SelectAll()
    End Sub

End Class
End Namespace
