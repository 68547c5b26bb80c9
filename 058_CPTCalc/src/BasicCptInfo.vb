' Abstract base for components backed by a single solid: it holds the TFCptInfo link, the DC and
' brick-mould collection ids and lists, and exposes the protected _solid through ISolidCptInfo.
Imports BIMBaseCS.Core
Imports BIMBaseCS.Data
Imports CadLib
Imports CXSolidClass
Imports DevExpress.XtraTreeList.Nodes

Public MustInherit Class BasicCptInfo
    Inherits BaseCptInfo
    Implements ISolidCptInfo

    Public TFCptInfo As TFCptInfo
    Public DCId As String   'DC所在集合对象ID
    Public ZMId As String   '砖模所在集合ID
    Public ListDc As List(Of DCCptInfo) '井挖暗柱 的dc集合
    Public ListZm As List(Of BrickDieCptInfo) '井挖暗柱 的砖模集合
    Public QDTFSolid As CptSolid
    Public TopAreaGraphics As GraphicsBlock


    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Public Sub InitBasic()

    End Sub

    Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)

    End Sub

    ''' <summary>
    ''' Floor data comes only from the element's own elevation.
    ''' </summary>
    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub



    Protected _solid As CptSolid
End Class
