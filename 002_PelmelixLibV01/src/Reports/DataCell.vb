' Block whose text follows the PrintData assigned to it, plus a cell subclass that adds the grid
' position and spans a table layout reads.
Imports System.Drawing.Printing
Imports Pelmelix.Lib.V01.DB

Namespace Reports
Public Class DataBlock
	Inherits TextBlock

	Dim FData As PrintData

	Public Property Name() As String
	Public Property Data() As PrintData
		Get
			Return FData
		End Get
		Set(ByVal value As PrintData)
			' Assigning Data rewrites the inherited Text at once; Nothing sets it to empty.
			FData = value
			If FData Is Nothing Then
				Text = String.Empty
			Else
				Text = FData.GetText
			End If
		End Set
	End Property

End Class

Public Class DataCell
	Inherits DataBlock
	Implements IPrintCell

	Public Property Column() As Integer Implements IPrintCell.Column
	Public Property Row() As Integer Implements IPrintCell.Row
	Public Property ColSpan() As Integer Implements IPrintCell.ColSpan
	Public Property RowSpan() As Integer Implements IPrintCell.RowSpan
End Class
End Namespace
