Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' パスワードとキャッシュの暗号化。出力は Base64 の一行（ASCII）なので key=value 形式のファイルに書ける
''' </summary>
Module modEncrypt

    ''' <summary>
    ''' Returns the cipher bytes as Base64, so the result is plain ASCII. Nothing or empty input
    ''' gives "" without building a cipher, and DecryptString maps "" back to "".
    ''' </summary>
    Public Function EncryptString(ByVal strText As String, ByVal strKey As String) As String
        If strText Is Nothing OrElse strText = "" Then Return ""
        Dim data() As Byte = Encoding.UTF8.GetBytes(strText)
        Using aes As SymmetricAlgorithm = CreateCipher(strKey)
            Return Convert.ToBase64String(aes.CreateEncryptor().TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    Public Function DecryptString(ByVal strText As String, ByVal strKey As String) As String
        If strText Is Nothing OrElse strText = "" Then Return ""
        Dim data() As Byte = Convert.FromBase64String(strText)
        Using aes As SymmetricAlgorithm = CreateCipher(strKey)
            Return Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    '鍵と IV は鍵文字列のハッシュから作る
    Private Function CreateCipher(ByVal strKey As String) As SymmetricAlgorithm
        ' SHA-256 yields 32 bytes, so the key is 256-bit. MD5 of that hash yields 16 bytes, which
        ' matches the 128-bit block size the IV needs. Both come only from the key string, so
        ' DecryptString rebuilds the same pair.
        Dim hash() As Byte = SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes(strKey))
        Dim aes As New RijndaelManaged
        aes.Key = hash
        aes.IV = MD5.Create().ComputeHash(hash)
        Return aes
    End Function
End Module
