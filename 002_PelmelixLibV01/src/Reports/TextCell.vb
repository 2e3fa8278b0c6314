' A text block that also carries the zero-based grid column and row, and the spans, which
' PrintTableLayout reads to compute its rectangle.
Imports System.Drawing.Printing

Namespace Reports
Public Class TextCell
	Inherits TextBlock
	Implements IPrintCell

	Public Property Column() As Integer Implements IPrintCell.Column
	Public Property Row() As Integer Implements IPrintCell.Row
	Public Property ColSpan() As Integer Implements IPrintCell.ColSpan
	Public Property RowSpan() As Integer Implements IPrintCell.RowSpan
End Class
End Namespace
