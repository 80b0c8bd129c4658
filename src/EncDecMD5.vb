Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Reversible cipher shared by the terminal protocol and the licence key file: TripleDES keyed
''' by the MD5 of a fixed phrase, with Base64 text as the ciphered form.
''' </summary>
Public Class EncDecMD5
    Private Const strFrase As String = "SvrPdv.EncDecMD5"

    Private Function Crear_Algoritmo() As TripleDESCryptoServiceProvider
        Dim algoritmo As New TripleDESCryptoServiceProvider
        Using md5 As New MD5CryptoServiceProvider
            algoritmo.Key = md5.ComputeHash(Encoding.UTF8.GetBytes(strFrase))
        End Using
        algoritmo.Mode = CipherMode.ECB
        algoritmo.Padding = PaddingMode.PKCS7
        Return algoritmo
    End Function

    Public Function EncryptPassword(ByVal strTexto As String) As String
        Dim bytTexto() As Byte = Encoding.UTF8.GetBytes(strTexto)
        Using algoritmo As TripleDESCryptoServiceProvider = Crear_Algoritmo()
            Return Convert.ToBase64String(algoritmo.CreateEncryptor().TransformFinalBlock(bytTexto, 0, bytTexto.Length))
        End Using
    End Function

    Public Function DecryptPassword(ByVal strCifrado As String) As String
        Dim bytCifrado() As Byte = Convert.FromBase64String(strCifrado.Trim())
        Using algoritmo As TripleDESCryptoServiceProvider = Crear_Algoritmo()
            Return Encoding.UTF8.GetString(algoritmo.CreateDecryptor().TransformFinalBlock(bytCifrado, 0, bytCifrado.Length))
        End Using
    End Function
End Class
