' Shared, stateless conversion routines between CXSolidClass geometry (CxFace, CxCurve, CxLine,
' CxArc, CxXYZ) and the 2D blocks of CadLib and GraphicsMathLib (GraphicsBlock, PolyLineBlock,
' ArcBlock, UnionBlock, PointDouble). Going to 2D, a face's loop list and each hole list pass
' curve by curve through CxCurveToGraphicsBlock into an array, and ConstructGraphy joins that
' array into one block; Z is dropped. Going back, blocks become a CxLine or a three-point CxArc at
' a Z the caller supplies. Arc angles are in degrees and are mirrored as 360 minus the angle,
' which turns clockwise block angles into counterclockwise ones. Point lists can also become open
' line chains or a planar face, and CombineThreeDCxCurve removes points that lie along a straight
' run.
Imports CXSolidClass
Imports CadLib

''' <summary>
''' 二维三维几何转化类
''' </summary>
Public Class TransformCx2DAnd3D
    ''' <summary>
    ''' 5 3、将外轮廓转化为graphicsblock个线段集合，默认为line和arc
    ''' </summary>
    ''' <param name="outline"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function OutLineToGraphicsBlock(outline As CxFace) As GraphicsBlock
        ' A Nothing face yields Nothing. Only LoopList is converted and HoleList is ignored;
        ' CxFaceToGraphicsBlocks also returns the holes.
        If outline Is Nothing Then Return Nothing
        Return TransformCxCruvesToGraphicsBlock(outline.LoopList)
    End Function

    ''' <summary>
    ''' 1、将外轮廓转化为List(Of GraphicsBlock)集合
    ''' </summary>
    ''' <param name="outline"></param>
    ''' <returns>返回集合，默认第一个为外轮廓，剩余的为孔洞</returns>
    ''' <remarks></remarks>
    Public Shared Function CxFaceToGraphicsBlocks(outline As CxFace) As List(Of GraphicsBlock)
        Dim listgrptBlock = New List(Of GraphicsBlock)
        ' The list already exists at this point, but a Nothing face still returns Nothing rather
        ' than an empty list.
        If outline Is Nothing Then Return Nothing
        ' The outer loop is added first so it sits at index 0. If it converts to Nothing, it is
        ' skipped and the first hole takes index 0 instead.
        Dim outerCurve = TransformCxCruvesToGraphicsBlock(outline.LoopList)
        If outerCurve IsNot Nothing Then listgrptBlock.Add(outerCurve)
        ' Each hole list goes through the same conversion, and holes that convert to Nothing are
        ' left out.
        For Each listCurve In outline.HoleList
            Dim holeCurve = TransformCxCruvesToGraphicsBlock(listCurve)
            If holeCurve IsNot Nothing Then listgrptBlock.Add(holeCurve)
        Next
        Return listgrptBlock
    End Function

    ''' <summary>
    ''' 2、将外轮廓转化为graphicsblock个线段集合，默认为line和arc
    ''' </summary>
    ''' <param name="listCurve"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function TransformCxCruvesToGraphicsBlock(listCurve As List(Of CxCurve)) As GraphicsBlock
        ' grptBlocks is Nothing when the list is empty or no curve produced a block, and it is
        ' passed to ConstructGraphy as it is.
        Dim grptBlocks As GraphicsBlock() = TransformCxCruvesToGraphicsBlocks(listCurve)
        Dim UnionObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(grptBlocks)
        Return UnionObj
    End Function

    ''' <summary>
    ''' 4、将外轮廓转化为graphicsblock个线段集合，默认为line和arc
    ''' </summary>
    ''' <param name="listCurve"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function TransformCxCruvesToGraphicsBlocks(listCurve As List(Of CxCurve)) As GraphicsBlock()
        ' The array starts as Nothing and grows by one slot per kept block. An input of three
        ' curves whose middle one converts to Nothing gives an array of length 2, and an input
        ' with no kept blocks returns Nothing, not an empty array.
        Dim grptBlocks As GraphicsBlock() = Nothing
        For Each pCurve In listCurve
            Dim grphBlock As GraphicsBlock = CxCurveToGraphicsBlock(pCurve)
            If grphBlock Is Nothing Then '不生成此对象
                Continue For
            End If
            If grptBlocks Is Nothing Then
                ' ReDim to upper bound 0 creates the first single element.
                ReDim grptBlocks(0)
            Else
                ' The new upper bound equals the old Length, so exactly one slot is appended and
                ' the existing entries are kept.
                ReDim Preserve grptBlocks(grptBlocks.Length)
            End If
            grptBlocks(grptBlocks.Length - 1) = grphBlock
        Next
        Return grptBlocks
    End Function

    ''' <summary>
    ''' 6 1、cxcruve转化GraphicsBlock
    ''' </summary>
    ''' <param name="pCurve"></param>
    ''' <returns></returns>
    Public Shared Function CxCurveToGraphicsBlock(pCurve As CxCurve) As GraphicsBlock
        ' Only CxLine and CxArc are dispatched; any other type throws with its type name. A
        ' Nothing curve fails both TypeOf tests and reaches the Throw, where pCurve.GetType raises
        ' a NullReferenceException.
        If TypeOf pCurve Is CxLine Then
            Return CxLineToPolyLineBlock(DirectCast(pCurve, CxLine))
        ElseIf TypeOf pCurve Is CxArc Then
            Return CxArcToArcBlock(DirectCast(pCurve, CxArc))
        Else
            Throw New Exception("未实现此接口类型转化" + pCurve.GetType.ToString())
        End If
    End Function


    '7  1.1
    Public Shared Function CxArcToArcBlock(pArc As CxArc) As ArcBlock
        ' The centre is projected onto XY with Z dropped, and the radius is passed through
        ' unchanged.
        Dim tempPt As PointDouble = CxXYZToPointDouble(pArc.Orig)
        Dim sAng = 0.0, eAng As Double = 0.0
        ' TransAngle fills sAng and eAng through ByRef.
        TransAngle(pArc, sAng, eAng)
        Dim grphyObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(tempPt, pArc.Radius, sAng, eAng)
        Return grphyObj
    End Function



    ''' <summary>
    ''' 将antcad的角度转化为cxsolid识别的角度
    ''' </summary>
    ''' <param name="rvtArc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Sub TransAngle(rvtArc As CxArc, ByRef sAng As Double, ByRef eAng As Double)
        '判断在xy平面正负
        Dim dNormZ = rvtArc.Plane.Normal.Z
        Dim tempPt As New PointDouble
        Dim tempCxPt As CxXYZ = Nothing
        ' A negative normal Z means the arc turns clockwise when seen from +Z. In that case the
        ' end point is taken as the start, so the sweep can always be added counterclockwise from
        ' it.
        If dNormZ < 0 Then '顺时针
            tempCxPt = rvtArc.Endxyz
        Else  '逆时针
            tempCxPt = rvtArc.Starxyz
        End If
        tempPt = New PointDouble(tempCxPt.X, tempCxPt.Y)
        Dim tempPtStPt = New PointDouble(rvtArc.Orig.X, rvtArc.Orig.Y)
        ' The start angle is GetLineAngle between the chosen endpoint and the centre, both
        ' projected onto XY.
        sAng = GraphicsMathLib.ComponentMath.GetLineAngle(tempPt, tempPtStPt)
        Dim dDiffAng As Double = Math.Abs(rvtArc.StarAngle - rvtArc.EndAngle)
        ' eAng is sAng plus the absolute sweep between the arc's StarAngle and EndAngle, so eAng
        ' is never below sAng.
        eAng = sAng + dDiffAng
        '都默认逆时针,转为antcad
        If sAng < 0 OrElse eAng < 0 Then  '因为antcad默认顺时针，逆时针都大于0，所以sAng是负数时，eAng必定为负数
            ' Both angles are shifted together so the sweep is kept. For example, sAng −30 with a
            ' sweep of 90 gives eAng 60, and after the shift the pair becomes 330 and 420; eAng
            ' may go past 360.
            sAng = sAng + 360
            eAng = eAng + 360
        End If
    End Sub

    ''' <summary>
    ''' 8       1.2
    ''' </summary>
    ''' <param name="pCurve"></param>
    ''' <returns></returns>
    Public Shared Function CxLineToPolyLineBlock(pCurve As CxLine) As PolyLineBlock
        ' Both endpoints are projected onto XY and Z is discarded.
        Dim tempPt1 = CxXYZToPointDouble(pCurve.Starxyz)
        Dim tempPt2 = CxXYZToPointDouble(pCurve.Endxyz)
        Dim grphyObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(tempPt1, tempPt2)
        Return grphyObj
    End Function

    ''' <summary>
    ''' CxXYz转化point
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CxXYZToPointDouble(pt As CxXYZ) As PointDouble
        ' Z is dropped; this gives the same result as XYToPointDouble.
        Dim dblPt = New PointDouble()
        dblPt.X = pt.X
        dblPt.Y = pt.Y
        Return dblPt
    End Function

    ''' <summary>
    ''' CxXYz转化point
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function XYToPointDouble(pt As CxXYZ) As PointDouble
        Dim dblPt = New PointDouble()
        dblPt.X = pt.X
        dblPt.Y = pt.Y
        Return dblPt
    End Function
    ''' <summary>
    ''' The point's Y becomes the 2D X and its Z becomes the 2D Y, which projects onto the YZ plane.
    ''' </summary>
    Public Shared Function YZToPointDouble(pt As CxXYZ) As PointDouble
        Return New PointDouble With {.X = pt.Y, .Y = pt.Z}

    End Function

    ''' <summary>
    ''' CxXYz转化point
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function XZToPointDouble(pt As CxXYZ) As PointDouble
        ' X is kept and Z becomes the 2D Y, so Y is discarded.
        Return New PointDouble With {.X = pt.X, .Y = pt.Z}

    End Function

    ''' <summary>
    ''' 将二维点数组转化为 cxcurve轮廓集合
    ''' </summary>
    ''' <param name="listPt"></param>
    ''' <param name="z">指定高度Z</param>
    ''' <returns></returns>
    Public Shared Function List2DPtToCXListCurve(listPt As List(Of PointDouble), z As Double) As List(Of CxCurve)
        ' Builds an open chain in which n points give n−1 lines; 4 points give 3 lines. A closing
        ' segment exists only if the last point repeats the first. An input of 0 or 1 points
        ' returns an empty list.
        Dim listCurve As New List(Of CxCurve)

        For i = 0 To listPt.Count - 2
            Dim startPt = PointDoubleToCxXYZ(listPt(i), z)
            Dim endPt = PointDoubleToCxXYZ(listPt(i + 1), z)
            listCurve.Add(New CxLine(startPt, endPt))
        Next
        Return listCurve
    End Function

    ''' <summary>
    ''' 将二维点数组转化为 cxsolid的措施外轮廓
    ''' </summary>
    ''' <param name="listPt"></param>
    ''' <param name="z">指定高度Z</param>
    ''' <returns></returns>
    Public Shared Function List2DPtToCXOutline(listPt As List(Of PointDouble), z As Double) As CxFace
        ' The segments are built exactly as in List2DPtToCXListCurve and handed to
        ' CxPlanarFace.Create, with both remaining arguments passed as Nothing.
        Dim listCurve As New List(Of CxCurve)

        For i = 0 To listPt.Count - 2
            Dim startPt = PointDoubleToCxXYZ(listPt(i), z)
            Dim endPt = PointDoubleToCxXYZ(listPt(i + 1), z)
            listCurve.Add(New CxLine(startPt, endPt))
        Next
        Return CxPlanarFace.Create(listCurve, Nothing, Nothing)
    End Function


    Public Shared Function TransformUnionBlockToCxCruves(unionObj As GraphicsBlock, Optional z As Double = 0) As List(Of CxCurve)
        Dim listCurves As New List(Of CxCurve)
        ' For a UnionBlock, each child converts on its own and children that yield Nothing are
        ' skipped.
        If TypeOf unionObj Is UnionBlock Then
            For Each cpy As GraphicsBlock In DirectCast(unionObj, UnionBlock).data
                Dim curve As CxCurve = GraphicsBlockToCxCurve(cpy, z)
                If curve Is Nothing Then
                    Continue For
                End If
                listCurves.Add(curve)
            Next
        Else
            Dim curve As CxCurve = GraphicsBlockToCxCurve(unionObj, z)
            If curve Is Nothing Then
                ' For a single block that yields Nothing, the function returns Nothing rather than
                ' an empty list.
                Return Nothing
            End If
            listCurves.Add(curve)
        End If
        Return listCurves
    End Function

    ''' <summary>
    ''' 转化GraphicsBlock到cxCruve
    ''' </summary>
    ''' <param name="curveObj"></param>
    ''' <param name="z"></param>
    ''' <returns></returns>
    Public Shared Function GraphicsBlockToCxCurve(curveObj As GraphicsBlock, Optional z As Double = 0) As CxCurve

        ' Any block that is not a PolyLineBlock is DirectCast to ArcBlock, so other block types
        ' throw InvalidCastException.
        If TypeOf curveObj Is PolyLineBlock Then
            Dim polyline As PolyLineBlock = DirectCast(curveObj, PolyLineBlock)
            Return PolyLineBlockToCxLine(polyline, z)
        Else
            Dim tempArc As ArcBlock = DirectCast(curveObj, ArcBlock)
            Return ArcBlockToCxArc(tempArc, z)
        End If

    End Function

    ''' <summary>
    ''' 转化GraphicsBlock集合到cxCruve集合
    ''' </summary>
    ''' <param name="listGraphicsBlock"></param>
    ''' <param name="z"></param>
    ''' <returns></returns>
    Public Shared Function listGraphicsBlockTolistCxCurve(listGraphicsBlock As List(Of GraphicsBlock), Optional z As Double = 0) As List(Of CxCurve)
        Dim listCurve = New List(Of CxCurve)
        For Each curveObj In listGraphicsBlock
            ' Unlike TransformUnionBlockToCxCruves, results are added without filtering out
            ' Nothing.
            listCurve.Add(GraphicsBlockToCxCurve(curveObj, z))
        Next
        Return listCurve
    End Function

    ''' <summary>
    ''' 用线画的钢筋
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    Public Shared Function TransRebarObjLineToCxCurves(obj As GraphicsBlock, tempZ As Double) As List(Of CxCurve)
        ' obj must be a UnionBlock whose data is indexed from 1 to Count. Lines become CxLine at
        ' tempZ. The first arc is split into two pieces by TransArcObjToTowCurve, and later arcs
        ' become three-point CxArcs. The output order is: the first arc's "beg" piece, the curves
        ' after the first arc, the curves that came before it, and finally its "end" piece. With
        ' no arcs, the lines come out in their input order.
        Dim listCxCurves = New List(Of CxCurve)
        Dim bIsFirstTime = False
        Dim tempTirangleCurves As Collection = Nothing
        Dim len = DirectCast(obj, UnionBlock).data.Count

        For i = 1 To len
            Dim lineObj As GraphicsBlock = DirectCast(obj, UnionBlock).data(i)

            If TypeOf lineObj Is PolyLineBlock Then
                Dim tempStPt As New PointDouble
                Dim tempEndPt As New PointDouble
                lineObj.GetBegEndPoint(tempStPt, tempEndPt)
                Dim stPt = PointDoubleToCxXYZ(tempStPt, tempZ)
                Dim endPt = PointDoubleToCxXYZ(tempEndPt, tempZ)
                Dim tempcurve = New CxLine(stPt, endPt)
                listCxCurves.Add(tempcurve)
            ElseIf TypeOf lineObj Is ArcBlock Then
                If bIsFirstTime = False Then '第一次先用四个点拟合成开始两个弧
                    bIsFirstTime = True
                    '拟合两个弧
                    tempTirangleCurves = TransArcObjToTowCurve(lineObj, tempZ)
                    ' Lines collected before the first arc are moved into the Collection after its
                    ' two arcs. There they occupy 1-based positions 3 and up.
                    For Each obje In listCxCurves
                        tempTirangleCurves.Add(obje)
                    Next
                    '第一个是开始弧,第二个是结束弧,第三个是组合后的所有的附
                    listCxCurves = New List(Of CxCurve)
                    ' The list restarts with the "beg" arc, so everything after this point follows
                    ' it.
                    listCxCurves.Add(tempTirangleCurves(1))
                Else
                    '将下个弧装换为直线集合
                    Dim tempArc = DirectCast(lineObj, ArcBlock)
                    Dim tempOrigPt = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(lineObj.DblMbr)
                    Dim tempR As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(lineObj.DblMbr)
                    Dim tempStAng As Double = tempArc.StartAng
                    Dim tempEndAng As Double = tempArc.EndAng

                    ' If either angle is negative, both are shifted by 360. Then 360 minus each
                    ' angle flips the sense. For example, −30 and −90 become 330 and 270, then 30
                    ' and 90, with a mid angle of 60.
                    If tempStAng < 0 OrElse tempEndAng < 0 Then   '默认按顺时针，全负数
                        tempStAng = 360 + tempStAng
                        tempEndAng = 360 + tempEndAng
                    End If
                    '转化为逆时针
                    tempStAng = 360 - tempStAng
                    tempEndAng = 360 - tempEndAng
                    Dim tempCenAng = (tempEndAng + tempStAng) / 2
                    ' Start, end and mid points are placed on the circle whose centre and radius
                    ' come from the block's bounding rectangle (DblMbr). These three points define
                    ' the CxArc.
                    Dim stPt = GraphicsMathLib.ComponentMath.GetExtendPt(tempOrigPt, tempStAng, tempR)
                    Dim endPt = GraphicsMathLib.ComponentMath.GetExtendPt(tempOrigPt, tempEndAng, tempR)
                    Dim CenPt = GraphicsMathLib.ComponentMath.GetExtendPt(tempOrigPt, tempCenAng, tempR)
                    Dim stCxPt = PointDoubleToCxXYZ(stPt, tempZ)
                    Dim endCxPt = PointDoubleToCxXYZ(endPt, tempZ)
                    Dim CenCxPt = PointDoubleToCxXYZ(CenPt, tempZ)
                    Dim tempArcCurve = New CxArc(stCxPt, endCxPt, CenCxPt)
                    listCxCurves.Add(tempArcCurve)
                End If
            End If
        Next
        ' Without any arc there is no Collection, and the list holds only lines.
        If tempTirangleCurves IsNot Nothing Then
            If tempTirangleCurves.Count > 2 Then '过滤了之前没被拟合的线段，例如一个圆，可能只拟合了最后一段
                For i = 3 To tempTirangleCurves.Count
                    listCxCurves.Add(tempTirangleCurves(i))
                Next
            End If

            ' Item 2 is the "end" arc, which always closes the output.
            listCxCurves.Add(tempTirangleCurves(2))
        End If
        Return listCxCurves
    End Function

    ''' <summary>
    ''' 将acad的arc转化为cadsolid的三角能量集合
    ''' </summary>
    ''' <param name="arcObj"></param>
    ''' <returns></returns>
    Private Shared Function TransArcObjToTowCurve(arcObj As GraphicsBlock, tempZ As Double) As Collection
        ' Returns a 1-based Collection holding two arcs keyed "beg" (item 1) and "end" (item 2).
        ' Callers may append more items after these two.
        Dim rvtArc = DirectCast(arcObj, ArcBlock)
        Dim tempOrigPt = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(arcObj.DblMbr)
        Dim tempR As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(arcObj.DblMbr)
        Dim tempStAng As Double = rvtArc.StartAng
        Dim tempEndAng As Double = rvtArc.EndAng
        ' GetDiffAng receives the raw angles and shifts its own copies. Because arguments are
        ' passed by value, the shift below is unaffected.
        Dim tempDiffAng As Double = GetDiffAng(tempStAng, tempEndAng, tempR)
        If tempStAng < 0 OrElse tempEndAng < 0 Then   '默认按顺时针，全负数
            tempStAng = 360 + tempStAng
            tempEndAng = 360 + tempEndAng
        End If
        '转化为逆时针
        tempStAng = 360 - tempStAng
        tempEndAng = 360 - tempEndAng
        Dim tempCenAng = (tempEndAng + tempStAng) / 2
        '第一个弧
        Dim tempOneCenAng As Double = 0
        Dim tempTwoCenAng As Double = 0

        ' Example with StartAng 30, EndAng 90 and r 1000. The flipped angles are 330 (start) and
        ' 270 (end), with a centre angle of 300. The one and two centre angles are then 285 and
        ' 315, and tempDiffAng is 4.55.
        tempOneCenAng = (tempEndAng + tempCenAng) / 2
        tempTwoCenAng = (tempStAng + tempCenAng) / 2
        Dim stPt = GraphicsMathLib.ComponentMath.GetExtendPt(tempOrigPt, tempStAng, tempR)
        Dim endPt = GraphicsMathLib.ComponentMath.GetExtendPt(tempOrigPt, tempEndAng, tempR)
        Dim midPt = GraphicsMathLib.ComponentMath.GetExtendPt(tempOrigPt, tempCenAng, tempR)
        Dim extendPt = GraphicsMathLib.ComponentMath.GetExtendPt(tempOrigPt, tempCenAng - tempDiffAng, tempR)
        Dim oneOneMidPt = GraphicsMathLib.ComponentMath.GetExtendPt(tempOrigPt, tempOneCenAng, tempR) '拟合出的弧中点
        ' First arc, keyed "beg": it runs from the point at centre angle minus tempDiffAng to the
        ' end point, through the one-centre point. In the example, that is from 295.45 to 270
        ' through 285.
        Dim firstCurve = New CxArc(PointDoubleToCxXYZ(extendPt, tempZ), PointDoubleToCxXYZ(endPt, tempZ), PointDoubleToCxXYZ(oneOneMidPt, tempZ))
        '第二个弧
        Dim stPt2 = GraphicsMathLib.ComponentMath.GetExtendPt(tempOrigPt, tempCenAng + tempDiffAng, tempR)
        Dim twoTwoMidPt = GraphicsMathLib.ComponentMath.GetExtendPt(tempOrigPt, tempTwoCenAng, tempR) '拟合出的弧中点
        ' Second arc, keyed "end": it runs from the start point to the mid point, through the
        ' two-centre point. In the example, that is from 330 to 300 through 315.
        Dim secondCurve = New CxArc(PointDoubleToCxXYZ(stPt, tempZ), PointDoubleToCxXYZ(midPt, tempZ), PointDoubleToCxXYZ(twoTwoMidPt, tempZ))

        Dim tempCol = New Collection()
        tempCol.Add(firstCurve, "beg")
        tempCol.Add(secondCurve, "end")
        Return tempCol
    End Function

    ''' <summary>
    ''' 获取角度内的弧长，计算出需要补偿的角度
    ''' </summary>
    ''' <param name="sAng"></param>
    ''' <param name="eAng"></param>
    ''' <param name="r"></param>
    ''' <returns></returns>
    Private Shared Function GetDiffAng(sAng As Double, eAng As Double, r As Double) As Double
        '标示起始角比终止角大
        Dim tempRate As Double = 7
        ' Negative angles are moved into the positive range before the two angles are compared.
        If sAng < 0 Then
            sAng = sAng + 360
        End If
        If eAng < 0 Then
            eAng = eAng + 360
        End If
        ' The rate is -7 when the start angle is the larger, else 7.
        If sAng > eAng Then
            tempRate = -7
        End If
        Dim tempLen As Double = 650
        ' Returns 650/r times ±7. For r = 1000 that gives ±4.55, and r = 0 gives an infinite
        ' Double.
        Dim tempDiffAng As Double = tempLen / r * tempRate
        Return tempDiffAng
    End Function

    ''' <summary>
    ''' Lifts a 2D point to 3D at height z, with z defaulting to 0.
    ''' </summary>
    Public Shared Function PointDoubleToCxXYZ(pt As PointDouble, Optional z As Double = 0) As CxXYZ
        Dim cxPt = New CxXYZ(pt.X, pt.Y, z)
        Return cxPt
    End Function

    ''' <summary>
    ''' Returns an array with the same length and order as ptArr, with every point placed at the
    ''' same z.
    ''' </summary>
    Public Shared Function PointDoubleToCxXYZ(ptArr As PointDouble(), Optional z As Double = 0) As CxXYZ()
        Dim tempListCxXYz = New List(Of CxXYZ)
        For Each pt In ptArr
            Dim tempCxPt = PointDoubleToCxXYZ(pt, z)
            tempListCxXYz.Add(tempCxPt)
        Next
        Return tempListCxXYz.ToArray
    End Function

    ''' <summary>
    ''' Only the first two vertices ps(0) and ps(1) are read.
    ''' </summary>
    Public Shared Function PolyLineBlockToCxLine(line As PolyLineBlock, Optional z As Double = 0) As CxLine
        Dim tempStPt = New CxXYZ(line.ps(0).X, line.ps(0).Y, z)
        Dim tempEndPt = New CxXYZ(line.ps(1).X, line.ps(1).Y, z)
        Return New CxLine(tempStPt, tempEndPt)
    End Function

    ''' <summary>
    ''' Start and end are swapped while being mirrored through 360. For example, StartAng 30 and
    ''' EndAng 90 give 270 to 330 with a mid point at 300. The mid point fixes which way the
    ''' three-point CxArc bends.
    ''' </summary>
    Public Shared Function ArcBlockToCxArc(pArc As ArcBlock, Optional z As Double = 0) As CxArc
        Dim tempR As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(pArc.DblMbr)
        Dim tempOrigPt = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(pArc.DblMbr)
        Dim tempStAng As Double = 360 - pArc.EndAng
        Dim tempEndAng As Double = 360 - pArc.StartAng

        Dim StPt = GraphicsMathLib.ComponentMath.GetExtendPt(tempOrigPt, tempStAng, tempR)
        Dim endPt = GraphicsMathLib.ComponentMath.GetExtendPt(tempOrigPt, tempEndAng, tempR)
        Dim midPt = GraphicsMathLib.ComponentMath.GetExtendPt(tempOrigPt, (tempStAng + tempEndAng) / 2, tempR)
        If tempEndAng > 0 Then
            tempEndAng = tempEndAng - 360
        End If

        Dim stCxPt = PointDoubleToCxXYZ(StPt, z)
        Dim endCxPt = PointDoubleToCxXYZ(endPt, z)
        Dim midCxPt = PointDoubleToCxXYZ(midPt, z)
        Dim curve = New CxArc(stCxPt, endCxPt, midCxPt)
        Return curve
    End Function

    ''' <summary>
    ''' Drops the interior points of straight runs. perXyz holds the current run's direction and
    ''' nextXyz holds the pending end of that run. A point is written only when the direction turns.
    ''' For example, (0,0),(1,0),(2,0),(2,1) gives (0,0),(2,0),(2,1). Fewer than two inputs return
    ''' an empty list.
    ''' </summary>
    Public Shared Function CombineThreeDCxCurve(listXyz As List(Of CxXYZ)) As List(Of CxXYZ)
        Dim newListXyz = New List(Of CxXYZ)
        Dim perXyz As CxXYZ = Nothing, nextXyz As CxXYZ = Nothing
        For i = 0 To listXyz.Count - 2
            Dim curXyz = listXyz(i), nexXyz = listXyz(i + 1)
            Dim newVec = nexXyz - curXyz
            ' On the first pass, the first point is written and the run starts.
            If nextXyz Is Nothing Then
                nextXyz = nexXyz
                perXyz = newVec
                newListXyz.Add(curXyz)
            Else
                ' A zero previous direction, caused by a repeated point, cannot be compared. The
                ' new segment's direction is adopted instead and nothing is written.
                If BaseCalculation.BoolEqualDouble(perXyz.X, 0) AndAlso BaseCalculation.BoolEqualDouble(perXyz.Y, 0) AndAlso BaseCalculation.BoolEqualDouble(perXyz.Z, 0) Then
                    perXyz = newVec
                    nextXyz = nexXyz
                    Continue For
                End If
                Dim tempAng = newVec.GetTowVectorAngle(perXyz)
                ' The pending point is dropped when the angle is NaN, about 0 (same direction) or
                ' about 180 (reversal). Any other angle makes it a corner and it is written.
                If Not (Not Double.IsNaN(tempAng) AndAlso Not BaseCalculation.BoolEqualDouble(tempAng, 0)) OrElse
                        BaseCalculation.BoolEqualDouble(tempAng, 180) Then '跳过相同点,相反角度不加
                    nextXyz = nexXyz
                Else
                    newListXyz.Add(nextXyz)
                    perXyz = newVec
                    nextXyz = nexXyz
                End If
            End If
        Next
        ' The last pending point ends the final run.
        If newListXyz.Count > 0 Then newListXyz.Add(nextXyz)
        Return newListXyz
    End Function


End Class
