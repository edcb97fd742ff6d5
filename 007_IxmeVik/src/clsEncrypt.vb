Imports System
Imports System.IO
Imports System.Text
Imports System.Security
Imports System.Security.Cryptography

''' <summary>
''' Encrypts and decrypts strings with one TripleDES instance whose key is derived from the
''' passphrase given to the constructor; text is handled as UTF-16 bytes, and ciphertext travels as
''' Base64.
''' </summary>
Public NotInheritable Class clsEncrypt
    Private TripleDes As New TripleDESCryptoServiceProvider


    ''' <summary>
    ''' SHA-1 gives 20 bytes, and ReDim Preserve cuts or extends that to the requested length. With
    ''' the default 192-bit key size, the 24-byte key gets four trailing zero bytes, and an 8-byte
    ''' value keeps the first eight.
    ''' </summary>
    Private Function TruncateHash(ByVal key As String, ByVal length As Integer) As Byte()

        Dim sha1 As New SHA1CryptoServiceProvider

        Dim keyBytes() As Byte = Encoding.Unicode.GetBytes(key)
        Dim hash() As Byte = sha1.ComputeHash(keyBytes)

        ReDim Preserve hash(length - 1)
        Return hash


    End Function

    Sub New(ByVal key As String)

        ' KeySize and BlockSize are in bits, hence the division by 8 to get byte counts.
        TripleDes.Key = TruncateHash(key, TripleDes.KeySize \ 8)
        TripleDes.IV = TruncateHash("", TripleDes.BlockSize \ 8)

    End Sub

    Public Function EncryptData(ByVal plaintext As String) As String

        Dim plaintextBytes() As Byte = Encoding.Unicode.GetBytes(plaintext)
        Dim ms As New MemoryStream
        Dim encStream As New CryptoStream(ms, TripleDes.CreateEncryptor(), CryptoStreamMode.Write)
        encStream.Write(plaintextBytes, 0, plaintextBytes.Length)
        encStream.FlushFinalBlock()

        Return Convert.ToBase64String(ms.ToArray)

    End Function

    ''' <summary>
    ''' Reverses EncryptData. Invalid Base64 throws first, and a wrong key or altered text can make
    ''' FlushFinalBlock throw on bad padding.
    ''' </summary>
    Public Function DecryptData(ByVal encryptedtext As String) As String

        Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedtext)
        Dim ms As New MemoryStream
        Dim decStream As New CryptoStream(ms, TripleDes.CreateDecryptor(), CryptoStreamMode.Write)

        decStream.Write(encryptedBytes, 0, encryptedBytes.Length)
        decStream.FlushFinalBlock()

        Return Encoding.Unicode.GetString(ms.ToArray)

    End Function
End Class
