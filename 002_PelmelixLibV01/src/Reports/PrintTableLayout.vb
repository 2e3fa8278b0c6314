' Grid layout that splits a page size into integer columns and rows, then sizes each cell by its
' column, row and spans before the base layout prints it.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Collections.Generic

Namespace Reports
Public Class PrintTableLayout
	Inherits PrintPageLayout

	Property Columns() As List (Of Integer)
	Property Rows() As List (Of Integer)

	Public Sub New(AWidth As Integer, AHeight As Integer, Optional AColumnCount As Integer = 24, Optional ARowCount As Integer = 65)
		Columns = New List(Of Integer)
		' Each step divides the width left by the columns left, so rounding is spread out and the
		' columns sum to AWidth. For example, 100 over 3 gives 33, then 67/2 = 33.5 rounds to 34,
		' then 33.
		For i As Integer = AColumnCount To 1 Step -1
			Columns.Add(AWidth / i)
			AWidth -= Columns(AColumnCount - i)
		Next 'i
		Rows = New List (Of Integer)
		For i As Integer = ARowCount To 1 Step -1
			Rows.Add(AHeight / i)
			AHeight -= Rows(ARowCount - i)
		Next 'i
	End Sub

	public Overrides Sub Print(APrintPage As PrintPage)
		For Each PrintItem As IPrintCell In PrintItems
			Dim LeftPos As Integer = 0
			Dim TopPos As Integer = 0
			Dim Width As Integer = 0
			Dim Height As Integer = 0
			For i As Integer = 0 To PrintItem.Column - 1
				LeftPos += Columns(i)
			Next
			For i As Integer = PrintItem.Column To PrintItem.Column + PrintItem.ColSpan - 1
				Width += Columns(i)
			Next
			For i As Integer = 0 To PrintItem.Row - 1
				TopPos += Rows(i)
			Next
			For i As Integer = PrintItem.Row To PrintItem.Row + PrintItem.RowSpan - 1
				Height += Rows(i)
			Next
			' Positions start at 0,0, not at the margin, and every item must implement IPrintCell.
			PrintItem.Rect = New Rectangle(LeftPos, TopPos, Width, Height)
		Next
		Mybase.Print(APrintPage)

	End Sub

End Class
End Namespace
