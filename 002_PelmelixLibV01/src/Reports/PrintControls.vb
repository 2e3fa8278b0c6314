Option Strict On
Option Explicit On

Namespace Reports

	''' <summary>
	''' Tracks the vertical print position and page count for one print job; text styles are looked
	''' up by key in PrintToolsList.
	''' </summary>
	Public Class PrintControls
		'Controle basico para imprimir

#Region " Fields "
		Protected FYPos As Single 'Y position in current page
		Protected FPageNumber As Long
		Protected FPrintToolsList As Generic.SortedList(Of String, PrintTools) 'List of printtools made available

#End Region

#Region " Constuctor "
		Public Sub New()
			FPrintToolsList = New Generic.SortedList(Of String, PrintTools)
		End Sub
#End Region

#Region " Methods "

		Public Sub Initialize()
			FPageNumber = 0
		End Sub
		''' <summary>
		''' Call once at the start of each page: Y returns to the top margin and the count goes up,
		''' so the first page is 1 after Initialize.
		''' </summary>
		Public Sub NewPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
			FYPos = e.MarginBounds.Top
			FPageNumber = FPageNumber + 1
		End Sub
		Public Sub NewLine(ByVal AHeight As Single)
			'print Next line in page
			FYPos = FYPos + AHeight
		End Sub
		''' <summary>
		''' AKey must exist in PrintToolsList, otherwise the SortedList indexer throws
		''' KeyNotFoundException.
		''' </summary>
		Public Sub NewLine(ByVal AKey As String, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
			'print next line with a certain style
			Dim AFont As Font = FPrintToolsList(AKey).Font
			NewLine(AFont.GetHeight(e.Graphics))
		End Sub
		Public Function EndOfPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
			'Checks if margin bottom is exceeded
			Return (FYPos >= e.MarginBounds.Bottom)
		End Function
		''' <summary>
		''' Strictly less than, so a block ending exactly on the bottom margin is rejected: YPos
		''' 1000, height 50, bottom 1050 gives False.
		''' </summary>
		Public Function IsPrintable(ByVal AHeight As Single, ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
			' Checks if from ypos to ydots is outside the current lines per page
			Return (FYPos + AHeight < e.MarginBounds.Bottom)
		End Function

#End Region

#Region " Properties "
		' Current or last printed pagenumber   
		Public Property PageNumber() As Long
			Get
				Return FPageNumber
			End Get
			Set(value As Long)
				FPageNumber = value
			End Set
		End Property

		Public ReadOnly Property PrintToolsList() As Generic.SortedList(Of String, PrintTools)
			Get
				Return FPrintToolsList
			End Get
		End Property

		Public Function FontHeight(ByVal AKey As String, ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Single
			'Display leading
			Dim AFont As Font = PrintToolsList(AKey).Font
			Return AFont.GetHeight(e.Graphics)
		End Function

		'For special Purposes
		Public Property YPos() As Single
			Get
				Return FYPos
			End Get
			Set(ByVal value As Single)
				FYPos = value
			End Set
		End Property

#End Region

	End Class

End Namespace
