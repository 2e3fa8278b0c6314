' Wraps an inner TextBox as a numeric input that accepts decimal values with a set number of
' fraction digits. KeyPress filters keystrokes against the separator and sign properties, which
' the constructor fills from the current culture. KeyUp then keeps the negative sign at the front
' and, after a Ctrl+V paste flagged in KeyDown, resets non-numeric text to zero. Leaving the box,
' pasting and setting BindingDecimal all end in FormataTexto, which rewrites the text with group
' separators and a fixed count of fraction digits. Most appearance and sizing properties forward
' to the inner TextBox.
Imports System.ComponentModel

Namespace Controls
<DefaultBindingProperty("BindingDecimal")> _
Public Class DecimalTextBox
    ''' <summary>
    ''' Culture captured once in the constructor and used by FormataTexto to parse and format, so
    ''' changing DecimalSeparator or GroupSeparator later changes only which keys are accepted, not
    ''' how the text is formatted.
    ''' </summary>
    Private FCultureInfo As Globalization.CultureInfo
    ''' <summary>
    ''' Set by KeyDown on Ctrl+V and cleared by KeyUp or by the next key pressed without Ctrl; while
    ''' it is set, KeyPress filters nothing.
    ''' </summary>
    Private FPaste As Boolean = False
    Private FToolTip As String = ""

#Region " Constructor "
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        CasasDecimais = 2
        MaxLength = 10
        KeyEnable = Keys.F2
        ' The separators and signs below start from the current application culture rather than
        ' the DefaultValue attributes, so in a culture with a point decimal separator
        ' DecimalSeparator becomes ".".
        FCultureInfo = Application.CurrentCulture
        With FCultureInfo.NumberFormat
            DecimalSeparator = .NumberDecimalSeparator
            GroupSeparator = .NumberGroupSeparator
            NegativeSign = .NegativeSign
            PositiveSign = .PositiveSign
        End With
        ' The same tooltip text goes on this control and on the inner box so it shows over either.
        ToolTip.SetToolTip(Me, FToolTip)
        ToolTip.SetToolTip(TextBox, FToolTip)
    End Sub
#End Region

#Region " Event "
    ''' <summary>
    ''' Raised at the end of every KeyPress of the inner box, after filtering, so handlers see
    ''' e.Handled as the filter left it.
    ''' </summary>
    Public Event OnDecimalKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

#End Region

#Region " Properties "

#Region " Publics "
    ''' <summary>
    ''' Also read by FormataTexto, where 0 skips formatting, and by KeyPress, where 0 refuses the
    ''' decimal separator.
    ''' </summary>
    <Category("Behavior"), Description("Número de dígitos após a vírgula permitidos")> _
    Public Property CasasDecimais As Integer

    <Category("Behavior"), DefaultValue(False), Description("Determina se o controle pode ou não conter um valor negativo")> _
    Public Property AllowNegative As Boolean

    <Category("Globalization"), DefaultValue(","), Description("Separador de Decimal")> _
    Public Property DecimalSeparator As String
    <Category("Globalization"), DefaultValue("."), Description("Separador de Grupo")> _
    Public Property GroupSeparator As String
    <Category("Globalization"), DefaultValue("-"), Description("Sinal Negativo")> _
    Public Property NegativeSign As String
    <Category("Globalization"), DefaultValue("+"), Description("Sinal Positivo")> _
    Public Property PositiveSign As String

    ''' <summary>
    ''' When True, pressing KeyEnable in KeyDown flips ReadOnly, so the box can be locked and
    ''' unlocked from the keyboard.
    ''' </summary>
    <Category("Behavior"), DefaultValue(False), Description("Determina se a propriedade ReadOnly será usada como Flag.")> _
    Public Property FlagReadOnly As Boolean

    <Category("Appearance"), DefaultValue(Keys.F2), Description("Tecla para habilitar o controle")> _
    Public Property KeyEnable As Keys

    <Category("Appearance"), Description("Utilizada para fazer o binding"), Bindable(True), DefaultValue("0")> _
    Public Property BindingDecimal As Decimal
        Get
            ' Reading has a side effect: non-numeric or empty text is replaced with "0" and zero
            ' is returned (Nothing for Decimal). Numeric text is converted with the current
            ' culture, so "1.234,57" yields 1234.57 in a comma-decimal culture.
            If Not IsNumeric(TextBox.Text) Then
                TextBox.Text = "0"
                BindingDecimal = Nothing
            Else
                BindingDecimal = Convert.ToDecimal(TextBox.Text)
            End If
        End Get
        Set(ByVal value As Decimal)
            ' Values that round to zero at CasasDecimais places, such as 0.004 with 2 places, show
            ' as a plain "0" with no formatting.
            If Math.Round(value, CasasDecimais, MidpointRounding.AwayFromZero) = 0 Then
                TextBox.Text = "0"
            Else
                ' Any other value is rounded first, half away from zero, and then formatted. For
                ' example, 1234.567 with 2 places becomes 1234.57, which a comma-decimal culture
                ' formats as "1.234,57".
                TextBox.Text = Math.Round(value, CasasDecimais, MidpointRounding.AwayFromZero)
                ' When CasasDecimais is 0, FormataTexto exits early and the rounded value's plain
                ' string stays.
                FormataTexto()
            End If
        End Set
    End Property


#End Region

#Region " TextBox Proxy "
#Region " Behavior "
    <Category("Appearance"), DefaultValue(False)> _
    Public Property [ReadOnly] As Boolean
        Get
            Return TextBox.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            TextBox.ReadOnly = value
        End Set
    End Property

#End Region

#Region " Appearance "
    ''' <summary>
    ''' Reads and writes the inner box directly, with no validation or formatting.
    ''' </summary>
    <Category("Appearance"), Bindable(True), Description("The text associated with the control")> _
    Public Overrides Property Text As String
        Get
            Return TextBox.Text
        End Get
        Set(ByVal value As String)
            TextBox.Text = value
        End Set
    End Property
#End Region
#End Region

#Region " Behavior "
    <Category("Behavior"), Description("Quantidade de dígitos permitidos")> _
    Public Property MaxLength As Integer
        Get
            Return TextBox.MaxLength
        End Get
        Set(ByVal value As Integer)
            TextBox.MaxLength = value
        End Set
    End Property
#End Region

#Region " Appearance "
    <Category("Appearance"), Description("Cor da fonte")> _
    Public Property FontColor As System.Drawing.Color
        Get
            Return TextBox.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            TextBox.ForeColor = value
        End Set
    End Property
    <Category("Appearance"), Description("Cor do Fundo")> _
    Public Overrides Property BackColor As System.Drawing.Color
        Get
            Return TextBox.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            TextBox.BackColor = value
        End Set
    End Property
   
    <Category("Appearance"), Description("Alinhamento do texto")> _
    Public Property TextBoxAlignment As HorizontalAlignment
        Get
            Return TextBox.TextAlign
        End Get
        Set(ByVal value As HorizontalAlignment)
            TextBox.TextAlign = value
        End Set
    End Property

    ''' <summary>
    ''' Size is applied to both the inner box and the container; the Resize handler below also keeps
    ''' their widths equal when the size changes another way.
    ''' </summary>
    <Category("Appearance"), Description("Tamanho do Componente")> _
    Public Overloads Property Size As System.Drawing.Size
        Get
            Return TextBox.Size
        End Get
        Set(ByVal value As System.Drawing.Size)
            TextBox.Size = value
            MyBase.Size = value
        End Set
    End Property

    ''' <summary>
    ''' Minimum and maximum sizes are likewise applied to both the inner box and the container.
    ''' </summary>
    <Category("Appearance"), Description("Tamanho minimo do Componente")> _
    Public Overloads Property MinimumSize As System.Drawing.Size
        Get
            Return TextBox.MinimumSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            TextBox.MinimumSize = value
            MyBase.MinimumSize = value
        End Set
    End Property

    <Category("Appearance"), Description("Tamanho maximo do Componente")> _
    Public Overloads Property MaximumSize As System.Drawing.Size
        Get
            Return TextBox.MaximumSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            TextBox.MaximumSize = value
            MyBase.MaximumSize = value
        End Set
    End Property

    <Category("Appearance"), Description("Hint para a caixa de texto")> _
    Public Property ToolTipControlBox As String
        Get
            Return FToolTip
        End Get
        Set(ByVal value As String)
            ' Both tooltips are refreshed on each change, as in the constructor.
            FToolTip = value
            ToolTip.SetToolTip(Me, FToolTip)
            ToolTip.SetToolTip(TextBox, FToolTip)
        End Set
    End Property
#End Region
#End Region

#Region " Events TextBox "
    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox.KeyDown
        If Me.FlagReadOnly = True Then
            If e.KeyCode = Me.KeyEnable Then
                Me.ReadOnly = Not Me.ReadOnly
            End If
        End If

        ' Ctrl+V marks a paste; any key without Ctrl ends it, and other Ctrl combinations leave
        ' the flag as it was.
        If e.Control Then
            If e.KeyCode = Keys.V Then
                FPaste = True
            End If
        Else
            FPaste = False
        End If
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox.KeyPress
        ' Asc gives the character code, which is compared below both to control-character codes
        ' and to Keys values.
        Dim KeyCode As Integer = Asc(e.KeyChar)
        Dim CharPressed As String = e.KeyChar.ToString
        Dim SpltString As String()

        If Not TextBox.ReadOnly Then
            ' Pasted text skips this filter; KeyUp checks it instead.
            If FPaste Then Exit Sub

            ' Characters 3, 24 and 26 come from Ctrl+C, Ctrl+X and Ctrl+Z, and reach the box so
            ' that it copies, cuts and undoes.
            If Not Char.IsDigit(e.KeyChar) And _
            Not KeyCode = 3 And Not KeyCode = 24 And Not KeyCode = 26 And _
            Not CharPressed.Equals(DecimalSeparator) And _
            Not CharPressed.Equals(NegativeSign) And _
            Not CharPressed.Equals(PositiveSign) And _
            Not KeyCode = Keys.Delete And _
            Not KeyCode = Keys.Back Then
                ' Any other character, letters and spaces included, is dropped.
                e.Handled = True
            Else
                ' A decimal separator cannot start an empty box.
                If TextBox.Text = "" Then
                    If CharPressed.Equals(DecimalSeparator) Then e.Handled = True
                End If
                ' Refuses the group separator. Keys.Delete is 46, the code of ".", so a period
                ' gets past the filter above, and this line is what refuses it in a culture that
                ' groups with ".".
                If CharPressed.Equals(GroupSeparator) Then e.Handled = True
                ' A second decimal separator is refused while one is already in the text.
                If CharPressed.Equals(DecimalSeparator) And InStr(TextBox.Text, CharPressed) Then e.Handled = True

                ' Code 43 is "+": it removes every "-" from the text instead of inserting a sign,
                ' and the key itself is dropped.
                If KeyCode = 43 Then
                    TextBox.Text = TextBox.Text.Replace("-", "")
                    e.Handled = True
                End If
                ' Code 45 is "-": with AllowNegative the sign is put at index 0 once, wherever the
                ' caret is, so "12,50" becomes "-12,50"; the key itself is always dropped and
                ' never lands inside the number.
                If KeyCode = 45 Then
                    If Me.AllowNegative Then
                        If TextBox.Text.Contains(Me.NegativeSign) Then
                            e.Handled = True
                        Else
                            TextBox.Text = TextBox.Text.Insert(0, Me.NegativeSign)
                            e.Handled = True
                        End If
                    Else
                        e.Handled = True
                    End If
                End If

                If Char.IsDigit(e.KeyChar) Then
                    ' Two parts after splitting on the decimal separator means the text already
                    ' holds a fraction.
                    SpltString = Split(Me.TextBox.Text, Me.DecimalSeparator)
                    If SpltString.Length = 2 Then
                        ' Digits are refused once the fraction is full and the caret, with nothing
                        ' selected, is inside it. For example, with "12,34" and 2 places, the cutoff
                        ' is 5 - 2 = 3, so the caret at 3 or later blocks input while the integer
                        ' part can still grow. A selected digit is replaced.
                        If SpltString(1).Length = Me.CasasDecimais And Me.TextBox.SelectionLength = 0 And _
                        Me.TextBox.SelectionStart >= Me.TextBox.Text.Length - Me.CasasDecimais Then
                            e.Handled = True
                        End If
                    End If
                End If
                ' With 0 decimal places the separator is refused outright.
                If CharPressed = Me.DecimalSeparator And Me.CasasDecimais = 0 Then e.Handled = True
            End If
        End If
        RaiseEvent OnDecimalKeyPress(sender, e)
    End Sub

    Private Sub TextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox.KeyUp
        Dim selstart As Integer = 0
        Dim pos As Integer = 0

        ' With the caret at 0 and nothing selected, the sign is moved back to index 0 and the caret
        ' is placed after it, so nothing stays in front of the sign.
        If Me.TextBox.Text.Contains(Me.NegativeSign) And _
            Me.TextBox.SelectionStart = 0 And Me.TextBox.SelectionLength = 0 Then
            selstart = Me.TextBox.SelectionStart
            pos = Me.TextBox.Text.IndexOf(Me.NegativeSign)

            Me.TextBox.Text = Me.TextBox.Text.Remove(pos, 1)
            Me.TextBox.Text = Me.TextBox.Text.Insert(0, Me.NegativeSign)

            Me.TextBox.SelectionStart = selstart + 1
        End If

        ' After a paste, non-numeric text falls back to "0" and the result is reformatted; pasting
        ' "1234,5" with 2 places in a comma-decimal culture gives "1.234,50".
        If FPaste Then
            If Not IsNumeric(Me.TextBox.Text) Then Me.TextBox.Text = "0"
            FormataTexto()
            FPaste = False
        End If

    End Sub

#End Region

#Region " Other Events "

    ''' <summary>
    ''' Only the width follows the container; the inner box keeps its own height.
    ''' </summary>
    Private Sub DecimalTextBox_Resize(sender As System.Object, e As System.EventArgs) Handles MyBase.Resize
        Me.TextBox.Width = Me.Width
    End Sub

    ''' <summary>
    ''' Clicking the control or the inner box, or entering the control, focuses the inner box and
    ''' selects all its text, so typing replaces the value.
    ''' </summary>
    Private Sub DecimalTextBox_Enter(sender As Object, e As System.EventArgs) Handles Me.Click, Me.Enter, TextBox.Click
        Me.TextBox.Focus()
        Me.TextBox.SelectAll()
    End Sub

    Private Sub TextBox_Leave(sender As Object, e As System.EventArgs) Handles TextBox.Leave
        ' Leaving reformats whatever was typed; "5" with 2 places becomes "5,00" in a
        ' comma-decimal culture.
        Me.FormataTexto()
    End Sub

#End Region

#Region " Base Funcionality "
    ''' <summary>
    ''' Rewrites the text as a grouped number with CasasDecimais fraction digits, using the culture
    ''' captured at construction. Blank text and 0 decimal places leave the text untouched.
    ''' </summary>
    Public Sub FormataTexto()
        If String.IsNullOrWhiteSpace(Me.TextBox.Text) Then Exit Sub

        Dim LDecimal As Decimal = 0

        If Me.CasasDecimais = 0 Then Exit Sub
        Try
            ' Text that fails to parse leaves the box unchanged, because the exception is
            ' swallowed.
            LDecimal = Convert.ToDecimal(Me.TextBox.Text, FCultureInfo)
            Me.TextBox.Text = LDecimal.ToString("N" & CasasDecimais, FCultureInfo)
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
End Namespace
