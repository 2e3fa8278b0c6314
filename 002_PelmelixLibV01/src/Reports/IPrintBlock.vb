Namespace Reports
    Public Interface IPrintBlock

        Property Rect As Rectangle

        ''' <summary>
        ''' The page is passed on each call, so one block can print onto any page.
        ''' </summary>
        Sub Print(APrintPage As PrintPage)

    End Interface
End Namespace
