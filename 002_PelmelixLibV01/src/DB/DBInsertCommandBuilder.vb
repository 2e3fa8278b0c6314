' Builds INSERT commands from a ";"-separated field list, from a DataTable's columns plus its
' SELECT text, or from every property of an object. All paths end in DBUtils, which writes the
' command text and its parameters. Each Function overload creates a fresh command and passes it to
' a Sub.
Imports System.ComponentModel

Namespace DB
    Public Class DBInsertCommandBuilder

        ''' <summary>
        ''' For the "PelmeLix.Firebird" provider, table and field names are wrapped in double
        ''' quotes, which makes them exact-case identifiers. "Orders" with "Id;Name" becomes a
        ''' quoted Orders with quoted Id and Name. The provider is read from the active connection.
        ''' </summary>
        Public Overloads Shared Sub BuildInsertCommand(ByRef AInsertCommand As IDbCommand, ByVal ATableName As String, ByVal AInsertedFields As String)
            Dim provider As String = ""
            ' Params holds the split names for quoting, while InsertedFields keeps the original
            ' list, because parameters are built from the unquoted names even when the text uses
            ' quoted ones.
            Dim Params As Object() = AInsertedFields.Split(";"c)
            Dim InsertedFields As String = AInsertedFields
            If DBStoredConnections.Instance().ActiveConnection IsNot Nothing Then provider = DBStoredConnections.Instance().ActiveConnection.ProviderName
            If provider = "PelmeLix.Firebird" Then
                AInsertedFields = ""
                ATableName = """" & ATableName & """"
                For i = 0 To Params.Length - 1
                    AInsertedFields &= """" & Params(i) & """;"
                Next
                ' Drops the ";" left after the last name, so "Id;Name" ends as the two quoted
                ' names joined by a single ";".
                AInsertedFields = Left(AInsertedFields, AInsertedFields.Length - 1)
            End If
            AInsertCommand.CommandText = DBUtils.BuildInsertCommandText(ATableName, AInsertedFields, "")
            DBUtils.BuildCommandParameters(AInsertCommand, InsertedFields, "")
        End Sub

        Public Overloads Shared Function BuildInsertCommand(ByVal ATableName As String, ByVal AInsertedFields As String) As IDbCommand
            Dim AInsertCommand As IDbCommand = DBCommand.newCommand("")
            BuildInsertCommand(AInsertCommand, ATableName, AInsertedFields)
            Return AInsertCommand
        End Function

        ''' <summary>
        ''' The table name comes from ASelectCommandText and the field list from every column in
        ''' AColumns; the field-list form then builds the command, with quoting when it applies.
        ''' </summary>
        Public Overloads Shared Function BuildInsertCommand(ByVal ASelectCommandText As String, ByVal AColumns As DataColumnCollection) As IDbCommand
            Dim AInsertCommand As IDbCommand = DBCommand.newCommand("")
            Dim TableName As String = ""
            Dim InsertedFields As String = ""

            InsertedFields = DBUtils.GetFieldNamesFromColumns(AColumns)
            TableName = DBUtils.GetTableNameFromSelectText(ASelectCommandText)

            BuildInsertCommand(AInsertCommand, TableName, InsertedFields)
            Return AInsertCommand
        End Function

        ''' <summary>
        ''' Every property the model exposes becomes a column, in descriptor order, with its current
        ''' value taken as the parameter value. A model with Id = 3 and Name = "X" gives fields
        ''' "Id;Name" and values 3 and "X".
        ''' </summary>
        Public Overloads Shared Sub BuildInsertCommandByModel(ByRef AInsertCommand As IDbCommand, ByVal ATableName As String, ByVal AModel As Object)
            Dim properties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(AModel)
            Dim i As Integer
            Dim InsertedFields As String = ""
            Dim Params(properties.Count) As Object
            For i = 0 To properties.Count - 1
                InsertedFields = InsertedFields & properties(i).Name & ";"
                Params(i) = properties(i).GetValue(AModel)
            Next
            ' Skipped for a model with no properties, where there is no trailing ";" to remove.
            If InsertedFields <> "" Then
                InsertedFields = Left(InsertedFields, InsertedFields.Length - 1)
            End If
            AInsertCommand.CommandText = DBUtils.BuildInsertCommandText(ATableName, InsertedFields, "")
            DBUtils.BuildCommandParameters(AInsertCommand, InsertedFields, Params, "")
        End Sub

        Public Overloads Shared Function BuildInsertCommandByModel(ByVal ATableName As String, ByVal AModel As Object) As IDbCommand
            Dim AInsertCommand As IDbCommand = DBCommand.newCommand("")
            BuildInsertCommandByModel(AInsertCommand, ATableName, AModel)
            Return AInsertCommand
        End Function

    End Class
End Namespace
