' Page layout that prints onto a PrintPage and holds its IPrintBlock list.
Namespace Reports
    Public Interface IPageLayout

        Sub Print(APrintPage As PrintPage)

        Property PrintItems As List(Of IPrintBlock)

    End Interface
End Namespace
