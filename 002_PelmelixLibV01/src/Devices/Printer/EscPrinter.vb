' Drives a character printer by writing escape-code strings and text straight to a port device
' such as LPT1, opened through the Win32 CreateFile call. BeginPrint opens the port and wraps the
' handle in a FileStream and a StreamWriter using the chosen encoding. Every formatting method
' writes its fixed code string through Write, and EndPrint closes the writer, the stream and the
' raw handle. All output depends on the Ready flag, so calls made before BeginPrint, after
' EndPrint or after a failed write are dropped without error.
Imports Microsoft.Win32.SafeHandles
Imports System.IO
Imports System.Text
Imports Pelmelix.Lib.V01.Text

Namespace Devices.Printer

    Public Class EscPrinter
        Implements IEscPrinter

        Public Const GENERIC_READ As Integer = &H80000000
        Public Const GENERIC_WRITE As Integer = &H40000000
        Public Const FILE_SHARE_WRITE As Integer = &H2
        Public Const OPEN_EXISTING As Integer = 3
        Public Const FILE_ATTRIBUTE_NORMAL As Integer = &H80

        ''' <summary>
        ''' The stream and writer are built over the port handle in BeginPrint and closed in
        ''' EndPrint; they hold nothing before that.
        ''' </summary>
        Private FOutFile As FileStream
        Private FFileWriter As StreamWriter
        Private FPHandle As IntPtr
        Private FSafeFileHandle As SafeFileHandle
        ''' <summary>
        ''' Gates every Write and WriteLine: it is set only after BeginPrint has built the writer,
        ''' and cleared on close or on any open or write failure.
        ''' </summary>
        Private FReady As Boolean = False

        Declare Auto Function CreateFile Lib "kernel32.dll" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
        Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal hObject As IntPtr) As Boolean

        Private FCmdBold As String = Chr(27) & "E" 'ESC dec 69 
        Private FCmdCancelBold As String = Chr(27) & "F" 'ESC dec 70 
        Private FCmdItalic As String = Chr(27) & "4" 'ESC dec 52 
        Private FCmdCancelItalic As String = Chr(27) & "5" 'ESC dec 53 
        Private FCmdCondensed As String = Chr(15) 'SI dec 15 
        Private FCmdCancelCondensed As String = Chr(18) 'DC2 dec 18 
        Private FCmdSet10CPI As String = Chr(27) & "P" 'ESC dec 80 
        Private FCmdSet12CPI As String = Chr(27) & "M" 'ESC dec 77 
        Private FCmdSet15CPI As String = Chr(27) & "g" 'ESC dec 103 
        Private FCmdLineFeed As String = Chr(13) & Chr(10) 'CR dec 13 + LF dec 10 
        ''' <summary>
        ''' The form feed is sent as carriage return then FF, so the head goes back to column 0
        ''' before the page is ejected.
        ''' </summary>
        Private FCmdFormFeed As String = Chr(13) & Chr(12) 'CR dec 13 + FF dec 12 
        Private FCmdSetPageLength As String = Chr(27) & "C" 'ESC dec 67 
        Private FCmdSelectLineSpace6PerInch As String = Chr(27) & "2" 'ESC dec 50 
        Private FCmdSelectLineSpace8PerInch As String = Chr(27) & "0" 'ESC dec 48 
        Private FCmdInitialize As String = Chr(27) & "@" 'ESC dec 64 

        Private FPortName As String = "LPT1"
        ''' <summary>
        ''' The encoding is read only when BeginPrint builds the StreamWriter, so changing it while
        ''' the port is open has no effect until the next BeginPrint.
        ''' </summary>
        Private FEncoding As Encoding = New PC850Encoding

        Public ReadOnly Property Ready() As Boolean
            Get
                Return Me.FReady
            End Get
        End Property

        Public Property PortName() As String Implements IEscPrinter.PortName
            Get
                Return Me.FPortName
            End Get
            Set(ByVal value As String)
                ' Like Encoding, the port name is used only by the next BeginPrint and does not
                ' redirect a port already open.
                Me.FPortName = value
            End Set
        End Property

        Public Property Encoding() As Encoding
            Get
                Return Me.FEncoding
            End Get
            Set(ByVal value As Encoding)
                Me.FEncoding = value
            End Set
        End Property

        Public Sub BeginPrint() Implements IEscPrinter.BeginPrint
            Try
                ' With OPEN_EXISTING the port device must already exist; CreateFile returns -1
                ' when it cannot be opened, which is the value tested next.
                FPHandle = CreateFile(Me.PortName, GENERIC_WRITE, FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, IntPtr.Zero, IntPtr.Zero)
                If (Not (FPHandle = -1)) Then
                    ' The SafeFileHandle does not own the handle (second argument False), so
                    ' closing the stream leaves it open and EndPrint must release it with
                    ' CloseHandle.
                    Me.FSafeFileHandle = New SafeFileHandle(Me.FPHandle, False)
                    Me.FOutFile = New FileStream(Me.FSafeFileHandle, FileAccess.ReadWrite)
                    Me.FFileWriter = New StreamWriter(Me.FOutFile, Me.Encoding)
                    Me.FReady = True
                Else
                    Throw New Exception("Não foi possível abrir a porta de impressão")
                End If
            Catch ex As Exception
                ' Any failure while opening leaves the instance not ready and passes the exception
                ' on to the caller.
                Me.FReady = False
                Throw ex
            End Try
        End Sub

        Public Sub Bold() Implements IEscPrinter.Bold
            Me.Write(Me.FCmdBold)
        End Sub

        Public Sub CancelBold() Implements IEscPrinter.CancelBold
            Me.Write(Me.FCmdCancelBold)
        End Sub

        Public Sub Italic() Implements IEscPrinter.Italic
            Me.Write(Me.FCmdItalic)
        End Sub

        Public Sub CancelItalic() Implements IEscPrinter.CancelItalic
            Me.Write(Me.FCmdCancelItalic)
        End Sub

        Public Sub Condensed() Implements IEscPrinter.Condensed
            Me.Write(Me.FCmdCondensed)
        End Sub

        Public Sub CancelCondensed() Implements IEscPrinter.CancelCondensed
            Me.Write(Me.FCmdCancelCondensed)
        End Sub

        Public Sub EndPrint() Implements IEscPrinter.EndPrint
            If (Me.Ready) Then
                ' Closing the writer also flushes and closes its stream; the raw handle is closed
                ' last because the SafeFileHandle does not own it.
                Me.FFileWriter.Close()
                Me.FOutFile.Close()
                CloseHandle(FPHandle)
                Me.FReady = False
            End If
        End Sub

        Public Sub FormFeed() Implements IEscPrinter.FormFeed
            Me.Write(Me.FCmdFormFeed)
        End Sub

        Public Sub Initialize() Implements IEscPrinter.Initialize
            Me.Write(Me.FCmdInitialize)
        End Sub

        Public Sub LineFeed() Implements IEscPrinter.LineFeed
            Me.Write(Me.FCmdLineFeed)
        End Sub

        Public Sub SelectLineSpace6PerInch() Implements IEscPrinter.SelectLineSpace6PerInch
            Me.Write(Me.FCmdSelectLineSpace6PerInch)
        End Sub

        Public Sub SelectLineSpace8PerInch() Implements IEscPrinter.SelectLineSpace8PerInch
            Me.Write(Me.FCmdSelectLineSpace8PerInch)
        End Sub

        Public Sub Set10CPI() Implements IEscPrinter.Set10CPI
            Me.Write(Me.FCmdSet10CPI)
        End Sub

        Public Sub Set12CPI() Implements IEscPrinter.Set12CPI
            Me.Write(Me.FCmdSet12CPI)
        End Sub

        Public Sub Set15CPI() Implements IEscPrinter.Set15CPI
            Me.Write(Me.FCmdSet15CPI)
        End Sub

        Public Sub SetPageLength(ByVal ALines As Byte) Implements IEscPrinter.SetPageLength
            ' The page length in lines goes as one character after ESC C; for example, 66 lines
            ' sends ESC, C and Chr(66), which is B.
            Me.Write(Me.FCmdSetPageLength & Chr(ALines))
        End Sub

        Public Sub Write(ByVal AText As String) Implements IEscPrinter.Write
            ' When not ready, the text is dropped silently rather than raising an error.
            If (Me.Ready) Then
                Try
                    Me.FFileWriter.Write(AText)
                    ' Flushing after each write sends the bytes to the port at once instead of
                    ' leaving them in the writer's buffer.
                    Me.FFileWriter.Flush()
                Catch ex As Exception
                    ' A failed write marks the printer not ready, so every later call is a no-op
                    ' until BeginPrint succeeds again.
                    Me.FReady = False
                    Throw ex
                End Try
            End If
        End Sub

        Public Sub WriteLine(ByVal AText As String) Implements IEscPrinter.WriteLine
            If (Me.Ready) Then
                Try
                    Me.FFileWriter.WriteLine(AText)
                    Me.FFileWriter.Flush()
                Catch ex As Exception
                    Me.FReady = False
                    Throw ex
                End Try
            End If
        End Sub
    End Class

End Namespace
