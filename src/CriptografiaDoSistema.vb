Imports System.Security.Cryptography

''' <summary>
''' Encrypts the database access values with the program's own TripleDES key, each value as one
''' line of Base64 text, and decrypts them back.
''' </summary>
Module CriptografiaDoSistema

    Private ReadOnly Chave As Byte() = New MD5CryptoServiceProvider().ComputeHash(System.Text.Encoding.UTF8.GetBytes("EmailAutomatico.AcessoBancoDados"))

    Private Function Cifra() As TripleDES
        Dim tdes As New TripleDESCryptoServiceProvider
        tdes.Key = Chave
        tdes.Mode = CipherMode.ECB
        Return tdes
    End Function

    Public Function CriptografarArquivo(texto)
        Dim dados As Byte() = System.Text.Encoding.UTF8.GetBytes(CStr(texto))
        Return Convert.ToBase64String(Cifra().CreateEncryptor().TransformFinalBlock(dados, 0, dados.Length))
    End Function

    Public Function Descriptografar(texto)
        Dim dados As Byte() = Convert.FromBase64String(CStr(texto))
        Return System.Text.Encoding.UTF8.GetString(Cifra().CreateDecryptor().TransformFinalBlock(dados, 0, dados.Length))
    End Function

End Module
