' Reads the product and company attributes of an assembly, hashes each with MD5 and formats the
' digest as lowercase hex. Only when both digests appear in fixed allow-lists does it initialise
' the drawing control with fixed registration strings and a key decoded by DecryptString. The
' method returns True only on that path. A mismatch, or any exception on the way, gives False. The
' parameterless overload checks the assembly that calls it.
Imports MxDrawXLib

Public Class RegisterMx
    Public Shared Function RegisterControl(ByVal asm As Reflection.Assembly) As Boolean
        Try
            ' Allow-list compared against the product digest, each entry in the 32-character
            ' lowercase hex format built below.
            Dim aCallList As New HashSet(Of String)({
                "5820cb38cb8067f284aadcf4f2f682b8",
                "c34f9ad63fd592600dc145a4e1c92a0b",
                "3d4fc019539a6cd27249e5f26ad0d517",
                "b241e841dd7ba445915ae58ba301ae0f",
                "45b6d0e280ebdaeb53cba68c3f59a08b",
                "ec2334fc91fa9ddcadd51b3ce2f16264",
                "c3a18d3f00bf9bdb6ee0f56fef7e6f3f"
            })

            Dim allLocalServer As New HashSet(Of String)({
                "4f89e240b4fbec3d8e5aeeaf8a9ddd3b",
                "d9c09dc161d72f57bb05c38c2dd53634",
                "41716f87c3755bab459a2cbc7219e60c"
            })

            Dim VerString() As Object
            ' If there is no product attribute, VerString(0) throws. If there is no company
            ' attribute, VerCompany is Nothing. The Catch turns either case into False.
            VerString = asm.GetCustomAttributes(GetType(System.Reflection.AssemblyProductAttribute), False)
            Dim VerCompany As System.Reflection.AssemblyCompanyAttribute = System.Attribute.GetCustomAttribute(asm, GetType(System.Reflection.AssemblyCompanyAttribute))
            Dim company As String = VerCompany.Company.ToString
            Dim asmKey As String = CType(VerString(0), System.Reflection.AssemblyProductAttribute).Product.ToString
            ' 首先,在计算MD5散列时将字符串转换为字节数组 
            Dim byteSource As Byte() = System.Text.Encoding.UTF8.GetBytes(asmKey)
            Dim byteCompany As Byte() = System.Text.Encoding.UTF8.GetBytes(company)

            ' 计算 MD5 散列
            ' 创建新的 MD5CryptoServiceProvider 对象 
            Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
            Dim Bytes As Byte() = md5.ComputeHash(byteSource)
            Dim BytesCompany As Byte() = md5.ComputeHash(byteCompany)
            ' 释放任何资源
            md5.Dispose()
            Dim sBuilder As New System.Text.StringBuilder
            ' 循环遍历 hash 数组的每一字节。格式化为十六进制字符串
            Dim asmKeyMd5 As String
            ' "x2" gives two lowercase hex digits per byte, so the 16-byte MD5 digest becomes 32
            ' characters, matching the list entries.
            For Each Kbyte As Byte In Bytes
                sBuilder.Append(Kbyte.ToString("x2"))
            Next
            asmKeyMd5 = sBuilder.ToString()
            ' The builder is cleared so the company digest does not get appended after the product
            ' digest.
            sBuilder.Clear()
            Dim companyMd5 As String
            For Each Kbyte As Byte In BytesCompany
                sBuilder.Append(Kbyte.ToString("x2"))
            Next
            companyMd5 = sBuilder.ToString()

            If allLocalServer.Contains(companyMd5) AndAlso aCallList.Contains(asmKeyMd5) Then
                Dim key As String = "<MXDRAW_LICENSE_KEY>"
                Dim mxApplication As MxDrawApplication = New MxDrawApplication()
                Call mxApplication.InitMxDrawOcx("", "Example Software Co., Ltd.", "Example Estimating Suite", "000-0000-0000", DecryptString(key))
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function RegisterControl() As Boolean
        ' GetCallingAssembly returns the assembly of the method that called this overload, so the
        ' caller's attributes are checked, not this library's.
        Dim asm As Reflection.Assembly = Reflection.Assembly.GetCallingAssembly()
        Return RegisterControl(asm)
    End Function

    ''' <summary>
    ''' Splits the input into two-character chunks and parses each as a decimal byte, then reads the
    ''' bytes as ASCII. For example, "7265" gives 72 and 65, which is "HA". A chunk that is not a
    ''' number throws, and RegisterControl catches that.
    ''' </summary>
    Private Shared Function DecryptString(ByVal plaintext As String) As String
        Dim i As Integer = 0
        ' The / operator divides as Double before the bound is converted. For example, length 6
        ' gives bound 2, which is three bytes.
        Dim key(plaintext.Length / 2 - 1) As Byte
        For j As Integer = 0 To plaintext.Length - 2 Step 2
            key(i) = Convert.ToByte(plaintext.Substring(j, 2))
            i += 1
        Next
        Return System.Text.Encoding.ASCII.GetString(key)
    End Function
End Class
