Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

Namespace Security
Public Class Crypt
    Public Shared Function Encrypt(ADesTexto As String) As String
        'converte texto de entrada em array de bytes
        If Not IsNothing(ADesTexto) And ADesTexto <> "" Then
            Dim LAByte As Byte() = Encoding.Unicode.GetBytes(ADesTexto)
            'Criptografa array de bytes
            Return Convert.ToBase64String(DoCrypt(LAByte, True))
        End If
        Return ""
    End Function

    Public Shared Function Decrypt(ADesTexto As String) As String
        'converte texto de entrada em array de bytes
        If Not IsNothing(ADesTexto) And ADesTexto <> "" Then
            Dim LAByte As Byte() = Convert.FromBase64String(ADesTexto)
            'Descriptografa array de bytes
            Return Encoding.Unicode.GetString(DoCrypt(LAByte, False))
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Faz uma criptografia simétrica com a chave derivada da senha
    ''' </summary>
    ''' <param name="ATexto">Array de bytes a ser criptografado</param>
    ''' <param name="ATipoCrypt">Como True, criptografa, False descriptografa</param>
    ''' <remarks>
    ''' Criptografia simétrica no algoritmo Rijndael com chave de 32 bytes (256 bits) e 
    ''' Vetor de Inicialização de 16 bytes (128 bits)
    ''' </remarks>
    Private Shared Function DoCrypt(ATexto As Byte(), ATipoCrypt As Boolean) As Byte()
        'define stream de memória, streamcrypt (criptografia) e objeto Rijndael
        Dim LMemoryStream As New MemoryStream()
        Dim LCryptoStream As CryptoStream
        Dim LAlg As Rijndael = Rijndael.Create()
        Dim LRes As Byte()

        'define chave criptografia
        Dim LKey As Rfc2898DeriveBytes = GetPasswdDerivedBytes()

        'define propriedades vetor inicialização(IV) e chave de trabalho (key)
        LAlg.Key = LKey.GetBytes(32)
        LAlg.IV = LKey.GetBytes(16)

        'cria objeto criptografia tipo criptografia ou descriptografia
        If ATipoCrypt Then
            LCryptoStream = New CryptoStream(LMemoryStream, LAlg.CreateEncryptor(), CryptoStreamMode.Write)
        Else
            LCryptoStream = New CryptoStream(LMemoryStream, LAlg.CreateDecryptor(), CryptoStreamMode.Write)
        End If
        'criptografa o texto
        LCryptoStream.Write(ATexto, 0, ATexto.Length)
        LCryptoStream.Close()
        'pega resultado da criptografia.
        LRes = LMemoryStream.ToArray()
        Return LRes
    End Function

    Private Shared Function GetPasswdDerivedBytes() As Rfc2898DeriveBytes
        Dim LPassWd As String = "<ENCRYPTION_PASSWORD>"
        Dim LDerivedBytes As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(LPassWd, Encoding.ASCII.GetBytes("<ENCRYPTION_SALT>"))

        Return LDerivedBytes
    End Function
End Class
End Namespace
