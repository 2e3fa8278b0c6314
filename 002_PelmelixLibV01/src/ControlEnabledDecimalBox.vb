Imports System.ComponentModel
''' <summary>
''' UserControl wrapping one right-aligned TextBox. Keystrokes are filtered so only a signed number
''' with a comma decimal separator and at most CasasDecimais fraction digits can be typed.
''' </summary>
Public Class ControlEnabledDecimalBox


    Private FDigitos As Integer = 2
    Private FAllowNegative As Boolean = True
    Private FFlagReadOnly As Boolean = False
    Private FDecimalFormatter As New Formatter.DecimalFormatter

    <Category("Appearance"), Description("Hint para a caixa de texto")> _
     Public Property ToolTipControlBox() As String
        Get
            Return ttControlEnabledComboBox.GetToolTip(TextBox)
        End Get
        Set(ByVal Value As String)
            ttControlEnabledComboBox.SetToolTip(TextBox, Value)
        End Set
    End Property

    <Category("Appearance"), Description("Utilizada para fazer o binding"), Bindable(True), DefaultValue("0")> _
    Public Property BindingDecimal() As Decimal
        Get
            ' The getter also writes to the TextBox: any non-numeric text, including empty text,
            ' is replaced by "0" whenever the value is read.
            If Not IsNumeric(TextBox.Text) Then
                TextBox.Text = "0"
                Return 0
            End If
            Return Convert.ToDecimal(TextBox.Text)
        End Get
        Set(ByVal Value As Decimal)
            ' Values that round to zero are shown as a bare "0" without formatting. For example,
            ' with CasasDecimais 2, 0.004 shows "0".
            If Math.Round(Value, FDigitos) = 0 Then
                TextBox.Text = "0"
            Else
                TextBox.Text = Math.Round(Value, FDigitos)
                FormataTexto()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(False)> _
     Public Shadows Property [ReadOnly]() As Boolean
        Get
            Return TextBox.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            TextBox.ReadOnly = Value
        End Set
    End Property
    <Bindable(True), Category("Appearance"), Description("The text associated with the control")> _
    Public Overrides Property Text() As String
        Get
            Return TextBox.Text
        End Get
        Set(ByVal Value As String)
            TextBox.Text = Value
        End Set
    End Property
    <Category("Behavior"), Description("Quantidade de dígitos permitidos")> _
    Public Property MaxLength() As Integer
        Get
            Return TextBox.MaxLength
        End Get
        Set(ByVal Value As Integer)
            TextBox.MaxLength = Value
        End Set
    End Property
    <Category("Appearance"), Description("Cor da fonte")> _
                Public Property FontColor() As Color
        Get
            Return TextBox.ForeColor
        End Get
        Set(ByVal Value As Color)
            TextBox.ForeColor = Value
        End Set
    End Property
    <Category("Appearance"), Description("Cor do Fundo")> _
    Public Overrides Property BackColor() As Color
        Get
            Return TextBox.BackColor
        End Get
        Set(ByVal Value As Color)
            TextBox.BackColor = Value
        End Set
    End Property
    <Category("Behavior"), Description("Número de dígitos após a vírgula permitidos")> _
    Public Property CasasDecimais() As Integer
        Get
            Return FDigitos
        End Get
        Set(ByVal Value As Integer)
            FDigitos = Value
        End Set
    End Property
    <Category("Behavior"), Description("Determina se o controle pode ou não conter um valor negativo")> _
                Public Property AllowNegative() As Boolean
        Get
            Return FAllowNegative
        End Get
        Set(ByVal Value As Boolean)
            FAllowNegative = Value
        End Set
    End Property
    <Category("Appearance"), Description("Alinhamento do texto")> _
    Public Property TextBoxAlignment() As HorizontalAlignment
        Get
            Return TextBox.TextAlign
        End Get
        Set(ByVal Value As HorizontalAlignment)
            TextBox.TextAlign = Value
        End Set
    End Property
    <Category("Behavior"), Description("Determina se a propriedade ReadOnly será usada como Flag.")> _
        Public Property ReadOnlyComoFlag() As Boolean
        Get
            Return FFlagReadOnly
        End Get
        Set(ByVal Value As Boolean)
            FFlagReadOnly = Value
        End Set
    End Property
    Public Sub New()
        InitializeComponent()
        ' MaxLength counts every character, so the sign and the comma take room from the 10
        ' digits.
        MaxLength = 10
    End Sub
    Private Sub DecimalTextBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Keeps the inner TextBox as wide as the control when it is resized.
        TextBox.Width = Me.Width
    End Sub
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox.KeyPress
        If TextBox.ReadOnly Then Exit Sub
        ' Only digits, backspace (8), Ctrl+C (3), Ctrl+X (24), Ctrl+Z (26), '-' (45), '+' (43),
        ' ',' (44) and '.' (46) get past this check; any other key is swallowed.
        If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 8 Or _
                                   Asc(e.KeyChar) = 3 Or Asc(e.KeyChar) = 24 Or Asc(e.KeyChar) = 26 Or _
                                   Asc(e.KeyChar) = 45 Or _
                                   Asc(e.KeyChar) = 43 Or _
                                   Asc(e.KeyChar) = 44 Or _
                                 Asc(e.KeyChar) = 46 Then
            'Transforma o ponto em vírgula
            If Asc(e.KeyChar) = 46 Then
                ' The '.' is turned into ',' before the later checks, so both keys follow the
                ' single-comma and zero-decimals rules.
                e.KeyChar = Chr(44)
            End If
            ' '+' makes the value positive by stripping the minus sign, and the '+' itself is
            ' never inserted.
            If Asc(e.KeyChar) = 43 Then
                TextBox.Text = TextBox.Text.Replace("-", "")
                e.Handled = True
            End If
            'Só pode ter uma vírgula
            If (Asc(e.KeyChar) = 44 And InStr(TextBox.Text, ",")) Then
                e.Handled = True
            End If
            'Só vou permitir números negativos se AllowNegative estiver ligado.
            If Asc(e.KeyChar) = 45 Then
                If AllowNegative Then
                    'Só posso digitar um sinal de negativo
                    If (TextBox.Text.Contains("-")) Then
                        e.Handled = True
                    Else
                        ' The minus always goes to the start of the text, wherever the caret is,
                        ' and the keystroke itself is dropped.
                        TextBox.Text = TextBox.Text.Insert(0, "-")
                        e.Handled = True
                    End If
                Else
                    'Não aceita valores negativos.
                    e.Handled = True
                End If
            End If
            'Não vai permitir a digitação de mais dígitos após a vírgula do que o número de casas decimais
            If Char.IsDigit(e.KeyChar) Then
                ' A digit is blocked only when the fraction is already full and the caret, with
                ' nothing selected, is inside it. For example, with CasasDecimais 2 and "12,34",
                ' the caret at 3 or later blocks the digit, while the caret at 0 still lets digits
                ' go into the integer part. A selected digit is replaced.
                Dim Lista As String() = Split(TextBox.Text, ",")
                If Lista.Length = 2 Then
                    If Lista(1).Length = CasasDecimais And TextBox.SelectionLength = 0 And TextBox.SelectionStart >= TextBox.Text.Length - CasasDecimais Then
                        e.Handled = True
                    End If
                End If
            End If
            'Não vai permitir a digitação de vírgula quando o número de casas decimais igual a zero.
            If e.KeyChar = "," And CasasDecimais = 0 Then
                e.Handled = True
            End If
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox.KeyUp
        If TextBox.ReadOnly Then Exit Sub
        ' Keeps the caret from resting in front of the minus sign. The sign is put back at the
        ' start and the caret moved one place right, so digits cannot be typed before it. The
        ' position is saved first because assigning Text resets the caret. A selection from the
        ' start is left alone, so typing still replaces it.
        If TextBox.Text.Contains("-") And TextBox.SelectionStart = 0 And TextBox.SelectionLength = 0 Then
            Dim PosicaoAtualCursor As Integer = TextBox.SelectionStart
            Dim PosicaoSinalMenos As Integer = TextBox.Text.IndexOf("-")
            TextBox.Text = TextBox.Text.Remove(PosicaoSinalMenos, 1)
            TextBox.Text = TextBox.Text.Insert(0, "-")
            TextBox.SelectionStart = PosicaoAtualCursor + 1
        End If
    End Sub

    Private Sub DecimalTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' Entering the user control passes focus to the inner TextBox and selects its content, so
        ' typing replaces the whole value.
        TextBox.Focus()
        TextBox.SelectAll()
    End Sub

    Private Sub TextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.Leave
        ' The text is normalised when focus leaves, so typed partial values get their decimal
        ' places.
        FormataTexto()
    End Sub

    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox.KeyDown
        If e.KeyCode = Keys.F2 Then
            ' F2 toggles read-only only when ReadOnlyComoFlag is on; otherwise the key does
            ' nothing here.
            If FFlagReadOnly Then
                [ReadOnly] = Not [ReadOnly]
            End If
        End If
    End Sub
    Private Sub FormataTexto()
        ' With zero decimal places, or with empty text, the text is left exactly as typed.
        If CasasDecimais = 0 Then Exit Sub
        If TextBox.Text = "" Then Exit Sub
        FDecimalFormatter.CasasDecimais = CasasDecimais
        ' Reading BindingDecimal turns non-numeric text into "0" before the formatter pads it to
        ' CasasDecimais places.
        TextBox.Text = String.Format(FDecimalFormatter, "{0}", BindingDecimal.ToString)
    End Sub
End Class
