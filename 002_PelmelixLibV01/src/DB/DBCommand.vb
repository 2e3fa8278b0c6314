Imports System.Data
Imports System.Data.Common

Namespace DB
Public Class DBCommand
    ''' <summary>
    ''' Cria um novo comando a partir do banco conectado.
    ''' </summary>
    Public Shared Function newCommand(Optional ByVal AConnectionName As String = "") As IDbCommand
        ' The command has no text or connection; the caller must set both.
        Return DBFactory.Instance(AConnectionName).CreateCommand()
    End Function

    ''' <summary>
    ''' Cria um novo comando a partir do banco conectado.
    ''' </summary>
    Public Shared Function newCommand(ByVal ACmdText As String, ByVal AConnection As IDbConnection, Optional ByVal AConnectionName As String = "") As IDbCommand
        Dim CMD As IDbCommand = DBFactory.Instance(AConnectionName).CreateCommand()

        CMD.CommandText = ACmdText
        ' The connection is attached but not opened. The factory is chosen by AConnectionName, not
        ' by the provider of this connection object.
        CMD.Connection = AConnection

        Return CMD
    End Function


    ''' <summary>
    ''' Cria um novo comando a partir do banco conectado.
    ''' </summary>
    Public Shared Function newCommand(ByVal ACmdText As String, ByVal ATransaction As IDbTransaction, Optional ByVal AConnectionName As String = "") As IDbCommand
        Dim CMD As IDbCommand = DBFactory.Instance(AConnectionName).CreateCommand()

        CMD.CommandText = ACmdText
        ' Taking the connection from the transaction keeps the two matched. A Nothing transaction
        ' throws here.
        CMD.Connection = ATransaction.Connection
        CMD.Transaction = ATransaction

        Return CMD
    End Function
End Class
End Namespace
