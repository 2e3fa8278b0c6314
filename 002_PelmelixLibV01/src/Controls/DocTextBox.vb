' Wraps an inner MaskedTextBox for entering CPF or CNPJ numbers and picks the mask from how many
' characters were typed. On entering the box the mask is cleared, so the user types bare digits.
' On leaving, or when Text is assigned, SetMask applies the CPF mask for 11 characters or the CNPJ
' mask for 14, and sets HasError otherwise. FixedMask turns this detection off, so the mask stays
' as Mask or DocType set it. The key handlers admit only digits and backspace, check pasted text
' after Ctrl+V, and copy or cut only the selected digits.
Imports System.ComponentModel

Namespace Controls
Public Class DocTextBox
    Private FPaste As Boolean = False
    ''' <summary>
    ''' Nulo means no document type; ClearMask resets to it.
    ''' </summary>
    Private FDocType As Document = Document.Nulo
    Private FMask As String
    ''' <summary>
    ''' Set by SetMask when the character count matches neither document, and cleared at the start
    ''' of each detection.
    ''' </summary>
    Private FHasError As Boolean = False
    Private FFixedMask As Boolean = False


    '#################################################################################################################'
    '#------------------------------------------- Properties  Proxy -------------------------------------------------#'
    '#################################################################################################################'

    '-------------------------------------------------------------------------------------------------'
    '------------------------------------- Funcionality ----------------------------------------------'
    '-------------------------------------------------------------------------------------------------'
    <Category("Behavior"), Description("Sets de string governing the input allowed for this control")> _
    Public Property Mask() As String
        Set(ByVal Value As String)
            FMask = Value
            ' Mono's MaskedTextBox drops the text and resets TextMaskFormat when the mask changes,
            ' so the digits are put back under the designer's format.
            Dim LDigitos As String = Me.MaskedBox.Text
            Me.MaskedBox.Mask = FMask
            Me.MaskedBox.TextMaskFormat = MaskFormat.ExcludePromptAndLiterals
            Me.MaskedBox.Text = LDigitos
        End Set
        Get
            Return FMask
        End Get
    End Property

    <Category("Behavior"), Description("Define se a máscara é detectada automaticamente ou manualmente pelo usuário")> _
    Public Property FixedMask() As Boolean
        Set(ByVal Value As Boolean)
            FFixedMask = Value
        End Set
        Get
            Return FFixedMask
        End Get
    End Property
    '-------------------------------------------------------------------------------------------------'
    '------------------------------------- Appearance ----------------------------------------------'
    '-------------------------------------------------------------------------------------------------'
    <Category("Appearance"), Bindable(True), Description("The text associated with the control")> _
    Public Overrides Property Text() As String
        Set(ByVal Value As String)
            MaskedBox.Text = Value
            ' Assigning text runs the same detection as leaving the box, unless FixedMask is set.
            If Not FFixedMask Then SetMask()
        End Set
        Get
            Return MaskedBox.Text
        End Get
    End Property

    <Category("Behavior"), Description("Sets the type of document inputed by the user")> _
    Public Property DocType() As Document
        Set(ByVal Value As Document)
            FDocType = Value
            ' Setting the type also applies its mask; Nulo leaves the current mask as it is, which
            ' is why ClearMask blanks Mask itself.
            SetMask(Value)
        End Set
        Get
            Return FDocType
        End Get
    End Property


    Public Property HasError() As Boolean
        Set(ByVal value As Boolean)
            FHasError = value
        End Set
        Get
            Return FHasError
        End Get
    End Property
    '#################################################################################################################'
    '#-------------------------------------------------- Events  Proxy --------------------------------------------------#'
    '#################################################################################################################'
    Private Sub DocTextBox_Resize(sender As System.Object, e As System.EventArgs) Handles MyBase.Resize
        Me.MaskedBox.Width = Me.Width
    End Sub

    Private Sub MaskedBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MaskedBox.KeyDown
        ' Ctrl+V flags a paste; any key without Ctrl clears the flag.
        If e.Control Then
            If e.KeyCode = Keys.V Then
                FPaste = True
            End If
            If e.KeyCode = Keys.X Then
                ' Cut and copy place only the selected digits on the clipboard (Copy below).
                Copy()
                MaskedBox.SelectedText = ""
            End If
            If e.KeyCode = Keys.C Then
                Copy()
            End If
        Else
            FPaste = False
        End If

    End Sub

    Private Sub MaskedBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MaskedBox.KeyPress
        If Not FPaste Then
            ' Outside a paste, anything but a digit or backspace is swapped for the null character
            ' instead of the typed one.
            If Not Char.IsNumber(e.KeyChar) And e.KeyChar <> vbBack Then
                e.KeyChar = Convert.ToChar(0)
            End If
        End If
    End Sub

    Private Sub MaskerBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MaskedBox.KeyUp
        If FPaste Then
            ' After a paste the text must be numeric or it is emptied; with a mask applied,
            ' MaskedBox.Text holds only digits because literals are excluded.
            If Not IsNumeric(MaskedBox.Text) Then
                MaskedBox.Text = ""
            End If
            FPaste = False
        End If
    End Sub

    Private Sub MaskedBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedBox.Leave
        If Not FFixedMask Then SetMask()
    End Sub

    ''' <summary>
    ''' Measures the trimmed text after ClearMask has removed the mask, so raw characters are
    ''' counted: 11 gives CPF, 14 gives CNPJ. For example, "12345678901" then shows as
    ''' "123.456.789-01". Any other count leaves no mask and sets HasError.
    ''' </summary>
    Sub SetMask()

        ClearMask()
        Me.HasError = False
        If MaskedBox.Text.Trim.Length = 11 Then
            Mask = "999\.999\.999-99"
            ' The DocType setter sets the same mask again, and the Mask setter keeps the digits.
            DocType = Document.CPF
        ElseIf MaskedBox.Text.Trim.Length = 14 Then
            Mask = "99\.999\.999/9999-99"
            DocType = Document.CNPJ
        Else
            Me.HasError = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Applies the mask for CNPJ or CPF; Nulo or any other value changes nothing.
    ''' </summary>
    Private Sub SetMask(ByVal ADocumentType As Document)

        If ADocumentType = Document.CNPJ Then
            Mask = "99\.999\.999/9999-99"
        ElseIf ADocumentType = Document.CPF Then
            Mask = "999\.999\.999-99"
        End If

    End Sub

    Sub Copy()
        ' The selected digits without the mask's literals, also where MaskedTextBox.Copy ignores
        ' CutCopyMaskFormat (Mono).
        Clipboard.SetDataObject(New String(MaskedBox.SelectedText.Where(AddressOf Char.IsDigit).ToArray()))
    End Sub

    ''' <summary>
    ''' The DocType setter does nothing for Nulo, so the blank Mask set here is what removes the
    ''' mask.
    ''' </summary>
    Private Sub ClearMask()
        Mask = ""
        DocType = Document.Nulo
    End Sub

    Private Sub MaskedBox_Enter(sender As System.Object, e As System.EventArgs) Handles MaskedBox.Enter
        ' Entering removes the mask so the user edits bare digits, which Leave then measures.
        If Not FFixedMask Then ClearMask()
    End Sub

End Class
End Namespace
