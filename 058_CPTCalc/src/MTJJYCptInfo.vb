' Derives one element's thickness, bottom and top faces, bottom outline with holes, and slope
' factor XS from its solid. The solid sits in this class's own field and is exposed through Solid
' for ISolidCptInfo. With no solid, only the up height is read from an attribute, and Ply and XS
' stay 0.
Imports BIMBaseCS.CS2Data
Imports BIMBaseCS.Data
Imports BIMObject
Imports CXSolidClass
Public Class MTJJYCptInfo
    Inherits BaseCptInfo
    Implements ITQDCptInfo
    Implements ISolidCptInfo

    Public Ply As Double

    Public XS As Double

    Public BottomFace As CptFace

    Public TopFace As CptFace

    Public IsFloorType As Boolean

    Public IsFootPrintRoof As Boolean

    Public IsExtrusionRoof As Boolean

    Public HoleObjs As CadLib.GraphicsBlock()

    Public Sub New(elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        Dim slid As CxSolid = GetSolid(elem, "")
        If slid IsNot Nothing Then
            _solid = New CptSolid(slid)
            Box = CType(slid, CXSolidClass.CxGeometryObject).Box
            _upHeight = Box.Max.Z
            _downHeight = Box.Min.Z
            Ply = _upHeight - _downHeight
        Else
            _upHeight = MyBase.GetBPValueDbl(elem, AttNameData__UpSurfaceElev)
        End If
        ' Faces are looked up only when there is a solid. Otherwise BottomFace stays Nothing and
        ' the outline and XS block below is skipped.
        If _solid IsNot Nothing Then
            BottomFace = CalcGeometry3D.GetSolidBottomFace(_solid, False)
            TopFace = CalcGeometry3D.GetSolidTopFace(_solid, False)
        End If
        If BottomFace IsNot Nothing Then
            Dim result3 As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(BottomFace.Face)
            If Not result3 Is Nothing Then
                _areaGraphics = result3.areaObj
                HoleObjs = result3.holeObjs
            End If
            ' XS is 1/cos of the bottom normal's angle to Z after angles over 90° are folded. For
            ' example, 150° becomes 30°, giving XS of about 1.155. An angle of -1 gives 1.
            Dim bAngle As Double = BottomFace.ComputeNormal().GetTowVectorAngle(CXSolidClass.CxXYZ.BasisZ)
            If bAngle > 90.0 Then
                bAngle = 180 - bAngle
            End If
            If Not bAngle = -1 Then
                XS = 1 / Math.Cos((bAngle * Math.PI / 180.0))
            Else
                XS = 1.0
            End If
        End If
    End Sub
    Dim _solid As CptSolid
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return Me._solid
        End Get
    End Property

    Private _tqd As Integer = -1
    Private _ksdj As Integer = -1
    Private _isMsx As Boolean = False
    Private _hntType As String = String.Empty

    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return Me._tqd
        End Get
    End Property

    Public ReadOnly Property KSDJ As Integer Implements ITQDCptInfo.KSDJ
        Get
            Return Me._ksdj
        End Get
    End Property

    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return Me._isMsx
        End Get
    End Property

    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return Me._hntType
        End Get
    End Property

    ''' <summary>
    ''' Fills the backing fields behind TQD, KSDJ, IsMsx and hntType, which hold -1, -1, False and
    ''' empty before this runs.
    ''' </summary>
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        MyBase.GetTQD(Me._tqd, Me._ksdj, Me._isMsx, Me._hntType)
    End Sub

    ''' <summary>
    ''' Floor information comes from the base element-elevation lookup.
    ''' </summary>
    Protected Overrides Sub InitFloorInfo()
        MyBase.GetElementElevation()
    End Sub
End Class
