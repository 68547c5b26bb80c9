' Builds a UcSysAPI object, queries it with GetFileDirectoryList for .rfa entries under
' OnLineFamily, and returns the same object, which is also kept in SysAPIObj.
Imports FENLALIO

Public Class OnLineFamilyClass
    Private SysAPIObj As UcSysAPI

    ''' <summary>
    ''' 创建对象并进行连接
    ''' </summary>
    Public Function NewSysAPIObj() As UcSysAPI
        SysAPIObj = New UcSysAPI("APP_ID_PLACEHOLDER", "USER_PLACEHOLDER", "PASSWORD_PLACEHOLDER")

        Dim InfoS = SysAPIObj.GetFileDirectoryList("OnLineFamily", "*.rfa", 1, 20)

        Return SysAPIObj
    End Function

End Class
