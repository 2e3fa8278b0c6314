' Characters-per-inch pitch choices for the printer: 10, 12 or 15.
Namespace Devices.Printer
    Public Enum CPI
        CPI_10
        CPI_12
        CPI_15
    End Enum

End Namespace
