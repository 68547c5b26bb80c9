''' <summary>
''' Holds a lock tool type and a token id for a lock object. Outside callers can only read them, and
''' they change only through the two Protected Friend setters. LockTookType returns the enum's
''' numeric value as text, so the default 未知 yields its integer value as a string.
''' </summary>
Public Class BaseLock
    Private _LockTookType As LockToolTypesEnum = LockToolTypesEnum.未知

    Private _TokenId As String = String.Empty
    Public ReadOnly Property LockTookType As String
        Get
            '获取锁类型
            Return CStr(CInt(Me._LockTookType))
        End Get
    End Property
    Public ReadOnly Property TokenId As String
        Get
            Return _TokenId
        End Get
    End Property

    Protected Friend Sub SetLockTookType(ByVal t As LockToolTypesEnum)
        _LockTookType = t
    End Sub
    Protected Friend Sub SetTokenId(ByVal id As String)
        _TokenId = id
    End Sub
End Class
