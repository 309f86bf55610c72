Imports System
Imports System.Security.Cryptography
Imports System.Text

Module enc_aes
    ''' <summary>
    ''' Hashes the password to a key, encrypts the UTF-8 text in ECB mode and returns Base64;
    ''' AES_Decrypt must receive the same password to reverse it.
    ''' </summary>
    Public Function AES_Encrypt(input As String, pass As String) As String
        Dim AES As New RijndaelManaged
        Dim Hash_AES As New SHA256CryptoServiceProvider
        Dim encrypted As String = ""
        Try
            Dim hash(31) As Byte
            Dim temp As Byte() = Hash_AES.ComputeHash(Encoding.UTF8.GetBytes(pass))
            ' The 32-byte array gives a 256-bit key, with its first 31 bytes taken from the
            ' SHA-256 digest.
            Array.Copy(temp, 0, hash, 0, 31)
            AES.Key = hash
            AES.Mode = CipherMode.ECB
            Dim AESEncrypter As ICryptoTransform = AES.CreateEncryptor
            Dim Buffer As Byte() = Encoding.UTF8.GetBytes(input)
            ' Default padding rounds output up to 16-byte blocks, so a 5-byte input gives 16 bytes
            ' and 24 Base64 characters.
            encrypted = Convert.ToBase64String(AESEncrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
            Return encrypted
        Catch ex As Exception
        End Try

        ' Any exception lands here, so failure returns an empty string.
        Return ""
    End Function

    Public Function AES_Decrypt(input As String, pass As String) As String
        Dim AES As New RijndaelManaged
        Dim Hash_AES As New SHA256CryptoServiceProvider
        Dim decrypted As String = ""
        Try
            Dim hash(31) As Byte
            Dim temp As Byte() = Hash_AES.ComputeHash(Encoding.UTF8.GetBytes(pass))
            Array.Copy(temp, 0, hash, 0, 31)
            AES.Key = hash
            AES.Mode = CipherMode.ECB
            Dim AESDecrypter As ICryptoTransform = AES.CreateDecryptor
            ' Invalid Base64 or a wrong password throws and yields an empty string.
            Dim Buffer As Byte() = Convert.FromBase64String(input)
            decrypted = Encoding.UTF8.GetString(AESDecrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
            Return decrypted
        Catch ex As Exception
        End Try

        Return ""
    End Function
End Module
