' Provides DES encryption with Base64 text output, the matching decryption, and an MD5 digest
' rendered as text. EncryptDes and DecryptDes round-trip only when given the same key string,
' because both use just its first 8 characters and share one fixed IV.
Namespace Utilities
Public Class CryptoHelper

    ''' <summary>
    ''' The key is the UTF-8 bytes of the first 8 characters, and DES accepts only a 64-bit key, so
    ''' a shorter key, or one whose characters encode to more than 8 bytes, makes CreateEncryptor
    ''' throw; such errors reach the caller unchanged.
    ''' </summary>
    Public Shared Function EncryptDes(ByVal strText As String, ByVal strEncrKey As String) As String
        Dim byIV As Byte() = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}

        Try
            Dim desKey As Byte() = System.Text.Encoding.UTF8.GetBytes(Left(strEncrKey, 8))
            Dim desData As Byte() = System.Text.Encoding.UTF8.GetBytes(strText)
            Dim desProvider As System.Security.Cryptography.DESCryptoServiceProvider = New System.Security.Cryptography.DESCryptoServiceProvider
            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream
            Dim cr1 As System.Security.Cryptography.CryptoStream = New System.Security.Cryptography.CryptoStream(ms, desProvider.CreateEncryptor(desKey, byIV), System.Security.Cryptography.CryptoStreamMode.Write)

            cr1.Write(desData, 0, desData.Length)
            ' FlushFinalBlock writes the last padded block; with the provider's default PKCS7
            ' padding a 5-byte text becomes 8 cipher bytes, which Base64 renders as 12 characters.
            cr1.FlushFinalBlock()
            Return Convert.ToBase64String(ms.ToArray())
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Any failure, such as text that is not valid Base64, a key of the wrong size or a failed
    ''' padding check, returns Nothing instead of throwing.
    ''' </summary>
    Public Shared Function DecryptDes(ByVal strText As String, ByVal sDecrKey As String) As String
        Dim byIV As Byte() = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim inputByteArray(strText.Length) As Byte

        Try
            Dim desKey As Byte() = System.Text.Encoding.UTF8.GetBytes(Left(sDecrKey, 8))
            Dim des As System.Security.Cryptography.DESCryptoServiceProvider = New System.Security.Cryptography.DESCryptoServiceProvider
            inputByteArray = Convert.FromBase64String(strText)

            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream
            Dim cs As System.Security.Cryptography.CryptoStream = New System.Security.Cryptography.CryptoStream(ms, des.CreateDecryptor(desKey, byIV), System.Security.Cryptography.CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
            Return encoding.GetString(ms.ToArray())
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Public Shared Function ComputeMd5Hex(ByVal str As String) As String
        Dim md5 As System.Security.Cryptography.MD5CryptoServiceProvider
        Dim data As Byte()
        Dim hash As Byte()
        Dim strHashed As String
        Dim i As Integer
        Dim y As Integer

        strHashed = StringDecryptor.Decrypt("")
        md5 = New System.Security.Cryptography.MD5CryptoServiceProvider
        data = System.Text.Encoding.UTF8.GetBytes(str)
        hash = md5.ComputeHash(data)

        'finaliza o contexto
        md5.Clear()

        '浏览md5加密后的所有内容, 并转换为字符串
        y = hash.Length - 1
        For i = 0 To y
            ' Each hash byte is formatted with the decrypted format string and left-padded with
            ' '0' to at least two characters, so the 16 MD5 bytes add at least 32 characters after
            ' the decrypted starting value.
            strHashed &= hash(i).ToString(StringDecryptor.Decrypt("é")).PadLeft(2, CChar("0"))
        Next

        Return strHashed
    End Function

End Class
End Namespace
