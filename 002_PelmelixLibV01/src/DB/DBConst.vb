Namespace DB

Public Class DBConst
	Inherits DBClause

	Property Value As Object

	Public Sub New(ByVal AValue As Object)
		Value = AValue
	End Sub

	''' <summary>
	''' Renders a literal into the SQL text itself. Nothing and DBNull give NULL, and quotes are
	''' doubled: O'Brien gives 'O''Brien'. Other types use the invariant culture, so 1.5 stays 1.5
	''' whatever the thread's culture.
	''' </summary>
	Public Overrides Function GetText() As String
		If Value Is Nothing OrElse DBNull.Value.Equals(Value) Then
			Return "NULL"
		End If
		Select Case Type.GetTypeCode(Value.GetType)
			Case TypeCode.[String]
				Return String.Format("'{0}'", Value.ToString().Replace("'", "''"))
			Case TypeCode.DateTime
				Return String.Format(Globalization.CultureInfo.InvariantCulture, "'{0:yyyy-MM-dd HH:mm:ss}'", Value)
			Case Else
				Return Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture)
		End Select
	End Function
End Class
End Namespace
