Imports System.ComponentModel
Namespace Controls
<DefaultBindingPropertyAttribute("BindingData")> _
Public Class DateTextBox
    Private FDataInterna As Date = Nothing

    Public Event OnBindingDataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event OnDateKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event OnDateKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    ''' <summary>
    ''' Campo que fará o Binding da Data com o Banco
    ''' </summary>
    ''' <value>The binding data.</value>
    <Category("Data"), _
    Description("Campo que fará o Binding da Data com o Banco"), _
    Bindable(True)> _
    Public Property BindingData() As Date
        Get
            Return FDataInterna
        End Get
        Set(ByVal value As Date)
            ' Returning early skips rewriting Text, which would raise TextChanged and parse again.
            If value = FDataInterna Then
                Exit Property
            End If
            FDataInterna = value
            ' Date.MinValue has zero ticks and shows as an empty box.
            MaskedBox.Text = IIf(value.Ticks > 0, String.Format("{0:dd\/MM\/yyyy}", value), String.Empty)
        End Set
    End Property
    <DefaultValue(False)> _
    <Category("Appearance")> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return MaskedBox.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            MaskedBox.ReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Covnerte a string para Date Value
    ''' </summary>
    Private Sub ParseDate()
        ' Text holds digits only, as the mask format drops prompt and literals, so a full entry is
        ' ddMMyyyy in 8 characters. Fewer than 8 leaves no date, which is Date.MinValue.
        ' The provider gives those digits also inside TextChanged, where Mono's Text is the
        ' displayed "dd/MM/yyyy" with prompts.
        Dim LsValor As String = MaskedBox.MaskedTextProvider.ToString(False, False).Trim
        If LsValor.Length < 8 Then
            FDataInterna = Nothing
            Exit Sub
        End If

        Dim LiDia, LiMes, LiAno As Integer
        LiDia = Integer.Parse(LsValor.Substring(0, 2))
        LiMes = Integer.Parse(LsValor.Substring(2, 2))
        LiAno = Integer.Parse(LsValor.Substring(4, 4))
        ' These checks run first so that New Date is never handed an out-of-range day, month or
        ' year and cannot throw.
        If LiAno < 1 OrElse LiMes < 1 OrElse LiMes > 12 OrElse LiDia < 1 OrElse LiDia > Date.DaysInMonth(LiAno, LiMes) Then
            FDataInterna = Nothing
            Exit Sub
        End If
        FDataInterna = New Date(LiAno, LiMes, LiDia)
    End Sub
    Public Sub Clear()
        Me.BindingData = Date.MinValue
    End Sub

    Private Sub MaskedBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedBox.Leave
        ' A partial entry is parsed on leave, which resets the value without raising
        ' OnBindingDataChanged.
        Me.ParseDate()
    End Sub

    Private Sub DateTextBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        MaskedBox.Width = MyBase.Width
    End Sub
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        MyBase.MinimumSize = New Size(65, 20)

    End Sub
    ''' <summary>
    ''' Retorna o Ano Correto baseado no Ano Recebido
    ''' </summary>
    ''' <param name="AYear">Ano a ser convertido</param>
    ''' <returns>O Ano corrado</returns>
    ''' <remarks>Caso o Millenium e Century zerado (como atualmente inserimos apenas 2 digitos para o ano, este
    ''' ano n pode possuir 2007 (Apartir do fim do ano analisa-se apenas o ultimo algorismo)
    ''' </remarks>
    Private Function GetYear(ByVal AYear As Integer) As Integer
        ' Two-digit years map to a 100-year window. In 2024 the limit is 20 + 30 = 50, so 50 gives
        ' 2050 and 51 gives 1951.
        Dim LiMillenium As Integer = Integer.Parse(Now.Year.ToString.Substring(0, 2)) * 100
        Dim LiCentury As Integer = Integer.Parse(Now.Year.ToString.Substring(2, 1)) * 10

        'O Ano de Hoje Ano Correto baseado no Ano recebido
        LiCentury += 30
        If LiCentury < AYear Then
            GetYear = (LiMillenium - 100) + AYear
        Else
            GetYear = LiMillenium + AYear
        End If
    End Function

    Private Sub DateTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        Me.MaskedBox.Focus()
        Me.MaskedBox.SelectAll()
    End Sub

    Private Sub MaskedBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedBox.Click
        ' A selection the user made by dragging is left as it is.
        If Me.MaskedBox.SelectedText.Length = 0 Then
            Me.MaskedBox.SelectAll()
        End If
    End Sub

    Private Sub MaskedBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedBox.TextChanged
        ' The event fires only once all 8 digits are in, and it still fires when ParseDate rejects
        ' the date and stores Date.MinValue.
        If Me.MaskedBox.MaskedTextProvider.ToString(False, False).Trim.Length < 8 Then
            Exit Sub
        End If

        Me.ParseDate()
        RaiseEvent OnBindingDataChanged(sender, e)


    End Sub

    Private Sub MaskedBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MaskedBox.KeyPress
        RaiseEvent OnDateKeyPress(sender, e)
    End Sub

    Private Sub MaskedBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MaskedBox.KeyDown
        ' Mono's MaskedTextBox takes typed digits even when ReadOnly: they are stopped here.
        If [ReadOnly] AndAlso (Char.IsDigit(ChrW(e.KeyCode)) OrElse (e.KeyCode >= Keys.NumPad0 AndAlso e.KeyCode <= Keys.NumPad9)) Then e.SuppressKeyPress = True
        RaiseEvent OnDateKeyDown(sender, e)
    End Sub

    Private Sub MaskedBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.Width = Me.MaskedBox.Width - 2
        MyBase.Height = Me.MaskedBox.Height

    End Sub

    Private Sub MaskedBox_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedBox.FontChanged
        MyBase.Width = Me.MaskedBox.Width - 2
        MyBase.Height = Me.MaskedBox.Height

    End Sub
End Class
End Namespace
