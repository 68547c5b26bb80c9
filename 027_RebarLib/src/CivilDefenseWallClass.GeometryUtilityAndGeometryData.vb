' Turns the top face of a Revit element into a flat outline block and optionally rotates and
' mirrors it about the element's insertion point; it also holds small data classes for wall edge
' groupings and for choosing an extension height. GeometryData.NewElemGeometry reads the bottom
' and top planar faces, records their heights, converts the top face through
' CreateGraphByPlanarFace, optionally offsets it by a scale, orders its points and then reads the
' element's location. NewBackElemGeometry calls that first and, for point-placed elements, rotates
' the outline by 360 minus the placement angle, then mirrors it when the instance is mirrored. The
' GetRotateMirrorObj overloads apply the same rotate-then-mirror order to a block or a planar
' face.
Imports System.Collections.Generic
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraGrid.Columns
Imports Autodesk.Revit.DB.Structure

Imports DevExpress.XtraTreeList.Columns
Imports ProjectXmlAndImge
Imports RevitGeometryLib
Imports RebarFunc
Imports DevExpress.Data.Async
Imports RevitLib.ComponentInfo
Imports System.Windows.Media.Effects
Imports DevExpress.CodeParser
Imports RevitLib
Imports System.Windows.Media.Animation
Imports DevExpress.XtraPrinting
Imports System.Math
Imports Autodesk.Revit.DB.Architecture
Imports CadLib

Partial Public Class CivilDefenseWallClass
    Inherits BaseGraphy

#Region "根据一个边上的信息模型得到对应的其他边上信息模型"
    Partial Public Class CivilWallEdgeCrossClass
        '对应的边框柱集合
        Public leftPoleList As New List(Of NewElementBaseInfo)
        '对应的右边框柱
        Public rightPoleList As New List(Of NewElementBaseInfo)
        '对应的左半墙集合
        Public leftWallList As New List(Of NewElementBaseInfo)
        '对应的右半墙集合
        Public rightWallList As New List(Of NewElementBaseInfo)
        ''' <summary>
        ''' Stores the caller's list references, replacing the empty lists from the field
        ''' initializers, so later changes to those lists by either side are seen by both.
        ''' </summary>
        Sub New(leftPoleList As List(Of NewElementBaseInfo), rightPoleList As List(Of NewElementBaseInfo), leftWallList As List(Of NewElementBaseInfo), rightWallList As List(Of NewElementBaseInfo))
            Me.leftPoleList = leftPoleList
            Me.rightPoleList = rightPoleList
            Me.leftWallList = leftWallList
            Me.rightWallList = rightWallList
        End Sub

    End Class

#End Region

    ''' <summary>
    ''' Holds an edge element with a fixed default height and an optional override value; HSize
    ''' decides which one applies.
    ''' </summary>
    Class CivilWallExtendH

        Private _edgeElemInfo As NewElementBaseInfo = Nothing
        Private _DefaultH As Double = 0
        Private _DbHValue As Double = 0
        Private _IsH As Boolean = False

        Public ReadOnly Property EdgeElemInfo() As NewElementBaseInfo
            Get
                Return Me._edgeElemInfo
            End Get
        End Property

        Public ReadOnly Property DefaultH() As Double
            Get
                Return Me._DefaultH
            End Get
        End Property

        Public ReadOnly Property DbHValue() As Double
            Get
                Return Me._DbHValue
            End Get
        End Property

        Public ReadOnly Property IsH() As Boolean
            Get
                Return Me._IsH
            End Get
        End Property

        ''' <summary>
        ''' Returns DefaultH when IsH is True, otherwise DbHValue. With default 300, SetHSize(False,
        ''' 450) gives 450 and SetHSize(True, 450) gives 300. Before any SetHSize call, IsH is False
        ''' and DbHValue is 0, so HSize is 0.
        ''' </summary>
        Public ReadOnly Property HSize() As Double
            Get
                If Me.IsH Then
                    Return Me.DefaultH
                Else
                    Return Me.DbHValue
                End If
            End Get

        End Property

        ''' <summary>
        ''' Changes only the flag and the override value; DefaultH stays as set by the constructor.
        ''' </summary>
        Public Sub SetHSize(ByVal IsH As Boolean, ByVal DbHValue As Double)
            Me._IsH = IsH
            Me._DbHValue = DbHValue
        End Sub

        Public Sub New(ByVal defaultH As Double, ByVal eleInfo As NewElementBaseInfo)
            Me._edgeElemInfo = eleInfo
            Me._DefaultH = defaultH
        End Sub
    End Class

End Class

''' <summary>
''' 几何关系计算工具
''' </summary>
Public Class GeometryUtility
    ''' <summary>
    ''' 根据所给的图元，旋转(先）镜像(后)
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="rotatePt"></param>
    ''' <param name="Angle"></param>
    ''' <param name="IsMirror"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRotateMirrorObj(ByVal obj As GraphicsBlock, ByVal rotatePt As PointDouble, ByVal Angle As Double, Optional ByVal IsMirror As Boolean = Nothing) As GraphicsBlock

        If obj Is Nothing Then Return Nothing
        Dim rotateObj As GraphicsBlock
        ' Angle is in degrees here and the rotation uses 360 minus it, so an Angle of 90 becomes a
        ' rotation of 270 about rotatePt.
        rotateObj = GraphicsMathLib.LayerObjectClass.GetRotateObj(obj, 360 - Angle, rotatePt)
        If IsMirror Then
            ' The second point lies 100 units from rotatePt in the 90-degree direction; the
            ' distance only fixes the mirror line through rotatePt, not the result.
            Dim aptDstance As Double = 100
            Dim tPt2 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(rotatePt, 90, aptDstance)
            Return GetMirrorObj(rotateObj, tPt2, rotatePt)
        Else
            Return rotateObj
        End If

    End Function

    ''' <summary>
    ''' 根据所给的面几何，旋转(先）镜像(后)
    ''' </summary>
    ''' <param name="rotatePt"></param>
    ''' <param name="Angle"></param>
    ''' <param name="IsMirror"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRotateMirrorObj(ByVal pf As PlanarFace, ByVal rotatePt As XYZ, ByVal Angle As Double, Optional ByVal IsMirror As Boolean = Nothing) As GraphicsBlock
        ' Yields Nothing for a face that is not level, and the block overload then returns
        ' Nothing.
        Dim PfObj As GraphicsBlock = CreateGraphByPlanarFace(pf)
        ' The face overload takes radians, so they are converted to degrees before delegating; for
        ' example PI/2 becomes 90.
        Dim NewAngle As Double = Angle * 180 / Math.PI
        Dim PtC As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(rotatePt)
        Return GetRotateMirrorObj(PfObj, PtC, NewAngle, IsMirror)

    End Function

    ''' <summary>
    ''' 根据所给的两点，对所给的对象进行镜像
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="aimpt1"></param>
    ''' <param name="aimpt2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMirrorObj(ByVal obj As GraphicsBlock, ByVal aimpt1 As PointDouble, ByVal aimpt2 As PointDouble) As GraphicsBlock
        Dim impObj As GraphicsBlock = Nothing
        If TypeOf obj Is PolyLineBlock Then
            ' Reflected points are written back into the same array before the new polyline is
            ' built from it.
            Dim ps() As PointDouble = DirectCast(obj, PolyLineBlock).ps
            For i = 0 To ps.Length - 1
                ps(i) = GraphicsMathLib.ComponentMath.GetJXPt(aimpt1, aimpt2, ps(i))
            Next
            impObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ps)
        ElseIf TypeOf obj Is UnionBlock Then
            ' UnionBlock.data is a 1-based Collection, so the loop runs from 1 to Count and fills
            ' the zero-based array at i - 1.
            Dim newObjDataList As New Collection
            Dim plinelist(DirectCast(obj, UnionBlock).data.Count - 1) As PolyLineBlock
            For i = 1 To DirectCast(obj, UnionBlock).data.Count
                Dim sobj As GraphicsBlock = DirectCast(DirectCast(obj, UnionBlock).data(i), GraphicsBlock)
                Dim begpt As PointDouble = Nothing
                Dim endpt As PointDouble = Nothing
                ' Each member is rebuilt as a two-point segment from its reflected begin and end
                ' points, so any intermediate vertices of a member are dropped.
                sobj.GetBegEndPoint(begpt, endpt)
                begpt = GraphicsMathLib.ComponentMath.GetJXPt(aimpt1, aimpt2, begpt)
                endpt = GraphicsMathLib.ComponentMath.GetJXPt(aimpt1, aimpt2, endpt)
                plinelist(i - 1) = DirectCast(GraphicsMathLib.LayerObjectClass.ConstructGraphy(begpt, endpt), PolyLineBlock)
            Next


            impObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(plinelist, Nothing)
        End If
        ' Block types other than PolyLineBlock and UnionBlock leave impObj as Nothing.
        Return impObj
    End Function


    Public Shared Function CreateGraphByPlanarFace(ByVal pf As PlanarFace) As GraphicsBlock
        Dim PtsList As IList(Of XYZ) = DirectCast(pf, Face).Triangulate().Vertices
        ' Repeating the first vertex at the end closes the loop, so N vertices give N segments
        ' below.
        PtsList.Add(PtsList(0))

        '获取面的一个点
        Dim zVal As Double = DirectCast(pf, Face).Evaluate(New UV(0.2, 0.2)).Z
        ' Z is sampled at two UV positions; a difference above 0.001 means the face is not
        ' horizontal and no outline is built.
        Dim zVal2 As Double = DirectCast(pf, Face).Evaluate(New UV(0.5, 0.5)).Z
        If System.Math.Abs(zVal - zVal2) > 0.001 Then
            Return Nothing
        End If

        ' The upper bound Count - 2 gives one segment per consecutive point pair of the closed
        ' list.
        Dim AsPt(PtsList.Count - 2) As PolyLineBlock
        For i = 0 To PtsList.Count - 2
            ' Only X and Y are carried into the 2D points; the face height is kept separately by
            ' the callers.
            Dim tPt As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(PtsList(i))
            Dim tPt2 As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(PtsList(i + 1))
            AsPt(i) = DirectCast(GraphicsMathLib.LayerObjectClass.ConstructGraphy(tPt, tPt2), PolyLineBlock)
        Next
        Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(AsPt)
    End Function
End Class
''' <summary>
''' The private constructor means instances come only from the shared factory functions.
''' </summary>
Public Class GeometryData
    Private Sub New()

    End Sub
    ''' <summary>
    ''' 创建原始平面旋转角度,正数为逆时针旋转，180为一个单位，值在0到360之间,
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Angle() As Double
    ''' <summary>
    ''' 点位置
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Pt() As XYZ
    Public Property IsMirror As Boolean
    ''' <summary>
    ''' 一般为线形对象
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Curve() As Curve
    Public Property TopH() As Double
    Public Property BottomH() As Double
    Public Property ObjPs() As PointDouble()
    Public Property Obj() As GraphicsBlock
    ''' <summary>
    ''' Set only by GetElemLocation for a LocationPoint; NewBackElemGeometry refuses any element
    ''' where it stays False.
    ''' </summary>
    Private IsPointElem As Boolean

    Shared Function NewElemGeometry(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element, Optional ByVal scale As Double = Nothing) As GeometryData
        Dim geo As New GeometryData()
        Dim bottomFace As List(Of PlanarFace) = GeometryGraphy.GetBottomFaceFromInstance(doc, app, elem)
        If bottomFace Is Nothing Then Return Nothing
        ' Only the first face of each returned list is used, and its height is read at the face's
        ' UV midpoint.
        geo.BottomH = DirectCast(bottomFace(0), Face).Evaluate(New UV(0.5, 0.5)).Z
        Dim topFace As List(Of PlanarFace) = GeometryGraphy.GetTopFaceFromInstance(doc, app, elem)
        If topFace Is Nothing Then Return Nothing
        geo.TopH = DirectCast(topFace(0), Face).Evaluate(New UV(0.5, 0.5)).Z
        Dim pf As PlanarFace = topFace(0)
        Dim asObj As GraphicsBlock = GeometryUtility.CreateGraphByPlanarFace(pf)
        If asObj Is Nothing Then Return Nothing
        Dim transG As GraphicsBlock = Nothing
        ' The default scale of Nothing is 0, so any magnitude up to 1 skips the offset. A negative
        ' scale passes its magnitude with the flag True; for example -50 calls GetExtenGraphy with
        ' 50 and True.
        If Math.Abs(scale) > 1 Then
            If scale > 0 Then
                GraphicsMathLib.LayerObjectClass.GetExtenGraphy(asObj, scale, transG, False)
            Else
                GraphicsMathLib.LayerObjectClass.GetExtenGraphy(asObj, Math.Abs(scale), transG, True)
            End If

            ' The offset result is treated as a UnionBlock; Nothing or an empty member list makes
            ' the whole call return Nothing.
            If transG Is Nothing OrElse DirectCast(transG, UnionBlock).data.Count = 0 Then Return Nothing
            geo.Obj = transG
            GraphicOperation.GraphyTransOrderPs(transG, geo.ObjPs)
        Else
            geo.Obj = asObj
            GraphicOperation.GraphyTransOrderPs(asObj, geo.ObjPs)
        End If

        ' The Boolean result is ignored; curve-placed elements get Curve, and point-placed ones
        ' get Pt, with Angle and IsMirror only for family instances.
        GetElemLocation(elem, geo)
        Return geo
    End Function
    Shared Function NewBackElemGeometry(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element, Optional ByVal scale As Double = Nothing) As GeometryData


        Dim geo As GeometryData = NewElemGeometry(doc, app, elem, scale)

        If geo Is Nothing Then Return Nothing
        ' Only elements with a LocationPoint pass; a point element that is not a FamilyInstance
        ' keeps Angle 0 and IsMirror False, so it is rotated by 360 only.
        If Not geo.IsPointElem Then Return Nothing


        ' Angle is stored in radians and converted to degrees for the rotation call.
        Dim angle As Double = geo.Angle * 180 / Math.PI
        Dim rPt As PointDouble
        rPt = RevitCXConversionLib.TransformGraphy.XYToPointDouble(geo.Pt)
        Dim isMirror As Boolean = geo.IsMirror
        Dim rotateObj As GraphicsBlock
        ' Repeats the rotate-then-mirror sequence of GetRotateMirrorObj, applied to the outline
        ' already offset by NewElemGeometry.
        rotateObj = GraphicsMathLib.LayerObjectClass.GetRotateObj(geo.Obj, 360 - angle, rPt)
        If isMirror Then
            Dim aptDstance As Double = 100
            Dim tPt2 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(rPt, 90, aptDstance)
            geo.Obj = GeometryUtility.GetMirrorObj(rotateObj, tPt2, rPt)
        Else
            geo.Obj = rotateObj
        End If
        ' ObjPs is rebuilt from the transformed block so the ordered points match the new Obj.
        GraphicOperation.GraphyTransOrderPs(geo.Obj, geo.ObjPs)
        Return geo


    End Function
    Private Shared Function GetElemLocation(ByVal elem As Element, ByRef geo As GeometryData) As Boolean
        Dim loc As Location = elem.Location
        If TypeOf loc Is LocationCurve Then
            Dim lc As LocationCurve = loc
            geo.Curve = lc.Curve
            Return True
        End If
        If TypeOf loc Is LocationPoint Then
            Dim lp As LocationPoint = loc
            geo.Pt = lp.Point
            geo.IsPointElem = True
            If TypeOf elem Is FamilyInstance Then
                ' For a mirrored instance, PI is subtracted from the rotation; a rotation of PI/2
                ' becomes -PI/2, which NewBackElemGeometry turns into -90 degrees and a rotation
                ' of 450.
                If DirectCast(elem, FamilyInstance).Mirrored Then
                    geo.IsMirror = True
                    geo.Angle = lp.Rotation - Math.PI
                Else
                    geo.Angle = lp.Rotation
                    geo.IsMirror = False
                End If

                Return True
            End If

        End If
        ' Also reached for a point location on an element that is not a FamilyInstance, after Pt
        ' and IsPointElem have already been set.
        Return False

    End Function
End Class
