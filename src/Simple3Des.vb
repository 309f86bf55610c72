Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

Public NotInheritable Class Simple3Des
    Private TripleDes As New TripleDESCryptoServiceProvider
    Private Function TruncateHash(
        ByVal key As String,
        ByVal length As Integer) As Byte()

        Dim sha256 As New SHA256CryptoServiceProvider()

        ' (256/8) 32 bytes = 256 bit
        Dim keybytes As Byte() = System.Text.Encoding.Unicode.GetBytes(key)
        Dim hash As Byte() = sha256.ComputeHash(keybytes)

        ReDim Preserve hash(length - 1)

        Return hash
    End Function
    Sub New(ByVal key As String)

        TripleDes.Key = TruncateHash(key, TripleDes.KeySize \ 8)
        TripleDes.IV = TruncateHash("", TripleDes.BlockSize \ 8)

    End Sub

    Public Function EncryptData(
        ByVal plaintext As String) As String


        Dim plaintextBytes() As Byte
        ' Use the "Unicode" encoding selection in Encoding for Unicode compatibility.
        plaintextBytes = System.Text.Encoding.Unicode.GetBytes(plaintext)

        ' Create a new MemoryStream using the MemoryStream() constructor.
        Dim ms As New System.IO.MemoryStream

        ' Create a new CryptoStream using the MemoryStream
        ' and the CryptoStream.CreateEncryptor(Key, IV) method.
        Dim encStream As New CryptoStream(ms,
        Me.TripleDes.CreateEncryptor(),
        System.Security.Cryptography.CryptoStreamMode.Write)

        ' Write the byte array to the crypto stream and flush it.
        encStream.Write(plaintextBytes, 0, plaintextBytes.Length)
        encStream.FlushFinalBlock()

        ' Get an array of bytes from the MemoryStream that holds the
        ' encrypted data by calling the MemoryStream.ToArray method.
        Dim encryptedBytes() As Byte = ms.ToArray

        ' Return the encrypted byte array as a string.
        Return System.Convert.ToBase64String(encryptedBytes)

    End Function

    Public Function DecryptData(
        ByVal encryptedtext As String) As String


        ' Convert the encrypted text string to a byte array.
        Dim encryptedBytes() As Byte = System.Convert.FromBase64String(encryptedtext)

        ' Create a new MemoryStream object to contain the encrypted bytes.
        Dim ms As New System.IO.MemoryStream

        ' Create a new CryptoStream object to decrypt the byte array.
        Dim decStream As New CryptoStream(ms,
            Me.TripleDes.CreateDecryptor(),
            System.Security.Cryptography.CryptoStreamMode.Write)

        ' Write the byte array to the crypto stream and flush it.
        decStream.Write(encryptedBytes, 0, encryptedBytes.Length)
        decStream.FlushFinalBlock()

        ' Get an array of bytes from the
        ' MemoryStream that holds the decrypted data
        ' by calling the MemoryStream.ToArray() method.
        Dim plainBytes() As Byte = ms.ToArray

        ' Return the unencrypted byte array as a string
        ' by using the Unicode encoding object.
        Return System.Text.Encoding.Unicode.GetString(plainBytes)

    End Function

End Class
