' A picture block that also carries its grid placement (column, row and their spans) through
' IPrintCell, with no drawing of its own.
Namespace Reports
	Public Class PictureCell : Inherits PictureBlock : Implements IPrintCell

		Public Sub New()
			MyBase.New()
		End Sub

		Public Property Column As Int32 Implements IPrintCell.Column
		Public Property Row As Int32 Implements IPrintCell.Row
		Public Property ColSpan As Int32 Implements IPrintCell.ColSpan
		Public Property RowSpan As Int32 Implements IPrintCell.RowSpan

	End Class
End Namespace
