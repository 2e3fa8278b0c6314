Namespace Reports
    Public Interface IPageLayout

        ''' <summary>
        ''' Takes the same PrintPage type that IPrintBlock.Print receives.
        ''' </summary>
        Sub Print(APrintPage As PrintPage)

    End Interface
End Namespace
