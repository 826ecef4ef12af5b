Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' DES (CBC, PKCS7) with an 8-character key that also serves as the IV. Encrypt turns text in
''' the ANSI code page into upper-case hex, as the statements and the registration code carry it.
''' </summary>
Public Module MyDES
    Public Function Encrypt(ByVal text As String, ByVal key As String) As String
        Dim data As Byte() = Encoding.Default.GetBytes(text)
        Dim result As New StringBuilder()
        For Each b As Byte In Transform(data, key, True)
            result.Append(b.ToString("X2"))
        Next
        Return result.ToString()
    End Function

    Public Function Decrypt(ByVal hex As String, ByVal key As String) As String
        Dim data(hex.Length \ 2 - 1) As Byte
        For i As Integer = 0 To data.Length - 1
            data(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
        Next
        Return Encoding.Default.GetString(Transform(data, key, False))
    End Function

    Friend Function Transform(ByVal data As Byte(), ByVal key As String, ByVal encrypting As Boolean) As Byte()
        Dim k As Byte() = Encoding.ASCII.GetBytes(key.PadRight(8).Substring(0, 8))
        Using des As New DESCryptoServiceProvider()
            Dim t As ICryptoTransform = If(encrypting, des.CreateEncryptor(k, k), des.CreateDecryptor(k, k))
            Return t.TransformFinalBlock(data, 0, data.Length)
        End Using
    End Function
End Module

Namespace ND
    ''' <summary>
    ''' Whole-file encryption of config.ini, so that the profiles' passwords are not kept in plain
    ''' text. A missing source file is left alone.
    ''' </summary>
    Public Class DES
        Private Const FileKey As String = "cfgfile1"

        Public Sub EncryptFile(ByVal path As String)
            If File.Exists(path) Then File.WriteAllBytes(path, Transform(File.ReadAllBytes(path), FileKey, True))
        End Sub

        Public Sub DecryptFile(ByVal path As String)
            DecryptFile(path, path)
        End Sub

        Public Sub DecryptFile(ByVal source As String, ByVal target As String)
            If File.Exists(source) Then File.WriteAllBytes(target, Transform(File.ReadAllBytes(source), FileKey, False))
        End Sub
    End Class
End Namespace
