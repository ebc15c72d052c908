Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Module modIniSettings

    ''' <summary>
    ''' A single shared 3DES provider whose key and IV are set on the first IniSettingsReadIni or
    ''' IniSettingsWriteIni call. Until that happens the provider holds a generated key, so calling
    ''' the encrypt function earlier gives output that won't decrypt in a later run.
    ''' </summary>
    Private TripleDes As New TripleDESCryptoServiceProvider
    ''' <summary>
    ''' Passphrase that SetServiceProvider hashes into the 3DES key.
    ''' </summary>
    Private key As String = "qwefo23988hdww##ef"
    Private ServiceProviderLoaded As Boolean = False 'Flag set when provider loaded

    ''' <summary>
    ''' Encrypts the UTF-16 bytes of plaintext and returns them as Base64 so the result fits on one
    ''' INI line. For example, 5 characters are 10 bytes, which the default padding fills to 16
    ''' bytes, giving 24 Base64 characters.
    ''' </summary>
    Friend Function IniSettingsEncryptData(ByVal plaintext As String) As String

        'Convert strings into byte arrays.
        Dim plaintextbytes As Byte() = Encoding.Unicode.GetBytes(plaintext)
        'Encrypt using 3DES.
        Dim EncryptedStream As New MemoryStream
        Dim CryptStream As New CryptoStream(EncryptedStream, _
                        TripleDes.CreateEncryptor, _
                        System.Security.Cryptography.CryptoStreamMode.Write)
        CryptStream.Write(plaintextbytes, 0, plaintextbytes.Length)
        ' FlushFinalBlock writes the padded last block. Without it the final 8-byte block would be
        ' missing and decryption would fail.
        CryptStream.FlushFinalBlock()

        'Convert back to a string.
        Return Convert.ToBase64String(EncryptedStream.ToArray)
    End Function

    ''' <summary>
    ''' Reverses IniSettingsEncryptData. It throws FormatException for text that isn't Base64 and
    ''' CryptographicException when the padding doesn't check out, for example on a value that was
    ''' written unencrypted.
    ''' </summary>
    Friend Function IniSettingsDecryptData(ByVal encryptedtext As String) As String

        'Convert from Base64 to binary
        Dim encryptedBytes As Byte() = Convert.FromBase64String(encryptedtext)
        'Decrypt
        Dim DecryptedStream As New System.IO.MemoryStream
        Dim CryptStream As New CryptoStream(DecryptedStream, _
                            TripleDes.CreateDecryptor, _
                            CryptoStreamMode.Write)
        CryptStream.Write(encryptedBytes, 0, encryptedBytes.Length)
        CryptStream.FlushFinalBlock()

        'Return to string, this had better still be your original string!
        Return Encoding.Unicode.GetString(DecryptedStream.ToArray)
    End Function

    ''' <summary>
    ''' SHA-1 gives 20 bytes, and ReDim Preserve cuts or zero-extends them to length. That means 24
    ''' bytes for the default 192-bit key (four zero bytes appended) and 8 bytes for the 64-bit
    ''' block IV.
    ''' </summary>
    Private Function TruncateHash(ByVal key As String, ByVal length As Integer) As Byte()
        Dim sha1 As New SHA1CryptoServiceProvider

        Dim KeyBytes() As Byte = Encoding.Unicode.GetBytes(key)


        Dim hash() As Byte = sha1.ComputeHash(KeyBytes)

        'Truncate or pad the hash. 
        ReDim Preserve hash(length - 1)
        Return hash
    End Function

    Private Sub SetServiceProvider()
        ' Errors are swallowed and the flag is set anyway, so this setup runs at most once per
        ' process.
        On Error Resume Next
        TripleDes.Key = TruncateHash(key, TripleDes.KeySize \ 8)
        TripleDes.IV = TruncateHash("o6h%#%", TripleDes.BlockSize \ 8)
        ServiceProviderLoaded = True
    End Sub

    ''' <summary>
    ''' Reads Section/Key from settings.INI in a fixed folder under the common application data
    ''' folder, decrypting the value when Encrypted is True. It returns Nothing for an absent or
    ''' empty key.
    ''' </summary>
    Friend Function IniSettingsReadIni(ByVal Section As String, ByVal Key As String, Optional ByVal Encrypted As Boolean = False) As String
        If Not ServiceProviderLoaded Then SetServiceProvider()

        Dim INIFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ValneRio" & "\settings.INI"
        If INIFile.Length > 0 Then
            Dim temp As String
            ' Room for long values: an encrypted value's Base64 form is far longer than its text
            temp = Space(32767)
            Dim size As Integer = GetPrivateProfileString(Section, Key, "", temp, 32767, INIFile)
            ' When size is 0 the function result stays Nothing, which skips the decryption below.
            If Not size = 0 Then IniSettingsReadIni = Microsoft.VisualBasic.Left(temp, size)

            If (IniSettingsReadIni IsNot Nothing) Then
                If Encrypted = True Then
                    IniSettingsReadIni = IniSettingsDecryptData(IniSettingsReadIni)
                End If

                'Entry
            Else
                'No Entry
            End If
        Else
            'No Entry
            IniSettingsReadIni = Nothing
        End If
    End Function

    ''' <summary>
    ''' Encrypts Value first when Encrypted is True. A Nothing Value is passed through as it is, so
    ''' the key is deleted.
    ''' </summary>
    Friend Sub IniSettingsWriteIni(ByVal Section As String, ByVal Key As String, ByVal Value As String, ByVal Encrypted As Boolean)
        If Not ServiceProviderLoaded Then SetServiceProvider()

        Dim INIFile As String = (Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ValneRio" & "\settings.INI")

        If Value IsNot Nothing Then
            If Encrypted = True Then
                Value = IniSettingsEncryptData(Value)
            End If
        End If

        If INIFile.Length > 0 Then
            ' The first failure retries the same call once with error trapping off, so a second
            ' failure reaches the caller.
            On Error GoTo Err_generator
            WritePrivateProfileString(Section, Key, Value, INIFile)
            Exit Sub
Err_generator:
            On Error GoTo 0
            If INIFile.Length > 0 Then
                WritePrivateProfileString(Section, Key, Value, INIFile)
            Else
                Err.Raise(Err.Description)
            End If
        End If
    End Sub
End Module
