Imports System.Reflection
Imports System.Windows.Forms
Imports FirebirdSql.Data.FirebirdClient
Imports Pelmelix.Lib.V01.ConnectionStringFactory
Imports Pelmelix.Lib.V01.DB
Imports Pelmelix.Lib.V01.Security

''' <summary>
''' Painéis de conexão e parsers com a senha guardada por Crypt: cada painel num Form sob
''' Xvfb, carregado de uma cadeia salva, editado pelo teclado (WM_CHAR), escrito de volta, salvo com
''' AddStoredConnection e decifrado por DBConnection.
''' </summary>
Public Class ConnectionPanelsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own form, and Dispose
    ''' releases it.
    ''' </summary>
    Private ReadOnly FForm As New Form With {.Size = New Drawing.Size(420, 260)}

    ''' <summary>
    ''' This runs before every test case, so the database is prepared and UseHostConfig is applied
    ''' again for each row of the theories.
    ''' </summary>
    Public Sub New()
        TestDatabase.Prepare()
        StandInProvider.StandInProviderFactory.UseHostConfig()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        FForm.Dispose()
    End Sub

    ''' <summary>
    ''' The panel must already exist in AFactory.Control. Showing the form creates its window
    ''' handles, and DoEvents lets pending messages run before the boxes are filled or typed into.
    ''' </summary>
    Private Function Mostrar(AFactory As ConnectionControlsFactory) As UserControl
        FForm.Controls.Add(AFactory.Control)
        FForm.Show()
        Application.DoEvents()
        Return AFactory.Control
    End Function

    Private Shared Function Caixa(APainel As Control, ANome As String) As Control
        ' The search also covers nested containers. Single throws when a name is missing or
        ' repeated, so a renamed box fails the test at once.
        Return APainel.Controls.Find(ANome, True).Single()
    End Function

    ''' <summary>Seleciona tudo e digita por cima, um WM_CHAR por caractere à caixa com o foco.</summary>
    Private Shared Sub Digitar(APainel As Control, ANome As String, ATexto As String)
        Dim LCaixa = DirectCast(Caixa(APainel, ANome), TextBox)
        LCaixa.Focus()
        LCaixa.SelectAll()
        ' WndProc is protected, so it is fetched by reflection and invoked on the box directly.
        Dim LWndProc = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each LC As Char In ATexto
            ' &H102 is WM_CHAR with the character code in wParam. Because SelectAll ran first, the
            ' first character replaces the old text and the rest are appended.
            LWndProc.Invoke(LCaixa, New Object() {Message.Create(LCaixa.Handle, &H102, New IntPtr(AscW(LC)), IntPtr.Zero)})
        Next
    End Sub

    ''' <summary>
    ''' ACampos: "caixa,chave,valor salvo,valor novo|..."; ASenhaDecifrada: a chave da senha na cadeia
    ''' que DBConnection dá ao provedor.
    ''' </summary>
    <Theory>
    <InlineData("MySql.Data.MySqlClient", "txtServer,Server,srv-antigo,srv-novo|txtPort,Port,3306,3307|txtDatabase,Database,db_antigo,db_novo|txtUser,User,usr_antigo,usr_novo", "", "Password")>
    <InlineData("System.Data.SqlClient", "txtServer,Data Source,srv-antigo,srv-novo|txtDatabase,Initial Catalog,db_antigo,db_novo|txtUser,User ID,usr_antigo,usr_novo", "", "Password")>
    <InlineData("System.Data.SqlServerCe.3.5", "txtDatabase,Data Source,C:\dados\antigo.sdf,C:\dados\novo.sdf", "", "Password")>
    <InlineData("System.Data.OracleClient", "txtServer,Data Source,ORCL_ANTIGO,ORCL_NOVO|txtUser,User ID,usr_antigo,usr_novo", ";Persist Security Info=True;Unicode=True", "Password")>
    <InlineData("Oracle.DataAccess.Client", "txtServer,Data Source,ORCL_ANTIGO,ORCL_NOVO|txtUser,User ID,usr_antigo,usr_novo", ";Persist Security Info=True", "Password")>
    <InlineData("Oracle.ManagedDataAccess.Client", "txtServer,Data Source,ORCL_ANTIGO,ORCL_NOVO|txtUser,User ID,usr_antigo,usr_novo", "", "Password")>
    <InlineData("FirebirdSql.Data.FirebirdClient", "txtServer,data source,srv-antigo,srv-novo|txtDatabase,initial catalog,C:\dados\ANTIGO.FDB,C:\dados\NOVO.FDB|txtUser,user id,SYSDBA,usr_novo", "", "Password")>
    <InlineData("System.Data.OleDb", "txtProvider,Provider,Microsoft.Jet.OLEDB.4.0,Microsoft.ACE.OLEDB.12.0|txtDatasource,Data source,C:\dados\antigo.mdb,C:\dados\novo.mdb|txtUser,User ID,Admin,usr_novo", "", "Jet OLEDB:Database Password")>
    Public Sub PainelCarregaEditaEscreveESalvaComSenhaCifrada(AProvider As String, ACampos As String, AOutras As String, ASenhaDecifrada As String)
        ' Each entry becomes {box, key, saved value, new value}. For example,
        ' "txtPort,Port,3306,3307" gives box txtPort, key Port, saved value 3306 and new value
        ' 3307.
        Dim LCampos = ACampos.Split("|"c).Select(Function(c) c.Split(","c)).ToList()
        ' For the MySQL row this gives
        ' "Server=srv-antigo;Port=3306;Database=db_antigo;User=usr_antigo;Password=" followed by
        ' the ciphertext and then AOutras. AOutras adds keys that have no box, such as Unicode for
        ' OracleClient.
        Dim LSalva = String.Join(";", LCampos.Select(Function(c) c(1) & "=" & c(2))) & ";Password=" & Crypt.Encrypt("senha antiga") & AOutras

        Dim LFactory = ConnectionControlsFactories.GetFactory(AProvider)
        Dim LPainel = Mostrar(LFactory)
        LFactory.ConnectionStringToControls(LSalva)
        For Each LC In LCampos
            Assert.Equal(LC(2), Caixa(LPainel, LC(0)).Text)
        Next
        Assert.Equal("senha antiga", Caixa(LPainel, "txtPassword").Text)

        For Each LC In LCampos
            Digitar(LPainel, LC(0), LC(3))
        Next
        Digitar(LPainel, "txtPassword", "N0va senh@")
        LFactory.ControlsToConnectionString()
        Dim LEscrita = LFactory.ConnectionStringParser.GetConnectionString()

        ' A fresh parser reads the written string, so the checks depend only on the text produced
        ' and not on the factory's builder.
        Dim LLida = ConnectionStringParserFactories.GetFactory(AProvider)
        LLida.ReadConnectionString(LEscrita)
        For Each LC In LCampos
            ' Keys are looked up as spelled in the row, for example the lowercase "data source"
            ' for Firebird.
            Assert.Equal(LC(3), CStr(LLida.DBConnectionStringBuilder(LC(1))))
        Next
        ' The password travels as ciphertext, and decrypting it must give back exactly what was
        ' typed.
        Assert.Equal("N0va senh@", Crypt.Decrypt(CStr(LLida.DBConnectionStringBuilder("Password"))))

        ' AddStoredConnection makes the saved connection the active one, and the DAOs of the active
        ' connection that other tests left would connect to it: they stay apart meanwhile.
        Dim LDaos = GetType(DBDaoManager).GetField("ActiveConnectionChangedEvent", BindingFlags.NonPublic Or BindingFlags.Static)
        ' The field is Shared, so the target object is Nothing. The current handler list is kept
        ' so Finally can put it back.
        Dim LHandlers = LDaos.GetValue(Nothing)
        LDaos.SetValue(Nothing, Nothing)
        Dim LStored = DBStoredConnections.Instance()
        Dim LAtiva = LStored.ActiveConnectionName
        ' A fresh GUID in "N" form (32 hex digits) keeps the name from clashing with connections
        ' already stored.
        Dim LNome = "conexao_" & Guid.NewGuid().ToString("N")
        Try
            LStored.AddStoredConnection(LNome, LEscrita, AProvider)
            ' DBConnection hands the provider a decrypted string whose password key can differ
            ' from Password. For OleDb it is "Jet OLEDB:Database Password", which is why
            ' ASenhaDecifrada names the key.
            Dim LDecifrada As New System.Data.Common.DbConnectionStringBuilder() With {
                .ConnectionString = DBConnection.GetDecryptedConnectionString(DBConnection.ConnectionString(LNome), LNome)}
            Assert.Equal("N0va senh@", CStr(LDecifrada(ASenhaDecifrada)))
        Finally
            ' This runs even when an assertion fails. The handlers are restored last, so they stay
            ' detached while the active name is set back.
            LStored.RemoveStoredConnection(LNome)
            LStored.ActiveConnectionName = LAtiva
            LDaos.SetValue(Nothing, LHandlers)
        End Try
    End Sub

    ''' <summary>
    ''' Each row starts from one server type and switches the combo to the other, so both directions
    ''' of the mapping are checked.
    ''' </summary>
    <Theory>
    <InlineData("Servidor", FbServerType.Default, "Embutido", FbServerType.Embedded)>
    <InlineData("Embutido", FbServerType.Embedded, "Servidor", FbServerType.Default)>
    Public Sub FirebirdTipoDoServidorComParserEntregue(AItem As String, ATipo As FbServerType, AOutroItem As String, AOutroTipo As FbServerType)
        Dim LFactory As New FirebirdConnectionControlsFactory("FirebirdSql.Data.FirebirdClient")
        LFactory.ConnectionStringParser = New FirebirdConnectionStringParser("FirebirdSql.Data.FirebirdClient")
        Dim LPainel = Mostrar(LFactory)
        ' ServerType is given as the enum's integer, and the combo must show the matching item
        ' name.
        LFactory.ConnectionStringToControls("ServerType=" & CInt(ATipo) & ";Database=C:\dados\ANTIGO.FDB;User=SYSDBA;Password=" & Crypt.Encrypt("masterkey"))
        Dim LCombo = DirectCast(Caixa(LPainel, "cmbServerType"), ComboBox)
        Assert.Equal({AItem, "C:\dados\ANTIGO.FDB", "SYSDBA", "masterkey"},
                     {LCombo.Text, Caixa(LPainel, "txtDatabase").Text, Caixa(LPainel, "txtUser").Text, Caixa(LPainel, "txtPassword").Text})

        ' FindStringExact returns the index of the other item, and setting SelectedIndex changes
        ' the choice before the string is written back.
        LCombo.SelectedIndex = LCombo.FindStringExact(AOutroItem)
        Digitar(LPainel, "txtDatabase", "C:\dados\NOVO.FDB")
        Digitar(LPainel, "txtPassword", "N0va senh@")
        LFactory.ControlsToConnectionString()
        ' FbConnectionStringBuilder parses the written string, so ServerType, Database and
        ' Password are read through the Firebird client's own key handling.
        Dim LEscrita As New FbConnectionStringBuilder(LFactory.ConnectionStringParser.GetConnectionString())
        Assert.Equal(AOutroTipo, LEscrita.ServerType)
        Assert.Equal("C:\dados\NOVO.FDB", LEscrita.Database)
        Assert.Equal("N0va senh@", Crypt.Decrypt(LEscrita.Password))
    End Sub

    <Fact>
    Public Sub ProvedorDesconhecidoNaoTemPainelNemParser()
        ' Npgsql has neither a panel nor a parser, and both registries answer with Nothing instead
        ' of throwing.
        Assert.Null(ConnectionControlsFactories.GetFactory("Npgsql"))
        Assert.Null(ConnectionStringParserFactories.GetFactory("Npgsql"))
    End Sub
End Class
