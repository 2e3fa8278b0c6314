' Base for printable blocks: holds a rectangle with fill and border settings and paints them on
' the PrintPage's Graphics, and subclasses call MyBase.Print first and then draw their content on
' top.
Namespace Reports
	Public MustInherit Class PrintBlockBase : Implements IPrintBlock

		Public Property BorderColor As Color
		Public Property BorderWidth As Integer
		Public Property FillColor As Color
		Public Property Rect As Rectangle Implements IPrintBlock.Rect

		Public Sub New()
			BorderWidth = 1
			BorderColor = Color.Black
			FillColor = Color.Transparent
		End Sub

		Public Overridable Sub Print(APrintPage As PrintPage) Implements IPrintBlock.Print
			With APrintPage

				' The default transparent fill skips the fill step entirely.
				If FillColor <> Color.Transparent Then
					.Graphics.FillRectangle(New SolidBrush(FillColor), Rect)
				End If

				If BorderWidth > 0 Then
					.Graphics.DrawRectangle(New Pen(BorderColor, BorderWidth), Rect)
				End If

			End With
		End Sub

	End Class
End Namespace
