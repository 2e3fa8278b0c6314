Imports System.Data
Imports System.Data.Common

Namespace DB
Public Class DBConnection
    ''' <summary>
    ''' This caches the final connection strings by connection name (by the string itself for
    ''' newConnection(AConnectionString)). Entries stay until ClearConnection is called. Requests
    ''' from several threads may read and fill it at once.
    ''' </summary>
    Private Shared FMyConnections As New Concurrent.ConcurrentDictionary(Of String, String)

    ''' <summary>
    ''' Captura a cadeia de conexão da conexão passada por parâmetro.
    ''' </summary>
    ''' <param name="AConnectionName">Nome da conexão usada como referência.</param>
    ''' <returns>Cadeia de conexão da conexão.</returns>
    Public Shared Function ConnectionString(Optional ByVal AConnectionName As String = "") As String
        Dim ConnString As String = ""
        Dim Provider As String = ""

        If AConnectionName = "" Then
            AConnectionName = DBStoredConnections.Instance().ActiveConnectionName
        End If

        ' An unknown name returns an empty string.
        If DBStoredConnections.Instance.ConnectionSettingsCollection(AConnectionName) IsNot Nothing Then
            ConnString = DBStoredConnections.Instance.ConnectionSettingsCollection(AConnectionName).ConnectionString
        End If

        Return ConnString
    End Function

    ''' <summary>
    ''' Cria uma nova instância de uma conexão com o banco de dados ativo ainda não aberta
    ''' </summary>
    Public Shared Function newConnection() As IDbConnection
        ' The connection string is not set here.
        Return DBFactory.Instance("").CreateConnection()
    End Function

    ''' <summary>
    ''' Cria uma nova instância de uma conexão com o banco de dados ativo passando uma connection string
    ''' </summary>
    Public Shared Function newConnection(ByVal AConnectionString As String) As IDbConnection
        Dim Conn As IDbConnection = DBFactory.Instance("").CreateConnection()

        ' The cache is keyed by the string passed in, read with the active connection's provider.
        Conn.ConnectionString = GetDecryptedConnectionString(AConnectionString, AConnectionString, DBFactory.Provider())

        Return Conn
    End Function


    ''' <summary>
    ''' Cria uma nova instância de uma conexão com o banco de dados informado ainda não aberta
    ''' </summary>
    Public Shared Function newCustomConnection(ByVal AConnectionName As String) As IDbConnection
        If AConnectionName = "" Then
            AConnectionName = DBStoredConnections.Instance().ActiveConnectionName
        End If

        Dim MyConn As IDbConnection = DBFactory.Instance(AConnectionName).CreateConnection()

        ' An empty name is first replaced by the active name, so both the factory and the cache
        ' use the same key.
        MyConn.ConnectionString = GetDecryptedConnectionString(ConnectionString(AConnectionName), AConnectionName, "")

        Return MyConn
    End Function

    Public Shared Function GetDecryptedConnectionString(ByVal AConnectionString As String, ByVal AConnectionName As String, Optional ByVal AProviderName As String = "") As String
        ' Se já tiver armazenada em cache, não cria outra instância...
        If FMyConnections.ContainsKey(AConnectionName) Then
            Return FMyConnections(AConnectionName)
        End If

        ' Connection String we will return.
        Dim RString As String = ""

        ' Provider Name we will report to user.
        Dim Provider As String = ""

        ' Connection string builder for handling MS-Access and other DB's Connstring.
        Dim CB As System.Data.Common.DbConnectionStringBuilder = Nothing

        If String.IsNullOrEmpty(AProviderName) Then
            AProviderName = DBFactory.Provider(AConnectionName)
        End If

        ' An empty input is cached and returned as "" under this name.
        If AConnectionString <> String.Empty Then

            Dim RB As New System.Text.StringBuilder

            ' Vamos adicionando as outras propriedades, tipo... todos os "Se Não" do Conn.String !
            For Each Segment As String In AConnectionString.Split(";")
                ' A blank segment, as after a closing semicolon, holds no property.
                If Segment.Trim() = "" Then Continue For
                Dim VName As String = Segment.Substring(0, Segment.IndexOf("="))
                Dim VVal As String = Segment.Substring(Segment.IndexOf("=") + 1).Replace("""", "")

                ' Verifica se existe a palavra PAssword  dentro da connString (em qualquer posição)!
                If VName.ToUpper() = "PASSWORD" OrElse VName.ToUpper() = "JET OLEDB:DATABASE PASSWORD" Then
                    If VVal <> "" Then
                        If AProviderName = "System.Data.OleDb" Then
                            ' Valor específico para MS Access.
                            VName = "Jet OLEDB:Database Password"
                        End If
                        VVal = Security.Crypt.Decrypt(VVal)
                    End If
                End If

                ' Adicionando propriedade gerada de conn.string
                RB.Append(VName & "=" & VVal & ";")
            Next

            ' Por enquanto vamos OuPaRmOS o SQL CE!..
            If AProviderName = "System.Data.SqlServerCe.3.5" OrElse AProviderName = "System.Data.OleDb" Then
                FMyConnections(AConnectionName) = RB.ToString
                Return RB.ToString
            End If

            ' Usando Builder para validação de conectionString
            CB = DbProviderFactories.GetFactory(AProviderName).CreateConnectionStringBuilder()
            CB.ConnectionString = RB.ToString

            RString = CB.ConnectionString
        End If

        ' Cadeia de conexão gerada.
        FMyConnections(AConnectionName) = RString

        ' Retornando.
        Return RString
    End Function

    ''' <summary>
    ''' Limpa a memória de conexões de forma que as próximas conexões serão com a nova configuração consultada do web.config.
    ''' </summary>
    Public Shared Sub ClearConnection()
        ' The next request for each name re-reads the configuration and decrypts again.
        FMyConnections.Clear()
    End Sub
End Class
End Namespace
