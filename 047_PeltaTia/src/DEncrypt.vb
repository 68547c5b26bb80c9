' Triple DES encryption helpers for strings and byte arrays. String overloads turn text into UTF-8
' bytes, carry the ciphertext as Base64, and delegate to the byte overloads. The byte overloads
' hash the key bytes with MD5 to get the 3DES key and run one ECB transform. Overloads without a
' key argument supply a fixed built-in key string, so text must be decrypted with the same key it
' was encrypted with. DecrptNew instead takes its key and IV from the nested FileOperate class.
Imports System.Security.Cryptography
Imports System.Text
#Region "修改3"


Public Class DEncrypt

#Region "加密"

#Region "32位加密秘钥"
    ''' <summary>
    ''' Uses the built-in key; the Base64 result is reversed by Decrypt(String).
    ''' </summary>
    Public Shared Function Encrypt(ByVal original As String) As String
        Return Encrypt(original, "ENCRYPTION_KEY_PLACEHOLDER")
    End Function
    ''' <summary>
    ''' Expects Base64 made by Encrypt(String) with the same built-in key and returns the text
    ''' decoded as UTF-8.
    ''' </summary>
    Public Shared Function Decrypt(ByVal original As String) As String
        Return Decrypt(original, "ENCRYPTION_KEY_PLACEHOLDER", System.Text.Encoding.UTF8)
    End Function
#End Region

    Public Shared Function Encrypt(ByVal original As String, ByVal key As String) As String
        ' 把字符串放入byte数组
        Dim buff() As Byte = System.Text.Encoding.UTF8.GetBytes(original)
        ' Key text of any length works, because it is hashed to a fixed 16 bytes before use.
        Dim kb() As Byte = System.Text.Encoding.UTF8.GetBytes(key)
        Return Convert.ToBase64String(Encrypt(buff, kb))
    End Function
    Public Shared Function Decrypt(ByVal original As String, ByVal key As String) As String
        Return Decrypt(original, key, System.Text.Encoding.UTF8)
    End Function
    ''' <summary>
    ''' encoding only decodes the plaintext bytes; the key is always read as UTF-8, and input that
    ''' is not valid Base64 throws FormatException.
    ''' </summary>
    Public Shared Function Decrypt(ByVal encrypted As String, ByVal key As String, ByVal encoding As System.Text.Encoding) As String
        ' 把字符串放入byte数组
        Dim buff() As Byte = Convert.FromBase64String(encrypted)
        Dim kb() As Byte = System.Text.Encoding.UTF8.GetBytes(key)

        Return encoding.GetString(Decrypt(buff, kb))
    End Function

    Public Shared Function Decrypt(ByVal encrypted As Byte()) As Byte()
        Dim key() As Byte = System.Text.Encoding.UTF8.GetBytes("ENCRYPTION_KEY_PLACEHOLDER")
        Return Decrypt(encrypted, key)
    End Function

    Public Shared Function Encrypt(ByVal original As Byte()) As Byte()
        Dim key() As Byte = System.Text.Encoding.UTF8.GetBytes("ENCRYPTION_KEY_PLACEHOLDER")
        Return Encrypt(original, key)
    End Function

    ''' <summary>
    ''' Returns the 16-byte MD5 digest, a length Triple DES accepts as a key.
    ''' </summary>
    Public Shared Function MakeMD5(ByVal original As Byte()) As Byte()
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim keyhash() As Byte = md5.ComputeHash(original)
        md5 = Nothing
        Return keyhash
    End Function

    ''' <summary>
    ''' Padding stays at the provider default, PKCS7, so output is the input rounded up to the next
    ''' multiple of 8 bytes: 5 bytes give 8, and 8 bytes give 16.
    ''' </summary>
    Public Shared Function Encrypt(ByVal original As Byte(), ByVal key As Byte()) As Byte()
        ' 实例化3DES加密服务提供程序
        Dim des As New System.Security.Cryptography.TripleDESCryptoServiceProvider()

        ' Encrypt and Decrypt derive the same key from the same bytes, which is what lets them
        ' pair up.
        des.Key = MakeMD5(key) '设置key
        ' 设置加密模式为ECB
        des.Mode = System.Security.Cryptography.CipherMode.ECB
        ' 加密转换接口
        Dim ct As System.Security.Cryptography.ICryptoTransform = des.CreateEncryptor()
        ' 加密到数组
        Dim buffResult() As Byte = ct.TransformFinalBlock(original, 0, original.Length)
        Return buffResult
    End Function

    ''' <summary>
    ''' Mirrors Encrypt with the same MD5-derived key and ECB mode; the input length must be a
    ''' multiple of 8 bytes.
    ''' </summary>
    Public Shared Function Decrypt(ByVal encrypted As Byte(), ByVal key As Byte()) As Byte()
        ' 实例化3DES加密服务提供程序
        Dim des As New System.Security.Cryptography.TripleDESCryptoServiceProvider()
        des.Key = MakeMD5(key) '设置key
        ' 设置解密模式为ECB
        des.Mode = System.Security.Cryptography.CipherMode.ECB
        ' 解密转换接口
        Dim ct As System.Security.Cryptography.ICryptoTransform = des.CreateDecryptor()
        ' 解密到数组
        Dim buffResult() As Byte = ct.TransformFinalBlock(encrypted, 0, encrypted.Length)
        Return buffResult
    End Function

    ''' <summary>
    ''' Builds the decryptor from FileOperate's fixed key and IV under the provider's default CBC
    ''' mode, not from the MD5-derived key used above.
    ''' </summary>
    Public Shared Function DecrptNew(ByVal encrypted As Byte(), ByVal key As Byte) As Byte()
        ' 实例化3DES加密服务提供程序
        ' 解密到数组
        ' 对称加密类的对象
        Dim Des As New TripleDESCryptoServiceProvider
        ' 通过类得到一个解密对象
        Dim descrpt As ICryptoTransform = Des.CreateDecryptor(FileOperate.RgbKey, FileOperate.RgbIV)
        ' 解密的数组
        Dim pwd() As Byte = descrpt.TransformFinalBlock(encrypted, 0, encrypted.Length)
        Return pwd

    End Function


    ''' <summary>
    ''' Holds the IV and key bytes passed to DecrptNew's decryptor.
    ''' </summary>
    Friend Class FileOperate
        ' 初始化向量
        Friend Shared RgbIV As Byte() = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        ' 密钥
        Friend Shared RgbKey As Byte() = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
    End Class


#End Region

End Class
#End Region
