' Print block placed on a grid by column and row, with spans.
Namespace Reports
    Public Interface IPrintCell
        Inherits IPrintBlock

        Property Column As Integer
        Property Row As Integer
        Property ColSpan As Integer
        Property RowSpan As Integer

    End Interface
End Namespace
