Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' AES keyed by the key argument: the cipher key is the SHA-256 hash of the key text and the IV
''' its first 16 bytes, so a value encrypts the same way each time and Decrypt reverses Encrypt.
''' Hex True gives hex digits, False Base64. "" stays "".
''' </summary>
Public Class Encryptor
    Implements IDisposable

    Private alg As Aes = Aes.Create()

    Public Function Encrypt(ByVal value As String, ByVal key As String, Optional ByVal hex As Boolean = True) As String
        If String.IsNullOrEmpty(value) Then Return ""
        setKey(key)
        Dim plain() As Byte = Encoding.UTF8.GetBytes(value)
        Dim cipher() As Byte = alg.CreateEncryptor.TransformFinalBlock(plain, 0, plain.Length)
        If hex Then Return BitConverter.ToString(cipher).Replace("-", "")
        Return Convert.ToBase64String(cipher)
    End Function

    Public Function Decrypt(ByVal value As String, ByVal key As String, Optional ByVal hex As Boolean = True) As String
        If String.IsNullOrEmpty(value) Then Return ""
        setKey(key)
        Dim cipher() As Byte
        If hex Then
            cipher = New Byte(value.Length \ 2 - 1) {}
            For i As Integer = 0 To cipher.Length - 1
                cipher(i) = Convert.ToByte(value.Substring(i * 2, 2), 16)
            Next
        Else
            cipher = Convert.FromBase64String(value)
        End If
        Return Encoding.UTF8.GetString(alg.CreateDecryptor.TransformFinalBlock(cipher, 0, cipher.Length))
    End Function

    Private Sub setKey(key As String)
        Using sha As SHA256 = SHA256.Create()
            Dim hash() As Byte = sha.ComputeHash(Encoding.UTF8.GetBytes(key))
            Dim iv(15) As Byte
            Array.Copy(hash, iv, 16)
            alg.Key = hash
            alg.IV = iv
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        alg.Dispose()
    End Sub

End Class
