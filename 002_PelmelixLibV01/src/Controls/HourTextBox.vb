' A masked box for an hour of the day in HH:MM form. When the box gets focus, its contents are
' selected. When focus leaves, validation first pads the digits the user typed to four, so the
' mask places them around the colon. The hour and minute are then parsed, and the box is cleared
' if either is out of range.
Namespace Controls
Public Class HourTextBox
    Inherits MaskedTextBox

    Public Sub New()
        MyBase.new()
        Mask = "90:00"
        PromptChar = " "c

    End Sub

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        MyBase.OnEnter(e)
        ' Selects the whole text once the click or key that brought the focus is done, so typing
        ' replaces the old value.
        BeginInvoke(New MethodInvoker(AddressOf SelectAll))
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        SetHour()
        MyBase.OnValidating(e)
    End Sub

    Private Sub SetHour()
        ' Removes the literal colon and surrounding spaces, leaving only the typed digits.
        Dim tmpDigitos As String = Me.Text.Replace(":", "").Trim
        If tmpDigitos <> "" Then
            ' Example: typing "7" gives "07", then "0700". After the mask is applied this reads as
            ' 07:00, or 7 a.m.
            If tmpDigitos.Length = 1 Then tmpDigitos = tmpDigitos.PadLeft(2, "0"c)
            tmpDigitos = tmpDigitos.PadRight(4, "0"c)
            ' Assigning four digits lets the mask put them on both sides of the colon, so the
            ' split below finds an hour part and a minute part.
            Me.Text = tmpDigitos

            Dim tmpHora As Integer = 0
            Dim tmpMinuto As Integer = 0

            tmpHora = Integer.Parse(Me.Text.Split(New Char() {":"c})(0))
            tmpMinuto = Integer.Parse(Me.Text.Split(New Char() {":"c})(1))

            ' Example: 25:10 gives an hour of 25, which exceeds 23, so the box is cleared.
            If tmpHora > 23 Then
                Me.Clear()
                Exit Sub
            End If
            If tmpMinuto > 59 Then
                Me.Clear()
                Exit Sub
            End If
        Else
        End If
    End Sub
End Class
End Namespace
