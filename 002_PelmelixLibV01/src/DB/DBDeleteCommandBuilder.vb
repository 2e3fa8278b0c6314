' Builds DELETE commands keyed on ";"-separated fields, with DBUtils writing the SQL text and its
' parameters. The plain forms leave parameter values to be set later, and the ByModel forms fill
' them from matching properties of an object. Each Function overload creates a new command and
' hands it to the Sub of the same shape.
Imports System.ComponentModel

Namespace DB
    Public Class DBDeleteCommandBuilder

        Public Overloads Shared Sub BuildDeleteCommand(ByRef ADeleteCommand As IDbCommand, ByVal ATableName As String, ByVal AKeyFields As String)
            ADeleteCommand.CommandText = DBUtils.BuildDeleteCommandText(ATableName, AKeyFields, "")
            DBUtils.BuildCommandParameters(ADeleteCommand, AKeyFields, "")
        End Sub

        Public Overloads Shared Function BuildDeleteCommand(ByVal ATableName As String, ByVal AKeyFields As String) As IDbCommand
            Dim ADeleteCommand As IDbCommand = DBCommand.newCommand("")
            BuildDeleteCommand(ADeleteCommand, ATableName, AKeyFields)
            Return ADeleteCommand
        End Function

        ''' <summary>
        ''' Each key name is looked up case-sensitively among the model's properties, and its value
        ''' is stored at the same index. "Id;Code" on a model with Id = 7 and Code = "A" gives 7 and
        ''' "A".
        ''' </summary>
        Public Overloads Shared Sub BuildDeleteCommandByModel(ByRef ADeleteCommand As IDbCommand, ByVal ATableName As String, ByVal AKeyFields As String, ByVal AModel As Object)
            Dim properties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(AModel)
            Dim i As Integer
            Dim Params(properties.Count) As Object
            Dim ParamsArray As String() = AKeyFields.Split(";"c)
            For i = 0 To ParamsArray.Length - 1
                Dim propdesc As PropertyDescriptor = properties.Find(ParamsArray(i), False)
                Params(i) = propdesc.GetValue(AModel)
            Next
            ADeleteCommand.CommandText = DBUtils.BuildDeleteCommandText(ATableName, AKeyFields, "")
            DBUtils.BuildCommandParameters(ADeleteCommand, AKeyFields, Params, "")
        End Sub

        Public Overloads Shared Function BuildDeleteCommandByModel(ByVal ATableName As String, ByVal AKeyFields As String, ByVal AModel As Object) As IDbCommand
            Dim ADeleteCommand As IDbCommand = DBCommand.newCommand("")
            BuildDeleteCommandByModel(ADeleteCommand, ATableName, AKeyFields, AModel)
            Return ADeleteCommand
        End Function


    End Class
End Namespace
