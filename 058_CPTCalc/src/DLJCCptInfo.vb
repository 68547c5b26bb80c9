' Builds a foundation component (pile cap, isolated foundation or another element class) from its
' solid. It sorts the faces into bottom faces and side faces and takes the plan area from the
' first bottom face. For the two foundation classes, the solid is built from the foundation
' graphics the element returns. The TFCptInfo solid, if found, is kept as QDTFSolid. Concrete
' grade values come later from InitTQD and keep their defaults of -1, False and empty until then.
Imports System.Linq.Expressions
Imports BIMBaseCS.Core
Imports BIMBaseCS.Data
Imports BIMBaseCS.Struct
Imports BIMBaseCS.Tools
Imports CadLib
Imports CXSolidClass

Public Class DLJCCptInfo
    Inherits BasicCptInfo
    Implements ITQDCptInfo

    Public IsStander As Boolean 'dljc是否作为标准件，标准件连接
    Public SideFaces As List(Of CptFace) '侧面的面
    Public BottomFaces As List(Of CptFace) '底面的面
    Public SideAndBottomFaces As List(Of CptFace)
    Public Material As String '材质
    Public HoleSolid As CptSolid '要扣减的房间体
    Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        Dim basegraphic As BPGraphics = Nothing
        ' Class names are compared case-insensitively. For any other class, basegraphic stays
        ' Nothing.
        If elem.className.ToLower = "BPStructPileCap".ToLower Then
            Dim BPStructPileCap As New BPStructPileCap
            BPStructPileCap = CType(elem, BPStructPileCap)
            basegraphic = BPStructPileCap.getFoundation   '使用基础模型
        ElseIf elem.className.ToLower = "BPStructIsolatedFoundation".ToLower Then
            Dim BPStructIsolatedFoundation As New BPStructIsolatedFoundation
            BPStructIsolatedFoundation = CType(elem, BPStructIsolatedFoundation)
            basegraphic = BPStructIsolatedFoundation.getFoundation   '使用基础模型
        End If
        SideAndBottomFaces = New List(Of CptFace)
        SideFaces = New List(Of CptFace)
        BottomFaces = New List(Of CptFace)
        Dim elemSolid = BPGraphicstoSolids(elem, basegraphic)
        If elemSolid IsNot Nothing Then
            _solid = New CptSolid(elemSolid)
            Box = elemSolid.Box
            _upHeight = Box.Max.Z
            _downHeight = Box.Min.Z
        End If
        GetTF(elem, TFCptInfo)
        If TFCptInfo IsNot Nothing Then
            QDTFSolid = TFCptInfo.Solid
        End If
        ' Without a solid the face lists stay empty and no area is set.
        If elemSolid Is Nothing Then Exit Sub
        For Each face As CxFace In elemSolid.Faces
            If TypeOf face Is CxPlanarFace Then
                ' A planar normal with Z ≈ −1 is a bottom face, and one with Z ≈ +1 is a top face
                ' and is ignored. Normals tilted upward are ignored too: their angle to Z is below
                ' π/2 and not within 0.0001 of it. Every other face, vertical or sloping downward,
                ' counts as a side face.
                If Math.Abs(CType(face, CxPlanarFace).Plane.Normal.Z + 1) < PRECISION Then
                    BottomFaces.Add(New CptFace(face))
                    SideAndBottomFaces.Add(New CptFace(face))
                ElseIf Math.Abs(CType(face, CxPlanarFace).Plane.Normal.Z - 1) < PRECISION Then
                    Continue For
                ElseIf CType(face, CxPlanarFace).Plane.Normal.GetTowVectorAngle(CxXYZ.BasisZ) < Math.PI / 2 _
                    AndAlso Math.Abs(CType(face, CxPlanarFace).Plane.Normal.GetTowVectorAngle(CxXYZ.BasisZ) - (Math.PI / 2)) > 0.0001 Then
                    Continue For
                Else
                    SideAndBottomFaces.Add(New CptFace(face))
                    SideFaces.Add(New CptFace(face))
                End If
            Else
                ' Non-planar faces are always counted as side faces.
                SideAndBottomFaces.Add(New CptFace(face))
                SideFaces.Add(New CptFace(face))
            End If

        Next

        If BottomFaces IsNot Nothing AndAlso BottomFaces.Count > 0 Then
            ' Only the first bottom face sets the plan area, even when several were found.
            Dim bottomGraphy As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(BottomFaces(0))
            If bottomGraphy IsNot Nothing Then
                _areaGraphics = bottomGraphy.areaObj
            End If
        End If
    End Sub

    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property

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

    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(_tqd, _ksdj, _isMsx, _hntType)
    End Sub

    Private _tqd As Integer = -1
    Private _ksdj As Integer = -1
    Private _isMsx As Boolean = False
    Private _hntType As String = String.Empty
End Class
