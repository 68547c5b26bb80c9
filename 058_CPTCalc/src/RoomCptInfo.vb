' Room record whose floor data comes only from the element's own elevation.
Imports BIMBaseCS.Data
Imports BIMBaseCS.Data.BasicCore
Imports GraphicsMathLib
Imports CXSolidClass

Public Class RoomCptInfo : Inherits BaseCptInfo
    Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        ' Runs after the base constructor, so the base fields are ready when GetElementElevation
        ' runs.
        InitFloorInfo()
    End Sub

#Region "楼面信息"
    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub

#End Region

End Class
