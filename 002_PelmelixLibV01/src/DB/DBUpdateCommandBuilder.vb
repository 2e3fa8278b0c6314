' Builds UPDATE commands: DBUtils.BuildUpdateCommandText writes the text from the table, key
' fields and updated fields, and DBUtils.BuildCommandParameters adds the parameters. Field lists
' are strings separated by ';'. The Function overloads create a new command with
' DBCommand.newCommand and fill it through the matching Sub.
Namespace DB

Public Class DBUpdateCommandBuilder


    Public Shared Sub BuildUpdateCommand(ByRef AUpdateCommand As IDbCommand, _
                              ByVal ATableName As String, _
                              ByVal AKeyFields As String, _
                              ByVal AUpdatedFields As String)

        AUpdateCommand.CommandText = DBUtils.BuildUpdateCommandText(ATableName, AKeyFields, AUpdatedFields)

        ' Parameters are built for the key fields first, then for the updated fields: keys "Id"
        ' and fields "Nome;Valor" give "Id;Nome;Valor". With no key fields, only the updated
        ' fields get parameters.
        If AKeyFields <> "" And Not IsNothing(AKeyFields) Then
            AUpdatedFields = AKeyFields + ";" + AUpdatedFields
        End If

        DBUtils.BuildCommandParameters(AUpdateCommand, AUpdatedFields)
    End Sub

    Public Shared Function BuildUpdateCommand(ByVal ATableName As String, _
                                              ByVal AKeyFields As String, _
                                              ByVal AUpdatedFields As String) As IDbCommand
        Dim result As IDbCommand = DBCommand.newCommand

        BuildUpdateCommand(result, ATableName, AKeyFields, AUpdatedFields)

        Return result
    End Function

    Public Shared Sub BuildUpdateCommandByModel(ByRef AUpdateCommand As IDbCommand, _
                            ByVal ATableName As String, _
                            ByVal AKeyFields As String, _
                            ByVal AModel As Object)


        ' Every property of AModel becomes an updated field, and its current value becomes the
        ' matching parameter value, in the order TypeDescriptor lists them. Key fields appear only
        ' in the text and get no parameters of their own here.
        Dim propCollection As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(AModel)
        Dim values(0 To propCollection.Count) As Object
        Dim i As Integer
        Dim updatedFields As String = ""

        For i = 0 To propCollection.Count - 1
            updatedFields += propCollection(i).Name + ";"
            values(i) = propCollection(i).GetValue(AModel)
        Next

        ' Drops the trailing ';', so properties Id and Nome give "Id;Nome".
        If updatedFields <> "" Then
            updatedFields = Left(updatedFields, updatedFields.Length - 1)
        End If


        AUpdateCommand.CommandText = DBUtils.BuildUpdateCommandText(ATableName, AKeyFields, updatedFields)


        DBUtils.BuildCommandParameters(AUpdateCommand, updatedFields, values)

    End Sub

    Public Shared Function BuildUpdateCommandByModel(ByVal ATableName As String, _
                                                        ByVal AKeyFields As String, _
                                                        ByVal AModel As Object) As IDbCommand
        Dim result As IDbCommand = DBCommand.newCommand

        BuildUpdateCommandByModel(result, ATableName, AKeyFields, AModel)

        Return result
    End Function
End Class

End Namespace
