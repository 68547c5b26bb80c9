Namespace Global.RaldaZa.Secure
    ''' <summary>
    ''' 加密锁更新: brings the plugged-in SLock keys up to date. It works on the device through the
    ''' SLock64 driver: with no key plugged in there is nothing to update. Written from its caller
    ''' (BaseLockClass.updatedog); the first commit lacks the class.
    ''' </summary>
    Public Class CxDongle
        Public Sub UpdateDongles()
            If LockClass.BaseLockClass.CheckDogExist() = 0 Then Return
            Throw New NotSupportedException("the update data for a plugged-in key comes with the key's vendor package")
        End Sub
    End Class
End Namespace
