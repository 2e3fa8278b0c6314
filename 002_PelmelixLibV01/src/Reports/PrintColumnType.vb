' Print column roles: normal data, header, footer or total.
Namespace Reports
    Public Enum PrintColumnType
        Normal
        Header
        Footer
        Total
    End Enum
End Namespace
