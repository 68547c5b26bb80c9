''' <summary>
''' Declares entry points in the native SLock.Dll. MyCheck reduces the registration check to a
''' Boolean.
''' </summary>
Class WELSAVIOLockClass

    Public Declare Function CheckDogExist Lib "SLock.Dll" Alias _
                                           "CheckDogExist" () As Integer
    Public Declare Function CheckValidRegInfo Lib "SLock.Dll" Alias _
                                             "CheckValidRegInfo" (ByVal MID As Integer) As Integer
    ''' <summary>
    ''' Ansi marshals the strings as single-byte text, and bText is ByRef so the DLL can return a
    ''' string through it.
    ''' </summary>
    Public Declare Ansi Function DeCode Lib "SLock.Dll" Alias _
                                        "DeCode" (ByVal aText As String, ByRef bText As String) As Integer
    Public Declare Ansi Function XXXX Lib "SLock.Dll" Alias _
                                        "XXXX" (ByVal aText As String, ByRef bText As String) As Integer

    Public Shared Function MyCheck() As Boolean

        ' Only a return of exactly 1 counts as valid, and any other value gives False. If the DLL
        ' cannot be loaded, the call throws instead of returning.
        If CheckValidRegInfo(216) = 1 Then
            Return True
        Else
            Return False
        End If

    End Function


End Class
