' Builds SQL text and ADO.NET parameters from field lists separated by ";" (commas are also
' accepted in several places), and also reads, copies and compares DataRow values. Key-field lists
' go through BuildFilter and BuildWhere into the INSERT, UPDATE, DELETE and SELECT builders. Their
' placeholders are the DBDataParameter.paramChar prefix plus the field name with dots turned into
' underscores, the same naming BuildCommandParameters gives the parameters, so text and parameters
' match when both get the same list in the same order. The date, substring and null helpers read
' DBFactory.Provider on every call and emit that provider's SQL function syntax. The rest holds a
' concurrency check against the database, a distinct filter over a DataTable and a one-shot
' command runner.
Imports System.Data.DataRow
Imports System.Data

Namespace DB
''' <summary>
''' Every member is Shared and the class keeps no fields, so calls share no state beyond what
''' DBFactory, DBDao and DBDataParameter hold.
''' </summary>
Public Class DBUtils

    ''' <summary>
    ''' Cria uma string de campos separados por ";", para todas colunas de uma coleção
    ''' </summary>
    Public Shared Function GetFieldNamesFromColumns(ByVal AColumns As DataColumnCollection) As String
        ' Joins the column names in collection order with ";", the list format the builders below
        ' split on. Columns ID and NOME give "ID;NOME".
        Dim I As Integer
        Dim LFields As String = ""
        For I = 0 To AColumns.Count - 1
            LFields = LFields & AColumns(I).ColumnName & ";"
        Next
        ' Drops the trailing ";" added after the last name. An empty collection skips this and
        ' returns "".
        If LFields <> "" Then LFields = LFields.Substring(0, LFields.Length - 1)
        Return LFields
    End Function

    ''' <summary>
    ''' Captura o nome da tabela de uma instrução SELECT
    ''' </summary>
    Public Shared Function GetTableNameFromSelectText(ByVal ASelectText As String) As String
        ' Returns the first non-blank word after the first FROM (case-insensitive), or "" when no
        ' FROM is found.
        Dim RetorNome As String = ""
        Dim Words() As String
        Dim Word As String
        Dim I As Integer
        Dim FazProcura As Boolean = True

        'capturando o nome separando por espaço em branco
        Words = ASelectText.Split(" ")

        ' The text is split on single spaces only, so a FROM or table name next to a tab or line
        ' break is not recognised. Blank tokens from repeated spaces are skipped below: "SELECT *
        ' FROM  Clientes c" yields "Clientes".
        For I = 0 To Words.Length - 1
            Word = Words(I)
            'encontrando a palavra FROM
            If FazProcura Then
                If Word.ToUpper = "FROM" Then
                    FazProcura = False
                End If
            Else
                'pegando o nome da tabela
                If Word.Trim <> "" Then
                    RetorNome = Word
                    Exit For
                End If
            End If
        Next
        Return RetorNome
    End Function

    ''' <summary>
    ''' Accumulates conditions in the caller's string: the first non-empty filter opens with " WHERE
    ''' " and each later one is joined with " AND ". Empty filters leave the string unchanged.
    ''' </summary>
    Public Shared Sub ConcatWhere(ByRef AWhere As String, ByVal AFilter As String)
        If AFilter = String.Empty Then Exit Sub
        If AWhere = String.Empty Then
            AWhere = " WHERE " & AFilter
        Else
            AWhere = AWhere & " AND " & AFilter
        End If
    End Sub

    ''' <summary>
    ''' Same accumulation as ConcatWhere for a procedure argument list. The first non-empty item is
    ''' taken as is, and later items are joined with " , ".
    ''' </summary>
    Public Shared Sub ConcatProceduresParameters(ByRef LParameters As String, ByVal AFilter As String)
        If AFilter = String.Empty Then Exit Sub
        If LParameters = String.Empty Then
            LParameters = LParameters & AFilter
        Else
            LParameters = LParameters & " , " & AFilter
        End If
    End Sub

    ''' <summary>
    ''' Gerencia a concatenação do comando WHERE de uma instrução SQL
    ''' </summary>
    Public Shared Function BuildFilter(ByVal AKeyFields As String, Optional ByVal AConnectionName As String = "") As String
        ' Produces one "(field = placeholder)" condition per key field, joined with AND. Keys
        ' "A.ID,NUM" with a prefix of "@" give "(A.ID = @A_ID) AND (NUM = @NUM)".
        Dim RetorFilter As String = ""
        Dim I As Integer
        Dim KeyField As String
        Dim KeyFieldsArray() As String

        'Formando o filtr pelos campos chaves
        AKeyFields = AKeyFields.Replace(",", ";")
        ' Commas were turned into ";" first, so either separator works. An empty input still
        ' yields one empty element, which is why BuildWhere checks for an empty key list before
        ' calling here.
        KeyFieldsArray = Split(AKeyFields, ";")
        If KeyFieldsArray.Length > 0 Then
            For I = 0 To KeyFieldsArray.Length - 1
                KeyField = KeyFieldsArray(I)
                If I = 0 Then
                    ' The column keeps its dot so it can be table-qualified. The placeholder swaps
                    ' dots for underscores, matching the names BuildCommandParameters creates.
                    RetorFilter = RetorFilter & "(" & KeyField & " = " & DBDataParameter.paramChar(AConnectionName) & KeyField.Replace(".", "_") & ")"
                Else
                    RetorFilter = RetorFilter & " AND (" & KeyField & " = " & DBDataParameter.paramChar(AConnectionName) & KeyField.Replace(".", "_") & ")"
                End If
            Next
        End If
        Return RetorFilter

    End Function

    ''' <summary>
    ''' Gerencia a concatenação do comando WHERE de uma instrução SQL
    ''' </summary>
    Public Shared Function BuildWhere(ByVal AKeyFields As String, Optional ByVal AConnectionName As String = "") As String
        ' Returns "" when there are no key fields, so callers can append the result
        ' unconditionally. Otherwise it returns " WHERE " plus the BuildFilter text.
        Dim RetorWhere As String = ""

        If AKeyFields <> String.Empty Then

            Dim LFilter As String = BuildFilter(AKeyFields, AConnectionName)

            'Montando o Where
            If LFilter <> String.Empty Then
                RetorWhere = " WHERE " & LFilter
            End If

            Return RetorWhere

        Else
            Return RetorWhere
        End If

    End Function

    ''' <summary>
    ''' Concatena o comando ORDER BY de uma instrução SQL
    ''' </summary>
    Public Shared Function BuildOrderBy(ByVal AOrderBy As String)
        ' Accepts ";" or "," between sort fields. "NOME;ID" gives " ORDER BY NOME,ID", and an
        ' empty input gives "".
        Dim RetorOrderBy As String = ""
        AOrderBy = AOrderBy.Replace(";", ",")
        If AOrderBy <> String.Empty Then
            RetorOrderBy = " ORDER BY " & AOrderBy
        End If
        Return RetorOrderBy
    End Function

    ''' <summary>
    ''' Monta uma instrução INSERT
    ''' </summary>
    Public Shared Function BuildInsertCommandText(ByVal ATableName As String _
                                                , ByVal AFields As String _
                                                , Optional ByVal AConnectionName As String = "") As String
        Dim CommandText As String
        ' The field list becomes both the column list and the placeholder list. With a prefix of
        ' "@", "A;B" gives "INSERT INTO T (A,B) VALUES (@A, @B)". Double quotes are removed only
        ' from the placeholder part, and field names keep their dots here, unlike BuildFilter.
        CommandText = "INSERT INTO " & ATableName & " (" & AFields.Replace(";", ",") & ")" & " VALUES (" & DBDataParameter.paramChar(AConnectionName) & AFields.Replace(";", ", " & DBDataParameter.paramChar(AConnectionName)).Replace("""", "") & ")"
        Return CommandText
    End Function

    ''' <summary>
    ''' Monta uma Instrução UPDATE
    ''' </summary>
    Public Shared Function BuildUpdateCommandText(ByVal ATableName As String _
                                                  , ByVal AKeyFields As String _
                                                  , ByVal AUpdatedFields As String _
                                                  , Optional ByVal AConnectionName As String = "") As String

        Dim CommandText As String
        ' Only ";" separates the updated fields here. Commas are not converted.
        Dim UpdateFieldsArray() As String = AUpdatedFields.Split(";"c)
        Dim I As Integer

        CommandText = "UPDATE " & ATableName & " SET "

        'Concatenando os Campos para Atualização
        For I = 0 To UpdateFieldsArray.Length - 1
            ' Each field becomes "field = placeholder,". "A;B" gives "A = @A,B = @B," before the
            ' trailing comma is cut.
            CommandText = CommandText & UpdateFieldsArray(I) & " = " & DBDataParameter.paramChar(AConnectionName) & UpdateFieldsArray(I) & ","
        Next
        ' Removes the comma left after the last assignment.
        CommandText = Left(CommandText, CommandText.Length - 1)

        'concatenando o where
        CommandText = CommandText & BuildWhere(AKeyFields, AConnectionName)

        Return CommandText

    End Function

    ''' <summary>
    ''' Monta uma Instrução DELETE
    ''' </summary>
    Public Shared Function BuildDeleteCommandText(ByVal ATableName As String, ByVal AKeyFields As String, Optional ByVal AConnectionName As String = "") As String
        Dim CommandText As String
        ' The WHERE clause comes from BuildWhere, so an empty key list yields a DELETE with no
        ' WHERE.
        CommandText = "DELETE FROM " & ATableName & BuildWhere(AKeyFields, AConnectionName)
        Return CommandText
    End Function

#Region " Select "

    ''' <summary>
    ''' Monta uma Instrução SELECT
    ''' </summary>
    Public Shared Function BuildSelectCommandText(ByVal ATableName As String, ByVal AFields As String) As String

        'Formando o comando
        AFields = AFields.Replace(";", ",")
        ' "ID;NOME" and table "T" give "SELECT ID,NOME FROM T". Callers append alias, joins, WHERE
        ' and ORDER BY after this text.
        Dim CommandText As String = "SELECT " & AFields & " FROM " & ATableName
        Return CommandText

    End Function

    ''' <summary>
    ''' Monta uma Instrução SELECT
    ''' </summary>
    Public Shared Function BuildSelectCommandText(ByVal ATableName As String, ByVal AFields As String, ByVal AKeyFields As String) As String

        ' BuildWhere gets no connection name here, so placeholders use the paramChar result for
        ' "".
        Dim CommandText As String = BuildSelectCommandText(ATableName, AFields) & _
                                    BuildWhere(AKeyFields)
        Return CommandText

    End Function

    Public Shared Function BuildCustomSelectCommandText(ByVal ATableName As String, ByVal AFields As String, ByVal AKeyFields As String, ByVal AConnectionName As String) As String

        Dim CommandText As String = ""

        ' Same text as the three-argument overload, except that the connection name reaches
        ' BuildWhere and so picks that connection's placeholder prefix.
        CommandText = BuildSelectCommandText(ATableName, AFields) & BuildWhere(AKeyFields, AConnectionName)

        Return CommandText

    End Function

    ''' <summary>
    ''' Monta uma Instrução SELECT
    ''' </summary>
    Public Shared Function BuildSelectCommandText(ByVal ATableName As String, ByVal AFields As String, ByVal AKeyFields As String, ByVal AOrderBy As String, Optional ByVal AConnectionName As String = "") As String

        Dim CommandText As String = ""

        ' With no connection name the plain overload is used. Otherwise the custom one is used so
        ' the prefix follows the named connection. ORDER BY is then appended in both cases.
        If AConnectionName = "" Then
            CommandText = BuildSelectCommandText(ATableName, AFields, AKeyFields)
        Else
            CommandText = BuildCustomSelectCommandText(ATableName, AFields, AKeyFields, AConnectionName)
        End If

        CommandText = CommandText & BuildOrderBy(AOrderBy)
        Return CommandText

    End Function

    Public Shared Function BuildSelectCommandText(ByVal AFields As String, _
                                                  ByVal AMasterTable As String, _
                                                  ByVal AMasterTableAlias As String, _
                                                  ByVal AJoinList As List(Of DBJoin)) As String

        Dim CommandText As String

        ' The alias follows the master table name directly, so "T" with alias "m" gives "SELECT
        ' ... FROM T m", followed by the JOIN clauses.
        CommandText = BuildSelectCommandText(AMasterTable, AFields) & _
                      " " & AMasterTableAlias & _
                      BuildJoin(AMasterTable, AMasterTableAlias, AJoinList)
        Return CommandText

    End Function

    Public Shared Function BuildSelectCommandText(ByVal AFields As String, _
                                                  ByVal AMasterTable As String, _
                                                  ByVal AMasterTableAlias As String, _
                                                  ByVal AJoinList As List(Of DBJoin), _
                                                  ByVal AOrderBy As String) As String

        Dim CommandText As String

        CommandText = BuildSelectCommandText(AMasterTable, AFields) & _
                      " " & AMasterTableAlias & _
                      BuildJoin(AMasterTable, AMasterTableAlias, AJoinList) & _
                      BuildOrderBy(AOrderBy)
        Return CommandText

    End Function

    Public Shared Function BuildSelectCommandText(ByVal AFields As String, _
                                                  ByVal AMasterTable As String, _
                                                  ByVal AMasterTableAlias As String, _
                                                  ByVal AKeyFields As String, _
                                                  ByVal AJoinList As List(Of DBJoin), _
                                                  Optional ByVal AConnectionName As String = "") As String

        Dim CommandText As String

        ' WHERE is placed after all JOIN clauses. The key fields should therefore be qualified
        ' with the aliases used in the joins when column names clash.
        CommandText = BuildSelectCommandText(AFields, AMasterTable, AMasterTableAlias, AJoinList) & _
                      BuildWhere(AKeyFields, AConnectionName)

        Return CommandText

    End Function

    ''' <summary>
    ''' Monta uma Instrução SELECT como Join
    ''' </summary>
    Public Shared Function BuildSelectCommandText(ByVal AFields As String, _
                                                  ByVal AMasterTable As String, _
                                                  ByVal AMasterTableAlias As String, _
                                                  ByVal AKeyFields As String, _
                                                  ByVal AOrderBy As String, _
                                                  ByVal AJoinList As List(Of DBJoin), _
                                                  Optional ByVal AConnectionName As String = "") As String

        Dim CommandText As String

        ' Combines the join overload with WHERE and then ORDER BY, in the order SQL requires.
        CommandText = BuildSelectCommandText(AFields, AMasterTable, AMasterTableAlias, AKeyFields, AJoinList) & _
                      BuildOrderBy(AOrderBy)

        Return CommandText

    End Function

    ''' <summary>
    ''' Emits one JOIN per list item in list order. Each item pairs its master and join key lists,
    ''' both split on ";", by position in an ON clause.
    ''' </summary>
    Public Shared Function BuildJoin(ByVal AMasterTable As String, ByVal AMasterTableAlias As String, ByVal AJoinList As List(Of DBJoin)) As String
        Dim CommandText As String = ""
        Dim I As Integer
        Dim MasterKeyFields() As Object
        Dim JoinKeyFields() As Object
        For Each JoinItem As DBJoin In AJoinList
            MasterKeyFields = JoinItem.KeyFieldsMestre.Split(";"c)
            JoinKeyFields = JoinItem.KeyFieldsJoin.Split(";"c)
            'Join
            CommandText = CommandText & GetJoinStr(JoinItem.JoinType) & JoinItem.Table & " " & JoinItem.TableAlias
            ' Loops over the master keys and reads the join key at the same index, so the join
            ' list needs at least as many entries. Extra join keys are ignored. Master alias "m",
            ' Inner join to "Itens" alias "i", keys "ID" and "PEDIDO_ID" give " INNER JOIN Itens i
            ' ON m.ID = i.PEDIDO_ID".
            For I = 0 To UBound(MasterKeyFields)
                If I = 0 Then
                    CommandText = CommandText & " ON "
                Else
                    CommandText = CommandText & " AND "
                End If
                ' A join item with its own MasterTable links to that table (passed as both table
                ' and alias) instead of the statement's master table, which lets later joins chain
                ' off earlier ones.
                If JoinItem.MasterTable <> String.Empty Then
                    CommandText = CommandText & BuildFieldName(JoinItem.MasterTable, JoinItem.MasterTable, MasterKeyFields(I)) & " = " & BuildFieldName(JoinItem.Table, JoinItem.TableAlias, JoinKeyFields(I))
                Else
                    CommandText = CommandText & BuildFieldName(AMasterTable, AMasterTableAlias, MasterKeyFields(I)) & " = " & BuildFieldName(JoinItem.Table, JoinItem.TableAlias, JoinKeyFields(I))
                End If

            Next
        Next
        Return CommandText
    End Function

    Public Shared Function BuildFieldName(ByVal ATable As String, ByVal ATableAlias As String, ByVal AField As String) As String
        ' Qualifies the field with the alias when one is given and with the table name otherwise.
        Dim LFieldName As String = ""
        If ATableAlias = String.Empty Then
            LFieldName = ATable & "." & AField
        Else
            LFieldName = ATableAlias & "." & AField
        End If
        Return LFieldName
    End Function

    Public Shared Function GetJoinStr(ByVal AJoinType As JoinType) As String
        ' Each keyword carries leading and trailing spaces so BuildJoin can concatenate it
        ' directly.
        Select Case AJoinType
            Case JoinType.Inner
                Return " INNER JOIN "
            Case JoinType.Left
                Return " LEFT JOIN "
            Case JoinType.Right
                Return " RIGHT JOIN "
            Case Else
                Return ""
        End Select
    End Function

#End Region

#Region "Parâmetros"

    Public Overloads Shared Sub BuildCommandParameters(ByRef ACommand As IDbCommand, _
                                                       ByVal AParameterNames As String, _
                                                       ByVal AValues() As Object, _
                                                       Optional ByVal AConnectionName As String = "")

        ' Bracketed because ParamArray is a VB keyword.
        Dim [ParamArray]() As String
        Dim I As Integer
        Dim ParamName As String
        Dim ParamValue As Object
        Dim Parameter As IDbDataParameter

        ' Uses the same splitting and dot-to-underscore naming as BuildFilter, so a key list
        ' passed to both produces matching placeholders and parameters.
        AParameterNames = AParameterNames.Replace(",", ";")
        [ParamArray] = Split(AParameterNames, ";")

        ' Existing parameters are cleared first, so reusing a command for another call does not
        ' accumulate stale parameters.
        ACommand.Parameters.Clear()

        For I = 0 To [ParamArray].Length - 1
            ParamName = [ParamArray](I).Replace(".", "_")
            ' Values are matched to names by position. AValues needs at least as many items as
            ' there are names.
            ParamValue = AValues(I)
            Parameter = DBDataParameter.newDataParameter(ParamName, ParamValue, AConnectionName)
            ACommand.Parameters.Add(Parameter)
        Next

    End Sub

    ''' <summary>
    ''' Same naming rules as the overload above, but parameters are created by
    ''' newDataParameterCustom from the name and connection name alone, without values.
    ''' </summary>
    Public Overloads Shared Sub BuildCommandParameters(ByRef ACommand As IDbCommand, _
                                                       ByVal AParameterNames As String, _
                                                       Optional ByVal AConnectionName As String = "")

        Dim [ParamArray]() As String
        Dim I As Integer

        AParameterNames = AParameterNames.Replace(",", ";")
        [ParamArray] = Split(AParameterNames, ";")

        ACommand.Parameters.Clear()

        For I = 0 To [ParamArray].Length - 1
            ACommand.Parameters.Add(DBDataParameter.newDataParameterCustom([ParamArray](I).Replace(".", "_"), AConnectionName))
        Next

    End Sub
#End Region

    Public Shared Function ColumnAsString(ByVal ADataRow As DataRow, ByVal AColumnName As String) As String
        ' Returns String.Empty when the row is Nothing or the column holds DBNull. A column name
        ' the table lacks makes the DataRow indexer throw before the Try.
        Dim value As String = String.Empty
        If ADataRow IsNot Nothing Then
            If Not ADataRow(AColumnName).Equals(System.DBNull.Value) Then
                Try
                    value = CStr(ADataRow(AColumnName))
                Catch ex As Exception
                    ' Any conversion failure is rethrown as StrongTypingException with the
                    ' resource message, so callers catch one exception type.
                    Throw New StrongTypingException(My.Resources.ERRO_CONVERSAO)
                End Try
            End If
        End If
        Return value
    End Function

    Public Shared Function ColumnAsDate(ByVal ADataRow As DataRow, ByVal AColumnName As String) As Date
        ' Date.MinValue stands for a missing row or a DBNull value, so callers cannot tell that
        ' apart from a stored minimum date.
        Dim value As Date = Date.MinValue
        If ADataRow IsNot Nothing Then
            If Not ADataRow(AColumnName).Equals(System.DBNull.Value) Then
                Try
                    value = CDate(ADataRow(AColumnName))
                Catch ex As Exception
                    Throw New StrongTypingException(My.Resources.ERRO_CONVERSAO)
                End Try
            End If
        End If
        Return value
    End Function

    Public Shared Function ColumnAsDateTime(ByVal ADataRow As DataRow, ByVal AColumnName As String) As Date
        ' Same conversion and defaults as ColumnAsDate. CDate keeps any time part in both methods.
        Dim value As Date = Date.MinValue
        If ADataRow IsNot Nothing Then
            If Not ADataRow(AColumnName).Equals(System.DBNull.Value) Then
                Try
                    value = CDate(ADataRow(AColumnName))
                Catch ex As Exception
                    Throw New StrongTypingException(My.Resources.ERRO_CONVERSAO)
                End Try
            End If
        End If
        Return value
    End Function

    Public Shared Function ColumnAsDecimal(ByVal ADataRow As DataRow, ByVal AColumnName As String) As Decimal
        ' A missing row or DBNull yields 0, the same result as a stored zero.
        Dim value As Decimal = 0
        If ADataRow IsNot Nothing Then
            If Not ADataRow(AColumnName).Equals(System.DBNull.Value) Then
                Try
                    value = CDec(ADataRow(AColumnName))
                Catch ex As Exception
                    Throw New StrongTypingException(My.Resources.ERRO_CONVERSAO)
                End Try
            End If
        End If
        Return value
    End Function

    Public Shared Function ColumnAsInteger(ByVal ADataRow As DataRow, ByVal AColumnName As String) As Integer
        ' CInt rounds fractional values to the nearest even integer (banker's rounding), so 2.5
        ' gives 2 and 3.5 gives 4. Values outside the Integer range fail and are reported as
        ' StrongTypingException.
        Dim value As Integer = 0
        If ADataRow IsNot Nothing Then
            If Not ADataRow(AColumnName).Equals(System.DBNull.Value) Then
                Try
                    value = CInt(ADataRow(AColumnName))
                Catch ex As Exception
                    Throw New StrongTypingException(My.Resources.ERRO_CONVERSAO)
                End Try
            End If
        End If
        Return value
    End Function

    Public Shared Function ColumnIsNull(ByVal ADataRow As DataRow, ByVal AColumnName As String) As Boolean
        ' Unlike the ColumnAs helpers, this does not check for a Nothing row.
        Return (ADataRow(AColumnName) Is System.DBNull.Value)
    End Function

#Region " Metodos de Checagem de Concorrência "

    ''' <summary>
    ''' Re-reads the row from the database and compares each listed column with the DataRow's
    ''' Original version. It returns True when all match and False when no row is found or a column
    ''' cannot be read, and it throws when a value differs.
    ''' </summary>
    Public Shared Function VerificaConcorrencia(ByVal ADataRow As DataRow _
                                         , ByVal ATableName As String _
                                         , ByVal AColumns As String _
                                         , ByVal AKeyFields As String _
                                         , ByVal AKeyValues() As Object _
                                         , ByVal ATransaction As IDbTransaction) As Object
        Try
            ' A DAO for the default connection. It is enlisted in the caller's transaction only
            ' when that transaction still has a connection, so the read sees the transaction's own
            ' uncommitted changes.
            Dim DBDao As New DBDao("")
            Dim DadoAtual As Object = Nothing
            Dim DadoOriginal As Object = Nothing

            If Not ATransaction Is Nothing AndAlso Not ATransaction.Connection Is Nothing Then
                DBDao.Transaction = ATransaction
            End If

            ' Loads the listed columns of the row identified by the key fields and values, the
            ' same key naming BuildFilter uses.
            DBDao.Fill(ATableName, AColumns, AKeyFields, AKeyValues)

            'Caso minha pesquisa tenha me retornado uma linha, testarei minhas linhas.
            If DBDao.IsEmpty Then
                Return False
            Else
                AColumns = AColumns.Replace(",", ";")
                ' Columns may be separated by "," or ";", and each one must exist both in the
                ' query result and in the DataRow.
                Dim ColaArray() As String = AColumns.Split(";"c)
                For i As Integer = 0 To ColaArray.Length - 1
                    Try
                        ' Nothing is mapped to DBNull on both sides, so a column missing on both
                        ' compares as equal.
                        DadoAtual = IIf(DBDao.Field(ColaArray(i)) Is Nothing, System.DBNull.Value, DBDao.Field(ColaArray(i)))
                        ' A row in the Added state has no Original version, so reading it throws
                        ' and the method returns False.
                        DadoOriginal = IIf(ADataRow.Item(ColaArray(i), DataRowVersion.Original) Is Nothing, System.DBNull.Value, ADataRow.Item(ColaArray(i), DataRowVersion.Original))
                    Catch ex As Exception
                        Return False
                    End Try
                    ' Object.Equals compares type and value, so an Int32 and an Int64 holding the
                    ' same number still count as different.
                    If Not DadoAtual.Equals(DadoOriginal) Then
                        Throw New Exception("Este dado já foi modificado por uma ação paralela, volte e pesquise novamente")
                    End If
                Next
                Return True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region " Classes de Conversão na instrução SQL "

    Public Shared Function ToVbDateFilter(ByVal ADate As Date) As String
        ' Month, day and year, unpadded, between "#" signs: the date literal form that DataTable
        ' filter expressions accept.
        Return "#" & ADate.Month.ToString & "/" & ADate.Day.ToString & "/" & ADate.Year.ToString & "#"
    End Function

#End Region

#Region " DISTINCT DA DATATABLE "

    Public Shared Function DataTableSelectDistinct(ByVal ADataTable As DataTable, ByVal ADistinctFields As String) As System.Data.DataRow()

        Try

            Dim LstFields As List(Of String) = GetListFields(ADistinctFields)

            ' Copy followed by clearing the rows gives an empty table with the same columns in the
            ' same order. SelectDistinct relies on that order when copying values by index.
            Dim DTable As DataTable = ADataTable.Copy
            DTable.Rows.Clear()

            ' Select with no arguments returns every row of the source table except deleted ones.
            ' The returned rows belong to the temporary table, not to ADataTable.
            Dim RowsArray() As DataRow = ADataTable.Select

            Return SelectDistinct(DTable, LstFields, RowsArray)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Shared Function DataTableSelectDistinct(ByVal ADataTable As DataTable, ByVal AFilterExpression As String, ByVal ADistinctFields As String) As System.Data.DataRow()

        Try

            Dim LstFields As List(Of String) = GetListFields(ADistinctFields)

            Dim DTable As DataTable = ADataTable.Copy
            DTable.Rows.Clear()

            ' The filter uses DataTable expression syntax, for which ToVbDateFilter formats dates.
            Dim RowsArray() As DataRow = ADataTable.Select(AFilterExpression)

            Return SelectDistinct(DTable, LstFields, RowsArray)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Shared Function DataTableSelectDistinct(ByVal ADataTable As DataTable, ByVal AFilterExpression As String, ByVal ASort As String, ByVal ADistinctFields As String) As System.Data.DataRow()

        Try

            Dim LstFields As List(Of String) = GetListFields(ADistinctFields)

            Dim DTable As DataTable = ADataTable.Copy
            DTable.Rows.Clear()

            Dim RowsArray() As DataRow = ADataTable.Select(AFilterExpression, ASort)

            Return SelectDistinct(DTable, LstFields, RowsArray)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Shared Function DataTableSelectDistinct(ByVal ADataTable As DataTable, ByVal AFilterExpression As String, ByVal ASort As String, ByVal ArecordState As DataViewRowState, ByVal ADistinctFields As String) As System.Data.DataRow()

        Try

            Dim LstFields As List(Of String) = GetListFields(ADistinctFields)

            Dim DTable As DataTable = ADataTable.Copy
            DTable.Rows.Clear()

            ' The row-state filter can include deleted rows, but SelectDistinct skips those
            ' anyway.
            Dim RowsArray() As DataRow = ADataTable.Select(AFilterExpression, ASort, ArecordState)

            Return SelectDistinct(DTable, LstFields, RowsArray)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Keeps the first row seen for each combination of the distinct fields. Each candidate is
    ''' searched for in the rows already kept, so the cost grows with the square of the row count.
    ''' </summary>
    Private Shared Function SelectDistinct(ByRef ATmpTable As DataTable, ByVal ALstFields As List(Of String), ByVal ASelectedRows() As System.Data.DataRow) As System.Data.DataRow()


        Try

            Dim NewRow As DataRow
            Dim CountRows As Integer

            For Each RowCursor As DataRow In ASelectedRows
                If RowCursor.RowState <> DataRowState.Deleted Then
                    ' BuildSelect turns the row's distinct-field values into a filter. A count of
                    ' zero means no row with those values has been kept yet.
                    CountRows = ATmpTable.Select(BuildSelect(RowCursor, ALstFields)).Length
                    If CountRows = 0 Then
                        NewRow = ATmpTable.NewRow
                        For i As Integer = 0 To ATmpTable.Columns.Count - 1
                            ' Copies every column by index, not only the distinct fields, so the
                            ' kept row is a full copy of the first matching source row.
                            NewRow(i) = RowCursor(i)
                        Next
                        ATmpTable.Rows.Add(NewRow)
                    End If
                End If
            Next

            Return ATmpTable.Select

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Private Shared Function GetListFields(ByVal ADitinctFields As String) As List(Of String)

        Try

            ' Splits on ";" only. Names are not trimmed, so spaces around ";" become part of the
            ' column name.
            Dim FieldsArray() As String = ADitinctFields.Split(";")
            Dim ListRetorno As New List(Of String)
            For Each Field As String In FieldsArray
                ListRetorno.Add(Field)
            Next

            Return ListRetorno

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Private Shared Function BuildSelect(ByVal ARow As DataRow, ByVal AListFiels As List(Of String)) As String

        Try

            Dim Retorno As String = ""

            For Each Field As String In AListFiels
                ' Each value goes into the filter as a literal (DBConst: text quoted with quotes doubled),
                ' and a null as IS NULL, since = NULL matches no row. For example, fields "A;B;C" on a
                ' row with A=1, B="x" and C null give "A = 1  AND B = 'x'  AND C IS NULL " once the cut
                ' below is applied.
                Retorno = Retorno & Field & If(IsDBNull(ARow(Field)), " IS NULL", " = " & New DBConst(ARow(Field)).GetText()) & "  AND "
            Next

            Retorno = Retorno.Substring(0, Retorno.Length - 5)

            Return Retorno

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region " Funções de Data e Hora "

    Public Shared Function BuildAddDate(ByVal AField As String, ByVal AIntervalo As DBIntervaloData, ByVal AQuantidade As Integer) As String

        ' Dispatches on the provider invariant name. An unlisted provider gets "", which leaves
        ' nothing in the SQL where the function should be.
        Dim ADPProvider As String = DBFactory.Provider
        Select Case ADPProvider
            Case "System.Data.OleDb"
                ' Access syntax quotes the interval. Dia with 3 on field DT gives " DateAdd("d",
                ' 3, DT) ", and SqlClient gives " DATEADD(day, 3, DT) ".
                Return " DateAdd(""" & DBUtils.GetDBIntervaloData(AIntervalo) & """, " & AQuantidade.ToString & ", " & AField & ") "
            Case "System.Data.SqlClient", "System.Data.SqlServerCe.3.5", "FirebirdSql.Data.FirebirdClient"
                Return " DATEADD(" & DBUtils.GetDBIntervaloData(AIntervalo) & ", " & AQuantidade.ToString & ", " & AField & ") "
            Case "MySql.Data.MySqlClient"
                ' MySQL puts the field first and the amount after INTERVAL, for example "
                ' DATE_ADD(DT, INTERVAL 3 DAY) ".
                Return " DATE_ADD(" & AField & ", INTERVAL " & AQuantidade.ToString & " " & DBUtils.GetDBIntervaloData(AIntervalo) & ") "
            Case Else
                Return ""
        End Select

    End Function

    Public Shared Function BuildSubstring(ByVal AField As String, ByVal AInicio As Integer, ByVal ATamanho As Integer) As String

        Dim ADPProvider As String = DBFactory.Provider
        Select Case ADPProvider
            Case "System.Data.OleDb"
                ' Both arguments count from 1, as in SQL. Firebird below uses its FROM ... FOR
                ' form, while the other listed providers take comma-separated arguments.
                Return " MID(" & AField & ", " & AInicio.ToString & ", " & ATamanho.ToString & ") "
            Case "System.Data.SqlClient", "System.Data.SqlServerCe.3.5"
                Return " SUBSTRING(" & AField & ", " & AInicio.ToString & ", " & ATamanho.ToString & ") "
            Case "FirebirdSql.Data.FirebirdClient"
                Return " SUBSTRING(" & AField & " FROM " & AInicio.ToString & " FOR " & ATamanho.ToString & ") "
            Case "MySql.Data.MySqlClient"
                Return " SUBSTRING(" & AField & ", " & AInicio.ToString & ", " & ATamanho.ToString & ") "
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Like the integer overload, but the amount is a column name or SQL expression inserted as is,
    ''' so it can vary per row.
    ''' </summary>
    Public Shared Function BuildAddDate(ByVal AField As String, ByVal AIntervalo As DBIntervaloData, ByVal AFieldQuantidade As String) As String

        Dim ADPProvider As String = DBFactory.Provider
        Select Case ADPProvider
            Case "System.Data.OleDb"
                Return " DateAdd(""" & DBUtils.GetDBIntervaloData(AIntervalo) & """, " & AFieldQuantidade & ", " & AField & ") "
            Case "System.Data.SqlClient", "System.Data.SqlServerCe.3.5", "FirebirdSql.Data.FirebirdClient"
                Return " DATEADD(" & DBUtils.GetDBIntervaloData(AIntervalo) & ", " & AFieldQuantidade & ", " & AField & ") "
            Case "MySql.Data.MySqlClient"
                Return " DATE_ADD(" & AField & ", INTERVAL " & AFieldQuantidade & " " & DBUtils.GetDBIntervaloData(AIntervalo) & ") "
            Case Else
                Return ""
        End Select

    End Function

    Public Shared Function BuildDiffDate(ByVal AStartDateField As String, ByVal AEndDateField As String) As String

        Dim ADPProvider As String = DBFactory.Provider
        Select Case ADPProvider
            Case "System.Data.OleDb"
                ' The interval is always days, so each provider returns the whole number of days
                ' from start to end.
                Return " DateDiff(""" & DBUtils.GetDBIntervaloData(DBIntervaloData.Dia) & """, " & AStartDateField & ", " & AEndDateField & ") "
            Case "System.Data.SqlClient", "System.Data.SqlServerCe.3.5", "FirebirdSql.Data.FirebirdClient"
                Return " DATEDIFF(" & DBUtils.GetDBIntervaloData(DBIntervaloData.Dia) & ", " & AStartDateField & ", " & AEndDateField & ") "
            Case "MySql.Data.MySqlClient"
                ' MySQL's DATEDIFF(a, b) is a - b, so the end date goes first to count from start to end.
                Return " DATEDIFF(" & AEndDateField & "," & AStartDateField & ") "
            Case Else
                Return ""
        End Select

    End Function

    Public Shared Function BuildIsNull(ByVal AField As String, ByVal AReplacementValue As String) As String

        Dim ADPProvider As String = DBFactory.Provider
        ' Firebird is not listed here, so it gets "" from this helper although the date helpers
        ' support it.
        Select Case ADPProvider
            Case "System.Data.OleDb"
                Return " Nz(" & AField & ", " & AReplacementValue & ") "
            Case "System.Data.SqlClient", "System.Data.SqlServerCe.3.5"
                Return " ISNULL(" & AField & ", " & AReplacementValue & ") "
            Case "MySql.Data.MySqlClient"
                Return " IFNULL(" & AField & ", " & AReplacementValue & ") "
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Maps the interval to the token each provider's date functions expect. Any value other than
    ''' the five listed maps to seconds, and an unlisted provider gets "".
    ''' </summary>
    Private Shared Function GetDBIntervaloData(ByVal AIntervalo As DBIntervaloData) As String

        Dim ADPProvider As String = DBFactory.Provider

        Select Case ADPProvider
            Case "System.Data.OleDb"
                Select Case AIntervalo
                    Case DBIntervaloData.Ano
                        Return "yyyy"
                    Case DBIntervaloData.Mes
                        Return "m"
                    Case DBIntervaloData.Dia
                        Return "d"
                    Case DBIntervaloData.Hora
                        Return "h"
                    Case DBIntervaloData.Minuto
                        ' Access uses "n" for minutes because "m" already means month.
                        Return "n"
                    Case Else
                        Return "s"
                End Select
            Case "System.Data.SqlClient", "System.Data.SqlServerCe.3.5", "FirebirdSql.Data.FirebirdClient"
                Select Case AIntervalo
                    Case DBIntervaloData.Ano
                        Return "year"
                    Case DBIntervaloData.Mes
                        Return "month"
                    Case DBIntervaloData.Dia
                        Return "day"
                    Case DBIntervaloData.Hora
                        Return "hour"
                    Case DBIntervaloData.Minuto
                        Return "minute"
                    Case Else
                        Return "second"
                End Select
            Case "MySql.Data.MySqlClient"
                Select Case AIntervalo
                    Case DBIntervaloData.Ano
                        Return "YEAR"
                    Case DBIntervaloData.Mes
                        Return "MONTH"
                    Case DBIntervaloData.Dia
                        Return "DAY"
                    Case DBIntervaloData.Hora
                        Return "HOUR"
                    Case DBIntervaloData.Minuto
                        Return "MINUTE"
                    Case Else
                        Return "SECOND"
                End Select
            Case Else
                Return ""
        End Select

    End Function

#End Region

#Region " Funções do DAO "

    Public Shared Function GetStrOperador(ByVal ATipoOperacao As CompareOperator) As String
        Select Case ATipoOperacao
            Case CompareOperator.Equals
                Return " = "
            Case CompareOperator.Different
                Return " <> "
            Case CompareOperator.Greater
                Return " > "
            Case CompareOperator.Less
                Return " < "
            Case CompareOperator.GreaterEquals
                Return " >= "
            Case CompareOperator.LessEquals
                Return " <= "
            Case CompareOperator.Contains
                ' Contains, Starts and Ends all map to LIKE. GetParameter adds the "%" wildcards
                ' to the value, so the text and the parameter have to be built for the same
                ' operator.
                Return " LIKE "
            Case CompareOperator.Starts
                Return " LIKE "
            Case CompareOperator.Ends
                Return " LIKE "
            Case Else
                ' Any other operator falls back to equality.
                Return " = "
        End Select
    End Function

    Public Shared Function GetParameter(ByVal ATipoOperacao As CompareOperator, ByVal ANomParam As String, ByVal AValueParam As String) As IDbDataParameter
        ' String values are typed as DbType.String through the general overload.
        Return GetParameter(ATipoOperacao, ANomParam, AValueParam, GetType(String))
    End Function

    Public Shared Function GetParameter(ByVal ATipoOperacao As CompareOperator, ByVal ANomParam As String, ByVal AValueParam As Object, ByVal ATipoParam As Type) As IDbDataParameter
        Dim LParameterRetorno As IDbDataParameter = Nothing
        If ATipoOperacao = CompareOperator.Starts Then
            ' Starts appends "%" and Ends prepends it, and Contains wraps the value in both.
            ' Starts with "AB" gives "AB%", a prefix match under LIKE.
            LParameterRetorno = DBDataParameter.newDataParameter(ANomParam, AValueParam & "%")
        ElseIf ATipoOperacao = CompareOperator.Contains Then
            LParameterRetorno = DBDataParameter.newDataParameter(ANomParam, "%" & AValueParam & "%")
        ElseIf ATipoOperacao = CompareOperator.Ends Then
            LParameterRetorno = DBDataParameter.newDataParameter(ANomParam, "%" & AValueParam)
        Else
            LParameterRetorno = DBDataParameter.newDataParameter(ANomParam, AValueParam)
        End If
        ' DbType.Date carries only the date part, so any time of day in a DateTime value is not
        ' sent. Types other than Decimal and Integer, Boolean among them, are sent as String.
        If ATipoParam Is GetType(DateTime) Then
            LParameterRetorno.DbType = System.Data.DbType.Date
        ElseIf ATipoParam Is GetType(Decimal) Then
            LParameterRetorno.DbType = System.Data.DbType.Decimal
        ElseIf ATipoParam Is GetType(Integer) Then
            LParameterRetorno.DbType = System.Data.DbType.Int32
        Else
            LParameterRetorno.DbType = System.Data.DbType.String
        End If
        Return LParameterRetorno
    End Function

#End Region

#Region " Métodos de Cópia "

    Public Shared Sub CopyData(ByVal ARowSource As DataRow, ByVal ARowTarget As DataRow, Optional ByVal ASkipColumns() As String = Nothing)
        Dim Index As Integer
        ' An empty array stands in for Nothing so the loop and ArrayList below need no special
        ' case.
        If ASkipColumns Is Nothing Then
            ReDim ASkipColumns(-1)
        End If
        For Index = 0 To ASkipColumns.Length - 1
            ' Upper-cases the names in the caller's own array, since arrays are passed by
            ' reference. The match below is then case-insensitive.
            ASkipColumns(Index) = ASkipColumns(Index).ToUpper
        Next
        Dim SkipColumnsList As New ArrayList(ASkipColumns)
        ' Walks the target's columns, copying each one that is not skipped and also exists in the
        ' source. Source-only columns are ignored.
        For Each CC As System.Data.DataColumn In ARowTarget.Table.Columns
            If SkipColumnsList.IndexOf(CC.ColumnName.ToUpper) > -1 Then Continue For
            If Not ARowSource.Table.Columns.Contains(CC.ColumnName) Then Continue For
            ARowTarget(CC.ColumnName) = ARowSource(CC.ColumnName)
        Next
    End Sub

    Public Shared Sub CopyData(ByVal ACopyColumns As String(), ByVal ARowSource As DataRow, ByVal ARowTarget As DataRow)
        ' An explicit column list is required here. An empty or missing list throws rather than
        ' copying nothing.
        If ACopyColumns Is Nothing OrElse ACopyColumns.Length < 1 Then
            Throw New Exception("Não foram selecionadas colunas para cópia")
        End If
        For Each ColumnName As String In ACopyColumns
            ' Names missing from either table are skipped silently instead of raising an error.
            If Not ARowTarget.Table.Columns.Contains(ColumnName) Then Continue For
            If Not ARowSource.Table.Columns.Contains(ColumnName) Then Continue For
            ARowTarget(ColumnName) = ARowSource(ColumnName)
        Next
    End Sub

    Public Shared Function ThrowForeignKeyException(ByRef Aex As Exception) As String
        ' Returns the exception's own message unless the exception is an OleDbException with the
        ' one error code below, for which a fixed message is returned.
        Dim Lerro As String = Aex.Message
        If TypeOf Aex Is System.Data.OleDb.OleDbException Then
            Select Case CType(Aex, System.Data.OleDb.OleDbException).ErrorCode
                Case -2147467259
                    Return "Não foi possível efetivar as alterações do registro, pois há referências em outras tabelas"
            End Select
        End If
        Return Lerro
    End Function

    Public Shared Function WasEdited(ByVal ADataRowViewCurrent As DataRow, ByVal ADataRowViewOriginal As DataRow) As Boolean
        ' A row present on one side only counts as edited, and Nothing on both sides does not.
        If ADataRowViewOriginal Is Nothing AndAlso Not ADataRowViewCurrent Is Nothing Then
            Return True
        ElseIf ADataRowViewOriginal Is Nothing AndAlso ADataRowViewCurrent Is Nothing Then
            Return False
        ElseIf Not ADataRowViewOriginal Is Nothing AndAlso ADataRowViewCurrent Is Nothing Then
            Return True
        End If
        ' Columns are compared by index over the original row's table. A column null on one side
        ' only is a change, and null on both is not. A comparison that throws is treated as no
        ' change for that column.
        For Index As Integer = 0 To ADataRowViewOriginal.Table.Columns.Count - 1
            Try
                If IsDBNull(ADataRowViewCurrent(Index)) <> IsDBNull(ADataRowViewOriginal(Index)) OrElse ADataRowViewCurrent(Index) <> ADataRowViewOriginal(Index) Then
                    Return True
                End If
            Catch
            End Try
        Next
        Return False
    End Function

    Public Shared Function CloneRow(ADataRowBase As DataRow) As DataRow
        Try
            Dim NovaTabela As New DataTable
            ' Clone copies only the schema, so the new table starts empty. ImportRow then copies
            ' the values, row state and versions.
            NovaTabela = ADataRowBase.Table.Clone
            NovaTabela.Rows.Clear()
            NovaTabela.ImportRow(ADataRowBase)
            ' The copy belongs to a new standalone table, so changing it does not touch the
            ' original row or table. Any failure returns Nothing instead of throwing.
            Return NovaTabela.Rows(0)
        Catch
            Return Nothing
        End Try
    End Function

#End Region

    Public Shared Sub ExecuteNonQuery(ByVal ACommand As String, Optional ByVal AParameters As List(Of System.Data.IDbDataParameter) = Nothing)

        'montando o dao
        Dim oDao As New Pelmelix.Lib.V01.DB.DBDao("")

        'montando o comando
        Dim Command As System.Data.IDbCommand = Pelmelix.Lib.V01.DB.DBCommand.newCommand(ACommand, oDao.Connection, "")
        'parametros
        If AParameters IsNot Nothing Then
            ' The given parameter objects are added to this command as they are, not copied.
            For Each oDataParameter As System.Data.IDbDataParameter In AParameters
                Command.Parameters.Add(oDataParameter)
            Next
        End If
        'executando
        Try
            ' Opens only when needed, but the Finally below always closes the connection, even if
            ' the command throws.
            If Command.Connection.State <> System.Data.ConnectionState.Open Then
                Command.Connection.Open()
            End If
            Command.ExecuteNonQuery()
        Finally
            Command.Connection.Close()
        End Try

    End Sub

End Class
End Namespace
