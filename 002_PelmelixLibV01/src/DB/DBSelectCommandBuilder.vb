' Fills the CommandText of a command supplied by the caller with a SELECT and, when key fields and
' values are given, adds matching parameters to that same command. Every overload passes its work
' on: DBUtils.BuildSelectCommandText or BuildCustomSelectCommandText builds the text, and
' DBUtils.BuildCommandParameters builds the parameters from the same AKeyFields string, so the
' text and the parameters follow one list. Plain table overloads take the table name first. Join
' overloads take the field list first, then the master table, an optional master alias and a list
' of DBJoin. Nothing is returned; the command passed in is changed in place.
Imports System.Data

Namespace DB
    Public Class DBSelectCommandBuilder

        ''' <summary>
        ''' Selects every column by passing "*" as the field list, with no filter or ordering.
        ''' </summary>
        Public Shared Sub BuildSelectCommand(ByVal ASelectCommand As IDbCommand, ByVal ATableName As String)
            ASelectCommand.CommandText = _
                DBUtils.BuildSelectCommandText(ATableName, "*")
        End Sub

        ''' <summary>
        ''' The field list is one string, passed unchanged to BuildSelectCommandText.
        ''' </summary>
        Public Shared Sub BuildSelectCommand(ByVal ASelectCommand As IDbCommand, _
                                             ByVal ATableName As String, _
                                             ByVal AFields As String)
            ASelectCommand.CommandText = _
                DBUtils.BuildSelectCommandText(ATableName, AFields)
        End Sub

        ''' <summary>
        ''' An empty key field list is passed, so the text has no filter, only the ordering.
        ''' </summary>
        Public Shared Sub BuildSelectCommand(ByVal ASelectCommand As IDbCommand, _
                                            ByVal ATableName As String, _
                                            ByVal AFields As String, _
                                            ByVal AOrderBy As String)
            ASelectCommand.CommandText = _
                DBUtils.BuildSelectCommandText(ATableName, AFields, "", AOrderBy)
        End Sub

        ''' <summary>
        ''' The same AKeyFields string goes to both calls, so the filter in the text and the added
        ''' parameters stay paired; neither call gets a connection name.
        ''' </summary>
        Public Shared Sub BuildSelectCommand(ByVal ASelectCommand As IDbCommand, _
                                             ByVal ATableName As String, _
                                             ByVal AFields As String, _
                                             ByVal AKeyFields As String, _
                                             ByVal AKeyValues() As Object)
            ASelectCommand.CommandText = _
                DBUtils.BuildSelectCommandText(ATableName, AFields, AKeyFields)
            DBUtils.BuildCommandParameters(ASelectCommand, AKeyFields, AKeyValues)
        End Sub

        ''' <summary>
        ''' In this custom variant the connection name is required, and both the text and the
        ''' parameters are built for that named connection.
        ''' </summary>
        Public Shared Sub BuildCustomSelectCommand(ByVal ASelectCommand As IDbCommand, _
                                                   ByVal ATableName As String, _
                                                   ByVal AFields As String, _
                                                   ByVal AKeyFields As String, _
                                                   ByVal AKeyValues() As Object, ByVal AConnectionName As String)
            ASelectCommand.CommandText = _
                DBUtils.BuildCustomSelectCommandText(ATableName, AFields, AKeyFields, AConnectionName)
            DBUtils.BuildCommandParameters(ASelectCommand, AKeyFields, AKeyValues, AConnectionName)
        End Sub

        ''' <summary>
        ''' Leaving AConnectionName at its default passes an empty name through to both DBUtils
        ''' calls.
        ''' </summary>
        Public Shared Sub BuildSelectCommand(ByVal ASelectCommand As IDbCommand, _
                                                   ByVal ATableName As String, _
                                                   ByVal AFields As String, _
                                                   ByVal AKeyFields As String, _
                                                   ByVal AKeyValues() As Object, _
                                                   ByVal AOrderBy As String, _
                                                   Optional ByVal AConnectionName As String = "")
            ASelectCommand.CommandText = _
                DBUtils.BuildSelectCommandText(ATableName, AFields, AKeyFields, AOrderBy, AConnectionName)
            DBUtils.BuildCommandParameters(ASelectCommand, AKeyFields, AKeyValues, AConnectionName)
        End Sub

        ''' <summary>
        ''' Join query with no alias, key filter or ordering; String.Empty is passed as the master
        ''' alias. Only the text is set, so the command gets no parameters.
        ''' </summary>
        Public Shared Sub BuildSelectCommand(ByVal ASelectCommand As IDbCommand, _
                                                   ByVal AFields As String, _
                                                   ByVal AMasterTable As String, _
                                                   ByVal AJoinList As List(Of DBJoin))

            ASelectCommand.CommandText = _
                DBUtils.BuildSelectCommandText(AFields, AMasterTable, String.Empty, AJoinList)

        End Sub

        ''' <summary>
        ''' The same as the overload above, with an ordering added at the end of the argument list.
        ''' </summary>
        Public Shared Sub BuildSelectCommand(ByVal ASelectCommand As IDbCommand, _
                                                   ByVal AFields As String, _
                                                   ByVal AMasterTable As String, _
                                                   ByVal AJoinList As List(Of DBJoin), _
                                                   ByVal AOrderBy As String)

            ASelectCommand.CommandText = _
                DBUtils.BuildSelectCommandText(AFields, AMasterTable, String.Empty, AJoinList, AOrderBy)

        End Sub

        ''' <summary>
        ''' Join query filtered by key fields, with no master alias; the parameters come from the
        ''' same AKeyFields and AKeyValues as the filter.
        ''' </summary>
        Public Shared Sub BuildSelectCommand(ByVal ASelectCommand As IDbCommand, _
                                                   ByVal AFields As String, _
                                                   ByVal AMasterTable As String, _
                                                   ByVal AKeyFields As String, _
                                                   ByVal AKeyValues() As Object, _
                                                   ByVal AJoinList As List(Of DBJoin), _
                                                   Optional ByVal AConnectionName As String = "")

            ASelectCommand.CommandText = _
                DBUtils.BuildSelectCommandText(AFields, AMasterTable, String.Empty, AKeyFields, AJoinList, AConnectionName)
            DBUtils.BuildCommandParameters(ASelectCommand, AKeyFields, AKeyValues, AConnectionName)
        End Sub

        ''' <summary>
        ''' Differs from the overload above only by AOrderBy, which comes before AJoinList here.
        ''' </summary>
        Public Shared Sub BuildSelectCommand(ByVal ASelectCommand As IDbCommand, _
                                                    ByVal AFields As String, _
                                                    ByVal AMasterTable As String, _
                                                    ByVal AKeyFields As String, _
                                                    ByVal AKeyValues() As Object, _
                                                    ByVal AOrderBy As String, _
                                                    ByVal AJoinList As List(Of DBJoin), _
                                                    Optional ByVal AConnectionName As String = "")

            ASelectCommand.CommandText = _
                DBUtils.BuildSelectCommandText(AFields, AMasterTable, String.Empty, AKeyFields, AOrderBy, AJoinList, AConnectionName)
            DBUtils.BuildCommandParameters(ASelectCommand, AKeyFields, AKeyValues, AConnectionName)
        End Sub

        ''' <summary>
        ''' Join query with an explicit alias for the master table and no filter, so no parameters
        ''' are added.
        ''' </summary>
        Public Shared Sub BuildSelectCommand(ByVal ASelectCommand As IDbCommand, _
                                                   ByVal AFields As String, _
                                                   ByVal AMasterTable As String, _
                                                   ByVal AMasterTableAlias As String, _
                                                   ByVal AJoinList As List(Of DBJoin))

            ASelectCommand.CommandText = _
                DBUtils.BuildSelectCommandText(AFields, AMasterTable, AMasterTableAlias, AJoinList)

        End Sub

        ''' <summary>
        ''' Keyed join query with a master alias; the text and the parameters share the connection
        ''' name, which defaults to empty.
        ''' </summary>
        Public Shared Sub BuildSelectCommand(ByVal ASelectCommand As IDbCommand, _
                                                   ByVal AFields As String, _
                                                   ByVal AMasterTable As String, _
                                                   ByVal AMasterTableAlias As String, _
                                                   ByVal AKeyFields As String, _
                                                   ByVal AKeyValues() As Object, _
                                                   ByVal AJoinList As List(Of DBJoin), _
                                                   Optional ByVal AConnectionName As String = "")

            ASelectCommand.CommandText = _
                DBUtils.BuildSelectCommandText(AFields, AMasterTable, AMasterTableAlias, AKeyFields, AJoinList, AConnectionName)
            DBUtils.BuildCommandParameters(ASelectCommand, AKeyFields, AKeyValues, AConnectionName)
        End Sub

        ''' <summary>
        ''' The fullest form: the master alias, key filter, ordering and joins are all passed on to
        ''' BuildSelectCommandText.
        ''' </summary>
        Public Shared Sub BuildSelectCommand(ByVal ASelectCommand As IDbCommand, _
                                                    ByVal AFields As String, _
                                                    ByVal AMasterTable As String, _
                                                    ByVal AMasterTableAlias As String, _
                                                    ByVal AKeyFields As String, _
                                                    ByVal AKeyValues() As Object, _
                                                    ByVal AOrderBy As String, _
                                                    ByVal AJoinList As List(Of DBJoin), _
                                                    Optional ByVal AConnectionName As String = "")

            ASelectCommand.CommandText = _
                DBUtils.BuildSelectCommandText(AFields, AMasterTable, AMasterTableAlias, AKeyFields, AOrderBy, AJoinList, AConnectionName)
            DBUtils.BuildCommandParameters(ASelectCommand, AKeyFields, AKeyValues, AConnectionName)
        End Sub


    End Class
End Namespace
