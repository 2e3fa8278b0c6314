' A composite control that places a masked text box beside a 25-pixel-wide button and keeps both
' the same height as the text box. Text, Mask and PasswordChar pass straight to the inner box. The
' box's text-change and focus-loss events and the button's click are re-raised as this control's
' own events. An error provider shows or clears an icon next to the whole control when HasError
' changes, and resizing stretches the text box while the button stays pinned to the right edge.
Namespace Controls
Public Class TextButton
    Inherits Control
    Public Event OnButtonClick(ByVal sender As Object)
    Public Event OnTextBoxLostFocus(ByVal sender As Object)
    Public Event OnTextBoxTextChanged(ByVal sender As Object)

    Private FButton As Button
    Private FTextBox As MaskedTextBox
    Private FErrorProvider As ErrorProvider
    Private FHasError As Boolean
    Private FErrorMessage As String

    Private FCharacterCasing As Windows.Forms.CharacterCasing

    Public Overrides Property Text() As String
        Get
            Return FTextBox.Text
        End Get
        Set(ByVal value As String)
            FTextBox.Text = value
        End Set
    End Property

    Public Property Mask() As String
        Get
            Return FTextBox.Mask
        End Get
        Set(ByVal value As String)
            FTextBox.Mask = value
        End Set
    End Property

    Public Property PasswordChar() As Char
        Get
            Return FTextBox.PasswordChar
        End Get
        Set(ByVal value As Char)
            FTextBox.PasswordChar = value
        End Set
    End Property

    ''' <summary>
    ''' The icon text is read from ErrorMessage only when this setter runs, so set ErrorMessage
    ''' first; changing it later does not update a shown icon until HasError is set again.
    ''' </summary>
    Public Property HasError() As Boolean
        Get
            Return FHasError
        End Get
        Set(ByVal value As Boolean)
            FHasError = value
            If value Then
                FErrorProvider.SetError(Me, FErrorMessage)
            Else
                ' An empty message removes the error icon.
                FErrorProvider.SetError(Me, "")
            End If
        End Set
    End Property

    Public Property ErrorMessage() As String
        Get
            Return FErrorMessage
        End Get
        Set(ByVal value As String)
            FErrorMessage = value
        End Set
    End Property

    Public Sub New()
        FButton = New Button()
        FTextBox = New MaskedTextBox()
        FErrorProvider = New ErrorProvider()

        Controls.Add(FTextBox)
        Controls.Add(FButton)

        FErrorProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink

        FButton.Width = 25
        ' The initial size comes from the text box's default size, so the control starts as wide
        ' as that box plus 25.
        FButton.Height = FTextBox.Height

        Me.Width = FTextBox.Width + FButton.Width

        Me.Height = FTextBox.Height

        ' This must follow creation of FErrorProvider, because the setter calls SetError on it.
        HasError = False
        FButton.TabStop = False
        ' The button starts at the text box's right edge, so the two sit side by side with no gap.
        FButton.Location = New Point(FTextBox.Size.Width, 0)
        FButton.Image = My.Resources.btnPesquisarLupa_peq

        AddHandler Me.Resize, AddressOf Me.Control_OnResize
        AddHandler Me.GotFocus, AddressOf Me.Control_OnGotFocus
        ' A focus loss on the outer control raises the same text-box event, but with this control
        ' as sender instead of the inner box.
        AddHandler Me.LostFocus, AddressOf Me.Control_OnLostFocus
        AddHandler FButton.Click, AddressOf Me.btn_OnClick
        AddHandler FTextBox.LostFocus, AddressOf Me.txt_OnLostFocus
        AddHandler FTextBox.TextChanged, AddressOf Me.txt_TextChanged

    End Sub

    Private Sub Control_OnLostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        txt_OnLostFocus(sender, e)
    End Sub

    Private Sub Control_OnGotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This calls the Focus overload below, which passes focus on to the inner text box.
        Me.Focus()
    End Sub

    Private Sub Control_OnResize(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Height = FTextBox.Height
        ' For example, a 200-pixel-wide control gets a 175-pixel text box with the button at x =
        ' 175; the height is also reset, so the control cannot be made taller than its text box.
        FTextBox.Width = Me.Width - FButton.Width
        FButton.Location = New System.Drawing.Point(FTextBox.Size.Width, 0)
    End Sub

    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent OnTextBoxTextChanged(sender)
    End Sub

    Private Sub txt_OnLostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent OnTextBoxLostFocus(sender)
    End Sub

    Private Sub btn_OnClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent OnButtonClick(sender)
    End Sub

    ''' <summary>
    ''' Overloads hides the base Focus for calls made through this type and reports whether the
    ''' inner text box took focus.
    ''' </summary>
    Public Overloads Function Focus() As Boolean
        Return FTextBox.Focus()
    End Function

End Class
End Namespace
