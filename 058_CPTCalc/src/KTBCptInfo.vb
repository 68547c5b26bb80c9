' Captures a slab-type element's solid, its top and bottom heights, its thickness and a plan
' outline of its bottom face. Ply is the Z extent of the bounding box: a box from Z 3.00 to 3.12
' gives 0.12. The four grade-related values keep their initial -1, -1, False and empty string
' until InitTQD fills them.
Imports BIMBaseCS.Data
Imports CXSolidClass

Public Class KTBCptInfo
    Inherits BaseCptInfo
    Implements ITQDCptInfo
    Implements ISolidCptInfo

    Public Material As String '材料名称


    Private _solid As CptSolid
    Public Ply As Double = 0

    Private _hntType As String = String.Empty
    Private _isMsx As Boolean = False
    Private _ksdj As Integer = -1
    Private _tqd As Integer = -1

    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        ' As in FlashingCptInfo, the empty type string is passed instead of the type argument.
        Dim solidGeom As CxSolid = GetSolid(CType(elem, BPGraphicElement), "")
        If solidGeom IsNot Nothing Then
            _solid = New CptSolid(solidGeom)
            Box = solidGeom.Box
            _upHeight = Box.Max.Z
            _downHeight = Box.Min.Z
            Ply = _upHeight - _downHeight

            Dim f As CptFace = CalcGeometry3D.GetSolidBottomFace(_solid, False)
            If f IsNot Nothing Then
                Dim g As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(f.Face)
                If Not g Is Nothing Then
                    _areaGraphics = g.areaObj
                End If
            End If
        Else
            ' Without a solid, only the top height is read from the element's property. The bottom
            ' height, Ply and the outline keep their defaults.
            _upHeight = GetBPValueDbl(elem, StringTable.UpHeight)
        End If
    End Sub


    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property

    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(_tqd, _ksdj, _isMsx, _hntType)
    End Sub

    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return _isMsx
        End Get
    End Property

    Public ReadOnly Property KSDJ As Integer Implements ITQDCptInfo.KSDJ
        Get
            Return _ksdj
        End Get
    End Property

    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return _tqd
        End Get
    End Property

    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Protected Overrides Sub InitFloorInfo()
        '得到楼层底部高程
        GetElementElevation() '调用楼层的标高信息
    End Sub
End Class
