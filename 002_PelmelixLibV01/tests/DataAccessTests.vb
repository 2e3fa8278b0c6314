Imports System.Configuration
Imports Pelmelix.Lib.V01.DB

''' <summary>Data access on the MariaDB of .ci/run, through the library's own classes.</summary>
Public Class DataAccessTests
    Implements IDisposable

    ''' <summary>
    ''' Shared by every instance in the process, so ids from different tests in one run never meet.
    ''' Each run starts at 1,500,000,000 plus a random multiple of 1000 below 500,000,000, so the
    ''' highest start, 1,999,999,000, leaves room below Int32.MaxValue.
    ''' </summary>
    Private Shared FProximoId As Integer = 1500000000 + New Random().Next(0, 500000) * 1000
    ''' <summary>
    ''' The ids this instance handed out. Dispose deletes the rows that carry them.
    ''' </summary>
    Private ReadOnly FIds As New List(Of Integer)

    Public Sub New()
        ' Runs before each test, since xUnit builds a new instance per test. It prepares the
        ' database and creates the order table if it is missing.
        TestDatabase.Prepare()
        TestDatabase.Execute("CREATE TABLE IF NOT EXISTS dat_pedido (NidPedido INT NOT NULL PRIMARY KEY, NidPessoa INT NOT NULL, DesItem VARCHAR(50) NOT NULL)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' NovoId supplies both person ids and order ids, so each id clears orders that match
        ' either column before the person row goes.
        For Each LId In FIds
            TestDatabase.Execute("DELETE FROM dat_pedido WHERE NidPessoa = @p0 OR NidPedido = @p0", LId)
            TestDatabase.Execute("DELETE FROM tpessoa WHERE NidPessoa = @p0", LId)
        Next
    End Sub

    Private Function NovoId() As Integer
        ' Increments the shared counter, then records the id for cleanup.
        FProximoId += 1
        FIds.Add(FProximoId)
        Return FProximoId
    End Function

    ''' <summary>Rows of tpessoa named "tag nome", with ids of this run.</summary>
    Private Function NovasPessoas(ByRef ATag As String, ByVal ParamArray ANomes() As String) As Integer()
        ' The tag is "dat" plus 10 hex characters of a GUID. It comes back through ByRef so the
        ' caller can find its own rows with LIKE tag%.
        ATag = "dat" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Dim LIds(ANomes.Length - 1) As Integer
        For I = 0 To ANomes.Length - 1
            LIds(I) = NovoId()
            TestDatabase.Execute("INSERT INTO tpessoa (NidPessoa, NomPessoa) VALUES (@p0, @p1)", LIds(I), ATag & " " & ANomes(I))
        Next
        Return LIds
    End Function

    Private Shared Function Coluna(ByVal ADao As DBDao, ByVal AField As String) As List(Of String)
        ' CStr is applied to every cell, so the column must hold no nulls.
        Return ADao.DataTable.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(AField))).ToList()
    End Function

    Private Shared Function NomeNoBanco(ByVal AId As Integer) As Object
        ' A deleted or never-inserted id gives the null that the asserts expect.
        Return TestDatabase.Scalar("SELECT NomPessoa FROM tpessoa WHERE NidPessoa = @p0", AId)
    End Function

    <Fact>
    Public Sub ConexaoAtivaDoConfigEDaoSegueATrocaDePadrao()
        Dim LStored = DBStoredConnections.Instance()
        Assert.Equal(TestDatabase.ConnectionName, LStored.ActiveConnectionName)
        ' An empty name makes the DAO use the active connection.
        Dim LDao As New DBDao("")
        LDao.Fill("SELECT @@character_set_client AS Cs")
        Assert.NotEqual("latin1", LDao.FieldAsString("Cs"))
        Try
            ' The alternate entry is the stored string with a latin1 character set. Once it is the
            ' default, the same DAO's next Fill reports latin1, so the connection is chosen again
            ' at each Fill.
            LStored.AddStoredConnection("dat_alt", TestDatabase.StoredConnectionString() & ";Character Set=latin1", TestDatabase.ProviderName)
            LStored.SetConnectionDefault("dat_alt")
            Assert.Equal("dat_alt", ConexaoPadraoSalva())
            LDao.Fill("SELECT @@character_set_client AS Cs")
            Assert.Equal("latin1", LDao.FieldAsString("Cs"))
        Finally
            ' Restoring the default and removing the entry in Finally keeps other tests on the
            ' original connection even when an assert fails.
            LStored.SetConnectionDefault(TestDatabase.ConnectionName)
            LStored.RemoveStoredConnection("dat_alt")
        End Try
        LDao.Fill("SELECT @@character_set_client AS Cs")
        Assert.NotEqual("latin1", LDao.FieldAsString("Cs"))
        Assert.Equal(TestDatabase.ConnectionName, ConexaoPadraoSalva())
    End Sub

    ''' <summary>The default connection saved in the product config, checked with its stored string.</summary>
    Private Shared Function ConexaoPadraoSalva() As String
        ' Opens the config file at TestDatabase.ConfigPath and reads ConnectionDefault. It also
        ' checks that the string saved there equals the one held in memory.
        Dim LSalva = ConfigurationManager.OpenMappedExeConfiguration(New ExeConfigurationFileMap With {.ExeConfigFilename = TestDatabase.ConfigPath}, ConfigurationUserLevel.None)
        Dim LNome = LSalva.AppSettings.Settings("ConnectionDefault").Value
        Assert.Equal(DBStoredConnections.Instance().ConnectionSettingsCollection(LNome).ConnectionString, LSalva.ConnectionStrings.ConnectionStrings(LNome).ConnectionString)
        Return LNome
    End Function

    ''' <summary>A host starting with a blank stored entry: it is dropped and ConnectionDefault still read.</summary>
    <Fact>
    Public Sub EntradaEmBrancoERemovidaEOPadraoAindaELido()
        ' A fresh AppDomain gets its own DBStoredConnections instance, so the blank entry is
        ' already in the configuration when that instance is built. Results come back through
        ' SetData and GetData, and the domain is unloaded in Finally.
        Dim LHost = AppDomain.CreateDomain("dat_host", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            LHost.DoCallBack(AddressOf HostComEntradaEmBranco)
            Assert.Equal(TestDatabase.ConnectionName, LHost.GetData("ativa"))
            Assert.Equal(False, LHost.GetData("vazia"))
        Finally
            AppDomain.Unload(LHost)
        End Try
    End Sub

    ''' <summary>
    ''' Runs inside the other domain through DoCallBack. It adds an entry with empty values, builds
    ''' the instance, and stores the active name and whether the blank entry survived.
    ''' </summary>
    Public Shared Sub HostComEntradaEmBranco()
        AppConfiguration.Configuration.ConnectionStrings.ConnectionStrings.Add(New ConnectionStringSettings("dat_vazia", "", ""))
        Dim LStored = DBStoredConnections.Instance()
        AppDomain.CurrentDomain.SetData("ativa", LStored.ActiveConnectionName)
        AppDomain.CurrentDomain.SetData("vazia", LStored.ConnectionSettingsCollection("dat_vazia") IsNot Nothing)
    End Sub

    <Fact>
    Public Sub ConexaoAbreComSenhaDecifradaEParametroComPrefixo()
        ' The stored string holds the encrypted password, yet the connection opens as the pelmelix
        ' user.
        Assert.Contains("Password=" & Pelmelix.Lib.V01.Security.Crypt.Encrypt("pelmelix"), DBStoredConnections.Instance().ActiveConnection.ConnectionString)
        Using LConn = DBConnection.newCustomConnection("")
            LConn.Open()
            ' paramChar supplies the provider's prefix in the SQL, while the parameter itself is
            ' named plain "v". 41 + 1 gives 42 after the user name.
            Dim LCmd = DBCommand.newCommand("SELECT CONCAT(CURRENT_USER(), '/', " & DBDataParameter.paramChar() & "v + 1)", LConn)
            LCmd.Parameters.Add(DBDataParameter.newDataParameter("v", 41))
            Assert.Equal("pelmelix@localhost/42", LCmd.ExecuteScalar())
        End Using
    End Sub

    ''' <summary>newConnection opens the string it is given (here with a closing ";"), though the active one is cached.</summary>
    <Fact>
    Public Sub ConexaoAbreACadeiaInformada()
        ' Opening the active connection first puts it in the cache. The explicit string passed
        ' next, ending in ";", must still be the one used.
        DBConnection.newCustomConnection("").Dispose()
        Using LConn = DBConnection.newConnection(TestDatabase.StoredConnectionString() & ";Character Set=latin1;")
            LConn.Open()
            Assert.Equal("latin1", DBCommand.newCommand("SELECT @@character_set_client", LConn).ExecuteScalar())
        End Using
    End Sub

    ''' <summary>Threads asking at once for a connection not yet cached, as in a web application, all get its string.</summary>
    <Fact>
    Public Sub PedidosSimultaneosDeUmaConexaoNova()
        Dim LCadeia = TestDatabase.StoredConnectionString()
        ' Each of 10 rounds uses a new name, so four concurrent requests meet an uncached entry.
        ' Every result must contain the decrypted password.
        For LVez = 1 To 10
            Dim LNome = "dat_" & Guid.NewGuid().ToString("N")
            Dim LPedidos = Enumerable.Range(0, 4).Select(Function(i) Threading.Tasks.Task.Run(Function() DBConnection.GetDecryptedConnectionString(LCadeia, LNome, TestDatabase.ProviderName))).ToArray()
            Assert.All(Threading.Tasks.Task.WhenAll(LPedidos).Result, Sub(c) Assert.Contains("password=pelmelix", c.ToLower()))
        Next
    End Sub

    ''' <summary>A DAO on a transaction of another named connection (SQLite, which Mono registers).</summary>
    <Fact>
    Public Sub DaoSobreTransacaoDeConexaoNomeadaUsaOProvedorDela()
        Dim LConns = DBStoredConnections.Instance().ConnectionSettingsCollection
        ' An in-memory SQLite entry is added for this test only and removed in Finally.
        LConns.Add(New ConnectionStringSettings("dat_sqlite", "Data Source=:memory:", "Mono.Data.Sqlite"))
        Try
            Using LConn = DBConnection.newCustomConnection("dat_sqlite")
                LConn.Open()
                Dim LTrans = LConn.BeginTransaction()
                ' The DAO runs on the transaction of the SQLite connection, so the query goes to
                ' SQLite; its version starts with "3.".
                Dim LDao As New DBDao(LTrans, "dat_sqlite")
                LDao.Fill("SELECT sqlite_version() AS V")
                Assert.StartsWith("3.", LDao.FieldAsString("V"))
                LTrans.Rollback()
            End Using
        Finally
            LConns.Remove("dat_sqlite")
        End Try
    End Sub

    ''' <summary>Parameters and a query built for a named connection take its provider's prefix and rules.</summary>
    <Fact>
    Public Sub ParametroEConsultaDeConexaoNomeadaSeguemSeuProvedor()
        Dim LConns = DBStoredConnections.Instance().ConnectionSettingsCollection
        ' The SQL Server entry is never opened. It only decides parameter types, the "@" prefix
        ' and the SQL text.
        LConns.Add(New ConnectionStringSettings("dat_sql", "Data Source=dat", "System.Data.SqlClient"))
        Try
            Dim LParam = DBDataParameter.newDataParameter("Nome", "Ana", "dat_sql")
            Dim LParam5 = DBDataParameter.newDataParameter("Nome", "Ana", 10, DbType.String, "dat_sql")
            Assert.Equal({"SqlParameter @Nome", "SqlParameter @Nome"}, {LParam.GetType().Name & " " & LParam.ParameterName, LParam5.GetType().Name & " " & LParam5.ParameterName})
            Dim LQuery As New DBQueryBuilder("dat_sql", "tpessoa AS p")
            Dim LFiltro = LQuery.AddFilter("p.NomPessoa", "Ana")
            ' The expected text, double spaces included, must match exactly; the filter's
            ' parameter is named "@" plus the filter's ID.
            Assert.Equal("SELECT * FROM tpessoa AS p  WHERE (p.NomPessoa  =  @" & LFiltro.ID & ")", LQuery.GetText())
            Assert.Equal("@" & LFiltro.ID, LQuery.GetParameters()(0).ParameterName)
        Finally
            LConns.Remove("dat_sql")
        End Try
    End Sub

    <Fact>
    Public Sub PreencheNavegaELocaliza()
        Dim LTag As String = Nothing
        Dim LIds = NovasPessoas(LTag, "Ana", "Bia", "Caio")
        Dim LDao As New DBDao("")
        ' Loads the given fields, separated by ";", of the rows whose key equals the value, so
        ' only Bia's row comes back.
        LDao.Fill("tpessoa", "NidPessoa;NomPessoa", "NidPessoa", New Object() {LIds(1)})
        Assert.Equal({LTag & " Bia"}, Coluna(LDao, "NomPessoa"))

        LDao.Fill("SELECT * FROM tpessoa WHERE NomPessoa LIKE '" & LTag & "%' ORDER BY NidPessoa")
        ' After Fill the cursor is at BOF. Two NextRow calls reach RowNo 2, which is zero-based
        ' and so the last row, without EOF yet.
        Assert.True(LDao.BOF)
        LDao.NextRow() : LDao.NextRow()
        Assert.Equal({2, 0}, {LDao.RowNo, If(LDao.EOF, 1, 0)})
        ' One more NextRow sets EOF while the current row stays the last one.
        LDao.NextRow()
        Assert.True(LDao.EOF)
        Assert.Equal(LIds(2), LDao.FieldAsInteger("NidPessoa"))
        LDao.PriorRow()
        Assert.Equal(LTag & " Bia", LDao.FieldAsString("NomPessoa"))
        LDao.FirstRow()
        Assert.Equal(LIds(0), LDao.FieldAsInteger("NidPessoa"))
        LDao.LastRow()
        Assert.Equal(LIds(2), LDao.FieldAsInteger("NidPessoa"))
        Assert.True(LDao.Locate("NomPessoa", LTag & " Bia"))
        Assert.Equal(1, LDao.RowNo)
        ' A failed Locate leaves the position at row 1.
        Assert.False(LDao.Locate("NomPessoa", LTag & " Zeca"))
        Assert.Equal(1, LDao.RowNo)

        Dim LQuery As New DBQueryBuilder("tpessoa")
        LQuery.AddFilter("NomPessoa", LTag, CompareOperator.Starts)
        ' True sorts descending, so the three rows come back in reverse id order.
        LQuery.AddSort("NidPessoa", True)
        LDao.Fill(LQuery)
        Assert.Equal({LTag & " Caio", LTag & " Bia", LTag & " Ana"}, Coluna(LDao, "NomPessoa"))
        Assert.True(LDao.Locate("NidPessoa;NomPessoa", New Object() {LIds(0), LTag & " Ana"}))
        Assert.Equal(2, LDao.RowNo)
        ' NULLIF turns Ana's name into null, so Locate must skip that null and still find Bia at
        ' row 1.
        LDao.Fill("SELECT NidPessoa, NULLIF(NomPessoa, '" & LTag & " Ana') AS NomPessoa FROM tpessoa WHERE NomPessoa LIKE '" & LTag & "%' ORDER BY NidPessoa")
        Assert.True(LDao.Locate("NomPessoa;NidPessoa", New Object() {LTag & " Bia", LIds(1)}))
        Assert.Equal(1, LDao.RowNo)
    End Sub

    <Fact>
    Public Sub LiveDaoIncluiAlteraEGrava()
        Dim LId = NovoId()
        Dim LDao As New DBLiveDao("")
        ' OpenEmptyTable loads the table's columns without rows, and CreateDBCommands builds the
        ' commands that Update uses to write.
        LDao.OpenEmptyTable("tpessoa")
        LDao.CreateDBCommands("tpessoa")
        LDao.Append()
        LDao.FieldAsInteger("NidPessoa") = LId
        LDao.FieldAsString("NomPessoa") = "dat Nova"
        LDao.Update()
        Assert.Equal("dat Nova", NomeNoBanco(LId))

        Dim LEdita As New DBLiveDao("")
        LEdita.OpenEmptyTable("tpessoa")
        LEdita.CreateDBCommands("tpessoa")
        ' Loads the new row by key. Editing it makes the next Update send an update.
        LEdita.Fill("tpessoa", "*", "NidPessoa", New Object() {LId})
        LEdita.FieldAsString("NomPessoa") = "dat Editada"
        LEdita.Update()
        Assert.Equal("dat Editada", NomeNoBanco(LId))
    End Sub

    <Fact>
    Public Sub LiveDaoExcluiEGrava()
        Dim LTag As String = Nothing
        Dim LIds = NovasPessoas(LTag, "Ana", "Bia")
        Dim LDao As New DBLiveDao("")
        LDao.CreateDBCommands("tpessoa")
        LDao.Fill("SELECT * FROM tpessoa WHERE NomPessoa LIKE '" & LTag & "%' ORDER BY NidPessoa")
        LDao.NextRow()
        ' Deletes the current row, Bia at index 1. Update(DataRowState.Deleted) sends only the
        ' deletions.
        LDao.Delete()
        LDao.Update(DataRowState.Deleted)
        Assert.Null(NomeNoBanco(LIds(1)))
        Assert.Equal(LTag & " Ana", NomeNoBanco(LIds(0)))
        ' The delete already sent is not sent again with the next change.
        LDao.FirstRow()
        LDao.FieldAsString("NomPessoa") = LTag & " Ana Editada"
        LDao.Update()
        Assert.Equal(LTag & " Ana Editada", NomeNoBanco(LIds(0)))
    End Sub

    <Fact>
    Public Sub SequenciaPorNome()
        Dim LNome = "dat_" & Guid.NewGuid().ToString("N")
        Try
            ' A new name starts at 1, and the next call gives 2. Passing 5 adds 5, giving 7, which
            ' is also the value kept in tsequence.
            Assert.Equal({1, 2, 7}, {DBSequence.GetSequence(LNome), DBSequence.GetSequence(LNome), DBSequence.GetSequence(LNome, 5)})
            Assert.Equal(7, CInt(TestDatabase.Scalar("SELECT ValSequence FROM tsequence WHERE NomSequence = @p0", LNome)))
        Finally
            TestDatabase.Execute("DELETE FROM tsequence WHERE NomSequence = @p0", LNome)
        End Try
    End Sub

    Public Class Lista
        Public Property Itens As String()
    End Class

    ''' <summary>
    ''' A leap day with seconds, to check that the date and time come back exact.
    ''' </summary>
    Private Shared ReadOnly FData As New Date(2024, 2, 29, 13, 45, 10)

    Private Shared Sub Grava(ByVal AStore As CustomData, ByVal AChave As String, ByVal ADono As String)
        ' Four keys share the prefix with suffixes s, n, d and o. The text and list values include
        ' the owner, so a copy read from the wrong owner fails Confere.
        AStore.SetString(AChave & "s", "texto " & ADono)
        AStore.SetDecimal(AChave & "n", 12.5D)
        AStore.SetDateTime(AChave & "d", FData)
        AStore.SetObject(AChave & "o", New Lista With {.Itens = {"a", ADono}})
    End Sub

    Private Shared Sub Confere(ByVal AStore As CustomData, ByVal AChave As String, ByVal ADono As String)
        Assert.Equal("texto " & ADono, AStore.GetString(AChave & "s"))
        Assert.Equal(12.5D, AStore.GetDecimal(AChave & "n"))
        Assert.Equal(FData, AStore.GetDateTime(AChave & "d"))
        Assert.Equal({"a", ADono}, AStore.GetObject(Of Lista)(AChave & "o").Itens)
    End Sub

    <Fact>
    Public Sub ConfiguracoesGuardamTiposESeparamDonos()
        Dim LChave = "dat_" & Guid.NewGuid().ToString("N")
        ' Two owners per kind, LDono and LDono + 1. The top, 2,000,000,000, still fits an Integer.
        Dim LDono = New Random().Next(1000000, 2000000000)
        Dim LApp As New AppData() : Grava(LApp, LChave, "app") : LApp.SaveAppData()
        Dim LUs1 As New AppUserData(LDono) : Grava(LUs1, LChave, "u1") : LUs1.SaveAppData()
        Dim LUs2 As New AppUserData(LDono + 1) : Grava(LUs2, LChave, "u2") : LUs2.SaveAppData()
        Dim LEs1 As New EstabelecimentoData(LDono) : Grava(LEs1, LChave, "e1") : LEs1.SaveAppData()
        Dim LEs2 As New EstabelecimentoData(LDono + 1) : Grava(LEs2, LChave, "e2") : LEs2.SaveAppData()
        ' A row for another user name under the same key. The UserData of the current user must
        ' still read back its own "texto os".
        TestDatabase.Execute("INSERT INTO tuserdata (NidUserData, DesUserName, NomKey, DESVALUE) VALUES (@p0, 'dat_outro', @p1, 'texto outro')", DBSequence.GetSequence("tuserdata"), LChave & "s")
        Dim LOs As New UserData() : Grava(LOs, LChave, "os") : LOs.SaveUserData()
        Try
            Confere(New AppData(), LChave, "app")
            Confere(New AppUserData(LDono), LChave, "u1")
            Confere(New AppUserData(LDono + 1), LChave, "u2")
            Confere(New EstabelecimentoData(LDono), LChave, "e1")
            Confere(New EstabelecimentoData(LDono + 1), LChave, "e2")
            Confere(New UserData(), LChave, "os")
        Finally
            ' Cleanup deletes by key prefix from all four tables, even when an assert failed.
            For Each LTabela In {"tappdata", "tappuserdata", "testabelecimentodata", "tuserdata"}
                TestDatabase.Execute("DELETE FROM " & LTabela & " WHERE NomKey LIKE @p0", LChave & "%")
            Next
        End Try
    End Sub

    <Fact>
    Public Sub ConsultaComInLikeFiltroAninhadoJuncaoEOrdem()
        Dim LTag As String = Nothing
        Dim LIds = NovasPessoas(LTag, "Ana", "Bia", "Caio", "Davi")
        Dim LItens = {"caneta", "lápis", "caderno", "borracha", "cola"}
        ' Ana owns caneta and lápis, Bia caderno, Caio borracha and Davi cola.
        Dim LDonos = {LIds(0), LIds(0), LIds(1), LIds(2), LIds(3)}
        For I = 0 To LItens.Length - 1
            TestDatabase.Execute("INSERT INTO dat_pedido VALUES (@p0, @p1, @p2)", NovoId(), LDonos(I), LItens(I))
        Next

        Dim LQuery As New DBQueryBuilder("tpessoa")
        LQuery.AddField("tpessoa.NomPessoa")
        LQuery.AddField("dat_pedido.DesItem", "Item")
        LQuery.AddJoin("dat_pedido", "NidPessoa")
        ' The In filter keeps Ana, Bia and Caio. The nested filter then keeps items starting with
        ' "ca" (caneta, caderno), or any item of a name ending in " Caio" (borracha), so lápis
        ' drops out.
        LQuery.AddFilter("tpessoa.NidPessoa", New Integer() {LIds(0), LIds(1), LIds(2)}, CompareOperator.In)
        LQuery.AddFilter(New DBFilter(New DBFilter("dat_pedido.DesItem", "ca", CompareOperator.Starts), New DBFilter("tpessoa.NomPessoa", " Caio", CompareOperator.Ends, LogicOperator.Or)))
        ' The descending sort on the Item alias gives caneta, caderno, borracha.
        LQuery.AddSort("Item", True)
        Dim LDao As New DBDao("")
        LDao.Fill(LQuery)
        ' The substring cuts off the tag and its space, leaving the name.
        Assert.Equal({"Ana caneta", "Bia caderno", "Caio borracha"}, LDao.DataTable.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)).Substring(LTag.Length + 1) & " " & CStr(r("Item"))))
        LQuery.ClearFilters()
        ' An In filter with an empty list returns no rows.
        LQuery.AddFilter("tpessoa.NidPessoa", New Integer() {}, CompareOperator.In)
        LDao.Fill(LQuery)
        Assert.Equal(0, LDao.RowCount)
    End Sub

    Public Class PessoaModelo
        Public Property NidPessoa As Integer
        Public Property NomPessoa As String
    End Class

    <Fact>
    Public Sub ComandosInsertUpdateDeleteAlteramLinhas()
        Dim LId = NovoId()
        Using LConn = DBConnection.newCustomConnection("")
            LConn.Open()
            ' The insert takes its columns and values from the model's properties.
            Dim LIns = DBInsertCommandBuilder.BuildInsertCommandByModel("tpessoa", New PessoaModelo With {.NidPessoa = LId, .NomPessoa = "dat Modelo"})
            LIns.Connection = LConn
            LIns.ExecuteNonQuery()
            Assert.Equal("dat Modelo", NomeNoBanco(LId))

            ' The update is keyed on NidPessoa and sets NomPessoa. Its parameters are found by
            ' column name.
            Dim LUpd = DBUpdateCommandBuilder.BuildUpdateCommand("tpessoa", "NidPessoa", "NomPessoa")
            CType(LUpd.Parameters("NidPessoa"), IDataParameter).Value = LId
            CType(LUpd.Parameters("NomPessoa"), IDataParameter).Value = "dat Alterada"
            LUpd.Connection = LConn
            LUpd.ExecuteNonQuery()
            Assert.Equal("dat Alterada", NomeNoBanco(LId))

            Dim LDel = DBDeleteCommandBuilder.BuildDeleteCommandByModel("tpessoa", "NidPessoa", New PessoaModelo With {.NidPessoa = LId})
            LDel.Connection = LConn
            LDel.ExecuteNonQuery()
            Assert.Null(NomeNoBanco(LId))
        End Using
    End Sub

    <Fact>
    Public Sub FragmentosDeDataNuloETextoRodamNoMariaDBNoMesmoSentido()
        Dim LIni = "CAST('2024-01-31' AS DATE)"
        Dim LDao As New DBDao("")
        ' One month after 31 January 2024 gives 29 February. The date ten days later is 10 days
        ' away. A null falls back to 'vazio'. The substring of 'Pelmelix' from position 2 with
        ' length 3 is "elm".
        LDao.Fill("SELECT " & DBUtils.BuildAddDate(LIni, DBIntervaloData.Mes, 1) & " AS Mes, " &
                  DBUtils.BuildDiffDate(LIni, DBUtils.BuildAddDate(LIni, DBIntervaloData.Dia, "10")) & " AS Dias, " &
                  DBUtils.BuildIsNull("NULL", "'vazio'") & " AS Nulo, " &
                  DBUtils.BuildSubstring("'Pelmelix'", 2, 3) & " AS Parte")
        Assert.Equal(New Date(2024, 2, 29), LDao.FieldAsDate("Mes"))
        Assert.Equal(10, LDao.FieldAsInteger("Dias"))
        Assert.Equal({"vazio", "elm"}, {LDao.FieldAsString("Nulo"), LDao.FieldAsString("Parte")})
    End Sub

    <Fact>
    Public Sub ColunasCopiaEDistinctEmTexto()
        Dim LTag As String = Nothing
        Dim LIds = NovasPessoas(LTag, "Ana", "Ana", "Bia")
        Dim LDao As New DBDao("")
        ' Three rows, two of them named "Ana", each with a null date and the constant 1.5.
        LDao.Fill("SELECT NidPessoa, NomPessoa, CAST(NULL AS DATE) AS Vazio, 1.5 AS Valor FROM tpessoa WHERE NomPessoa LIKE '" & LTag & "%' ORDER BY NidPessoa")
        Dim LRow = LDao.DataTable.Rows(0)
        Assert.Equal(LIds(0), DBUtils.ColumnAsInteger(LRow, "NidPessoa"))
        Assert.Equal(CDec(LIds(0)), DBUtils.ColumnAsDecimal(LRow, "NidPessoa"))
        Assert.Equal(LTag & " Ana", DBUtils.ColumnAsString(LRow, "NomPessoa"))
        ' A null date comes back as Date.MinValue.
        Assert.Equal(Date.MinValue, DBUtils.ColumnAsDateTime(LRow, "Vazio"))
        ' Reading a text column as an integer throws StrongTypingException.
        Assert.Throws(Of StrongTypingException)(Function() DBUtils.ColumnAsInteger(LRow, "NomPessoa"))

        Dim LCopia = LDao.DataTable.NewRow()
        ' Columns in the list are not copied, so NidPessoa stays empty in the copy while NomPessoa
        ' gets Bia.
        DBUtils.CopyData(LDao.DataTable.Rows(2), LCopia, {"NidPessoa"})
        Assert.Equal({"", LTag & " Bia"}, {LCopia("NidPessoa").ToString(), LCopia("NomPessoa").ToString()})

        Dim LDistintas = DBUtils.DataTableSelectDistinct(LDao.DataTable, "NomPessoa")
        Assert.Equal({LTag & " Ana", LTag & " Bia"}, LDistintas.Select(Function(r) CStr(r("NomPessoa"))))
        For Each LCampo In {"Vazio", "Valor"}
            ' Vazio is null in every row and Valor is 1.5 in every row, so each has a single
            ' distinct value.
            Assert.Single(DBUtils.DataTableSelectDistinct(LDao.DataTable, LCampo))
        Next

        ' A column going from null to a value, or back, is an edit; null on both sides is not.
        Dim LOriginal = DBUtils.CloneRow(LRow)
        LRow("Vazio") = FData
        Assert.Equal({True, True, False}, {DBUtils.WasEdited(LRow, LOriginal), DBUtils.WasEdited(LOriginal, LRow), DBUtils.WasEdited(DBUtils.CloneRow(LOriginal), LOriginal)})
    End Sub

    <Fact>
    Public Sub PesquisaRapidaAcrescentaFiltroAosParametrosMantidos()
        Dim LTag As String = Nothing
        Dim LIds = NovasPessoas(LTag, "Ana Souza", "Bia Lima", "Caio Souza")
        Dim LDao As New DBDao("")
        Dim LSql = "SELECT * FROM tpessoa WHERE NomPessoa LIKE " & DBDataParameter.paramChar() & "prefixo"
        LDao.SelectCommand.Parameters.Add(DBDataParameter.newDataParameter("prefixo", LTag & "%"))
        Dim LPesquisa As New DBPesquisaRapida()
        LPesquisa.DoPesquisaRapida("NomPessoa", CompareOperator.Contains, "Souza", GetType(String), LDao, LSql, True, False, " ORDER BY NidPessoa")
        Assert.Equal({LTag & " Ana Souza", LTag & " Caio Souza"}, Coluna(LDao, "NomPessoa"))
        LPesquisa.DoPesquisaRapida("NidPessoa", CompareOperator.Equals, CStr(LIds(1)), GetType(Integer), LDao, LSql, True, False)
        Assert.Equal({LTag & " Bia Lima"}, Coluna(LDao, "NomPessoa"))
    End Sub

    ''' <summary>Optimistic concurrency (DBSequence retries on it): a stale row is refused.</summary>
    <Fact>
    Public Sub Erro_AtualizacaoDeLinhaDesatualizadaERecusada()
        Dim LTag As String = Nothing
        Dim LId = NovasPessoas(LTag, "Ana")(0)
        ' Both DAOs load the same row. The first one's update makes the second one's copy stale.
        Dim LDaos = {New DBLiveDao(""), New DBLiveDao("")}
        For Each LDao In LDaos
            LDao.OpenEmptyTable("tpessoa")
            LDao.CreateDBCommands("tpessoa")
            LDao.Fill("tpessoa", "*", "NidPessoa", New Object() {LId})
        Next
        LDaos(0).FieldAsString("NomPessoa") = "dat primeiro"
        LDaos(0).Update()
        LDaos(1).FieldAsString("NomPessoa") = "dat segundo"
        ' The stale update is refused, and the database keeps the first value.
        Assert.Throws(Of DBConcurrencyException)(Sub() LDaos(1).Update())
        Assert.Equal("dat primeiro", NomeNoBanco(LId))
    End Sub

    ''' <summary>A wrong stored password or bad SQL throws, and the connection the DAO opened is closed again.</summary>
    <Fact>
    Public Sub Erro_SenhaErradaESqlInvalidoLancamEFechamAConexao()
        Dim LConns = DBStoredConnections.Instance().ConnectionSettingsCollection
        ' The password is encrypted as the stored strings expect, but it is not the right one, so
        ' MariaDB denies access.
        LConns.Add(New ConnectionStringSettings("dat_senha", "Server=localhost;Database=pelmelix_test;User Id=pelmelix;Password=" & Pelmelix.Lib.V01.Security.Crypt.Encrypt("errada"), TestDatabase.ProviderName))
        Try
            Dim LErrada As New DBDao("dat_senha")
            Assert.Contains("Access denied", Assert.ThrowsAny(Of Exception)(Sub() LErrada.Fill("SELECT 1")).Message)
            Dim LDao As New DBDao("")
            Assert.Contains("dat_nao_existe", Assert.ThrowsAny(Of Exception)(Sub() LDao.Fill("SELECT * FROM dat_nao_existe")).Message)
            ' After the bad SQL, the connection the DAO opened for the Fill is closed again.
            Assert.Equal(ConnectionState.Closed, LDao.Connection.State)
        Finally
            LConns.Remove("dat_senha")
        End Try
    End Sub

End Class
