' Date grouping periods in seven steps, from daily up to yearly.
Namespace Helpers
    Public Enum AgrupamentoEnum
        DIARIO
        SEMANAL
        QUINZENAL
        MENSAL
        TRIMESTRAL
        SEMESTRAL
        ANUAL
    End Enum
End Namespace
