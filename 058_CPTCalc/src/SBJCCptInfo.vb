' Takes one element's heights from its solid's box, builds outlines of its top and bottom faces,
' records the bottom area, and decides whether the shape counts as standard. With no solid, only
' the up height is read from an attribute. The TQD-related values keep their defaults until
' InitTQD runs.
Imports BIMBaseCS.CS2Data
Imports BIMBaseCS.Data
Imports BIMObject
Imports CXSolidClass

Public Class SBJCCptInfo
    Inherits BaseCptInfo
    Implements ITQDCptInfo
    Implements ISolidCptInfo

    Public IsStander As Boolean

    Public BottomArea As Double

    Public TopestAreaGraphics As CadLib.GraphicsBlock = Nothing

    Public LowestAreaGraphics As CadLib.GraphicsBlock = Nothing

    Public Material As String

    Public Sub New(elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        Dim slid As CxSolid = GetSolid(elem, "")
        If slid IsNot Nothing Then
            _solid = New CptSolid(slid)
            Box = CType(slid, CXSolidClass.CxGeometryObject).Box
            _upHeight = Box.Max.Z
            _downHeight = Box.Min.Z
        Else
            _upHeight = MyBase.GetBPValueDbl(elem, AttNameData__UpSurfaceElev)
        End If
        ' This must follow the height assignments above.
        Height = (UpHeight - DownHeight)
        Dim bottomFace As CptFace = CalcGeometry3D.GetSolidBottomFace(_solid, False)
        Dim topFace As CptFace = CalcGeometry3D.GetSolidTopFace(_solid, False)
        If topFace IsNot Nothing Then
            Dim resultTop As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(topFace.Face)
            If Not resultTop Is Nothing Then
                TopestAreaGraphics = resultTop.areaObj
            End If
        End If
        ' The bottom outline supplies the base area graphics, LowestAreaGraphics and BottomArea.
        ' BottomArea stays 0 when no outline is produced.
        If bottomFace IsNot Nothing Then
            Dim result3 As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(bottomFace.Face)
            If Not result3 Is Nothing Then
                _areaGraphics = result3.areaObj
                BottomArea = result3.areaObj.CalcArea()
                LowestAreaGraphics = result3.areaObj
            End If
        End If
        ' The shape is standard when both outlines exist and the top area exceeds the bottom by
        ' less than PRECISION. The difference is signed, so a smaller top also qualifies: top 10
        ' and bottom 12 give -2, so IsStander becomes True.
        If TopestAreaGraphics IsNot Nothing AndAlso LowestAreaGraphics IsNot Nothing AndAlso TopestAreaGraphics.CalcArea - LowestAreaGraphics.CalcArea < PRECISION Then
            IsStander = True
        End If
    End Sub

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
    ''' Passes the four backing fields to the base GetTQD; before that, TQD and KSDJ read -1.
    ''' </summary>
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        MyBase.GetTQD(Me._tqd, Me._ksdj, Me._isMsx, Me._hntType)
    End Sub

    ''' <summary>
    ''' This class's own solid field behind Solid for ISolidCptInfo. It is Nothing when the element
    ''' has no solid.
    ''' </summary>
    Dim _solid As CptSolid

    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return Me._solid
        End Get
    End Property

    Protected Overrides Sub InitFloorInfo()
        MyBase.GetElementElevation()
    End Sub
End Class
