' Horizontal alignment options for printer output: left, right or center.
Namespace Devices.Printer
    Public Enum Alignment
        Left
        Right
        Center
    End Enum

End Namespace
