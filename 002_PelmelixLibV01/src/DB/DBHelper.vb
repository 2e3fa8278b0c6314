' Maps stored connection names to ADO.NET provider factories and holds the shared helpers that
' turn query-building enums and CLR types into SQL fragments and DbType values. DBFactory keeps
' one shared cache of DbProviderFactory objects. Instance fills that cache lazily from the
' provider name recorded in DBStoredConnections and falls back to the SqlClient factory when none
' is recorded. Provider reads or writes that recorded name, and an empty connection name stands
' for the active connection. DBClause is the abstract base for SQL fragments such as DBConst and
' DBQueryBuilder, each of which renders itself through GetText.
Imports System.Data.Common

Namespace DB

#Region " CLASS: DBFactory"
	Public Class DBFactory
		''' <summary>
		''' Entries stay until ClearCache, so changing ProviderName for a connection that is already
		''' cached does not affect Instance until the cache is cleared.
		''' </summary>
		Private Shared FDBFactory As New Generic.SortedList(Of String, DbProviderFactory)

		''' <summary>
		''' The getter swallows any exception raised while looking up the entry and returns an empty
		''' string, so callers comparing it with provider names just get no match; the setter has no
		''' such guard.
		''' </summary>
		Public Shared Property Provider(Optional ByVal AConnectionName As String = "") As String
			Get
				Try
					If String.IsNullOrEmpty(AConnectionName) Then
						AConnectionName = DBStoredConnections.Instance().ActiveConnectionName
					End If
					Return DBStoredConnections.Instance().ConnectionSettingsCollection(AConnectionName).ProviderName
				Catch
					Return String.Empty
				End Try
			End Get
			Set(ByVal value As String)
				If String.IsNullOrEmpty(AConnectionName) Then
					AConnectionName = DBStoredConnections.Instance().ActiveConnectionName
				End If
				DBStoredConnections.Instance().ConnectionSettingsCollection(AConnectionName).ProviderName = value
			End Set
		End Property

		''' <summary>
		''' Makes the next Instance call for each name re-read its provider name from the stored
		''' connections.
		''' </summary>
		Public Shared Sub ClearCache()
			FDBFactory.Clear()
		End Sub

		Private Sub New()
			' no creation
		End Sub

		''' <summary>
		''' Example: if the active connection "Main" has an empty ProviderName, the first call
		''' caches the SqlClient factory under "Main", and later calls return it without reading the
		''' settings again. GetFactory throws ArgumentException for an unregistered invariant name,
		''' and nothing is cached in that case.
		''' </summary>
		Public Shared Function Instance(Optional ByVal AConnectionName As String = "") As DbProviderFactory
			If AConnectionName = "" Then
				AConnectionName = DBStoredConnections.Instance().ActiveConnectionName
			End If

			If Not FDBFactory.ContainsKey(AConnectionName) Then
				Dim LProviderName As String = ""
				' When the lookup yields Nothing, the name falls through to the default provider
				' below.
				If DBStoredConnections.Instance().ConnectionSettingsCollection(AConnectionName) IsNot Nothing Then
					LProviderName = DBStoredConnections.Instance().ConnectionSettingsCollection(AConnectionName).ProviderName
				End If
				If LProviderName = String.Empty Then
					LProviderName = "System.Data.SqlClient" 'Default value (standard SQL)
				End If
				FDBFactory.Add(AConnectionName, DbProviderFactories.GetFactory(LProviderName))
			End If

			Return FDBFactory(AConnectionName)

		End Function

		''' <summary>
		''' Returns True only when an active connection exists and has a non-empty provider name;
		''' the argument is not read and the cache is left unchanged.
		''' </summary>
		Public Shared Function Reload(ByVal ANewActiveConnectionName As String) As Boolean
			Dim LWasReloaded As Boolean = False
			Dim LProviderName As String = ""
			If DBStoredConnections.Instance().ActiveConnection IsNot Nothing Then
				LProviderName = DBStoredConnections.Instance().ActiveConnection.ProviderName
			End If
			If LProviderName <> String.Empty Then
				LWasReloaded = True
			End If
			Return LWasReloaded
		End Function


		''' <summary>
		''' Makes the same test as Reload but also caches the factory, keyed by the provider name
		''' itself rather than by a connection name.
		''' </summary>
		Public Shared Function ReloadFactory() As Boolean
			Dim LWasReloaded As Boolean
			Dim LProviderName As String = ""
			If DBStoredConnections.Instance().ActiveConnection IsNot Nothing Then
				LProviderName = DBStoredConnections.Instance().ActiveConnection.ProviderName
			End If
			If LProviderName <> String.Empty Then
				If Not FDBFactory.ContainsKey(LProviderName) Then
					FDBFactory.Add(LProviderName, DbProviderFactories.GetFactory(LProviderName))
				End If
				LWasReloaded = True
			End If
			Return LWasReloaded
		End Function

	End Class
#End Region

	Public MustInherit Class DBClause
		''' <summary>
		''' The open generic Nullable(Of ) is kept once so GetDbType can spot nullable types by a
		''' reference comparison.
		''' </summary>
		Private Shared FNullableType As Type = GetType(Nullable(Of ))
		Public MustOverride Function GetText() As String

		Protected Sub New()

		End Sub

		''' <summary>
		''' Each result has surrounding spaces so it can be concatenated directly; And and any
		''' unlisted value give AND.
		''' </summary>
		Public Shared Function LogicOperatorToString(ByVal ALogicOperator As LogicOperator) As String
			Select Case ALogicOperator
				Case LogicOperator.Or
					Return " OR "
				Case LogicOperator.Not
					Return " NOT "
				Case LogicOperator.AndNot
					Return " AND NOT "
				Case LogicOperator.OrNot
					Return " OR NOT "
				Case LogicOperator.Exists
					Return " EXISTS "
				Case Else
					Return " AND "
			End Select
		End Function

		''' <summary>
		''' Contains, Starts and Ends all map to LIKE; the query builder adds the % wildcards to the
		''' parameter value, not to the SQL text. Unlisted values give =.
		''' </summary>
		Public Shared Function CompareOperatorToString(ByVal AOperator As CompareOperator) As String
			Select Case AOperator
				Case CompareOperator.Different
					Return " <> "
				Case CompareOperator.Greater
					Return " > "
				Case CompareOperator.GreaterEquals
					Return " >= "
				Case CompareOperator.Less
					Return " < "
				Case CompareOperator.LessEquals
					Return " <= "
				Case CompareOperator.Contains, CompareOperator.Starts, CompareOperator.Ends
					Return " LIKE "
				Case CompareOperator.In
					Return " IN "
				Case CompareOperator.Is
					Return " IS "
				Case Else
					Return " = "
			End Select
		End Function

		''' <summary>
		''' The trailing space lets the caller append JOIN; anything other than Left or Right gives
		''' INNER.
		''' </summary>
		Public Shared Function JoinTypeToString(ByVal AJoinType As JoinType) As String
			Select Case AJoinType
				Case JoinType.Left
					Return "LEFT "
				Case JoinType.Right
					Return "RIGHT "
				Case Else
					Return "INNER "
			End Select
		End Function

		''' <summary>
		''' Example: Nullable(Of Integer) is unwrapped to Integer and gives DbType.Int32. Char gives
		''' StringFixedLength, and types whose TypeCode has no case, such as Guid or byte arrays,
		''' fall to String.
		''' </summary>
		Public Shared Function GetDbType(ByVal AType As Type) As DbType

			If AType.IsGenericType AndAlso AType.GetGenericTypeDefinition Is FNullableType Then AType = AType.GetGenericArguments.FirstOrDefault()
			Select Case Type.GetTypeCode(AType)
				Case TypeCode.Boolean
					Return DbType.Boolean
				Case TypeCode.SByte
					Return DbType.SByte
				Case TypeCode.Int16
					Return DbType.Int16
				Case TypeCode.Int32
					Return DbType.Int32
				Case TypeCode.Int64
					Return DbType.Int64
				Case TypeCode.Byte
					Return DbType.Byte
				Case TypeCode.Char
					Return DbType.StringFixedLength
				Case TypeCode.UInt16
					Return DbType.UInt16
				Case TypeCode.UInt32
					Return DbType.UInt32
				Case TypeCode.UInt64
					Return DbType.UInt64
				Case TypeCode.DateTime
					Return DbType.DateTime
				Case TypeCode.Single
					Return DbType.Single
				Case TypeCode.Double
					Return DbType.Double
				Case TypeCode.Decimal
					Return DbType.Decimal
				Case Else
					Return DbType.String
			End Select
		End Function
	End Class

End Namespace
