''' <summary>
''' Triple DES under a key text (its MD5 hash is the key and gives the IV). The cipher bytes are
''' written with clsBase64, so that they survive a tab-separated line and an XML element.
''' </summary>
Public Class clsCriptDes3

    ''' <summary>
    ''' Encrypts str (encrypt True) or decrypts it (False). A text that the key did not encrypt
    ''' throws.
    ''' </summary>
    Public Shared Function CryptDesStrs(ByVal str As String, ByVal encrypt As Boolean, ByVal key As String) As String
        Using des As New System.Security.Cryptography.TripleDESCryptoServiceProvider
            Using md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
                des.Key = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(key))
            End Using
            des.IV = des.Key.Take(8).ToArray()
            If encrypt Then
                Dim byt() As Byte = System.Text.Encoding.UTF8.GetBytes(str)
                Dim enc() As Byte = des.CreateEncryptor().TransformFinalBlock(byt, 0, byt.Length)
                Return clsBase64.Base64Encode(enc)
            Else
                Dim byt() As Byte = clsBase64.Base64Decode(str)
                Return System.Text.Encoding.UTF8.GetString(des.CreateDecryptor().TransformFinalBlock(byt, 0, byt.Length))
            End If
        End Using
    End Function

End Class
