' Aggregate choices for a query column, with None as the zero default.
Namespace DB
    Public Enum AggregateFunction
        None
        Avg
        Count
        First
        Last
        Max
        Min
        Sum
    End Enum
End Namespace
