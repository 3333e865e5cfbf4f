''' <summary>
''' Reversible encryption of users' passwords: TripleDES under a fixed key, as Base64 text.
''' </summary>
Public Class Encryption
    ''' <summary>
    ''' The key is the 16-byte MD5 digest of a fixed string, computed once and shared by every
    ''' instance; TripleDES accepts a 16-byte key.
    ''' </summary>
    Private Shared ReadOnly Key As Byte() = MD5.Create().ComputeHash(Encoding.UTF8.GetBytes("LANMETEC.ENCRYPTION"))

    ''' <summary>
    ''' One TransformFinalBlock call pads when encrypting and strips the padding when decrypting;
    ''' ECB mode needs no IV.
    ''' </summary>
    Private Function Transform(ByVal data As Byte(), ByVal encrypt As Boolean) As Byte()
        Using des As New TripleDESCryptoServiceProvider With {.Key = Key, .Mode = CipherMode.ECB}
            Dim t As ICryptoTransform = If(encrypt, des.CreateEncryptor(), des.CreateDecryptor())
            Return t.TransformFinalBlock(data, 0, data.Length)
        End Using
    End Function

    Public Function EncodeEncryption(ByVal text As String) As String
        Return Convert.ToBase64String(Transform(Encoding.UTF8.GetBytes(text), True))
    End Function

    ''' <summary>
    ''' Throws when text is not Base64 or was not produced by EncodeEncryption under this key.
    ''' </summary>
    Public Function DecodeEncryption(ByVal text As String) As String
        Return Encoding.UTF8.GetString(Transform(Convert.FromBase64String(text), False))
    End Function
End Class
