Imports System.Configuration
Imports System.Data.Common
Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq

''' <summary>
''' Shared by the tests that use the library's data access on the MariaDB that .ci/run starts.
''' Call TestDatabase.Prepare() in the constructor of the test class, before any class of the library
''' is used: it writes the product config that AppConfiguration maps (once per AppDomain, rewriting the
''' file only when its connection or ConnectionDefault differ), so the active connection is
''' ConnectionName. Execute/Scalar reach the database through the registered provider, apart from the
''' library, to set up and read back rows. Use your own keys/names: other test runs share the server.
''' </summary>
Public NotInheritable Class TestDatabase
    Public Const ConnectionName As String = "pelmelix_test"
    Public Const ProviderName As String = "MySql.Data.MySqlClient"
    Public Const PlainConnectionString As String = "Server=localhost;Database=pelmelix_test;User Id=pelmelix;Password=pelmelix"

    Private Shared FPrepared As Boolean

    ''' <summary>
    ''' The product config: CommonApplicationData/Pelmelix Solutions/ProductName/ProductName.config, where
    ''' ProductName is the library's AssemblyProduct ("PelmelixLibV01"): under the test host there is no
    ''' entry assembly, so My.Application.Info reads the library's own assembly.
    ''' </summary>
    Public Shared ReadOnly Property ConfigPath As String
        Get
            Dim LProduct As String = GetType(Pelmelix.Lib.V01.AppConfiguration).Assembly.GetCustomAttribute(Of AssemblyProductAttribute)().Product
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelmelix Solutions", LProduct, LProduct & ".config")
        End Get
    End Property

    ''' <summary>The stored form: the password as Security.Crypt.Encrypt gives it.</summary>
    Public Shared Function StoredConnectionString(Optional ByVal ADatabase As String = "pelmelix_test") As String
        Return "Server=localhost;Database=" & ADatabase & ";User Id=pelmelix;Password=" & Pelmelix.Lib.V01.Security.Crypt.Encrypt("pelmelix")
    End Function

    Public Shared Sub Prepare()
        If FPrepared Then Return
        Dim LPath As String = ConfigPath
        Dim LConn As String = StoredConnectionString()
        If Not IsConfigured(LPath, LConn) Then
            Directory.CreateDirectory(Path.GetDirectoryName(LPath))
            Dim LDoc As New XDocument(New XElement("configuration",
                New XElement("connectionStrings",
                    New XElement("add", New XAttribute("name", ConnectionName), New XAttribute("connectionString", LConn), New XAttribute("providerName", ProviderName))),
                New XElement("appSettings",
                    New XElement("add", New XAttribute("key", "ConnectionDefault"), New XAttribute("value", ConnectionName)))))
            Dim LTmp As String = LPath & "." & Guid.NewGuid().ToString("N")
            LDoc.Save(LTmp)
            If File.Exists(LPath) Then File.Replace(LTmp, LPath, Nothing) Else File.Move(LTmp, LPath)
        End If
        FPrepared = True
        If AppConfiguration.Configuration.FilePath <> LPath Then Throw New InvalidOperationException("AppConfiguration maps " & AppConfiguration.Configuration.FilePath)
    End Sub

    Private Shared Function IsConfigured(ByVal APath As String, ByVal AConn As String) As Boolean
        Try
            Dim LDoc As XDocument = XDocument.Load(APath)
            Dim LOk = LDoc.Root.Elements("connectionStrings").Elements("add").Any(Function(e) CStr(e.Attribute("name")) = ConnectionName AndAlso CStr(e.Attribute("connectionString")) = AConn AndAlso CStr(e.Attribute("providerName")) = ProviderName)
            Return LOk AndAlso LDoc.Root.Elements("appSettings").Elements("add").Any(Function(e) CStr(e.Attribute("key")) = "ConnectionDefault" AndAlso CStr(e.Attribute("value")) = ConnectionName)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Runs SQL with values bound to @p0, @p1... on its own connection.</summary>
    Public Shared Function Execute(ByVal ASql As String, ByVal ParamArray AValues() As Object) As Integer
        Using LCmd = NewCommand(ASql, AValues)
            Try
                Return LCmd.ExecuteNonQuery()
            Finally
                LCmd.Connection.Close()
            End Try
        End Using
    End Function

    Public Shared Function Scalar(ByVal ASql As String, ByVal ParamArray AValues() As Object) As Object
        Using LCmd = NewCommand(ASql, AValues)
            Try
                Return LCmd.ExecuteScalar()
            Finally
                LCmd.Connection.Close()
            End Try
        End Using
    End Function

    Private Shared Function NewCommand(ByVal ASql As String, ByVal AValues() As Object) As DbCommand
        Dim LFactory As DbProviderFactory = DbProviderFactories.GetFactory(ProviderName)
        Dim LConn As DbConnection = LFactory.CreateConnection()
        LConn.ConnectionString = PlainConnectionString
        Dim LCmd As DbCommand = LConn.CreateCommand()
        LCmd.CommandText = ASql
        For I As Integer = 0 To AValues.Length - 1
            Dim LParam As DbParameter = LCmd.CreateParameter()
            LParam.ParameterName = "@p" & I
            LParam.Value = If(AValues(I), DBNull.Value)
            LCmd.Parameters.Add(LParam)
        Next
        LConn.Open()
        Return LCmd
    End Function
End Class
