' Stand-in for Microsoft's Windows Image Acquisition (WIA) automation library (wiaaut.dll, used
' through its COM interop assembly Interop.WIA), which exists only on Windows. It holds only the
' types and members Devices/Scanner/Scanner.vb uses, with WIA's enum values and format IDs.
' The one scanner it offers scans the image file named by the environment variable
' WIA_STANDIN_PAGE (a blank white page when the variable is unset or empty). When the variable
' names a file that does not exist, no scanner is connected.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices

Namespace WIA

    Public Enum WiaDeviceType
        UnspecifiedDeviceType = 0
        ScannerDeviceType = 1
        CameraDeviceType = 2
        VideoDeviceType = 3
    End Enum

    Public Enum WiaImageIntent
        UnspecifiedIntent = 0
        ColorIntent = 1
        GrayscaleIntent = 2
        TextIntent = 4
    End Enum

    Public Enum WiaImageBias
        MinimizeSize = 65536
        MaximizeQuality = 131072
    End Enum

    Public Interface DeviceManager
        ReadOnly Property DeviceInfos As DeviceInfos
    End Interface

    Public Class DeviceManagerClass
        Implements DeviceManager

        Friend Const PageVariable As String = "WIA_STANDIN_PAGE"
        Private Const ScannerID As String = "{6BDD1FC6-810F-11D0-BEC7-08002BE2092F}\0000"

        Public ReadOnly Property DeviceInfos As DeviceInfos Implements DeviceManager.DeviceInfos
            Get
                Dim LPage As String = Environment.GetEnvironmentVariable(PageVariable)
                Dim LInfos As New DeviceInfos
                If String.IsNullOrEmpty(LPage) OrElse File.Exists(LPage) Then LInfos.Add(New DeviceInfo(ScannerID))
                Return LInfos
            End Get
        End Property
    End Class

    Public Class DeviceInfos
        Implements IEnumerable(Of DeviceInfo)

        Private ReadOnly FList As New List(Of DeviceInfo)

        Friend Sub Add(ByVal AInfo As DeviceInfo)
            FList.Add(AInfo)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of DeviceInfo) Implements IEnumerable(Of DeviceInfo).GetEnumerator
            Return FList.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return FList.GetEnumerator()
        End Function
    End Class

    Public Class DeviceInfo
        Private ReadOnly FDeviceID As String

        Friend Sub New(ByVal ADeviceID As String)
            FDeviceID = ADeviceID
        End Sub

        Public ReadOnly Property DeviceID As String
            Get
                Return FDeviceID
            End Get
        End Property

        Public Function Connect() As Device
            Return New Device(FDeviceID)
        End Function
    End Class

    Public Class Device
        Private ReadOnly FDeviceID As String

        Friend Sub New(ByVal ADeviceID As String)
            FDeviceID = ADeviceID
        End Sub

        Public ReadOnly Property DeviceID As String
            Get
                Return FDeviceID
            End Get
        End Property
    End Class

    ''' <summary>The scanner's flatbed: its page.</summary>
    Public Class Item
        Friend Sub New()
        End Sub

        ''' <summary>The page as a 24-bit RGB bitmap, as a scanner gives it.</summary>
        Friend Function Scan() As Bitmap
            Dim LPage As String = Environment.GetEnvironmentVariable(DeviceManagerClass.PageVariable)
            If String.IsNullOrEmpty(LPage) Then
                ' A blank A4 page at 100 dpi.
                Dim LBlank As New Bitmap(827, 1169, PixelFormat.Format24bppRgb)
                Using LG As Graphics = Graphics.FromImage(LBlank)
                    LG.Clear(Color.White)
                End Using
                Return LBlank
            End If
            Using LStream As New MemoryStream(File.ReadAllBytes(LPage)), LImage As New Bitmap(LStream)
                Return LImage.Clone(New Rectangle(0, 0, LImage.Width, LImage.Height), PixelFormat.Format24bppRgb)
            End Using
        End Function
    End Class

    ''' <summary>The items chosen in the item dialog; WIA collections start at 1.</summary>
    Public Class Items
        Private ReadOnly FList As New List(Of Item)

        Friend Sub New(ByVal AItem As Item)
            FList.Add(AItem)
        End Sub

        Default Public ReadOnly Property Item(ByVal AIndex As Integer) As Item
            Get
                If AIndex < 1 OrElse AIndex > FList.Count Then Throw New ArgumentException("Índice fora do intervalo", "Index")
                Return FList(AIndex - 1)
            End Get
        End Property
    End Class

    Public Class ImageFile
        Private ReadOnly FData As Byte()

        Friend Sub New(ByVal AData As Byte())
            FData = AData
        End Sub

        ''' <summary>Like WIA, refuses to overwrite a file (ERROR_FILE_EXISTS).</summary>
        Public Sub SaveFile(ByVal Filename As String)
            If File.Exists(Filename) Then Throw New COMException("O arquivo já existe.", &H80070050)
            File.WriteAllBytes(Filename, FData)
        End Sub
    End Class

    Public Interface CommonDialog
        Function ShowSelectDevice(Optional ByVal DeviceType As WiaDeviceType = WiaDeviceType.UnspecifiedDeviceType, Optional ByVal AlwaysSelectDevice As Boolean = False, Optional ByVal CancelError As Boolean = False) As Device
        Function ShowSelectItems(ByVal Device As Device, Optional ByVal Intent As WiaImageIntent = WiaImageIntent.UnspecifiedIntent, Optional ByVal Bias As WiaImageBias = WiaImageBias.MaximizeQuality, Optional ByVal SingleSelect As Boolean = True, Optional ByVal UseCommonUI As Boolean = True, Optional ByVal CancelError As Boolean = False) As Items
        Function ShowTransfer(ByVal Item As Item, Optional ByVal FormatID As String = "{00000000-0000-0000-0000-000000000000}", Optional ByVal CancelError As Boolean = False) As Object
    End Interface

    Public Class CommonDialogClass
        Implements CommonDialog

        ''' <summary>
        ''' With one scanner and AlwaysSelectDevice False, WIA returns it without a dialog; with
        ''' none of the type asked for it raises WIA_S_NO_DEVICE_AVAILABLE.
        ''' </summary>
        Public Function ShowSelectDevice(Optional ByVal DeviceType As WiaDeviceType = WiaDeviceType.UnspecifiedDeviceType, Optional ByVal AlwaysSelectDevice As Boolean = False, Optional ByVal CancelError As Boolean = False) As Device Implements CommonDialog.ShowSelectDevice
            If DeviceType = WiaDeviceType.UnspecifiedDeviceType OrElse DeviceType = WiaDeviceType.ScannerDeviceType Then
                For Each LInfo As DeviceInfo In New DeviceManagerClass().DeviceInfos
                    Return LInfo.Connect()
                Next
            End If
            Throw New COMException("Nenhum dispositivo WIA do tipo selecionado está disponível.", &H80210015)
        End Function

        Public Function ShowSelectItems(ByVal Device As Device, Optional ByVal Intent As WiaImageIntent = WiaImageIntent.UnspecifiedIntent, Optional ByVal Bias As WiaImageBias = WiaImageBias.MaximizeQuality, Optional ByVal SingleSelect As Boolean = True, Optional ByVal UseCommonUI As Boolean = True, Optional ByVal CancelError As Boolean = False) As Items Implements CommonDialog.ShowSelectItems
            Return New Items(New Item())
        End Function

        ''' <summary>
        ''' Gives the page in the format FormatID names (WIA's format IDs are GDI+'s image format
        ''' GUIDs); a format the device lacks gives its preferred format, BMP.
        ''' </summary>
        Public Function ShowTransfer(ByVal Item As Item, Optional ByVal FormatID As String = "{00000000-0000-0000-0000-000000000000}", Optional ByVal CancelError As Boolean = False) As Object Implements CommonDialog.ShowTransfer
            Dim LFormat As New Guid(FormatID)
            Dim LEncoders As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()
            Dim LEncoder As ImageCodecInfo = Array.Find(LEncoders, Function(ACodec) ACodec.FormatID = LFormat)
            If LEncoder Is Nothing Then LEncoder = Array.Find(LEncoders, Function(ACodec) ACodec.FormatID = ImageFormat.Bmp.Guid)
            Using LPage As Bitmap = Item.Scan(), LStream As New MemoryStream
                LPage.Save(LStream, LEncoder, Nothing)
                Return New ImageFile(LStream.ToArray())
            End Using
        End Function
    End Class

End Namespace
