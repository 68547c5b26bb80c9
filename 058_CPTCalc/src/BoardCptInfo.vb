' Builds a board record from a document object, covering its solid, elevations, thickness, face
' areas, volume and plan outline. The constructor reads the solid and takes the top and bottom
' elevations and thickness from its bounding box. It then calls IsStanderBoard, which fills
' BottomFace, TopFace, the side faces, the areas and the volume as side effects. Next it uses
' BottomFace to build the plan graphics and holes and a slope factor XS that can replace the
' thickness. VolumeParam and ThicknessParam copy Volume and Ply once, at the end of the
' constructor, so later changes to those fields do not reach them.
Imports BIMBaseCS.Data
Imports CadLib
Imports GraphicsMathLib.CXSolidClass
Imports GraphicsMathLib.GraphicsTransformClass
Imports CXSolidClass
Imports BimBaseLib
Public Class BoardCptInfo
    Inherits BaseCptInfo
    Implements ITQDCptInfo, ISupportingPoint, ISolidCptInfo, IXGCptInfo

    Public Ply As Double
    ''' <summary>
    ''' Slope factor 1/cos of the bottom face's tilt from horizontal. It stays 1 when there is no
    ''' bottom face or the bottom is level.
    ''' </summary>
    Public XS As Double = 1
    Public IsStander As Boolean
    Public BottomFace As CptFace
    Public BottomFaces As List(Of CptFace) = New List(Of CptFace)
    Public BottonArea As Double
    Public SideFaces As List(Of CptFace) = New List(Of CptFace)
    Public SideArea As Double
    Public HoleSideFaces As List(Of CptFace) = New List(Of CptFace)
    Public HoleSideArea As Double
    Public Volume As Double
    Public TopFace As CptFace
    Private _xgSolid As CptSolid
    Public HoleSolid As CptSolid
    Public IsFloorType As Boolean = True
    Public IsFootPrintRoof As Boolean = True
    Public IsExtrusionRoof As Boolean = True
    Public IsMultiplyDraw As Boolean = False
    Public HoleObjs As GraphicsBlock()
    Public UpSurfacePly As Double
    Public DownSurfacePly As Double
    Public MultiDrawArea As Double

    Public VolumeParam As Double
    Public ThicknessParam As Double

    Private _SupportingPoint As String

    Private _tqd As Integer = -1
    Private _ksdj As Integer = -1
    Private _isMsx As Boolean = False
    Private _hntType As String = String.Empty
    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        ' The supporting point is read once from an element property and only exposed through
        ' SupportingPoint.
        _SupportingPoint = BaseDBOClass.GetProperValue(elem, MagicStrings.MagicDefinedPointCulvert)
        Dim solidT As CxSolid
        solidT = GetSolid(elem, type)
        ' Without a solid, only the top elevation is set, from a property. Ply, Volume and the
        ' face lists keep their defaults, and BottomFace stays Nothing, so the slope block below
        ' is skipped.
        If Not solidT Is Nothing Then
            _solid = New CptSolid(solidT)
            Box = solidT.Box
            _upHeight = Box.Max.Z
            _downHeight = Box.Min.Z
            Ply = _upHeight - _downHeight
            ' This call must stay before the BottomFace check below, because it is what assigns
            ' BottomFace and TopFace.
            IsStander = IsStanderBoard()
        Else
            _upHeight = GetBPValueDbl(elem, MagicStrings.MagicDefinedZCH_)
        End If

        If Not BottomFace Is Nothing Then
            Dim Simplegraphs As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(BottomFace.Face)
            If Not Simplegraphs Is Nothing Then
                Me._areaGraphics = Simplegraphs.areaObj
                Me.HoleObjs = Simplegraphs.holeObjs
            End If
            Dim XYZ As CxXYZ = BottomFace.ComputeNormal()
            Dim angle As Double = -1
            ' The angle between the bottom normal and +Z is folded into 0..90, so a face pointing
            ' up or down gives the same factor. For example, 150 becomes 30, giving XS = 1/cos 30°
            ' ≈ 1.1547.
            angle = XYZ.GetTowVectorAngle(CxXYZ.BasisZ)
            If angle > 90 Then angle = 180 - angle
            ' The -1 initial value is overwritten by the call above, so the Else branch runs only
            ' if that call itself returns -1.
            If angle <> -1 Then
                XS = 1 / Math.Cos(angle * Math.PI / 180)
            Else
                XS = 1
            End If
            ' For a sloped board, the thickness becomes the vertical gap between the highest
            ' points of the top and bottom faces, instead of the full bounding-box height set
            ' earlier.
            If XS <> 1 AndAlso Not Me.TopFace Is Nothing Then
                Ply = Math.Abs(Me.TopFace.Face.Box.Max.Z - Me.BottomFace.Face.Box.Max.Z)
            End If
        End If
        VolumeParam = Me.Volume
        ThicknessParam = Me.Ply
    End Sub

    ''' <summary>
    ''' Finds the bottom and top faces of the solid and records the bottom area, the volume and
    ''' every remaining face as a side face with its summed area. Areas are divided by 1000 twice
    ''' and the volume by 1000 three times. It returns True when the solid has at most 10 faces; a
    ''' plain six-faced slab gives True, and a solid with 11 faces gives False. Faces and areas are
    ''' filled in either way.
    ''' </summary>
    Private Function IsStanderBoard() As Boolean
        If _solid Is Nothing Then Return False

        BottomFace = CalcGeometry3D.GetSolidBottomFace(_solid, True)
        TopFace = CalcGeometry3D.GetSolidTopFace(_solid, True)
        If Not BottomFace Is Nothing Then
            Me.BottomFaces.Add(BottomFace)
            BottonArea = BottomFace.Area / 1000 / 1000
        End If
        'side
        SideArea = 0
        HoleSideArea = 0
        Me.Volume = Me._solid.Volume / 1000 / 1000 / 1000
        For Each face As CptFace In _solid.Faces
            Dim tmp As Boolean = False
            ' A face is a side face only if it matches neither an entry in BottomFaces nor
            ' TopFace. Each match skips the face before its area is added.
            For Each btmFace As CptFace In Me.BottomFaces
                If face.IsSameFace(btmFace) Then
                    tmp = True : Exit For
                End If
            Next
            If tmp Then Continue For
            If Not TopFace Is Nothing Then
                If face.IsSameFace(TopFace) Then tmp = True
                If tmp Then Continue For
            End If

            SideArea += face.Area / 1000 / 1000
            SideFaces.Add(face)
        Next
        If Me.Solid.Faces.Count > 10 Then
            Return False
        Else
            Return True
        End If
    End Function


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
    ''' <summary>
    ''' Before this runs, the four getters return -1, -1, False and an empty string; GetTQD fills
    ''' all four backing fields at once.
    ''' </summary>
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(_tqd, _ksdj, _isMsx, _hntType)
    End Sub

    Public ReadOnly Property XGSolid As CptSolid Implements IXGCptInfo.XGSolid
        Get
            Return _xgSolid
        End Get
    End Property

    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Private _solid As CptSolid


    Public ReadOnly Property SupportingPoint As String Implements ISupportingPoint.SupportingPoint
        Get
            Return _SupportingPoint
        End Get
    End Property

    ''' <summary>
    ''' Boards take their elevation from GetGirderElementElevation, whereas the slab edge and column
    ''' records in this set use GetElementElevation.
    ''' </summary>
    Protected Overrides Sub InitFloorInfo()
        GetGirderElementElevation()
    End Sub
End Class
