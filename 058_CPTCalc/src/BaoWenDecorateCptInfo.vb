' Base for decoration components: it sets Material from the first non-empty of the properties Mat,
' 材料 and 材质, checked in that order, and makes InitFloorInfo call GetElementElevation.
Imports BIMBaseCS.Data
Imports BimBaseLib

Public MustInherit Class BaoWenDecorateCptInfo
    Inherits BaseCptInfo
    Public Material As String
    Public RoomId As Integer
    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        Dim mt As String = ""
        mt = BaseDBOClass.GetProperValue(elem, "Mat")
        If mt = "" Then
            mt = BaseDBOClass.GetProperValue(elem, "材料")
        End If
        If mt = "" Then
            mt = BaseDBOClass.GetProperValue(elem, "材质")
        End If
        Material = mt
    End Sub
    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub
End Class
