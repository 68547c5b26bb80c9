' An area component that also reads the 定尺规格 and 毫米铁铁 property strings from the element.
Imports BIMBaseCS.Data
Public Class LDMCptInfo
    Inherits AreaBaoWenDecorateCptInfo

    Public DcStr As String '定尺规格
    Public HttStr As String
    Public OffsetHeight As Double '偏移高度（相对于所在楼层标高，可能为负值）
    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        DcStr = BimBaseLib.BaseDBOClass.GetProperValue(elem, "定尺规格")
        HttStr = BimBaseLib.BaseDBOClass.GetProperValue(elem, "毫米铁铁")
    End Sub
End Class
