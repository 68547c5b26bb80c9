' Holds quantity data for a slab-like element: separate solids for bottom bars, body, cushion and
' guide plate, plus net length, face and curve lists, and area totals. The constructor only passes
' the element to the base class, so all these public fields keep their initial values until other
' code sets them. The grade-related values TQD, KSDJ, IsMsx and hntType start as -1, -1, False and
' an empty string. Solid and LineGraphics read private fields that stay Nothing after
' construction.
Imports BIMBaseCS.Data
Imports CadLib

Public Class DGCptInfo
    Inherits BaseCptInfo
    Implements ITQDCptInfo
    Implements ILineCptInfo
    Implements ISolidCptInfo
    '材料名称
    Public Material As String
    Public DGSolid As CptSolid '底筋实体

    '实体包括垫层，板筋，暗柱筋，
    Public bodySolid As CptSolid '板实体
    Public gbSolid As CptSolid '垫层实体
    Public dbSolid As CptSolid '导板实体
    Public Length As Double '板的净长度
    Public ListSideFace As New List(Of CptFace) '板筋中线表面，用于求边线长度
    Public SideArea As Double = 0 '板筋面积
    Public TemplateArea As Double = 0 '模板面积
    Public ListTemplateFace As New List(Of CptFace)

    '暗柱筋面积

    Public BurshArea  As Double = 0 '暗柱筋面积
    Public ListBurshFace As New List(Of CptFace)

    Public ListCurve As New List(Of CptCurve) '平面网筋表面
    Public gbWidth As Double = 0 '垫层宽度
    Public gDeep As Double = 0 '垫层厚度
    Public gdk As Double = 0 '每个柱子的导板宽度
    Private _solid As CptSolid

    Private _tqd As Integer = -1
    Private _ksdj As Integer = -1
    Private _isMsx As Boolean = False
    Private _hntType As String = String.Empty

    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
    End Sub

    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return _tqd
        End Get
    End Property

    Public ReadOnly Property KSDJ As Integer Implements ITQDCptInfo.KSDJ
        Get
            Return _ksdj
        End Get
    End Property

    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return _isMsx
        End Get
    End Property

    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property

    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        ' Every ITQDCptInfo property here reads a private field that, after construction, only
        ' this call can change, so call it before reading them.
        GetTQD(_tqd, _ksdj, _isMsx, _hntType)
    End Sub

    Public ReadOnly Property LineGraphics As GraphicsBlock Implements ILineCptInfo.LineGraphics
        Get
            Return _LineGraphics
        End Get
    End Property

    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Private _LineGraphics As GraphicsBlock

    Protected Overrides Sub InitFloorInfo()
        '得到楼层底部高程
        GetElementElevation()
    End Sub
End Class
