''' <summary>
''' Checks the program's registration through the native SLock.Dll library. MyCheck calls
''' OpenCommonMod first, then CheckValidRegInfoNew with a software ID string, and succeeds only when
''' that call returns 1.
''' </summary>
Public Class WELSAVIOLockClass
    Public Shared Function MyCheck() As Boolean
        OpenCommonMod()
        ' Any other return value gives False.
        If CheckValidRegInfoNew("YOUR_SOFTWARE_ID") = 1 Then
            Return True
        Else
            Return False
        End If
    End Function


    '检查硬件锁是否存在；不存在返回0，存在返回1
    '  第一个扩展锁检查函数
    Declare Function CheckDogExist Lib "SLock.Dll" () As Integer

    '通过软件ID号检查动态口令是否存在
    '返回值: 0 - 没有需要验证的信息; 1 - 通过了验证; 2 - 没有通过验证
    Declare Function CheckValidRegInfo Lib "SLock.Dll" (ByVal MID As Integer) As Integer

    '解码函数形式。
    Declare Ansi Function DeCode Lib "SLock.Dll" (ByVal aText As String, ByRef bText As String) As Integer
    Declare Ansi Function XXXX Lib "SLock.Dll" (ByVal aText As String, ByRef bText As String) As Integer

    '2014-4-11 加入代码加密部分 开始
    Declare Sub OpenCommonMod Lib "SLock.Dll" ()
    Declare Function CheckValidRegInfoNew Lib "SLock.Dll" (ByVal uid As String) As Integer
End Class
