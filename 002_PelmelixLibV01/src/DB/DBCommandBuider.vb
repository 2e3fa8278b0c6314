Imports System.Data.Common

Namespace DB
Public Class DBCommandBuider

    ''' <summary>
    ''' Cria uma nova ferramenta de construção de comandos (insert, update e delete) a partir de uma conexão passada.
    ''' </summary>
    Public Shared Function newCommandBuilder() As DbCommandBuilder
        ' This always uses the factory for "", never a named connection. A DataAdapter must be
        ' assigned before commands are generated.
        Return DBFactory.Instance("").CreateCommandBuilder()
    End Function

    ''' <summary>
    ''' Cria uma nova ferramenta de construção de comandos (insert, update e delete) com um adaptador de dados passado como parâmetro.
    ''' </summary>
    Public Shared Function newCommandBuilder(ByVal ADataAdapter As IDbDataAdapter) As DbCommandBuilder
        Dim CMDB As DbCommandBuilder = DBFactory.Instance("").CreateCommandBuilder()
        ' The adapter must be a DbDataAdapter for this assignment to succeed at run time.
        CMDB.DataAdapter = ADataAdapter
        Return CMDB
    End Function

End Class
End Namespace
