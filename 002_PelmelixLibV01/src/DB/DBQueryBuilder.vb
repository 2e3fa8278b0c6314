' Builds a SELECT statement from lists of fields, joins, filters, groups and sorts, together with
' the matching DbParameter list, for the provider of a chosen connection. Callers fill the lists
' through the Add methods, then call GetText for the SQL and GetParameters for the values. Filters
' render as placeholders made of the provider's parameter prefix and each filter's ID, and
' GetParameters walks the filter tree the same way, so the names line up. Construction fixes the
' provider factory, the prefix and two dialect flags. A subselect nests a second builder whose
' text and parameters are merged into the outer ones.
Imports System.Data.Common
Imports System.Text
Imports System.Configuration


Namespace DB

#Region " CLASS: DBQueryBuilder"
	Public Class DBQueryBuilder
		Inherits DBClause

		''' <summary>
		''' This prefix is used both for placeholders in the WHERE text and for DbParameter names,
		''' which keeps the two in step.
		''' </summary>
		Private FParamChar As String
		Private FConnectionStringSettings As ConnectionStringSettings
		Private FDbProviderFactory As DbProviderFactory
		''' <summary>
		''' Set for the OLE DB and Jet provider names; BuildJoinText then wraps each join in
		''' parentheses.
		''' </summary>
		Private FNestedJoins As Boolean
		''' <summary>
		''' Set for the Oracle provider names; Initialize then strips the AS keyword from the main
		''' table name.
		''' </summary>
		Private FSkipAliasKeyword As Boolean
		Private FSorts As New Generic.List(Of DBSort)
		''' <summary>
		''' When not empty, these fields replace the non-aggregate Fields in the select list and
		''' also feed GROUP BY.
		''' </summary>
		Private FGroups As New Generic.List(Of DBField)

		Public ReadOnly Property Joins As New Generic.List(Of DBJoinClause)
		Public ReadOnly Property Filters As New Generic.List(Of DBFilter)
		Public ReadOnly Property Fields As New Generic.List(Of DBField)
		Property TableName As String

		Public Function AddFilter(ByVal AFieldName As String, ByVal AValue As Object, Optional ByVal ACompareType As CompareOperator = CompareOperator.Equals, Optional ByVal ALogicOperator As LogicOperator = LogicOperator.And) As DBFilter
			Return AddFilter(New DBFilter(AFieldName, AValue, ACompareType, ALogicOperator))
		End Function

		Public Function AddFilter(ByVal AFieldName As String, ByVal ASubSelect As DBQueryBuilder, Optional ByVal ACompareType As CompareOperator = CompareOperator.Equals, Optional ByVal ALogicOperator As LogicOperator = LogicOperator.And) As DBFilter
			Return AddFilter(New DBFilter(AFieldName, ASubSelect, ACompareType, ALogicOperator))
		End Function

		''' <summary>
		''' Filters render in insertion order, and the first one gets no connecting operator unless
		''' it is Not.
		''' </summary>
		Public Function AddFilter(ByVal AFilter As DBFilter) As DBFilter ' Aceast metoda accept filtre avnsate
			Filters.Add(AFilter)
			Return AFilter
		End Function

		Public Function AddField(ByVal AFieldName As String, Optional ByVal AAlias As String = Nothing) As DBField
			Return AddField(AFieldName, AggregateFunction.None, AAlias)
		End Function

		Public Function AddField(ByVal AFieldName As String, ByVal AFunction As AggregateFunction, Optional ByVal AAlias As String = Nothing) As DBField
			Dim LField As New DBField(AFieldName, AFunction, AAlias)
			Fields.Add(LField)
			Return LField
		End Function

		Public Function AddField(ByVal AExpression As DBClause, ByVal AAlias As String) As DBField
			Dim LField As New DBField(AExpression, AAlias)
			Fields.Add(LField)
			Return LField
		End Function

		Public Function AddSort(ByVal ADBSort As DBSort) As DBSort
			FSorts.Add(ADBSort)
			Return ADBSort
		End Function

		Public Function AddSort(ByVal AFieldName As String, Optional ByVal ADesc As Boolean = False) As DBSort
			Dim LSort As New DBSort(AFieldName, ADesc)
			FSorts.Add(LSort)
			Return LSort
		End Function

		Public Function AddGroup(ByVal AFieldName As String, Optional ByVal AAlias As String = Nothing) As DBField
			Return AddGroup(AFieldName, AggregateFunction.None, AAlias)
		End Function

		Public Function AddGroup(ByVal AFieldName As String, ByVal AFunction As AggregateFunction, Optional ByVal AAlias As String = Nothing) As DBField
			Dim LGroup As New DBField(AFieldName, AFunction, AAlias)
			FGroups.Add(LGroup)
			Return LGroup
		End Function

		''' <summary>
		''' Joins the main table to ARightTableName on a column that has the same name on both
		''' sides; TableName is read at call time, so set it first.
		''' </summary>
		Public Function AddJoin(ByVal ARightTableName As String, ByVal AField As String, Optional ByVal AJoinType As JoinType = JoinType.Inner, Optional ByVal ACompareType As CompareOperator = CompareOperator.Equals, Optional ByVal ARightTableAlias As String = Nothing) As DBJoinClause
			Return AddJoin(TableName, ARightTableName, AField, AField, AJoinType, ACompareType, ARightTableAlias)
		End Function

		Public Function AddJoin(ByVal ARightTableName As String, ByVal AFieldLeft As String, ByVal AFieldRight As String, Optional ByVal AJoinType As JoinType = JoinType.Inner, Optional ByVal ACompareType As CompareOperator = CompareOperator.Equals, Optional ByVal ARightTableAlias As String = Nothing) As DBJoinClause
			Return AddJoin(TableName, ARightTableName, AFieldLeft, AFieldRight, AJoinType, ACompareType, ARightTableAlias)
		End Function

		''' <summary>
		''' The join starts with one condition added with And; more conditions can be added on the
		''' returned clause.
		''' </summary>
		Public Function AddJoin(ByVal ALeftTableName As String, ByVal ARightTableName As String, ByVal AFieldLeft As String, ByVal AFieldRight As String, Optional ByVal AJoinType As JoinType = JoinType.Inner, Optional ByVal ACompareType As CompareOperator = CompareOperator.Equals, Optional ByVal ARightTableAlias As String = Nothing) As DBJoinClause
			Dim newJoin As New DBJoinClause(ARightTableName, ALeftTableName, AJoinType, ARightTableAlias)
			newJoin.AddCondition(AFieldLeft, AFieldRight, ACompareType, LogicOperator.And)

			Joins.Add(newJoin)
			Return newJoin
		End Function

		Public Function AddJoin(ByVal AJoin As DBJoinClause) As DBJoinClause
			Joins.Add(AJoin)
			Return AJoin
		End Function

		Public Sub ClearFilters()
			Me.Filters.Clear()
		End Sub

		Public Sub ClearSorts()
			FSorts.Clear()
		End Sub

		Public Sub ClearFields()
			Me.Fields.Clear()
		End Sub

		Public Sub ClearJoins()
			Me.Joins.Clear()
		End Sub

		Public Sub ClearGroups()
			FGroups.Clear()
		End Sub

		Public Sub ClearAll()
			Me.ClearFields()
			Me.ClearFilters()
			Me.ClearGroups()
			Me.ClearJoins()
			Me.ClearSorts()
		End Sub

		Public Sub New()
			Initialize()
		End Sub

		Public Sub New(ByVal AMainTableName As String)
			TableName = AMainTableName
			Initialize()
		End Sub

		Public Sub New(ByVal AConnectionName As String, ByVal AMainTableName As String)
			TableName = AMainTableName
			Initialize(AConnectionName)
		End Sub

		''' <summary>
		''' Unlike the other constructors, this one skips Initialize, so both dialect flags stay
		''' False and paramChar gets an empty name. The factory still comes from DBFactory for
		''' AConnectionName, not from AProviderName.
		''' </summary>
		Public Sub New(ByVal AConnectionString As String, ByVal AProviderName As String, ByVal AMainTableName As String, Optional ByVal AConnectionName As String = "Default")
			TableName = AMainTableName
			FConnectionStringSettings = New ConnectionStringSettings(AConnectionName, AConnectionString, AProviderName)
			FDbProviderFactory = DBFactory.Instance(AConnectionName)
			FParamChar = DBDataParameter.paramChar("")
		End Sub

		''' <summary>
		''' TableName must already be set, because the AS stripping reads it.
		''' </summary>
		Private Sub Initialize(Optional ByVal AConnectionName As String = "")
			FDbProviderFactory = DBFactory.Instance(AConnectionName)
			' Both flags follow the provider of AConnectionName (the active connection when empty).
			FNestedJoins = DBFactory.Provider(AConnectionName).Equals("System.Data.OleDb") OrElse (DBFactory.Provider(AConnectionName).Equals("Microsoft.Jet.OLEDB.4.0"))
			FSkipAliasKeyword = (DBFactory.Provider(AConnectionName).Equals("System.Data.OracleClient") OrElse DBFactory.Provider(AConnectionName).Equals("Oracle.ManagedDataAccess.Client")) OrElse DBFactory.Provider(AConnectionName).Equals("Oracle.DataAccess.Client")
			If FSkipAliasKeyword AndAlso TableName IsNot Nothing Then
				' Example: "Orders AS o" becomes "Orders o"; only these four casings with single
				' spaces are replaced.
				TableName = TableName.Replace(" AS ", " ").Replace(" As ", " ").Replace(" as ", " ").Replace(" aS ", " ")
			End If
			FParamChar = DBDataParameter.paramChar(AConnectionName)
		End Sub

		''' <summary>
		''' Example: with Fields SUM(Amount) and Name and a group on Region, the list is the SUM
		''' field's text followed by Region's, and Name is dropped. With no fields the list is "*".
		''' </summary>
		Public Function BuildFieldText() As String
			Dim LResult As String
			If Fields.Count = 0 Then
				LResult = "*"
			Else
				Dim LFirst As Boolean = True
				Dim LFieldText As String = String.Empty
				Dim LIsAggregate As Predicate(Of DBField) = Function(f As DBField) f.AggregateFunction <> AggregateFunction.None
				If FGroups.Count > 0 Then
					'meaning that we are doing group by - so all other fields should appear in a Aggregate
					For Each AggregateField As DBField In Fields.FindAll(LIsAggregate)
						LFieldText &= IIf(LFirst, String.Empty, ", ") & AggregateField.GetText()
						LFirst = False
					Next
					For Each Field As DBField In FGroups
						LFieldText &= IIf(LFirst, String.Empty, ", ") & Field.GetText()
						LFirst = False
					Next
				Else
					For Each Field As DBField In Fields
						LFieldText &= IIf(LFirst, String.Empty, ", ") & Field.GetText()
						LFirst = False
					Next
				End If

				LResult = LFieldText
			End If

			Return LResult
		End Function

		''' <summary>
		''' Only each group's FieldName is used, so an alias or function on a group field appears in
		''' the select list but not in GROUP BY.
		''' </summary>
		Public Function BuildGroupByText() As String
			Dim LGroupTemplate As String
			If FGroups.Count > 0 Then
				LGroupTemplate = "GROUP BY {0}"
			Else
				Return String.Empty
			End If

			Dim LGroupByFieldList As String = String.Empty
			Dim LFirstGroup As Boolean = True
			For Each Field As DBField In FGroups
				LGroupByFieldList &= IIf(LFirstGroup, String.Empty, ", ") & Field.FieldName
				LFirstGroup = False
			Next

			Return String.Format(LGroupTemplate, LGroupByFieldList)
		End Function

		Public Function BuildOrderByText() As String
			If FSorts.Count = 0 Then Return String.Empty

			Dim LSortList As String = String.Empty
			Dim LFirst As Boolean = True
			For Each Field As DBSort In FSorts
				LSortList &= IIf(LFirst, String.Empty, ", ") & Field.FieldName & IIf(Field.Desc, " DESC ", String.Empty)
				LFirst = False
			Next

			Return String.Format("ORDER BY {0}", LSortList)
		End Function

		''' <summary>
		''' Example: filters a (And) and b (Or) give "WHERE (a) OR (b)", while a first filter with
		''' Not gives "WHERE  NOT (a)". Apart from that case, the first filter's operator is
		''' ignored.
		''' </summary>
		Public Function BuildWhereText() As String
			If Filters.Count = 0 Then Return String.Empty

			Dim LResult As String = "WHERE "
			Dim LOpTxt As String = String.Empty
			For i As Integer = 0 To Filters.Count - 1
				Dim filter As DBFilter = Filters(i)
				If i > 0 OrElse filter.LogicOperator = LogicOperator.Not Then
					LOpTxt = LogicOperatorToString(filter.LogicOperator)
				Else
					LOpTxt = String.Empty
				End If
				LResult &= LOpTxt & "(" & Me.BuildWherePart(filter) & ")"
			Next

			Return LResult
		End Function

		''' <summary>
		''' Renders one filter recursively. A filter with children renders only its children, each
		''' in parentheses and joined by their own operators, and its own field and value are
		''' ignored.
		''' </summary>
		Private Function BuildWherePart(ByVal ADBFilter As DBFilter) As String
			Dim LSubFilters As String = String.Empty
			If ADBFilter.Filters IsNot Nothing AndAlso ADBFilter.Filters.Count > 0 Then
				'the filter has filters
				For i As Integer = 0 To ADBFilter.Filters.Count - 1
					Dim filter As DBFilter = ADBFilter.Filters(i)
					Dim LLogOpTxt As String
					If i > 0 OrElse filter.LogicOperator = LogicOperator.Not Then
						LLogOpTxt = LogicOperatorToString(filter.LogicOperator)
					Else
						LLogOpTxt = String.Empty
					End If
					LSubFilters &= LLogOpTxt & "(" & Me.BuildWherePart(filter) & ")"
				Next
			End If
			If Not String.IsNullOrEmpty(LSubFilters) Then
				'there were filters so we return subfilters
				Return LSubFilters
			End If
			' With no value and no subselect the filter becomes IS NULL, or NOT field IS NULL for
			' Different; InsertNewParameter adds no parameter for it.
			If ADBFilter.SubSelect Is Nothing AndAlso ADBFilter.Value Is Nothing Then
				' if the filter has no subselect or value => IS NULL or IS NOT NULL
				Return If(ADBFilter.CompareType = CompareOperator.Different, " NOT ", " ") & ADBFilter.FieldName & " IS NULL "
			End If
			Dim LTmpl As String = "{0} {1} {2}"
			Dim LOper As String = CompareOperatorToString(ADBFilter.CompareType)

			' A DBField value compares two columns directly, with no parameter.
			If TypeOf ADBFilter.Value Is DBField Then
				Return String.Format(LTmpl, ADBFilter.FieldName, LOper, CType(ADBFilter.Value, DBField).GetText)
			End If
			Dim LParam As String = FParamChar + ADBFilter.ID
			If ADBFilter.SubSelect IsNot Nothing Then
				LParam = "(" + ADBFilter.SubSelect.GetText() + ")"
			ElseIf ADBFilter.CompareType = CompareOperator.[In] Then
				Dim LParams As String = String.Empty
				Dim LFirst As Boolean = True
				Dim LNdx As Integer = 0
				Dim E As IEnumerable = TryCast(ADBFilter.Value, IEnumerable)
				If E IsNot Nothing Then
					For Each ValueItem As Object In E
						LParams &= IIf(LFirst, String.Empty, ", ") & LParam & "_" & LNdx.ToString()
						LFirst = False
						LNdx += 1
					Next
					' An empty collection matches no row; "IN ()" is no valid SQL.
					If LFirst Then Return " 1 = 0 "
				End If
				LParam = String.Format("({0})", LParams)
			End If

			Return String.Format(LTmpl, ADBFilter.FieldName, LOper, LParam)
		End Function

		''' <summary>
		''' With nested joins each pass wraps everything built so far, giving the shape ((T J1) J2)
		''' for two joins.
		''' </summary>
		Private Function BuildJoinText(ByVal ATableName As String) As String
			Dim LJRBuilder As New StringBuilder()

			LJRBuilder.Append(ATableName)
			LJRBuilder.Append(" ")
			For Each Jn As DBJoinClause In Joins
				If FNestedJoins Then
					LJRBuilder.Insert(0, "(")
				End If

				LJRBuilder.Append(Jn.GetText())

				If FNestedJoins Then
					LJRBuilder.Append(")")
				End If
			Next
			Return LJRBuilder.ToString()
		End Function

		''' <summary>
		''' Empty parts leave extra spaces inside the statement; only the ends are trimmed.
		''' </summary>
		Public Overrides Function GetText() As String
			Return String.Format("SELECT {0} FROM {1} {2} {3} {4}", _
								 BuildFieldText(), _
								 BuildJoinText(TableName), _
								 BuildWhereText(), _
								 BuildGroupByText(), _
								 BuildOrderByText()).Trim
		End Function

		Public Function GetParameters() As List(Of DbParameter)
			' Parameters of joins whose Expression is a nested builder come first, followed by the
			' filter parameters in filter order.
			Dim LParamList As List(Of DbParameter) = Joins.Select(Function(j As DBJoinClause) j.Expression).OfType(Of DBQueryBuilder).SelectMany(Function(j As DBQueryBuilder) j.GetParameters()).ToList()
			If Filters.Count = 0 Then Return LParamList

			For Each DBFilter As DBFilter In Filters
				CreateParameters(DBFilter, LParamList)
			Next

			Return LParamList
		End Function

		''' <summary>
		''' Mirrors BuildWherePart: parent filters only recurse into their children, subselects
		''' contribute their own parameters, and IN filters yield one parameter per item.
		''' </summary>
		Private Sub CreateParameters(ByVal ADBFilter As DBFilter, ByVal AParamList As List(Of DbParameter))
			If ADBFilter.Filters IsNot Nothing AndAlso ADBFilter.Filters.Count > 0 Then
				'the filter has filters
				For Each filter As DBFilter In ADBFilter.Filters
					CreateParameters(filter, AParamList)
				Next
			Else 'if it is not a filter then is a simple filter
				If ADBFilter.SubSelect IsNot Nothing Then
					'we will treat subselect parameters like a simple filter
					AParamList.AddRange(ADBFilter.SubSelect.GetParameters())
				Else
					If ADBFilter.CompareType <> CompareOperator.[In] Then
						InsertNewParameter(ADBFilter, AParamList)
					Else
						Dim E As IEnumerable = TryCast(ADBFilter.Value, IEnumerable)
						If E Is Nothing Then
							Return
						End If
						Dim I As Integer = 0
						Dim LParamPrefix As String = ADBFilter.ID
						For Each ValueItem As Object In E
							' Value is swapped to each item in turn so InsertNewParameter can type
							' and name it, then restored to the collection so the filter still
							' renders.
							ADBFilter.Value = ValueItem
							InsertNewParameter(ADBFilter, AParamList, I)
							I += 1
						Next
						ADBFilter.Value = E
					End If
				End If
			End If
		End Sub

		Private Function CreateParameter(ByVal AParameterName As String, ByVal ADbType As DbType, Optional ByVal AParameterValue As Object = Nothing) As DbParameter
			Dim LParam As DbParameter = FDbProviderFactory.CreateParameter()

			LParam.ParameterName = FParamChar + AParameterName
			LParam.DbType = ADbType
			LParam.Value = AParameterValue
			' For string parameters, Size is set to the length of the value.
			If (ADbType = DbType.[String]) Then
				LParam.Size = AParameterValue.ToString().Length
			End If

			Return LParam
		End Function

		Private Sub InsertNewParameter(ByVal ADBFilter As DBFilter, ByVal AParamList As List(Of DbParameter), Optional ByVal AParamNdx As Integer = -1)
			' Nothing, which renders as IS NULL, and DBField values, which render as columns, have
			' no placeholder, so no parameter is added for them.
			If ADBFilter.Value Is Nothing OrElse TypeOf ADBFilter.Value Is DBField Then
				Exit Sub
			End If
			' A parameter already in the list under this filter's name is not added again.
			If Not (AParamList.Exists(Function(p) p.ParameterName = FParamChar & ADBFilter.ID)) Then
				' The wildcards are written into the filter's own Value, so after the call a
				' Contains filter on "ab" holds "%ab%".
				If TypeOf ADBFilter.Value Is String Then
					Select Case ADBFilter.CompareType
						Case CompareOperator.Contains
							ADBFilter.Value = String.Format("%{0}%", ADBFilter.Value)
						Case CompareOperator.Starts
							ADBFilter.Value = String.Format("{0}%", ADBFilter.Value)
						Case CompareOperator.Ends
							ADBFilter.Value = String.Format("%{0}", ADBFilter.Value)
						Case Else
					End Select
				End If
				' The "_index" suffix is added only for IN items, which matches the placeholders
				' built in BuildWherePart.
				AParamList.Add(CreateParameter(ADBFilter.ID & IIf(AParamNdx > -1, "_" & AParamNdx.ToString(), String.Empty), GetDbType(ADBFilter.Value.GetType()), ADBFilter.Value))
			End If
		End Sub

	End Class
#End Region

End Namespace
