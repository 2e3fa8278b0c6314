Imports Pelmelix.Lib.V01.ConnectionStringFactory
Imports Pelmelix.Lib.V01.Security

Public Class CryptAndEncodingTests

    <Fact>
    Public Sub ParserGuardaSenhaCriptografadaQueDecryptDevolve()
        ' For the SqlClient provider name, the factory returns a SQLServerConnectionStringParser,
        ' cast here to reach its Password.
        Dim LParser = CType(ConnectionStringParserFactories.GetFactory("System.Data.SqlClient"), SQLServerConnectionStringParser)
        LParser.Password = "s3nh@ Secreta"

        ' Password keeps an encrypted form: reading it back differs from the plain text,
        ' Crypt.Decrypt recovers it, and the built connection string carries the encrypted form.
        Dim LGuardada As String = LParser.Password
        Assert.NotEqual("s3nh@ Secreta", LGuardada)
        Assert.Equal("s3nh@ Secreta", Crypt.Decrypt(LGuardada))
        Assert.Contains(LGuardada, LParser.GetConnectionString())
    End Sub

    <Fact>
    Public Sub PC850EncodingDaOsBytesDaPagina850()
        ' The bytes are compared with the expected table, then decoded back to the same text.
        Dim LBytes = New Pelmelix.Lib.V01.Text.PC850Encoding().GetBytes("Ação é ç Ü")
        Assert.Equal(New Byte() {&H41, &H87, &HC6, &H6F, &H20, &H82, &H20, &H87, &H20, &H9A}, LBytes)
        Assert.Equal("Ação é ç Ü", New Pelmelix.Lib.V01.Text.PC850Encoding().GetString(LBytes))
    End Sub

End Class
