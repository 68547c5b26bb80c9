' Exposes static helpers over the shared WELSAVIOLockClass lock: a login check, and the keys from
' PermissionMajorType returned either as parallel name/value arrays or as a key-to-key dictionary.
Imports LockClass.BasicsDefClass

Public Class AllLoginClass
    Public Shared Function IsLogin() As Boolean
        Dim mInt As Boolean = WELSAVIOLockClass.UserLogin(True)
        Return mInt
    End Function

    Public Shared Sub GetNameValues(ByRef names As String(), ByRef values As String())
        Dim list = New List(Of String)()
        For Each it In WELSAVIOLockClass.LockBLL.PermissionMajorType()
            list.Add(it.Key)
        Next

        names = list.ToArray()
        ' There is one "1" value per name. With zero keys, New String(-1) gives a zero-length
        ' array, so both arrays come back empty.
        values = New String(list.Count - 1) {}
        For i = 0 To list.Count - 1
            values(i) = "1"
        Next
    End Sub

    Public Shared Function GetDicNames() As Dictionary(Of String, String)
        Dim rev = New Dictionary(Of String, String)()
        ' Any exception, such as a Nothing dictionary, is swallowed, and the keys added so far are
        ' returned.
        Try
            For Each it In WELSAVIOLockClass.LockBLL.PermissionMajorType()
                rev.Add(it.Key, it.Key)
            Next
        Catch ex As Exception
        End Try

        Return rev
    End Function
End Class
