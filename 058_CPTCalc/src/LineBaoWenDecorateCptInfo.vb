' Builds the geometry of a line-shaped decorated component from a BIM element and finds vertical
' faces on it where neighbouring members split it. The constructor reads the element's solid,
' heights and thickness, and its centerline, which is parsed from a JSON coordinate property and
' optionally shifted sideways. From these it derives a plan-area outline, a bounding box and the
' list of side faces. The three GetSideFace overloads then use that state against girders, walls
' or poles: for a straight centerline they cut the solid, or intersect it with poles, and return
' the first vertical face passing through the wall midpoint. For a curved centerline they fall
' back to the SideFace chosen in the constructor.
Imports System.Linq
Imports CPTCalc.ConstDefine
Imports BIM.Base.BPClass
Imports Cad.Base
Imports SqlDB
Imports CXSolidClass
Imports BIMBaseCS.Data.Element.PartClass.钢筋混凝土.Conc
Imports BIMBaseCS.Data.Element.PartClass.钢筋混凝土
Imports BIMBaseCS.Data.Element.JzgbClass.外观轮廓
Imports BIMBaseCS.Utilities
Imports BIMBaseCS.Data
Imports BIMBaseCS.Data.Element
Imports BIMBaseCS.Data.Element.MassingClass
Imports BIMBaseCS.Data.Element.JzgbClass
Imports BIMBaseCS.Data.Element.PartClass
Imports DevExpress.Utils
Imports CadLib.ConstDefine
Imports CadLib.EntityClass
Imports CadLib
Imports GraphicsMathLib
Imports CPTCalc.CalcGeometry3D
Imports BimBaseLib.CadInterface
Public MustInherit Class LineBaoWenDecorateCptInfo
    Inherits BaoWenDecorateCptInfo
    Implements ILineCptInfo, ISolidCptInfo
    ''' <summary>
    ''' Centerline after the sideways offset; stays Nothing when the coordinate property yields no
    ''' curve, and GetWallFaces and the GetSideFace overloads all read it.
    ''' </summary>
    Public Curve As CptCurve
    Public Curves As List(Of CptCurve)
    ''' <summary>
    ''' First entry of SideFaces, or Nothing when no face qualified; the GetSideFace overloads
    ''' return it for curved centerlines.
    ''' </summary>
    Public SideFace As CptFace
    Public SideFaces As List(Of CptFace)
    ''' <summary>
    ''' True only when OutWidth and OutLength are exactly equal, with no tolerance.
    ''' </summary>
    Public IsRect As Boolean
    Public IsWall As Boolean
    ''' <summary>
    ''' Set only when the coordinate JSON supplies at least one curve; the girder and wall
    ''' GetSideFace overloads return Nothing while it is False.
    ''' </summary>
    Public IsLineCpt As Boolean
    Public Ply As Double
    ''' <summary>
    ''' Keeps its default of 0 when the element's property is an empty string, because it is only
    ''' parsed when non-empty.
    ''' </summary>
    Public BaoWenPly As Double
    Public PolygonWallArea As Double

    Private _solid As CptSolid
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property
    Private _lineGraphics As GraphicsBlock
    Public ReadOnly Property LineGraphics As GraphicsBlock Implements ILineCptInfo.LineGraphics
        Get
            Return _lineGraphics
        End Get
    End Property


    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)


        ' When no solid is found, _solid stays Nothing and Box keeps whatever value the base
        ' constructor gave it, so the heights below come from that box.
        Dim sd As CxSolid = Me.GetSolid(elem, "")
        If sd IsNot Nothing Then
            _solid = New CptSolid(sd)
            Me.Box = sd.Box
        End If
        _upHeight = Me.Box.Max.Z
        _downHeight = Me.Box.Min.Z
        Me.Height = Me.UpHeight - Me.DownHeight
        Ply = GetBPValueDbl(elem, CZJ_Ply)
        If BaseDBOClass.GetProperValue(elem, CZJ_BaoWenPly) <> "" Then BaoWenPly = CDbl(BaseDBOClass.GetProperValue(elem, CZJ_BaoWenPly))
        Dim OutWidth As Double = GetBPValueDbl(elem, CZJ_OutWidth)
        Dim OutLength As Double = GetBPValueDbl(elem, CZJ_OutLength)
        IsRect = (OutWidth = OutLength)
        IsWall = True

        Dim oStr As String = GetBPValueStr(elem, CZJ_Coordinate)
        ' The coordinate property holds a JSON BaseLine, and only its first Data entry is used as
        ' the centerline.
        Dim obLine As BaseCptInfo.BaseLine = JsonHelper.JsonToT(Of BaseCptInfo.BaseLine)(oStr)
        Dim offsetValue As Double = GetBPValueDbl(elem, CZJ_CoorOffset)
        '得到中心线
        If obLine IsNot Nothing AndAlso obLine.Data.Count > 0 Then
            Dim lineCurve As CxCurve = obLine.Data(0).GetCurve()

            ' Only straight lines are shifted: the direction is turned a quarter turn about Z,
            ' with the sign of the offset choosing the side, then moved by the offset's magnitude.
            ' For example, direction (1,0,0) and offset -50 give j = -1, a rotation by -π/2, and a
            ' shift of 50 along the result. Arcs keep their original position.
            If offsetValue <> 0 Then
                Dim j As Integer = 1
                If offsetValue < 0 Then
                    j = -1
                Else
                    j = 1
                End If
                If TypeOf lineCurve Is CxLine Then
                    Dim lineDir As CxXYZ = (CType(lineCurve, CxLine)).Direction
                    Dim lineTranDir As CxXYZ = MeMatrix.MatrixRotationOnZ(lineDir, Math.PI * j / 2.0)
                    lineCurve = lineCurve.CreateTransformed(CxTransform.TranslateTranform(lineTranDir * Math.Abs(offsetValue)))
                Else
                End If
            End If

            Me.Curve = New CptCurve(lineCurve)
            Me._lineGraphics = TransformCx2DAnd3D.CxCurveToGraphicsBlock(lineCurve)
            Me.IsLineCpt = True
        End If
        ' The plan outline is built around the centerline with half the thickness, so the full Ply
        ' is shared between both sides of the line.
        Me._areaGraphics = CalcGeometry2D.GetAreaObj(Me._lineGraphics, Ply / 2.0)
        ' The Box is replaced: XY now comes from the plan outline's extent instead of the solid,
        ' and Z keeps the heights read earlier.
        Me.Box = New CxBoundingBox(New CxXYZ(Me._areaGraphics.DblMbr.XMin, Me._areaGraphics.DblMbr.YMin, _downHeight), New CxXYZ(Me._areaGraphics.DblMbr.XMax, Me._areaGraphics.DblMbr.YMax, _upHeight))

        ' GetWallFaces reads Curve.IsLine, so it depends on the centerline having been set above;
        ' the ByRef argument makes it assign the SideFaces field directly.
        Me.GetWallFaces(Me.SideFaces)
        If Me.SideFaces.Count > 0 Then Me.SideFace = Me.SideFaces(0)
    End Sub

    Private Sub GetWallFaces(ByRef sideFaces As List(Of CptFace))
        sideFaces = New List(Of CptFace)
        ' A straight wall keeps only its planar faces that face across the wall. A curved wall
        ' keeps every planar face except the horizontal top and bottom. Non-planar faces are never
        ' collected.
        If Curve.IsLine Then
            Dim baseLine As CxLine = CType(Curve.Curve, CxLine)
            ' v is horizontal and perpendicular to the line; a face normal parallel to v (cross
            ' product near zero) marks one of the two long sides.
            Dim v As CxXYZ = baseLine.Direction.CrossProduct(CxXYZ.BasisZ).Normalize()
            If Solid IsNot Nothing Then
                For Each fa As CxFace In Solid.Solid.Faces
                    Dim f As New CptFace(fa)
                    If TypeOf (fa) Is CxPlanarFace Then
                        If fa.ComputeNormal(Nothing).CrossProduct(v).GetLength < Precision2 Then

                            sideFaces.Add(f)

                        End If
                    End If
                Next

            End If


        Else
            If Solid IsNot Nothing Then
                For Each fa As CxFace In Solid.Solid.Faces
                    Dim f As New CptFace(fa)
                    If TypeOf (fa) Is CxPlanarFace Then
                        ' A normal parallel to Z marks a top or bottom face, which is skipped.
                        If fa.ComputeNormal(Nothing).CrossProduct(CxXYZ.BasisZ).GetLength < Precision2 Then
                            Continue For
                        End If

                        sideFaces.Add(f)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' 得到各个墙组生成时的分隔几何面
    ''' </summary>
    Public Function GetSideFace(ByVal wList As List(Of GirderCptInfo), ByRef decSolid As CptSolid) As CptFace

        ' Without a solid or a centerline there is nothing to cut, so Nothing is returned and
        ' decSolid is left unchanged.
        If Me.Solid Is Nothing OrElse Not Me.IsLineCpt Then Return Nothing
        Dim baseCurve = Me.Curve
        ' Curved walls are not cut: the whole solid and the constructor's SideFace are handed
        ' back.
        If Not baseCurve.IsLine Then
            decSolid = Me.Solid
            Return Me.SideFace
        End If
        Dim SPos As CxXYZ = baseCurve.Starxyz()
        Dim EPos As CxXYZ = baseCurve.Endxyz()
        Dim wallDir As CxXYZ = EPos - SPos
        Dim midPos As CxXYZ = baseCurve.Evaluate(0.5)
        ' The default cutting plane runs along the centerline through its midpoint. For a wall
        ' from (0,0,0) to (1000,0,0) the normal is (1000,0,0)×(0,0,1) = (0,-1000,0).
        Dim normal As CxXYZ = wallDir.CrossProduct(New CxXYZ(0, 0, 1))
        If wList IsNot Nothing AndAlso wList.Count > 0 Then
            For Each cpt As GirderCptInfo In wList
                If cpt.IsLineCpt Then
                    Dim _midPos As CxXYZ = cpt.Curve.Evaluate(0.5)
                    ' Projects the girder's midpoint onto the wall line. With the wall above and a
                    ' girder midpoint at (400,300,0): dbDis = 400, ptWall = (400,0,0), ptDir =
                    ' (0,300,0), so the plane passes through (400,0,0) with normal toward the
                    ' girder.
                    Dim dbDis As Double = wallDir.DotProduct(_midPos - baseCurve.Starxyz()) / wallDir.GetLength()
                    Dim ptWall As CxXYZ = SPos + dbDis * wallDir.Normalize()
                    Dim ptDir As CxXYZ = _midPos - ptWall
                    ' A girder whose midpoint lies on the wall line gives no usable normal, so it
                    ' is skipped. The first girder that is off the line decides the plane, and the
                    ' rest are ignored.
                    If ptDir.GetLength() > ConstDefine.Precision2 Then
                        midPos = ptWall
                        normal = ptDir
                        Exit For

                    End If
                End If
            Next
        End If
        Dim plane As New CxPlane(midPos, normal)

        ' decSolid receives the cut result for the caller even when no matching face is found
        ' below.
        decSolid = Me.Solid.CutWithHalfSpace(plane)
        If decSolid Is Nothing Then Return Nothing
        Dim midPosFace As CptFace = Nothing
        ' The face sought is the cut face: vertical and containing midPos, which lies on the
        ' cutting plane by construction. The first match wins.
        For Each face As CptFace In decSolid.Faces
            '验证下法向量
            Dim CxNor As CxXYZ = face.ComputeNormal()
            '//得到法向量//法向量应该是 0 0 正负1
            If Math.Abs(CxNor.Z) >= ConstDefine.PRECISION Then
                Continue For
            End If
            '//验证下 墙的中点和面的最近点的距离//如果大于 最大容差 粗略地认定不是一个面
            Dim Dis As Double = Math.Abs(CalcGeometry3D.CalcPointToFaceDistance(face, midPos))
            If Dis >= ConstDefine.PRECISION Then
                Continue For
            End If
            midPosFace = face
            Exit For
        Next
        ' Nothing when no vertical face of the cut solid passes through midPos within tolerance.
        Return midPosFace
    End Function

    ''' <summary>
    ''' 得到各个墙组生成时的分隔几何面
    ''' </summary>
    Public Function GetSideFace(ByVal wList As List(Of WallCptInfo), ByRef decSolid As CptSolid) As CptFace

        If Me.Solid Is Nothing OrElse Not Me.IsLineCpt Then Return Nothing
        Dim baseCurve = Me.Curve
        If Not baseCurve.IsLine Then
            decSolid = Me.Solid
            Return Me.SideFace
        End If
        Dim SPos As CxXYZ = baseCurve.Starxyz()
        Dim EPos As CxXYZ = baseCurve.Endxyz()
        Dim wallDir As CxXYZ = EPos - SPos
        Dim midPos As CxXYZ = baseCurve.Evaluate(0.5)
        Dim normal As CxXYZ = wallDir.CrossProduct(New CxXYZ(0, 0, 1))
        If wList IsNot Nothing AndAlso wList.Count > 0 Then
            For Each cpt As WallCptInfo In wList
                ' Same procedure as the girder overload, but neighbours are filtered by IsWallType
                ' instead of IsLineCpt.
                If cpt.IsWallType Then
                    Dim _midPos As CxXYZ = cpt.Curve.Evaluate(0.5)
                    Dim dbDis As Double = wallDir.DotProduct(_midPos - baseCurve.Starxyz()) / wallDir.GetLength()
                    Dim ptWall As CxXYZ = SPos + dbDis * wallDir.Normalize()
                    Dim ptDir As CxXYZ = _midPos - ptWall
                    If ptDir.GetLength() > ConstDefine.Precision2 Then
                        midPos = ptWall
                        normal = ptDir
                        Exit For

                    End If
                End If
            Next
        End If
        Dim plane As New CxPlane(midPos, normal)

        decSolid = Me.Solid.CutWithHalfSpace(plane)
        If decSolid Is Nothing Then Return Nothing
        Dim midPosFace As CptFace = Nothing
        For Each face As CptFace In decSolid.Faces
            '验证下法向量
            Dim CxNor As CxXYZ = face.ComputeNormal()
            '//得到法向量//法向量应该是 0 0 正负1
            If Math.Abs(CxNor.Z) >= ConstDefine.PRECISION Then
                Continue For
            End If
            '//验证下 墙的中点和面的最近点的距离//如果大于 最大容差 粗略地认定不是一个面
            Dim Dis As Double = Math.Abs(CalcGeometry3D.CalcPointToFaceDistance(face, midPos))
            If Dis >= ConstDefine.PRECISION Then
                Continue For
            End If
            midPosFace = face
            Exit For
        Next
        Return midPosFace
    End Function

    ''' <summary>
    ''' 得到各个墙组生成时的分隔几何面
    ''' </summary>
    Public Function GetSideFace(ByVal listPole As System.Collections.Generic.List(Of PoleCptInfo), ByRef decSolid As CptSolid) As CptFace
        ' This overload checks the pole list before anything else and does not test Solid or
        ' IsLineCpt.
        If listPole Is Nothing OrElse listPole.Count = 0 Then Return Nothing
        Dim baseCurve = Me.Curve
        ' For a curved centerline decSolid is not assigned here, so the caller keeps the value it
        ' passed in.
        If Not baseCurve.IsLine Then Return Me.SideFace
        Dim midPos As CxXYZ = baseCurve.Evaluate(0.5)
        Dim SPos As CxXYZ = baseCurve.Starxyz()
        Dim EPos As CxXYZ = baseCurve.Endxyz()
        Dim wallDir As CxXYZ = EPos - SPos


        For Each pole As PoleCptInfo In listPole
            Dim poleSolid = pole.Solid
            ' decSolid is only filled while it is still Nothing, so the first non-empty
            ' intersection with a pole is kept. A non-Nothing value passed in by the caller is
            ' never replaced.
            Dim decSolid1 As CptSolid = PubModule.BoolUtility.GetIntersectSolid(Me.Solid, poleSolid)
            If decSolid Is Nothing Then decSolid = decSolid1
        Next
        If decSolid Is Nothing Then Return Nothing
        Dim midPosFace As CptFace = Nothing
        ' midPos is the centerline midpoint, so only a vertical face of the intersection that
        ' passes through the wall's middle is accepted.
        For Each face As CptFace In decSolid.Faces
            '验证下法向量
            Dim CxNor As CxXYZ = face.ComputeNormal()
            '//得到法向量//法向量应该是 0 0 正负1
            If Math.Abs(CxNor.Z) >= ConstDefine.PRECISION Then
                Continue For
            End If
            '//验证下 墙的中点和面的最近点的距离//如果大于 最大容差 粗略地认定不是一个面
            Dim Dis As Double = Math.Abs(CalcGeometry3D.CalcPointToFaceDistance(face, midPos))
            If Dis >= ConstDefine.PRECISION Then
                Continue For
            End If
            midPosFace = face
            Exit For
        Next
        Return midPosFace
    End Function

End Class
