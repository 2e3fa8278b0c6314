Namespace DB

Public Class DBConst
	Inherits DBClause

	Property Value As Object

	Public Sub New(ByVal AValue As Object)
		Value = AValue
	End Sub

	''' <summary>
	''' Renders a literal into the SQL text itself. Nothing and DBNull give NULL, and quotes are
	''' doubled: O'Brien gives 'O''Brien'. Other types use ToString under the current culture.
	''' </summary>
	Public Overrides Function GetText() As String
		If Value Is Nothing OrElse DBNull.Value.Equals(Value) Then
			Return "NULL"
		End If
		Select Case Type.GetTypeCode(Value.GetType)
			Case TypeCode.[String]
				Return String.Format("'{0}'", Value.ToString().Replace("'", "''"))
			Case TypeCode.DateTime
				Return String.Format("'{0:yyyy-MM-dd HH:mm:ss}'", Value)
			Case Else
				Return Value.ToString()
		End Select
	End Function
End Class
End Namespace
