' Collects one element's thickness from the box, its bottom, top and side faces, the bottom
' outline with holes, and a slope factor XS from the bottom face's tilt. IsStanderBoard runs first
' in the constructor because the outline and XS both read the BottomFace it sets. Without a solid,
' only the up height is read, from an element attribute.
Imports BIMBaseCS.CS2Data
Imports BIMBaseCS.Data
Imports BIMObject
Imports CXSolidClass
Imports GraphicsMathLib.vector3d

Public Class MTJCptInfo
    Inherits BasicCptInfo
    Implements ITQDCptInfo
    Public Ply As Double

    Public XS As Double
    Public BottomFace As CptFace
    Public BottomFaces As List(Of CptFace) = New List(Of CptFace)

    Public TopFace As CptFace

    Public SideFaces As List(Of CptFace) = New List(Of CptFace)

    Public IsFloorType As Boolean

    Public IsFootPrintRoof As Boolean

    Public IsExtrusionRoof As Boolean

    Public HoleObjs As CadLib.GraphicsBlock()

    Public DBFSId As String

    Public Sub New(elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)

        Dim slid As CxSolid = GetSolid(elem, "")
        If slid IsNot Nothing Then
            _solid = New CptSolid(slid)
            Box = CType(slid, CXSolidClass.CxGeometryObject).Box
            _upHeight = Box.Max.Z
            _downHeight = Box.Min.Z
            ' Ply is the box's vertical extent and stays 0 when there is no solid.
            Ply = _upHeight - _downHeight
            IsStanderBoard()
        Else
            _upHeight = MyBase.GetBPValueDbl(elem, AttNameData__UpSurfaceElev)
        End If
        GetTF(elem, Me.TFCptInfo)
        If Me.TFCptInfo IsNot Nothing Then
            Me.QDTFSolid = Me.TFCptInfo.Solid
        End If
        ' BottomFace is set only by IsStanderBoard. With no solid, this block is skipped and XS
        ' stays 0.
        If BottomFace IsNot Nothing Then
            Dim result3 As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(BottomFace.Face)
            If Not result3 Is Nothing Then
                _areaGraphics = result3.areaObj
                Me.HoleObjs = result3.holeObjs
            End If
            ' The angle between the bottom normal and Z is folded into 0–90, so a downward normal
            ' counts like an upward one, and XS is 1/cos of that angle. For example, 120° folds to
            ' 60°, giving XS 2, and a flat face gives 1. A result of -1 sets XS to 1.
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

    ''' <summary>
    ''' Sets BottomFace, TopFace and BottomFaces, then appends to SideFaces each face that matches
    ''' neither a bottom face nor the top face. It returns False only when there is no solid, and
    ''' the constructor ignores the result.
    ''' </summary>
    Private Function IsStanderBoard() As Boolean
        If _solid Is Nothing Then
            Return False
        End If

        BottomFace = CalcGeometry3D.GetSolidBottomFace(_solid, False)
        TopFace = CalcGeometry3D.GetSolidTopFace(_solid, False)
        BottomFaces = CalcGeometry3D.GetSolidBottomFaces(_solid, False)

        For Each face As CptFace In _solid.Faces
            Dim IsBottomFace As Boolean = False
            For Each botFace As CptFace In BottomFaces
                If face.IsSameFace(botFace) Then
                    IsBottomFace = True
                    Exit For
                End If
            Next
            If IsBottomFace Then
                Continue For
            End If
            If TopFace IsNot Nothing Then
                If face.IsSameFace(TopFace) Then
                    IsBottomFace = True
                End If

                If IsBottomFace Then
                    Continue For
                End If
            End If

            SideFaces.Add(face)
        Next
        Return True
    End Function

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
    ''' TQD, KSDJ, IsMsx and hntType keep -1, -1, False and empty until this hands their backing
    ''' fields to the base GetTQD.
    ''' </summary>
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        MyBase.GetTQD(Me._tqd, Me._ksdj, Me._isMsx, Me._hntType)
    End Sub
End Class
