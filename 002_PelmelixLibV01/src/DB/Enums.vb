' Operator enums for building query conditions: logical connectives, comparison kinds and join
' kinds.
Namespace DB
    Public Enum LogicOperator
        None
        [And]
        [Or]
        [Not]
        [AndNot]
        [OrNot]
        [Exists]
    End Enum

    ''' <summary>
    ''' Equals is the zero default; In and Is are bracketed because they are keywords.
    ''' </summary>
    Public Enum CompareOperator
        Equals
        Different
        Greater
        Less
        GreaterEquals
        LessEquals
        Contains
        Starts
        Ends
        [In]
        [Is]
    End Enum

    Public Enum JoinType
        Inner
        Left
        Right
    End Enum

End Namespace
