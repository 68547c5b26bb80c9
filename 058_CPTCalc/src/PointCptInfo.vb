' Carries only base-class element data plus the floor elevation lookup, with no geometry.
Imports BIMBaseCS.Data

Public Class PointCptInfo
    Inherits BaseCptInfo

    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
    End Sub

    Protected Overrides Sub InitFloorInfo()
        '得到楼层底部高程
        GetElementElevation() '调用楼层的标高信息
    End Sub
End Class
