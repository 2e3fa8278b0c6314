Namespace Devices.Printer
    ''' <summary>
    ''' Members separate text output from formatting commands, so callers can switch line spacing,
    ''' pitch and type styles between pieces of text.
    ''' </summary>
    Public Interface IEscPrinter

        Property PortName As String

        Sub BeginPrint()
        Sub EndPrint()
        Sub Initialize()
        Sub Write(AText As String)
        Sub WriteLine(AText As String)
        Sub LineFeed()
        Sub SelectLineSpace6PerInch()
        Sub SelectLineSpace8PerInch()
        ''' <summary>
        ''' The Byte parameter limits the page length to 0 through 255 lines.
        ''' </summary>
        Sub SetPageLength(ALines As Byte)
        Sub FormFeed()
        Sub Condensed()
        Sub CancelCondensed()
        Sub Bold()
        Sub CancelBold()
        Sub Italic()
        Sub CancelItalic()
        ''' <summary>
        ''' Pitch is chosen by which of these three methods is called, not by a parameter.
        ''' </summary>
        Sub Set10CPI()
        Sub Set12CPI()
        Sub Set15CPI()
    End Interface
End Namespace
