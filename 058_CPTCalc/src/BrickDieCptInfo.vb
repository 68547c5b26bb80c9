' Builds a brick-mould component from a model element. It reads the element's solid, size values
' and a JSON base line, and may shift that line sideways by MouldHeight. It then derives the mould
' length and the plan area from the line, and the height from the bounding box. Finally it gathers
' the side faces that are used to compute plastering area. All of this happens once, in the
' constructor; Host stays unassigned here.
Imports System.Linq.Expressions
Imports BIMBaseCS.Core
Imports BIMBaseCS.Data
Imports CadLib
Imports CadLib.Common
Imports CXSolidClass

Public Class BrickDieCptInfo
    Inherits BaseCptInfo
    Implements ISubCptInfo
    Implements ISolidCptInfo

    '所属构件类型（qd,djx,dl,jkbz)，djx用在构造柱上，dl用在构造连梁
    Public HostType As String

    '模长
    Public Length As Double

    '材质
    Public Material As String

    '砌块厚度
    Public Ply As Double

    'Solid侧面的面的集合,用于计算抹灰面积
    Public SideFaces As List(Of CptFace)

    Public Curve As CptCurve '砖模曲线
    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)

        ' Box stays as the base class left it when the element has no solid, so the heights below
        ' then come from that box.
        Dim elemSolid = GetSolid(elem, "")
        If elemSolid IsNot Nothing Then
            _solid = New CptSolid(elemSolid)
            Box = elemSolid.Box
        End If
        Dim bpLength As Double
        Dim Height As Double
        Dim xeArea As GraphicsBlock = Nothing
        Height = GetBPValueDbl(elem, "Height")
        bpLength = GetBPValueDbl(elem, "Length")
        Dim ja As BaseCptInfo.BaseLine = JsonHelper.JsonToT(Of BaseCptInfo.BaseLine)(GetBPValueStr(elem, "JSON") _
)
        Dim mouldHeight As Double = GetBPValueDbl(elem, "MouldHeight")
        ' Only the first curve of the JSON base line is used.
        If Not ja Is Nothing AndAlso ja.Data.Count > 0 Then
            Dim va = ja.Data.Item(0).GetCurve
            ' A non-zero MouldHeight moves a line curve perpendicular to its direction. The sign
            ' chooses a +90° or −90° turn about Z, and the absolute value is the distance: with
            ' -120, the direction is turned by −π/2 and the line moves 120. Arcs and other curves
            ' are not moved.
            If Not mouldHeight = 0 Then
                Dim sig As Integer = 1
                If mouldHeight < 0 Then sig = -1 Else sig = 1
                If TypeOf va Is CxLine Then
                    Dim zhou = CType(va, CxLine).Direction
                    Dim cz = MeMatrix.MatrixRotationOnZ(zhou, Math.PI * sig / 2)
                    mouldHeight = Math.Abs(mouldHeight)
                    va = va.CreateTransformed(CxTransform.TranslateTranform(cz * mouldHeight))
                Else

                End If
            End If
            Me.Curve = New CptCurve(va)

            xeArea = TransformCx2DAnd3D.CxCurveToGraphicsBlock(va)
        End If
        Ply = GetBPValueDbl(elem, "Ply")
        If xeArea IsNot Nothing Then
            Me.Length = xeArea.CalcLen
            ' The plan area is built around the curve using half the ply, so a ply of 240 passes
            ' 120.
            Me._areaGraphics = CalcGeometry2D.GetAreaObj(xeArea, Ply / 2)
        End If
        _upHeight = Me.Box.Max.Z
        _downHeight = Me.Box.Min.Z
        Me.Height = Me.UpHeight - Me.DownHeight

        GetWallFaces(SideFaces)
    End Sub


    '获取砖模侧面的面的集合
    Private Sub GetWallFaces(ByRef wallFaces As List(Of CptFace))
        ' The parameter is replaced with a new list, so any list the caller passed in is
        ' discarded.
        wallFaces = New List(Of CptFace)
        If Me.Curve IsNot Nothing AndAlso Me.Curve.IsLine Then
            Dim zmCurve = CType(Me.Curve.Curve, CxLine)
            ' For a straight mould this is the horizontal normal of the line. Planar faces whose
            ' normal is parallel to it, in either sense, are the two long side faces.
            Dim curveDir = zmCurve.Direction.CrossProduct(CxXYZ.BasisZ).Normalize()
            If _solid IsNot Nothing Then
                For Each face As CxFace In _solid.Solid.Faces
                    Dim dtFace = New CptFace(face)
                    If TypeOf face Is CxPlanarFace Then
                        Dim faceDir = face.ComputeNormal(Nothing)
                        If faceDir.CrossProduct(curveDir).GetLength() < Precision2 Then
                            wallFaces.Add(dtFace)
                        End If
                    End If
                Next
            End If
        Else
            '计算端头墙的侧面面
            If _solid IsNot Nothing Then
                ' For curved or missing base lines, every planar face is kept except top and
                ' bottom faces, whose normals are parallel to Z. Non-planar faces are skipped in
                ' both branches.
                For Each face As CxFace In _solid.Solid.Faces
                    Dim dtFace = New CptFace(face)
                    If TypeOf face Is CxPlanarFace Then
                        Dim faceDir = face.ComputeNormal(Nothing)
                        If faceDir.CrossProduct(CxXYZ.BasisZ).GetLength < Precision2 Then
                            Continue For
                        End If
                        wallFaces.Add(dtFace)
                    End If
                Next
            End If
        End If


    End Sub

    Public ReadOnly Property Host As BaseCptInfo Implements ISubCptInfo.Host
        Get
            Return _host
        End Get
    End Property

    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Public Sub InitHost() Implements ISubCptInfo.InitHost

    End Sub

    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub

    Private _solid As CptSolid
    Private _host As BaseCptInfo '宿主构件
End Class
