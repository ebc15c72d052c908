Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Public NotInheritable Class AES

    ' define the triple des provider
    Private TripleDes As New TripleDESCryptoServiceProvider

    Public Sub New(ByVal key As String)
        ' initialize the services
        TripleDes.Key = TruncateHash(key, TripleDes.KeySize \ 8)
        TripleDes.IV = TruncateHash("", TripleDes.BlockSize \ 8)
    End Sub

    Private Function TruncateHash(
    ByVal key As String,
    ByVal length As Integer) As Byte()

        Dim sha1 As New SHA1CryptoServiceProvider

        ' Hash the key 
        Dim keyBytes() As Byte =
            System.Text.Encoding.Unicode.GetBytes(key)
        Dim hash() As Byte = sha1.ComputeHash(keyBytes)

        ' Truncate or pad the hash 
        ReDim Preserve hash(length - 1)
        Return hash
    End Function

    Public Function EncryptData(ByVal plaintext As String) As String

        ' convert data to encrypt into byte array from string
        Dim plaintextBytes As Byte() =
         System.Text.Encoding.Unicode.GetBytes(plaintext)

        ' create a memory stream
        Dim ms As New System.IO.MemoryStream()

        ' create a crypto stream
        Dim encStream As New System.Security.Cryptography.CryptoStream(
         ms,
         TripleDes.CreateEncryptor(),
         System.Security.Cryptography.CryptoStreamMode.Write)

        ' write encrypted data to memory stream
        encStream.Write(plaintextBytes, 0, plaintextBytes.Length)
        encStream.FlushFinalBlock()

        ' return the ciphertext as base64
        Return Convert.ToBase64String(ms.ToArray)

    End Function

    Public Function DecryptData(ByVal encryptedtext As String) As String

        ' convert encrypted string to byte array
        Dim encryptedBytes() As Byte =
         Convert.FromBase64String(encryptedtext)

        ' create a memory stream with the encrypted data
        Dim ms As New System.IO.MemoryStream()

        ' create a crypto stream
        Dim decStream As New System.Security.Cryptography.CryptoStream(
         ms,
         TripleDes.CreateDecryptor(),
         System.Security.Cryptography.CryptoStreamMode.Write)

        ' write the decrypted data to the crypto stream
        decStream.Write(encryptedBytes, 0, encryptedBytes.Length)
        decStream.FlushFinalBlock()

        ' return the clear text value
        Return System.Text.Encoding.Unicode.GetString(ms.ToArray)

    End Function

End Class
