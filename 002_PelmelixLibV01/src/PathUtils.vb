Imports System.Reflection
Public Class PathUtils
    ''' <summary>
    ''' Caminho completo do executável
    ''' </summary>
    Public Shared ReadOnly Property ExecutablePath() As String
        Get
            Dim lAssembly As Assembly
            lAssembly = Assembly.GetEntryAssembly()
            Return lAssembly.Location
        End Get
    End Property
    ''' <summary>
    ''' Diretório do executável
    ''' </summary>
    Public Shared ReadOnly Property ExecutableDirectory() As String
        Get
            Return IO.Path.GetDirectoryName(ExecutablePath)
        End Get
    End Property
    ''' <summary>
    ''' Extrai o caminho físico de diretório a partir de um arquivo
    ''' </summary>
    ''' <returns>Diretório do arquivo</returns>
    Public Shared Function ExtractDirectoryPath(ByVal AAbsolutePath As String) As String
        Dim lListOfTokens() As Object = AAbsolutePath.Split("\"c)
        Dim lRetorno As String = String.Empty

        If lListOfTokens.Length > 0 Then
            lRetorno = AAbsolutePath.Substring(0, AAbsolutePath.Length - CStr(lListOfTokens(lListOfTokens.Length - 1)).Length)
        End If

        Return lRetorno
    End Function
    ''' <summary>
    ''' Limpa o nome do arquivo, removendo qualquer carácter inválido
    ''' </summary>
    ''' <param name="AFileName">Nome do arquivo</param>
    ''' <returns>Nome do arquivo sem qualquer carácter inválido</returns>
    Public Shared Function CleanFileName(ByVal AFileName As String) As String
        Dim c As Char
        For Each c In IO.Path.GetInvalidPathChars()
            AFileName = AFileName.Replace(c, " ")
        Next
        For Each c In IO.Path.GetInvalidFileNameChars
            AFileName = AFileName.Replace(c, " ")
        Next

        Return AFileName
    End Function
    ''' <summary>
    ''' Segments are combined in order, and a rooted segment discards the ones before it. The folder
    ''' chain is created if missing. With no segments the path is empty and CreateDirectory throws.
    ''' </summary>
    Public Shared Function GetSubFolder(ByVal ParamArray ASubFolders() As String) As String
        Dim lRetorno As String = String.Empty

        For Each SubFolder As String In ASubFolders
            lRetorno = IO.Path.Combine(lRetorno, SubFolder)
        Next

        If Not IO.Directory.Exists(lRetorno) Then
            IO.Directory.CreateDirectory(lRetorno)
        End If

        Return lRetorno
    End Function
End Class
