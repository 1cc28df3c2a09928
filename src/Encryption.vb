Public Class Encryption
    Public Shared Function Encrypt(ByVal text As String, ByVal password As String) As String
        Dim objRijndael As New System.Security.Cryptography.RijndaelManaged
        Dim objMD5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim byteHash() As Byte
        Dim key(31) As Byte
        Dim byteBuff() As Byte
        Dim objEncrypt As System.Security.Cryptography.ICryptoTransform
        byteHash = objMD5.ComputeHash(System.Text.Encoding.ASCII.GetBytes(password))
        System.Array.Copy(byteHash, 0, key, 0, 16)
        System.Array.Copy(byteHash, 0, key, 15, 16)
        objRijndael.Key = key
        objRijndael.Mode = System.Security.Cryptography.CipherMode.ECB
        objEncrypt = objRijndael.CreateEncryptor
        byteBuff = System.Text.Encoding.UTF8.GetBytes(text)
        Return Convert.ToBase64String(objEncrypt.TransformFinalBlock(byteBuff, 0, byteBuff.Length))
    End Function

    Public Shared Function Decrypt(ByVal text As String, ByVal password As String) As String
        Dim objRijndael As New System.Security.Cryptography.RijndaelManaged
        Dim objMD5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim byteHash() As Byte
        Dim key(31) As Byte
        Dim byteBuff() As Byte
        Dim objDecrypt As System.Security.Cryptography.ICryptoTransform

        byteHash = objMD5.ComputeHash(System.Text.Encoding.ASCII.GetBytes(password))
        System.Array.Copy(byteHash, 0, key, 0, 16)
        System.Array.Copy(byteHash, 0, key, 15, 16)
        objRijndael.Key = key
        objRijndael.Mode = System.Security.Cryptography.CipherMode.ECB
        objDecrypt = objRijndael.CreateDecryptor
        byteBuff = Convert.FromBase64String(text)
        Return System.Text.Encoding.UTF8.GetString(objDecrypt.TransformFinalBlock(byteBuff, 0, byteBuff.Length))
    End Function
End Class
