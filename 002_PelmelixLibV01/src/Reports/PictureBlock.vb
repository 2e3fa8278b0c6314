' Draws its Picture stretched into the block's rectangle on top of the base fill and border; the
' border starts transparent.
Namespace Reports
	Public Class PictureBlock : Inherits PrintBlockBase

		Public Property Picture As Image

		Public Sub New()
			MyBase.New()
			BorderColor = Color.Transparent
		End Sub

		Public Overrides Sub Print(APrintPage As PrintPage)
			MyBase.Print(APrintPage)
			APrintPage.Graphics.DrawImage(Picture, Rect)
		End Sub

	End Class
End Namespace
