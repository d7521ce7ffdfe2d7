Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

Namespace Utility
''' <summary>
''' Shared DES helpers that turn a string into Base64 ciphertext and back. The one-argument
''' overloads use the class's own key. The two-argument overloads use the first 8 characters of a
''' caller-supplied key string. Text from a StringEnCode overload can only be read back with the
''' StringDecCode overload that uses the same key.
''' </summary>
Public Class EnOrDecCode

    ''' <summary>
    ''' Default 8-byte key, used only by the one-argument overloads. DES needs exactly 8 key bytes.
    ''' </summary>
    Private Shared key As Byte() = New Byte() {1, 2, 3, 4, 5, 6, 7, 8}
    ''' <summary>
    ''' Every overload uses this one IV, including the custom-key ones. With the provider's default
    ''' CBC mode, the same plaintext and key therefore always give the same Base64 output.
    ''' </summary>
    Private Shared IV As Byte() = New Byte() {12, 16, 34, 38, 41, 45, 46, 36}

    Public Shared Function StringEnCode(stringToEncrypt As String) As String
        Try


            Dim des As New DESCryptoServiceProvider()
            ' ASCII turns any character above 127 into '?'. Only ASCII text comes back unchanged
            ' through the UTF-8 decode in StringDecCode.
            Dim inputByteArray As Byte() = Encoding.ASCII.GetBytes(stringToEncrypt)
            Dim ms As New MemoryStream()

            des.Key = key
            des.IV = IV

            Dim decryptor As ICryptoTransform = des.CreateDecryptor()

            Dim cs As New CryptoStream(ms, des.CreateEncryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' FlushFinalBlock pads and writes the last block, so the output is always a multiple
            ' of 8 bytes. For example, a 5-byte input gives 8 bytes (12 Base64 characters), and an
            ' 8-byte input gives 16 bytes (24 characters).
            cs.FlushFinalBlock()
            Return Convert.ToBase64String(ms.ToArray())
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Shared Function StringEnCode(stringToEncrypt As String, SEncryptionKey As String) As String
        Try
            ' Left keeps at most 8 characters. Their UTF-8 bytes must come to exactly 8, so a
            ' shorter key or one with multibyte characters makes CreateEncryptor reject the key.
            Dim customKey As Byte() = Encoding.UTF8.GetBytes(Left(SEncryptionKey, 8))

            Dim des As New DESCryptoServiceProvider()
            Dim inputByteArray As Byte() = Encoding.UTF8.GetBytes(stringToEncrypt)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(customKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Return Convert.ToBase64String(ms.ToArray())
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Shared Function StringDecCode(stringToDecrypt As String) As String

        ' This array is replaced by FromBase64String below. Input that is not valid Base64 throws
        ' a FormatException there.
        Dim inputByteArray As Byte() = New Byte(stringToDecrypt.Length) {}
        Try

            Dim des As New DESCryptoServiceProvider()

            inputByteArray = Convert.FromBase64String(stringToDecrypt)


            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' The padding is checked and removed here. A wrong key, a wrong IV or altered
            ' ciphertext usually raises a CryptographicException at this point.
            cs.FlushFinalBlock()

            Dim textEncoding As Encoding = Encoding.UTF8
            Return textEncoding.GetString(ms.ToArray())
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Shared Function StringDecCode(stringToDecrypt As String, sEncryptionKey As String) As String

        Dim inputByteArray As Byte() = New Byte(stringToDecrypt.Length) {}
        Try

            ' Must start with the same 8 characters as the key passed to the matching StringEnCode
            ' overload. Otherwise the decryption fails or returns garbage.
            Dim customKey As Byte() = Encoding.UTF8.GetBytes(Left(sEncryptionKey, 8))

            Dim des As New DESCryptoServiceProvider()

            inputByteArray = Convert.FromBase64String(stringToDecrypt)


            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(customKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()

            Dim textEncoding As Encoding = Encoding.UTF8
            Return textEncoding.GetString(ms.ToArray())
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
