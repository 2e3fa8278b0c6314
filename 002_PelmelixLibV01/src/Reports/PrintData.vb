' Holds a named value with its page number and an optional formatter, and turns the value into
' printable text.
Imports Pelmelix.Lib.V01.Formatter

Namespace Reports
	Public Class PrintData

		Public Property Page As Int32
		Public Property Name As String
		Public Property Formatter As IFormatter

		Private _Value As Object
		Public Property Value As Object
			Get
				Return _Value
			End Get
			Set(value As Object)
				_Value = value
			End Set
		End Property

		''' <summary>
		''' Nothing gives an empty string, no Formatter falls back to the value's own ToString, and
		''' otherwise the formatter decides the text.
		''' </summary>
		Public Function GetText() As String
			If Value Is Nothing Then Return String.Empty
			If Formatter Is Nothing Then Return Value.ToString
			Return Formatter.Format(Value)
		End Function

	End Class
End Namespace
