' Prints an optional label and text, each in its own print-tools style, over the base fill and
' border, and when both are present and the text is not right-aligned, the text is pushed past the
' label by a tab stop at the label's measured width.
Namespace Reports
	Public Class TextBlock : Inherits PrintBlockBase

		Private Shared FDefaultFormat As StringFormat = StringFormat.GenericDefault

		Public Property Label As String
		Public Property Text As String
		Public Property LabelStyle As String
		Public Property TextStyle As String
		Public Property TextStringFormat As StringFormat

		Public Sub New()

			LabelStyle = "Header"
			TextStyle = "Detail"
			TextStringFormat = FDefaultFormat

		End Sub

		Public Overrides Sub Print(APrintPage As PrintPage)
			MyBase.Print(APrintPage)

			With APrintPage

				Dim labelWidth As Int32 = 0

				.SetPrintTools(LabelStyle)
				If Not String.IsNullOrEmpty(Label) Then
					labelWidth = CInt(.Graphics.MeasureString(Label, .Font).Width)
					.DrawString(Rect, Label, FDefaultFormat)
				End If

				If Not String.IsNullOrEmpty(Text) Then
					Dim printText As String = Text
					' Example: a label measuring 60 wide sets a tab stop at 60, so the
					' tab-prefixed text starts right after the label, while far alignment skips
					' this.
					If labelWidth > 0 AndAlso TextStringFormat.Alignment <> StringAlignment.Far Then
						TextStringFormat.SetTabStops(0, New Single() {labelWidth})
						printText = ControlChars.Tab & printText
					End If
					.SetPrintTools(TextStyle)
					.DrawString(Rect, printText, TextStringFormat)
				End If

			End With
		End Sub

	End Class
End Namespace
