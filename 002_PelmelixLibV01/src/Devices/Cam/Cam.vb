Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace Devices.Cam

    ''' <summary>
    ''' Gerencia uma camera ligada ao computador
    ''' </summary>
    ''' <remarks>
    ''' Obs: O componente igual ao label e o botao é padão windows avicap32.dll
    ''' </remarks>
    Public Class Cam

#Region "Variáveis De Manipulação"

#Region "Variaveis para captura da imagem"

        ''' <summary>
        ''' Window styles and SetWindowPos flags for the capture window; WS_CHILD Or WS_VISIBLE is
        ''' the &amp;H50000000 passed in initCam.
        ''' </summary>
        Private Const WS_CHILD As Integer = &H40000000
        Private Const WS_VISIBLE As Integer = &H10000000
        Private Const SWP_NOMOVE As Int16 = &H2S
        Private Const SWP_NOZORDER As Int16 = &H4S
        Private Const WM_USER As Int16 = &H400S
        ''' <summary>
        ''' All capture messages are offsets from WM_USER (&amp;H400), so WM_CAP_DRIVER_CONNECT is
        ''' &amp;H400 + 10 = &amp;H40A.
        ''' </summary>
        Private Const WM_CAP As Int16 = WM_USER
        Private Const WM_CAP_DRIVER_CONNECT As Integer = WM_CAP + 10
        Private Const WM_CAP_DRIVER_DISCONNECT As Integer = WM_CAP + 11
        Private Const WM_CAP_SET_VIDEOFORMAT As Integer = WM_CAP + 45
        Private Const WM_CAP_SET_PREVIEW As Integer = WM_CAP + 50
        Private Const WM_CAP_SET_PREVIEWRATE As Integer = WM_CAP + 52
        Private Const WM_CAP_SET_SCALE As Integer = WM_CAP + 53
        Private Const WM_CAP_GET_FRAME As Long = WM_CAP + 60
        Private Const WM_CAP_COPY As Long = WM_CAP + 30
        Private Const WM_CAP_START As Long = WM_CAP + 0
        Private Const WM_CAP_STOP As Long = WM_CAP + 68
        Private Const WM_CAP_SEQUENCE As Long = WM_CAP + 62
        Private Const WM_CAP_SET_SEQUENCE_SETUP As Long = WM_CAP + 64
        Private Const WM_CAP_FILE_SET_CAPTURE_FILEA As Long = WM_CAP + 20
        Private Const WM_CAP_FILE_SAVEAS As Long = WM_CAP + 23
        Declare Function DestroyWindow Lib "user32" (ByVal hndw As Integer) As Boolean

        ''' <summary>
        ''' ANSI SendMessage with wParam narrowed to Int16, so any wParam must fit in -32768 to
        ''' 32767.
        ''' </summary>
        Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, _
                 ByVal wMsg As Integer, ByVal wParam As Int16, _
                 ByVal lParam As String) As Integer

        Private Declare Function capCreateCaptureWindowA Lib "avicap32.dll" _
           Alias "capCreateCaptureWindowA" (ByVal lpszWindowName As String, _
           ByVal dwStyle As Integer, ByVal x As Integer, ByVal y As Integer, _
           ByVal nWidth As Integer, ByVal nHeight As Int16, ByVal hWndParent As Integer, _
           ByVal nID As Integer) As Integer


#End Region

#Region "Set Position"

        Private Declare Function capGetDriverDescriptionA Lib "avicap32.dll" _
        (ByVal wDriver As Int16, ByVal lpszName As String, ByVal cbName As Integer, _
        ByVal lpszVer As String, ByVal cbVer As Integer) As Boolean

        Private Declare Function BitBlt Lib "GDI32.DLL" (ByVal hdcDest As IntPtr, _
        ByVal nXDest As Integer, _
        ByVal nYDest As Integer, _
        ByVal nWidth As Integer, _
        ByVal nHeight As Integer, _
        ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, _
        ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean

        Declare Function SetWindowPos Lib "user32" Alias "SetWindowPos" _
        (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, _
        ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, _
        ByVal cy As Integer, ByVal wFlags As Integer) As Integer

#End Region

#End Region

#Region "Declaração de Atributos"

        Private iDevice As String
        Private hHwnd As Integer
        Private lwndC As Integer
        Private FisRunning As Boolean = False
        ''' <summary>
        ''' Preview interval in milliseconds passed to WM_CAP_SET_PREVIEWRATE; setFrameRate stores
        ''' 1000 / fps here.
        ''' </summary>
        Private CamFrameRate As Integer = 15
        Private Const SWP_NOSIZE As Int16 = 1
        Private Const HWND_BOTTOM As Int16 = 1
        Private FOutputHeight As Integer = 480
        Private FOutputWidth As Integer = 640

#End Region

#Region "Propriedades"

        Public Property OutputHeight() As Integer
            Get
                Return FOutputHeight
            End Get
            Set(ByVal value As Integer)
                FOutputHeight = value
                Return
            End Set
        End Property

        Public Property OutputWidth() As Integer
            Get
                Return FOutputWidth
            End Get
            Set(ByVal value As Integer)
                FOutputWidth = value
            End Set
        End Property

        ''' <summary>
        ''' Retorna se a camera está rodando
        ''' </summary>
        ''' <value>verdadeiro caso a câmera esteja ligada</value>
        ''' <returns>retorna um valor booleano</returns>
        Public ReadOnly Property IsRunning() As Boolean
            Get
                Return FisRunning
            End Get
        End Property

#End Region

#Region "Métodos"

        ''' <summary>
        ''' The size is used for the capture window, for the resize in setCam and for the bitmap
        ''' built by copyFrame.
        ''' </summary>
        Public Sub New(ByVal AWidth As Integer, ByVal AHeight As Integer)
            Me.FOutputWidth = AWidth
            Me.FOutputHeight = AHeight
        End Sub

        ''' <summary>
        ''' Reseta a camera
        ''' </summary>
        ''' <remarks>Apenas funciona caso a câmera esteja rodando</remarks>
        ''' <exception cref="Exception">Erro caso impossível reiniciar a câmera</exception>
        Public Sub resetCam()
            ' Does nothing when stopped, so a new rate only takes effect on the next start.
            If FisRunning Then
                ' Only the driver is disconnected: closeCam would also destroy the capture window
                ' that setCam reconnects to.
                SendMessage(hHwnd, WM_CAP_DRIVER_DISCONNECT, 0, 0)
                ' Lets pending window messages run between the disconnect and the reconnect.
                Application.DoEvents()
                If (Not setCam()) Then
                    Throw New Exception("Erro ao reiniciar a câmera")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Iniciar a camera
        ''' </summary>
        ''' <param name="parentH">Handle da tela que aparecerá a câmera</param>
        ''' <remarks>A janela da câmera ficará de fundo (BackGround)</remarks>
        ''' <exception cref="Exception">Erro caso a câmera já esteja rodando</exception>
        Public Sub initCam(ByVal parentH As Integer)
            If (FisRunning) Then
                Throw New Exception("Câmera já está rodando")
            End If
            ' The height is narrowed with CShort, so values above 32767 throw OverflowException
            ' before any window is made.
            hHwnd = capCreateCaptureWindowA(iDevice, WS_CHILD Or WS_VISIBLE, 0, 0, FOutputWidth, _
            CShort(FOutputHeight), parentH, 0)

            If (Not setCam()) Then
                Throw New Exception("Erro ao iniciar a camêra")
            End If
        End Sub

        ''' <summary>
        ''' Define a que taxa o preview acontece
        ''' </summary>
        ''' <param name="iRate">Frames Por Segundo</param>
        ''' <remarks>0 a 15.5(?) esse valor permitido pelo programa</remarks>
        Public Sub setFrameRate(ByVal iRate As Long)
            ' Converts frames per second to a millisecond interval: 15 gives 1000 / 15 = 66.7,
            ' stored as 67. A rate of 0 gives infinity, and the Integer conversion throws
            ' OverflowException.
            CamFrameRate = 1000 / iRate
            resetCam()
        End Sub

        ''' <summary>
        ''' Coloca a câmera no modo de preview
        ''' </summary>
        ''' <returns>Verdadeiro caso a câmera inicie</returns>
        ''' <remarks>Não permite mais trabalhar com a câmera</remarks>
        Private Function setCam() As Boolean
            ' Connect must return 1. Scale, rate and preview are sent only to a connected driver,
            ' and FisRunning follows the result.
            If (SendMessage(hHwnd, WM_CAP_DRIVER_CONNECT, iDevice, 0) = 1) Then
                ' Any nonzero wParam turns scaling on, so -1 stretches the preview to the window.
                SendMessage(hHwnd, WM_CAP_SET_SCALE, -1, 0)
                SendMessage(hHwnd, WM_CAP_SET_PREVIEWRATE, CamFrameRate, 0)
                SendMessage(hHwnd, WM_CAP_SET_PREVIEW, 1, 0)
                ' Flags 2 Or 4 = 6 keep the current position and z-order, so the call only resizes
                ' to the output size.
                SetWindowPos(hHwnd, HWND_BOTTOM, 0, 0, FOutputWidth, FOutputHeight, SWP_NOMOVE Or SWP_NOZORDER)
                FisRunning = True
                Return True
            Else
                FisRunning = False
                Return False
            End If
        End Function

        ''' <summary>
        ''' Fecha a camera
        ''' </summary>
        ''' <returns>verdadeiro caso a câmera tenha sido fechada</returns>
        ''' <remarks>Apenas funciona caso a câmera esteja rodando</remarks>
        Public Function closeCam() As Boolean
            If FisRunning Then
                ' The Integer result becomes the Boolean return, nonzero meaning True; when
                ' stopped the function returns False.
                closeCam = SendMessage(hHwnd, WM_CAP_DRIVER_DISCONNECT, 0, 0)
                FisRunning = False
                ' The capture window is destroyed after the disconnect, so hHwnd no longer names a
                ' live window.
                DestroyWindow(hHwnd)
            End If
        End Function

        ''' <summary>
        ''' Tira um copia da área selecionada da camera
        ''' </summary>
        ''' <param name="rect">Retangulo delimitador da imagem (Área)</param>
        ''' <returns>Retorna o copia na memória</returns>
        ''' <exception cref="Exception">Caso a câmera não esteja rodando não podendo copiar nada</exception>
        Public Function copyFrame(ByVal rect As RectangleF) As Image
            copyFrame = Nothing
            If (FisRunning) Then
                Dim bmpOrig As Graphics = Graphics.FromHwnd(hHwnd)
                ' The new bitmap always has the full output size; pixels outside the copied
                ' rectangle stay empty.
                Dim bmpNew As New Bitmap(OutputWidth, OutputHeight, bmpOrig)
                Dim bmpNewG As Graphics = Graphics.FromImage(bmpNew)
                Dim origin As IntPtr = bmpOrig.GetHdc
                Dim dest As IntPtr = bmpNewG.GetHdc
                ' &HCC0020 is SRCCOPY. The float rectangle is rounded to integers. The source
                ' point is rect.X, rect.Y, while the destination is always 0, 0.
                BitBlt(dest, 0, 0, rect.Width, rect.Height, origin, rect.X, rect.Y, &HCC0020)
                ' Each HDC taken with GetHdc is released before its Graphics is disposed, and
                ' before the copy, since the bitmap is locked while its HDC is held.
                bmpOrig.ReleaseHdc(origin)
                bmpNewG.ReleaseHdc(dest)
                copyFrame = bmpNew.Clone()
                bmpOrig.Dispose()
                bmpNewG.Dispose()
            Else
                Throw New Exception("Câmera não está rodando")
            End If
        End Function

        ''' <summary>
        ''' Retorna o Frames Por Segundo
        ''' </summary>
        Public Function FPS() As Integer
            ' Turns the millisecond interval back into frames per second: 67 ms gives 1000 / 67 =
            ' 14.9, returned as 15.
            Return 1000 / CamFrameRate
        End Function

#End Region

    End Class

End Namespace
