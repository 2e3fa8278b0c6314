' Holds an ordered list of print blocks and prints a page by having each block, in list order,
' draw itself on the shared PrintPage.
Imports System.Drawing.Printing
Imports System.Collections.Generic

Namespace Reports
Public Class PrintPageLayout
	Implements IPageLayout

	Public Property PrintItems As New List (Of IPrintBlock) Implements IPageLayout.PrintItems

	Public Sub New()
		MyBase.New()

	End Sub
	Public Overridable Sub Print(APrintPage As PrintPage) Implements IPageLayout.Print
		For Each PrintItem As IPrintBlock In PrintItems
			PrintItem.Print(APrintPage)
		Next
	End Sub
End Class
End Namespace
