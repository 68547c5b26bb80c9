' An area component that adds heights: DDHeight is the midpoint of the solid's top and bottom
' elevations, and ZCHeight starts at the floor's lower level height. Both ZCHeight and isDDFS can
' then be taken from the povale table.
Imports BIMBaseCS.Data
Imports CPTCalc.CalcGeometry3D
Imports CXSolidClass

Public Class TPCptInfo
    Inherits AreaBaoWenDecorateCptInfo
    Implements ISolidCptInfo
    Public DDHeight As String
    Public ZCHeight As Double
    Public isDDFS As Boolean '挡底是否放坡
    Public baowenPly As Double
    Private _solid As CptSolid

    Public Sub New(ByVal elem As BPObject, type As String)
        MyBase.New(elem, type)
        DDHeight = (_upHeight + _downHeight) / 2
        ' This reads FloorInfo, so the base constructor must already have filled it in.
        ZCHeight = FloorInfo.DownLevel.Height
        ' A missing povale key keeps the default; the key is built from the pubitem entry for the
        ' class id plus object id, with the property name appended.
        If PubModule.povale.ContainsKey(PubModule.pubitem.Item(elem.dataKey.classId.ToString + elem.dataKey.objectId.ToString) & "装潢高度") = True Then
            ZCHeight = PubModule.povale.Item(PubModule.pubitem.Item(elem.dataKey.classId.ToString + elem.dataKey.objectId.ToString) & "装潢高度")
        End If
        If PubModule.povale.ContainsKey(PubModule.pubitem.Item(elem.dataKey.classId.ToString + elem.dataKey.objectId.ToString) & "挡底是否放坡") = True Then
            ' Only the exact text "1" makes isDDFS True.
            isDDFS = PubModule.povale.Item(PubModule.pubitem.Item(elem.dataKey.classId.ToString + elem.dataKey.objectId.ToString) & "挡底是否放坡") = "1"
        End If
    End Sub
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property
End Class
