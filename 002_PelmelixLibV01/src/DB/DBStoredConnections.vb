Imports Pelmelix.Lib.V01.DB
Imports System.Configuration

Namespace DB
''' <summary>
''' Classe de gerenciamento dos endereços de conexões com o banco de dados.
''' </summary>
Public Class DBStoredConnections
    ''' <summary>
    ''' The single instance is created lazily by Instance().
    ''' </summary>
    Private Shared FDBStoredConnections As DBStoredConnections ' Instância singleton da classe.

    Private FActiveConnectionSetting As ConnectionStringSettings = Nothing ' Configuração da conexão do banco de dados.

    ''' <summary>
    ''' Construtor vazio.
    ''' </summary>
    Private Sub New()
        ' Any exception during setup is swallowed. The instance is still created, but possibly
        ' with no active connection.
        Try
            ' Removendo as configurações incorretas.
            For Each css As ConnectionStringSettings In ConnectionSettingsCollection.Cast(Of ConnectionStringSettings).ToList()
                ' An entry with a blank provider or connection string is removed, and the
                ' configuration file is saved at once; the loop runs over a copy of the collection.
                If (css.ProviderName.Trim() = "") OrElse (css.ConnectionString.Trim() = "") Then
                    Me.RemoveStoredConnection(css.Name)
                End If
            Next

            ' Definido a conexão ativa.
            If Not Me.Configuration.AppSettings.Settings("ConnectionDefault") Is Nothing Then
                ' The ConnectionDefault app setting names the starting connection. If the name has
                ' no entry, the active setting stays Nothing.
                Dim ADef As String = Me.Configuration.AppSettings.Settings("ConnectionDefault").Value
                FActiveConnectionSetting = Me.ConnectionSettingsCollection(ADef)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fornece acesso a instância singeton da classe, evitando que outras sejam instanciadas acidentalmente.
    ''' </summary>
    Public Shared Function Instance() As DBStoredConnections
        ' The instance is created on the first call and reused after that.
        If FDBStoredConnections Is Nothing Then FDBStoredConnections = New DBStoredConnections
        Return FDBStoredConnections
    End Function

    ''' <summary>
    ''' Fornece acesso as configurações do serviço.
    ''' </summary>
    Public ReadOnly Property [Configuration]() As System.Configuration.Configuration
        Get
            Return AppConfiguration.Configuration
        End Get
    End Property

    ''' <summary>
    ''' Retorna as configurações de cadeia de conexão.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ConnectionSettingsCollection() As ConnectionStringSettingsCollection
        Get
            Return Me.Configuration.ConnectionStrings.ConnectionStrings
        End Get
    End Property

    ''' <summary>
    ''' Fornece acesso a configuração da conexão ativa.
    ''' </summary>
    Public ReadOnly Property ActiveConnection() As ConnectionStringSettings
        Get
            Return FActiveConnectionSetting
        End Get
    End Property

    ''' <summary>
    ''' Fornece acesso ao nome da conexão ativa.
    ''' </summary>
    Public Property ActiveConnectionName() As String
        Get
            ' An empty string means no connection is active; DBConnection reads that as "use the
            ' active one".
            If FActiveConnectionSetting Is Nothing Then Return ""
            Return FActiveConnectionSetting.Name
        End Get
        Set(ByVal value As String)
            ' Alterando o nome da conexão ativa.
            FActiveConnectionSetting = Me.Configuration.ConnectionStrings.ConnectionStrings(value)

            ' Atualizando DBFactory.
            DBFactory.Reload(value)

            ' Atualizando DBDaoManager.
            DBDaoManager.UpdateActiveConnection(value)
        End Set
    End Property

    ''' <summary>
    ''' Define uma conexão como sendo a padrão/ativa.
    ''' </summary>
    ''' <param name="AConnName">Nome da conexão.</param>
    Public Sub SetConnectionDefault(ByVal AConnName As String)
        ' Definindo a padrão.
        If Me.Configuration.AppSettings.Settings("ConnectionDefault") Is Nothing Then
            ' The default is saved to the configuration before the active connection is switched.
            Me.Configuration.AppSettings.Settings.Add("ConnectionDefault", AConnName)
        Else
            Me.Configuration.AppSettings.Settings("ConnectionDefault").Value = AConnName
        End If
        ' Full writes every section: Mono's default save (Modified) leaves out a section saved
        ' before and not changed since, and the file then loses it.
        Me.Configuration.Save(ConfigurationSaveMode.Full)

        ' Atualizando o nome da conexão ativa.
        Me.ActiveConnectionName = AConnName
    End Sub


    ''' <summary>
    ''' Adiciona uma nova configuração de conexão.
    ''' </summary>
    Public Sub AddStoredConnection(ByVal AConnName As String, ByVal AConnString As String, ByVal AProvider As String)
        Dim css As New ConnectionStringSettings(AConnName, AConnString, AProvider)
        ' The new connection becomes active at once, but ConnectionDefault is left unchanged.
        Me.ConnectionSettingsCollection.Add(css)
        Me.Configuration.Save(ConfigurationSaveMode.Full)

        ' Atualizando o nome da conexão ativa.
        Me.ActiveConnectionName = AConnName
    End Sub

    ''' <summary>
    ''' Remove uma configuração de conexão.
    ''' </summary>
    Public Sub RemoveStoredConnection(ByVal AConnName As String)
        ' The active setting and any cached string in DBConnection are not cleared here.
        Me.ConnectionSettingsCollection.Remove(AConnName)
        Me.Configuration.Save(ConfigurationSaveMode.Full)
    End Sub

    Public Sub Salvar()
    End Sub
End Class
End Namespace
