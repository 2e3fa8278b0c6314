Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Teclado e mouse do usuário nos testes de controles: mensagens de janela entregues ao WndProc do
''' controle (WM_KEYDOWN/WM_CHAR/WM_KEYUP, WM_MOUSEMOVE/WM_LBUTTONDOWN/WM_LBUTTONUP).
''' </summary>
Friend Module EntradaTeste

    Sub Mensagem(AControle As Control, AMsg As Integer, AWParam As Integer, Optional ALParam As Integer = 0)
        GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(AControle,
            New Object() {Message.Create(AControle.Handle, AMsg, New IntPtr(AWParam), New IntPtr(ALParam))})
    End Sub

    ''' <summary>
    ''' Digita como o teclado, depois do que a entrada no controle deixou na fila: KEYDOWN, CHAR e
    ''' KEYUP por caractere (",-.+" nas teclas Oem).
    ''' </summary>
    Sub Teclar(AControle As Control, ATexto As String)
        AControle.Focus()
        Application.DoEvents()
        For Each LC As Char In ATexto
            Dim LVk As Integer = If(Char.IsLetterOrDigit(LC), AscW(Char.ToUpper(LC)), AscW(LC) + &H90)
            Mensagem(AControle, &H100, LVk)
            Mensagem(AControle, &H102, AscW(LC))
            Mensagem(AControle, &H101, LVk)
            Application.DoEvents()
        Next
    End Sub

    Sub Tecla(AControle As Control, AKey As Keys)
        Mensagem(AControle, &H100, AKey)
        Mensagem(AControle, &H101, AKey)
        Application.DoEvents()
    End Sub

    ''' <summary>Põe os controles no Form e o mostra.</summary>
    Sub Mostrar(AForm As Form, ParamArray AControles() As Control)
        AForm.Controls.AddRange(AControles)
        AForm.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>O mouse vai ao ponto do controle e clica com o botão esquerdo.</summary>
    Sub Clicar(AControle As Control, Optional AX As Integer = 5, Optional AY As Integer = 5)
        Mensagem(AControle, &H200, 0, (AY << 16) Or AX)
        Mensagem(AControle, &H201, 1, (AY << 16) Or AX)
        Mensagem(AControle, &H202, 0, (AY << 16) Or AX)
        Application.DoEvents()
    End Sub

End Module
