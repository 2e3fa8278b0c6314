' Wraps a connection, a select command, a data adapter and one named DataTable inside a DataSet,
' and adds a record-style cursor over that table. Each Fill overload writes SQL into the select
' command, either directly, from a DBQueryBuilder or through DBSelectCommandBuilder. DoFill then
' opens the connection if needed, fills the table and calls Initialize to reset the cursor. RowNo,
' BOF and EOF are shared state that navigation, Append, InsertAt, Delete and Locate move, and the
' Field properties read and write the row at RowNo. Constructors wire connection, command, adapter
' and table mapping in that order. Instances built without a connection name rebuild themselves
' when DBDaoManager raises ActiveConnectionChanged.
Imports System.ComponentModel
Imports System.Data.Common

Namespace DB
    Public Class DBDao
        Implements IDBNavigable


#Region "Class Private Fields"
        ''' <summary>
        ''' Transaction applied to the adapter's commands; ActiveConnectionChanged rolls it back if
        ''' the connection is open when the active connection switches.
        ''' </summary>
        Protected FTransaction As IDbTransaction
        Protected FConnection As IDbConnection
        ''' <summary>
        ''' Runs every fill, and the DataTableName setter rewrites its table mappings, so it must be
        ''' assigned before that setter runs.
        ''' </summary>
        Protected FDataAdapter As IDbDataAdapter
        Protected FSelectCommand As IDbCommand
        ''' <summary>
        ''' Holds the result table; DataTable looks it up here by FDataTableName, so replacing the
        ''' DataSet property changes what every cursor member reads.
        ''' </summary>
        Protected FDataSet As New DataSet
        Protected FDataTableName As String
        ''' <summary>
        ''' Invariant provider name that DoFill compares to choose its SQL Server date, Oracle
        ''' session and timeout handling.
        ''' </summary>
        Protected FProviderName As String
        Private FConnectionName As String = ""
        ''' <summary>
        ''' Initialize, DoNavigate and Delete set BOF and EOF; Append, InsertAt and the Locate
        ''' functions move RowNo without touching them.
        ''' </summary>
        Private FBOF As Boolean
        Private FEOF As Boolean
#End Region

#Region "Public Properties"
        Public Property Transaction As IDbTransaction
            Get
                Return FTransaction
            End Get
            Set(value As IDbTransaction)
                FTransaction = value
                ' Going through Connection first re-points every existing adapter command at the
                ' transaction's connection, then SetTransaction attaches the transaction. Setting
                ' Nothing keeps the current connection and clears the commands' transactions.
                If Not IsNothing(FTransaction) Then Connection = FTransaction.Connection
                SetTransaction(value)
            End Set
        End Property

        Public Property Connection As IDbConnection
            Get
                Return FConnection
            End Get
            Set(ByVal value As IDbConnection)
                SetConnection(value)
            End Set
        End Property

        ''' <summary>
        ''' Only commands already on the adapter are touched; a command attached to it later keeps
        ''' whatever connection it was built with.
        ''' </summary>
        Private Sub SetConnection(value As IDbConnection)
            FConnection = value
            If Not DataAdapter.SelectCommand Is Nothing Then DataAdapter.SelectCommand.Connection = value
            If Not DataAdapter.InsertCommand Is Nothing Then DataAdapter.InsertCommand.Connection = value
            If Not DataAdapter.UpdateCommand Is Nothing Then DataAdapter.UpdateCommand.Connection = value
            If Not DataAdapter.DeleteCommand Is Nothing Then DataAdapter.DeleteCommand.Connection = value
        End Sub

        Private Sub SetTransaction(value As IDbTransaction)
            FTransaction = value
            If Not DataAdapter.SelectCommand Is Nothing Then DataAdapter.SelectCommand.Transaction = value
            If Not DataAdapter.InsertCommand Is Nothing Then DataAdapter.InsertCommand.Transaction = value
            If Not DataAdapter.UpdateCommand Is Nothing Then DataAdapter.UpdateCommand.Transaction = value
            If Not DataAdapter.DeleteCommand Is Nothing Then DataAdapter.DeleteCommand.Transaction = value
        End Sub

        Public Property DataAdapter As IDbDataAdapter
            Get
                Return FDataAdapter
            End Get
            Set(ByVal value As IDbDataAdapter)
                FDataAdapter = value
            End Set
        End Property

        ''' <summary>
        ''' Fill overloads write SQL and parameters into this object, while DoFill executes
        ''' DataAdapter.SelectCommand. The constructors make them the same object, and setting this
        ''' property alone does not change the adapter.
        ''' </summary>
        Public Property SelectCommand() As IDbCommand
            Get
                Return FSelectCommand
            End Get
            Set(ByVal value As IDbCommand)
                FSelectCommand = value
            End Set
        End Property

        Public Property DataSet() As DataSet
            Get
                Return FDataSet
            End Get
            Set(ByVal value As DataSet)
                FDataSet = value
            End Set
        End Property

        ''' <summary>
        ''' Row at the cursor, indexed over Rows including rows marked Deleted; Nothing when the
        ''' table has no rows.
        ''' </summary>
        Public ReadOnly Property CurrentRow As DataRow
            Get
                If IsEmpty Then
                    Return Nothing
                Else
                    Return DataTable.Rows(RowNo)
                End If
            End Get
        End Property

        Public Property DataTableName() As String
            Get
                Return FDataTableName
            End Get
            Set(ByVal value As String)
                FDataTableName = value
                ' The adapter names its first result set "Table"; mapping that name to
                ' FDataTableName makes Fill load into a DataTable of this name, for example
                ' "Default" from the constructors.
                FDataAdapter.TableMappings.Clear()
                FDataAdapter.TableMappings.Add("Table", FDataTableName)
            End Set
        End Property

        ''' <summary>
        ''' On an empty table the getter returns Nothing and the setter does nothing; otherwise a
        ''' DBNull column reads back as Nothing.
        ''' </summary>
        Public Property Field(ByVal AFieldName As String) As Object
            Get
                If IsEmpty Then
                    Return Nothing
                Else
                    Dim FieldValue = DataTable.Rows(RowNo)(AFieldName)
                    If DBNull.Value.Equals(FieldValue) Then
                        Return Nothing
                    Else
                        Return FieldValue
                    End If
                End If
            End Get
            Set(ByVal value As Object)
                If IsEmpty Then Return
                DataTable.Rows(RowNo)(AFieldName) = value
            End Set
        End Property

        ''' <summary>
        ''' The typed accessors convert Field's result with VB's implicit conversion, so a DBNull
        ''' column reads as 0 here and in FieldAsInteger, as Date.MinValue in the date forms, and as
        ''' Nothing in FieldAsString.
        ''' </summary>
        Public Property FieldAsDecimal(ByVal AFieldName As String) As Decimal
            Get
                Return Field(AFieldName)
            End Get
            Set(ByVal value As Decimal)
                Field(AFieldName) = value
            End Set
        End Property

        Public Property FieldAsString(ByVal AFieldName As String) As String
            Get
                Return Field(AFieldName)
            End Get
            Set(ByVal value As String)
                Field(AFieldName) = value
            End Set
        End Property

        Public Property FieldAsInteger(ByVal AFieldName As String) As Integer
            Get
                Return Field(AFieldName)
            End Get
            Set(ByVal value As Integer)
                Field(AFieldName) = value
            End Set
        End Property

        Public Property FieldAsDate(ByVal AFieldName As String) As Date
            Get
                Return Field(AFieldName)
            End Get
            Set(ByVal value As Date)
                Field(AFieldName) = value
            End Set
        End Property

        ''' <summary>
        ''' Same conversion as FieldAsDate; both read and write a full Date value.
        ''' </summary>
        Public Property FieldAsDateTime(ByVal AFieldName As String) As Date
            Get
                Return Field(AFieldName)
            End Get
            Set(ByVal value As Date)
                Field(AFieldName) = value
            End Set
        End Property

        Public ReadOnly Property DataTable() As DataTable Implements IDBNavigable.DataTable
            Get
                ' When tables exist but none has this name, the Tables indexer also gives Nothing.
                If FDataSet.Tables.Count > 0 Then
                    Return FDataSet.Tables(FDataTableName)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property BOF() As Boolean Implements IDBNavigable.BOF
            Get
                Return FBOF
            End Get
        End Property

        Public ReadOnly Property EOF() As Boolean Implements IDBNavigable.EOF
            Get
                Return FEOF
            End Get
        End Property

        ''' <summary>
        ''' Counts every entry in Rows, so rows marked Deleted but not yet accepted still keep the
        ''' table non-empty.
        ''' </summary>
        Public ReadOnly Property IsEmpty() As Boolean Implements IDBNavigable.IsEmpty
            Get
                Return DataTable Is Nothing OrElse Not (DataTable.Rows.Count > 0)
            End Get
        End Property

        Public ReadOnly Property RowCount() As Long Implements IDBNavigable.RowCount
            Get
                If IsEmpty Then
                    Return 0
                Else
                    Return DataTable.Rows.Count
                End If
            End Get
        End Property

        ''' <summary>
        ''' Zero-based cursor index, -1 after a fill that returned no rows. It has no range check of
        ''' its own, so DoNavigate and the other callers keep it between 0 and RowCount - 1.
        ''' </summary>
        Public Property RowNo() As Long Implements IDBNavigable.RowNo
#End Region

#Region "Constuctors"
        ''' <summary>
        ''' With no connection name the instance uses the active stored connection and
        ''' re-initializes whenever DBDaoManager reports a new one.
        ''' </summary>
        Public Sub New(Optional ByVal AConnectionName As String = "")
            InitDBDao(AConnectionName)

            ' The check uses the type's name, and BindByName is set through late binding on CObj;
            ' it makes that command bind parameters by name rather than by position.
            If SelectCommand.[GetType]().FullName = "Oracle.DataAccess.Client.OracleCommand" Then CObj(SelectCommand).BindByName = True

            If AConnectionName.Equals("") Then AddHandler DBDaoManager.ActiveConnectionChanged, New DefaultConnectionChangedHandler(AddressOf ActiveConnectionChanged)
        End Sub

        ''' <summary>
        ''' Uses the given connection as is, without opening it; DoFill opens and closes it only if
        ''' it is closed.
        ''' </summary>
        Public Sub New(ByVal AConnection As IDbConnection, Optional ByVal AConnectionName As String = "")
            FConnectionName = AConnectionName
            FConnection = AConnection
            FSelectCommand = DBCommand.newCommand("", FConnection, FConnectionName)
            FDataAdapter = DBDataAdapter.newDataAdapter(FSelectCommand, FConnectionName)
            FProviderName = DBFactory.Provider(AConnectionName)
            DataTableName = "Default"
            If AConnectionName.Equals("") Then AddHandler DBDaoManager.ActiveConnectionChanged, New DefaultConnectionChangedHandler(AddressOf ActiveConnectionChanged)
        End Sub

        ''' <summary>
        ''' ATransaction must not be Nothing, because its Connection is read before any check. The
        ''' select command joins the transaction before the adapter wraps it.
        ''' </summary>
        Public Sub New(ByVal ATransaction As IDbTransaction, Optional ByVal AConnectionName As String = "")
            FConnectionName = AConnectionName
            FTransaction = ATransaction
            FConnection = ATransaction.Connection
            FSelectCommand = DBCommand.newCommand("", FConnection, FConnectionName)
            If Not IsNothing(FTransaction) Then FSelectCommand.Transaction = FTransaction
            FDataAdapter = DBDataAdapter.newDataAdapter(FSelectCommand, FConnectionName)
            FProviderName = DBFactory.Provider(AConnectionName)
            DataTableName = "Default"
            If AConnectionName.Equals("") Then AddHandler DBDaoManager.ActiveConnectionChanged, New DefaultConnectionChangedHandler(AddressOf ActiveConnectionChanged)
        End Sub

        ''' <summary>
        ''' Builds the connection, command and adapter straight from DbProviderFactories, using
        ''' AProviderName as the invariant name; the connection stays closed until DoFill.
        ''' </summary>
        Public Sub New(ByVal AConnectionString As String, ByVal AProviderName As String, Optional ByVal AConnectionName As String = "")
            FConnectionName = AConnectionName
            Dim factory = DbProviderFactories.GetFactory(AProviderName)
            FConnection = factory.CreateConnection()
            FConnection.ConnectionString = AConnectionString
            FSelectCommand = FConnection.CreateCommand()
            FDataAdapter = factory.CreateDataAdapter()
            FDataAdapter.SelectCommand = FSelectCommand
            FProviderName = AProviderName
            DataTableName = "Default"
            ' With the default empty name this instance also listens for active-connection
            ' changes, and the handler's InitDBDao then replaces the connection built here.
            If AConnectionName.Equals("") Then AddHandler DBDaoManager.ActiveConnectionChanged, New DefaultConnectionChangedHandler(AddressOf ActiveConnectionChanged)
        End Sub
#End Region

#Region "Initializations"
        ''' <summary>
        ''' Order matters: the command needs the connection, the adapter wraps the command, and
        ''' DataTableName needs the adapter. The DataSet, its rows and the cursor are left
        ''' unchanged.
        ''' </summary>
        Private Sub InitDBDao(ByVal AConnectionName As String)
            FConnectionName = AConnectionName
            FConnection = DBConnection.newCustomConnection(FConnectionName)
            FSelectCommand = DBCommand.newCommand("", FConnection, FConnectionName)
            FDataAdapter = DBDataAdapter.newDataAdapter(FSelectCommand, FConnectionName)
            FProviderName = DBFactory.Provider(AConnectionName)
            DataTableName = "Default"
        End Sub
#End Region

#Region "Event Handlers"
        ''' <summary>
        ''' A pending transaction is rolled back and an open connection closed before everything is
        ''' rebuilt for AConnectionName; a closed connection is simply replaced.
        ''' </summary>
        Protected Overridable Sub ActiveConnectionChanged(ByVal AConnectionName As String)
            If FConnection.State = ConnectionState.Open Then
                If FTransaction IsNot Nothing Then FTransaction.Rollback()
                FConnection.Close()
            End If
            InitDBDao(AConnectionName)
        End Sub
#End Region

#Region "DBNaviable Interface implementation"

        Public Overloads Sub Fill()
            DoFill()
        End Sub

        Public Overloads Sub Fill(ByVal AQuery As DBQueryBuilder)
            ' Text and parameters are both replaced, so nothing from an earlier fill carries over;
            ' a Nothing parameter list leaves the command with none.
            FSelectCommand.CommandText = AQuery.GetText()
            FSelectCommand.Parameters.Clear()

            Dim adoParameters = AQuery.GetParameters()

            If adoParameters IsNot Nothing Then
                For Each p As IDbDataParameter In adoParameters
                    FSelectCommand.Parameters.Add(p)
                Next p
            End If
            DoFill()
        End Sub

        Public Overloads Sub Fill(ByVal ACommandText As String)
            ' Only the text changes; parameters from an earlier Fill stay on the command.
            FSelectCommand.CommandText = ACommandText
            DoFill()
        End Sub

        Public Overloads Sub Fill(ByVal ATableName As String, ByVal AFields As String)
            ' This overload and the ones after it let DBSelectCommandBuilder write the command
            ' from table, field, key, join and ordering arguments, then run the same DoFill.
            DBSelectCommandBuilder.BuildSelectCommand(FSelectCommand, ATableName, AFields)
            DoFill()
        End Sub

        Public Overloads Sub Fill(ByVal ATableName As String, ByVal AFields As String, ByVal AOrderBy As String)
            DBSelectCommandBuilder.BuildSelectCommand(FSelectCommand, ATableName, AFields, AOrderBy)
            DoFill()
        End Sub

        Public Overloads Sub Fill(ByVal ATableName As String, ByVal AFields As String, ByVal AKeyFields As String, ByVal AKeyValues As Object())
            DBSelectCommandBuilder.BuildSelectCommand(FSelectCommand, ATableName, AFields, AKeyFields, AKeyValues)
            DoFill()
        End Sub

        Public Overloads Sub Fill(ByVal ATableName As String, ByVal AFields As String, ByVal AKeyFields As String, ByVal AKeyValues As Object(), ByVal AOrderBy As String)
            DBSelectCommandBuilder.BuildSelectCommand(FSelectCommand, ATableName, AFields, AKeyFields, AKeyValues, AOrderBy, "")
            DoFill()
        End Sub

        Public Overloads Sub Fill(ByVal AFields As String, ByVal AMasterTable As String, ByVal AJoinList As List(Of DBJoin))
            DBSelectCommandBuilder.BuildSelectCommand(FSelectCommand, AFields, AMasterTable, AJoinList)
            DoFill()
        End Sub

        Public Overloads Sub Fill(ByVal AFields As String, ByVal AMasterTable As String, ByVal AJoinList As List(Of DBJoin), ByVal AOrderBy As String)
            DBSelectCommandBuilder.BuildSelectCommand(FSelectCommand, AFields, AMasterTable, AJoinList, AOrderBy)
            DoFill()
        End Sub

        Public Overloads Sub Fill(ByVal AFields As String, ByVal AMasterTable As String, ByVal AKeyFields As String, ByVal AKeyValues As Object(), ByVal AJoinList As List(Of DBJoin))
            DBSelectCommandBuilder.BuildSelectCommand(FSelectCommand, AFields, AMasterTable, AKeyFields, AKeyValues, AJoinList, "")
            DoFill()
        End Sub

        Public Overloads Sub Fill(ByVal AFields As String, ByVal AMasterTable As String, ByVal AKeyFields As String, ByVal AKeyValues As Object(), ByVal AOrderBy As String, ByVal AJoinList As List(Of DBJoin))
            DBSelectCommandBuilder.BuildSelectCommand(FSelectCommand, AFields, AMasterTable, AKeyFields, AKeyValues, AOrderBy, AJoinList, "")
            DoFill()
        End Sub

        Public Overloads Sub Fill(ByVal AFields As String, ByVal AMasterTable As String, ByVal AMasterTableAlias As String, ByVal AJoinList As List(Of DBJoin))
            DBSelectCommandBuilder.BuildSelectCommand(FSelectCommand, AFields, AMasterTable, AMasterTableAlias, AJoinList)
            DoFill()
        End Sub

        Public Overloads Sub Fill(ByVal AFields As String, ByVal AMasterTable As String, ByVal AMasterTableAlias As String, ByVal AKeyFields As String, ByVal AKeyValues As Object(), ByVal AJoinList As List(Of DBJoin))
            DBSelectCommandBuilder.BuildSelectCommand(FSelectCommand, AFields, AMasterTable, AMasterTableAlias, AKeyFields, AKeyValues, AJoinList, "")
            DoFill()
        End Sub

        Public Overloads Sub Fill(ByVal AFields As String, ByVal AMasterTable As String, ByVal AMasterTableAlias As String, ByVal AKeyFields As String, ByVal AKeyValues As Object(), ByVal AOrderBy As String, ByVal AJoinList As List(Of DBJoin))
            DBSelectCommandBuilder.BuildSelectCommand(FSelectCommand, AFields, AMasterTable, AMasterTableAlias, AKeyFields, AKeyValues, AOrderBy, AJoinList, "")
            DoFill()
        End Sub

        Public Sub OpenEmptyTable(ByVal ATableName As Object)
            ' WHERE 0 = 1 returns no rows, but the adapter still builds the table's columns,
            ' giving an empty table that Append can use. ATableName goes into the SQL text exactly
            ' as given.
            FSelectCommand.CommandText = "SELECT * FROM " & ATableName & " WHERE 0 = 1"
            DoFill()
        End Sub

        ''' <summary>
        ''' Cursor reset after each fill: row 0 with BOF set and EOF clear, or -1 with both flags
        ''' set when no rows came back.
        ''' </summary>
        Private Sub Initialize()
            FBOF = True
            If IsEmpty Then
                RowNo = -1
                FEOF = True
            Else
                RowNo = 0
                FEOF = False
            End If
        End Sub

        Private Sub DoFill()
            Dim openConnection As Boolean = False
            ' Clearing keeps the columns but stops the new fill from adding to or merging with the
            ' rows of the previous one.
            If FDataSet.Tables(FDataTableName) IsNot Nothing Then FDataSet.Tables(FDataTableName).Clear()

            ' For the SQL Server providers, a DateTime.MinValue parameter becomes
            ' SqlDateTime.MinValue, the earliest value the server's datetime type can hold.
            If ("System.Data.SqlClient").Equals(FProviderName) OrElse ("System.Data.SqlServerCe.3.5").Equals(FProviderName) Then

                For Each parameter As IDbDataParameter In FSelectCommand.Parameters

                    If DateTime.MinValue.Equals(parameter.Value) Then
                        parameter.Value = SqlTypes.SqlDateTime.MinValue.Value
                    End If
                Next parameter
            End If
            Try
                ' openConnection records that this call opened the connection, so Finally closes
                ' only in that case. A connection the caller opened, for example for a
                ' transaction, stays open.
                If FConnection.State = ConnectionState.Closed Then
                    openConnection = True
                    FConnection.Open()

                    ' Each connection this method opens on the Oracle providers gets session
                    ' settings for case-insensitive sorting and linguistic comparison, so text
                    ' ordering and matching in the query ignore case.
                    If ("System.Data.OracleClient").Equals(FProviderName) OrElse ("Oracle.DataAccess.Client").Equals(FProviderName) OrElse ("Oracle.ManagedDataAccess.Client").Equals(FProviderName) Then
                        Dim InitOraCommand As IDbCommand = DBCommand.newCommand("", FConnection, FConnectionName)
                        InitOraCommand.CommandText = "ALTER SESSION set NLS_SORT=BINARY_CI"
                        InitOraCommand.ExecuteNonQuery()
                        InitOraCommand.CommandText = "ALTER SESSION set NLS_COMP=LINGUISTIC"
                        InitOraCommand.ExecuteNonQuery()
                    End If
                End If

                ' SQL Server Compact keeps its default timeout; every other provider gets 1000
                ' seconds.
                If ("System.Data.SqlServerCe.3.5").Equals(FProviderName) Then
                Else
                    FDataAdapter.SelectCommand.CommandTimeout = 1000
                End If


                ' Fill runs the adapter's SelectCommand and loads the results through the "Table"
                ' mapping into FDataTableName; Initialize then places the cursor.
                FDataAdapter.Fill(FDataSet)
                Initialize()
            Finally
                If openConnection Then
                    FConnection.Close()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Moves the cursor by AMoveBy and clamps it; an empty table is ignored. BOF is set
        ''' whenever the cursor lands on row 0, but EOF only after a step past the last row. With 3
        ''' rows at row 1, NextRow gives row 2 with EOF clear, and a second NextRow reaches 3, sets
        ''' EOF and falls back to 2.
        ''' </summary>
        Private Sub DoNavigate(ByVal AMoveBy As Long)
            If IsEmpty Then
                Exit Sub
            End If

            RowNo += AMoveBy
            FBOF = RowNo <= 0
            If FBOF Then
                RowNo = 0
            End If

            FEOF = RowNo >= RowCount
            If FEOF Then
                RowNo = RowCount - 1
            End If
        End Sub

        Public Sub PriorRow() Implements IDBNavigable.PriorRow
            DoNavigate(-1)
        End Sub

        Public Sub NextRow() Implements IDBNavigable.NextRow
            DoNavigate(1)
        End Sub

        Public Sub FirstRow() Implements IDBNavigable.FirstRow
            ' Steps to -1, so DoNavigate clamps to row 0 and sets BOF; from row 2 the move is -3.
            DoNavigate(-(RowNo + 1))
        End Sub

        Public Sub LastRow() Implements IDBNavigable.LastRow
            ' Steps to RowCount, one past the end: with 5 rows at row 1 the move is 4, EOF is set
            ' and RowNo ends at 4.
            DoNavigate(RowCount - RowNo)
        End Sub

        Public Overloads Sub Append()
            ' Needs an existing table from a Fill or OpenEmptyTable, since NewRow takes its
            ' columns from it. The new row becomes current, and BOF and EOF are left as they were.
            Dim row As DataRow = DataTable.NewRow
            Append(row)
        End Sub

        Public Overloads Sub Append(ByRef ADataRow As DataRow)
            DataTable.Rows.Add(ADataRow)
            RowNo = RowCount - 1
        End Sub

        Public Overloads Sub InsertAt(ByVal APos As Integer)
            Dim row As DataRow = DataTable.NewRow
            InsertAt(row, APos)
        End Sub

        Public Overloads Sub InsertAt(ByRef ADataRow As DataRow, ByVal APos As Integer)
            ' The row goes in at APos and becomes current; rows from APos onward move down by one.
            DataTable.Rows.InsertAt(ADataRow, APos)
            RowNo = APos
        End Sub

        Public Sub Delete()
            Dim row As DataRow = CurrentRow
            ' DataRow.Delete marks the row Deleted, so a later adapter update sends its DELETE; a
            ' row appended since the last update leaves the table at once. The cursor keeps its
            ' index, moving back to the last row with EOF set when the table got shorter.
            row.Delete()
            ' The table empties only when the removed row was new; the cursor then returns to -1
            ' with both flags set, as after an empty fill.
            If IsEmpty Then
                RowNo = -1
                FBOF = True
                FEOF = True
            Else
                If RowNo > RowCount - 1 Then
                    RowNo = RowCount - 1
                    FEOF = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Linear scan from the first row that stops at the first match and makes it current. Rows
        ''' marked Deleted are skipped because their values cannot be read, and DBNull never
        ''' matches. Values are compared with VB's late-bound =, so the runtime types of both sides
        ''' decide the comparison. With no match it returns False and leaves the cursor and flags
        ''' unchanged.
        ''' </summary>
        Public Overloads Function Locate(ByVal AKeyField As String, ByVal AKeyValue As Object) As Boolean
            Dim Result As Boolean = False
            Dim RowIndex As Long = 0

            While RowIndex < RowCount And Not Result
                Select Case DataTable.Rows(RowIndex).RowState
                    Case DataRowState.Deleted
                        RowIndex += 1
                    Case Else
                        Dim TempValue As Object = DataTable.Rows(RowIndex).Item(AKeyField)
                        If TempValue IsNot System.DBNull.Value Then
                            If TempValue = AKeyValue Then
                                Result = True
                                RowNo = RowIndex
                            End If
                        End If
                        RowIndex += 1
                End Select
            End While
            Return Result
        End Function

        ''' <summary>
        ''' AKeyFields lists field names separated by ";", matched by position against AKeyValues,
        ''' which needs at least as many entries. For "Id;Code" with {5, "A"}, a row matches when Id
        ''' = 5 and Code = "A". As in the single-field form, a DBNull field never matches.
        ''' </summary>
        Public Overloads Function Locate(ByVal AKeyFields As String, ByVal AKeyValues As Object()) As Boolean
            Dim Result As Boolean = False
            Dim RowIndex As Long = 0

            Dim TempValue As Object
            Dim i As Integer
            Dim RecCount As Integer = 0

            Dim Ar() As String = Split(AKeyFields, ";")

            ' Num is the count of names, so "Id;Code" gives 2.
            Dim Num = UBound(Ar) + 1

            While RowIndex < RowCount And Not Result

                Select Case DataTable.Rows(RowIndex).RowState
                    Case DataRowState.Deleted
                        RowIndex += 1
                    Case Else
                        RecCount = 0
                        For i = 0 To Num - 1
                            TempValue = DataTable.Rows(RowIndex).Item(Ar(i))
                            ' The first field that differs, or is DBNull, ends the check for this row.
                            If TempValue IsNot System.DBNull.Value AndAlso TempValue = AKeyValues(i) Then
                                RecCount += 1
                            Else
                                Exit For
                            End If
                        Next

                        ' A row with Id = 5 and Code = "B" stops at RecCount 1, fails this test,
                        ' and the scan moves on.
                        If RecCount = Num Then
                            Result = True
                            RowNo = RowIndex
                        End If
                        RowIndex += 1

                End Select
            End While
            Return Result
        End Function

        Public Function LocateByKey(ByVal ParamArray AKeyValues() As Object) As Boolean
            ' Rows.Find searches on the table's PrimaryKey, which must be set, with values given
            ' in key-column order. A miss returns Nothing, which IndexOf turns into -1.
            Dim APos As Long = DataTable.Rows.IndexOf(DataTable.Rows.Find(AKeyValues))
            If APos >= 0 Then
                RowNo = APos
                Return True
            Else
                Return False
            End If
        End Function
#End Region

    End Class

End Namespace
