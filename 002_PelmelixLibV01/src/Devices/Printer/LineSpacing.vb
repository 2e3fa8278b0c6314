' Printer line spacing of six or eight lines per inch.
Namespace Devices.Printer
    Public Enum LineSpacing
        SixPerInch
        EightPerInch
    End Enum
End Namespace
