' Shared geometry helpers for GraphicsBlock shapes: they test whether a line runs along an area's
' boundary, whether one shape lies inside another, how long a line's stretch through an area is,
' where an arc's midpoint lies, whether two segments or arcs share one line or circle, and they
' build regions where shapes overlap or do not. The region builders draw boundary pieces into a
' GraphicsBlockDataClass, let CloseClassNew find closed loops, and turn each loop into a
' UnionBlock with UnionPsToUnion, appending it to a ByRef array grown one slot at a time with
' ReDim Preserve. GetOverGraphy and GetOverGraphy_Old first rebuild any EllipseBlock as a
' UnionBlock of two half-arcs of one radius, taken from its bounding rectangle. GetNotOverGraphy
' and GetNotOverGraphy1 run GetOverGraphyCutObjs first, then drop each region that IsOverGraphy1
' matches against an over object. Each use of CadObj.threadLock enters and leaves the lock with no
' work in between.
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass
Imports CadLib.MathClass
Imports GraphicsMathLib
Imports CadLib
Imports System.Threading

''' <summary>
''' All members are Shared and the class keeps no state, so every result depends only on the
''' arguments and the library calls they reach.
''' </summary>
Public Class GraphyMath
    ''' <summary>
    ''' 判断线是否在面路径上
    ''' </summary>
    ''' <param name="lineObj"></param>
    ''' <param name="areaObj"></param>
    ''' <returns></returns>
    Public Shared Function IsLineOnAreaGraphyPath(ByVal lineObj As GraphicsBlock, ByVal areaObj As GraphicsBlock) As Boolean
        If lineObj Is Nothing OrElse areaObj Is Nothing Then
            Return False

        End If

        Dim transAreaObj() As GraphicsBlock = CalcTransform.TransAreaobjToLineObj(areaObj)

        ' An area that yields no boundary pieces cannot share a path with the line.
        If transAreaObj Is Nothing OrElse transAreaObj.Length = 0 Then
            Return False

        End If

        Dim crossObj As GraphicsBlock = Nothing

        For Each item As GraphicsBlock In transAreaObj

            crossObj = GetCrossPartObj(lineObj, item)

            If Not crossObj Is Nothing AndAlso crossObj.CalcLen > 0 Then
                Return True

            End If

        Next

        Return False
    End Function
    ''' <summary>
    ''' 计算destObj是否完全包含于srcObj
    ''' </summary>
    ''' <param name="srcObj"></param>
    ''' <param name="destObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsFullContain(ByVal srcObj As GraphicsBlock, ByVal destObj As GraphicsBlock) As Boolean
        ' GetObjPs fills tmppts with the points of destObj, and each is tested against srcObj; the
        ' first point that is neither inside (IsVisible) nor on the boundary (IsOnObjPath) returns
        ' False, so points lying exactly on srcObj's edge still count as contained.
        Dim tmppts() As PointDouble = Nothing

        GetObjPs(destObj, tmppts)

        For i As Integer = 0 To tmppts.Length - 1

            If Not IsVisible(srcObj, tmppts(i)) AndAlso Not IsOnObjPath(srcObj, tmppts(i)) Then
                Return False
            End If

        Next

        Return True
    End Function
    ''' <summary>
    ''' 计算线段与面的交长
    ''' </summary>
    ''' <param name="lineObj"></param>
    ''' <param name="areaObj"></param>
    ''' <returns></returns>
    Public Shared Function GetLineAreaCrossLen(ByVal lineObj As GraphicsBlock, ByVal areaObj As GraphicsBlock) As Integer

        ' LineArea writes the crossing into tmpcol and returns a status; zero means there is no
        ' crossing, and the length is 0.
        Dim tmpcol As New Collection

        Dim st As Integer = LineArea(lineObj, areaObj, tmpcol)

        If st = 0 Then
            Return 0
        End If

        ' The 1-based Collection holds x1, y1, x2, y2 of the crossing stretch, and only these four
        ' items are read. For example, (0,0) and (3,4) give a distance of 5.0, which CInt turns
        ' into 5; CInt rounds to the nearest integer, so 2.5 becomes 2 and 3.5 becomes 4.
        Return CInt(CalcDistance(CDbl(tmpcol(1)), CDbl(tmpcol(2)), CDbl(tmpcol(3)), CDbl(tmpcol(4))))

    End Function

    ''' <summary>
    ''' 获取弧线的中点位置
    ''' </summary>
    ''' <param name="graphy"></param>
    ''' <returns></returns>
    Public Shared Function GetLineArcMiddlePoint(ByVal graphy As GraphicsBlock) As PointDouble

        ' A null input returns Nothing, while every other failure below returns a new default
        ' PointDouble.
        If graphy Is Nothing Then Return Nothing

        If TypeOf graphy Is PolyLineBlock Then

            Dim startPoint As New PointDouble
            Dim endPoint As New PointDouble

            graphy.GetBegEndPoint(startPoint, endPoint)

            ' For a polyline the result is the midpoint of the straight line between its two ends,
            ' which lies on the polyline only when the polyline is straight.
            Return New PointDouble((startPoint.X + endPoint.X) / 2, (startPoint.Y + endPoint.Y) / 2)


        ElseIf TypeOf graphy Is ArcBlock Then
            Dim startPoint As New PointDouble
            Dim endPoint As New PointDouble

            graphy.GetBegEndPoint(startPoint, endPoint)

            ' Ends closer than 2 units in both X and Y give no usable chord direction (a closed or
            ' tiny arc), so the default point is returned.
            If Math.Abs(startPoint.X - endPoint.X) < 2 AndAlso Math.Abs(startPoint.Y - endPoint.Y) < 2 Then

                Return New PointDouble

            End If

            ' Centre and radius are both derived from the arc's DblMbr rather than from its
            ' angles.
            Dim originPoint As PointDouble = GetOriginPtByMbr(CType(graphy, ArcBlock).DblMbr)
            Dim radius As Double = GetRadiusByMbr(CType(graphy, ArcBlock).DblMbr)
            ' The centre moved by the chord turned a quarter, so the line through it and the centre
            ' is square to the chord, also for a half circle, whose chord midpoint is the centre.
            Dim midPoint = New PointDouble(originPoint.X + startPoint.Y - endPoint.Y, originPoint.Y + endPoint.X - startPoint.X)

            ' For example, centre (0,0), start (10,0) and end (0,10) give midPoint (-10,-10); the
            ' line through it and the centre is y = x, which meets a radius-10 circle at about
            ' (7.07, 7.07) and (-7.07, -7.07).
            Dim EndAng As Double = 360 - CType(graphy, ArcBlock).EndAng
            Dim startAng As Double = 360 - CType(graphy, ArcBlock).StartAng

            '构造一条通过中点的直线
            Dim tmpOriginToMidLine As GraphicsBlock = ConstructGraphy(midPoint, originPoint)


            Dim pts() As PointDouble = Nothing

            ' That line meets the circle at the arc's midpoint and at the opposite point. The angles
            ' go in as 360 minus the stored values, with end before start.
            GetArcLineIntersectPt(midPoint, originPoint, originPoint, radius, EndAng, startAng, pts)

            ' No intersection between the line and the circle leaves no candidate for the
            ' midpoint.
            If pts Is Nothing Then
                Return New PointDouble

            End If

            ' Of the two candidates, the first one that IsOnArc places on this arc is returned; if
            ' neither passes, the code falls through to the default point.
            For Each pt In pts

                If IsOnArc(pt, CType(graphy, ArcBlock)) Then
                    Return pt
                End If

            Next


        End If

        Return New PointDouble
    End Function

    ''' <summary>
    ''' 获取弧线中点
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <returns></returns>
    Public Shared Function GetLineArcMiddlePoint(ByVal curve As Autodesk.Revit.DB.Curve) As Autodesk.Revit.DB.XYZ


        If curve Is Nothing Then Return Nothing

        ' With normalized set to True, the parameter runs from 0 at the start of the curve to 1 at
        ' its end, so 0.5 is half way through the curve's parameter range; for a line or circular
        ' arc this is the midpoint along its length.
        Return curve.Evaluate(0.5, True)


    End Function


    ''' <summary>
    ''' 判断线段是否在同一直线上
    ''' </summary>
    ''' <param name="line1"></param>
    ''' <param name="line2"></param>
    ''' <returns></returns>
    Public Shared Function IsOnSameLineOrArc(ByVal line1 As GraphicsBlock, ByVal line2 As GraphicsBlock) As Boolean
        ' Two polylines are compared through the infinite line through their end points, so two
        ' segments on one line count as the same even when they are far apart.
        If TypeOf line1 Is PolyLineBlock AndAlso TypeOf line2 Is PolyLineBlock Then
            Dim startPoint1 As New PointDouble
            Dim endPoint1 As New PointDouble
            line1.GetBegEndPoint(startPoint1, endPoint1)

            Dim startPoint2 As New PointDouble
            Dim endPoint2 As New PointDouble
            line2.GetBegEndPoint(startPoint2, endPoint2)

            Return IsOnSameLine(startPoint1, endPoint1, startPoint2, endPoint2)

        ElseIf TypeOf line1 Is ArcBlock AndAlso TypeOf line2 Is ArcBlock Then

            Dim originPoint1 As PointDouble = GetOriginPtByMbr(line1.DblMbr)
            Dim radius1 As Double = GetRadiusByMbr(line1.DblMbr)

            Dim originPoint2 As PointDouble = GetOriginPtByMbr(line2.DblMbr)
            Dim radius2 As Double = GetRadiusByMbr(line2.DblMbr)


            ' Two arcs match when their centres agree by IsSamePoint and their radii are exactly
            ' equal, with no tolerance; arcs on the same circle match even if they do not overlap.
            ' Mixed or other block types fall through to False.
            If IsSamePoint(originPoint1, originPoint2) AndAlso radius1 = radius2 Then
                Return True
            End If


        End If

        Return False


    End Function





    ''' <summary>
    ''' Parallel segments return False at once, including collinear ones that overlap. Otherwise p5
    ''' is where the two infinite lines meet, and the segments cross only when p5 lies inside the
    ''' bounding box of p1-p2 (PL) and inside that of p3-p4 (PH). For example, (0,0)-(10,10) and
    ''' (0,10)-(10,0) meet at (5,5), inside both boxes, so the result is True.
    ''' </summary>
    Public Shared Function IsTowSegmentIntersect(ByVal p1 As PointDouble, ByVal p2 As PointDouble, ByVal p3 As PointDouble, ByVal p4 As PointDouble) As Boolean
        If IsParallel(p1, p2, p3, p4) = True Then
            Return False
        Else
            Dim p5 As PointDouble = GetTowLineIntersecPt(p1, p2, p3, p4)
            If IsPtDblNothing(p5) Then
                Return False
            Else
                Dim PL As Boolean = False, PH As Boolean = False
                ' Coordinates are compared after CInt rounding, which gives about half a unit of
                ' slack: p5.X of 10.4 rounds to 10 and still passes for a segment ending at X =
                ' 10. A vertical segment with p1.X = p2.X takes the Else branch, where the equal
                ' bounds still hold.
                If p1.X < p2.X Then
                    If CInt(p1.X) <= CInt(p5.X) AndAlso CInt(p5.X) <= CInt(p2.X) Then
                        If p1.Y < p2.Y Then
                            If CInt(p1.Y) <= CInt(p5.Y) AndAlso CInt(p5.Y) <= CInt(p2.Y) Then
                                PL = True
                            Else
                                PL = False
                            End If
                        Else
                            If CInt(p2.Y) <= CInt(p5.Y) AndAlso CInt(p5.Y) <= CInt(p1.Y) Then
                                PL = True
                            Else
                                PL = False
                            End If
                        End If
                    Else
                        PL = False
                    End If
                Else
                    If CInt(p2.X) <= CInt(p5.X) AndAlso CInt(p5.X) <= CInt(p1.X) Then
                        If p1.Y < p2.Y Then
                            If CInt(p1.Y) <= CInt(p5.Y) AndAlso CInt(p5.Y) <= CInt(p2.Y) Then
                                PL = True
                            Else
                                PL = False
                            End If
                        Else
                            If CInt(p2.Y) <= CInt(p5.Y) AndAlso CInt(p5.Y) <= CInt(p1.Y) Then
                                PL = True
                            Else
                                PL = False
                            End If
                        End If
                    Else
                        PL = False
                    End If
                End If
                ' The same box test as for p1-p2, repeated for the second segment.
                If p3.X < p4.X Then
                    If CInt(p3.X) <= CInt(p5.X) AndAlso CInt(p5.X) <= CInt(p4.X) Then
                        If p3.Y < p4.Y Then
                            If CInt(p3.Y) <= CInt(p5.Y) AndAlso CInt(p5.Y) <= CInt(p4.Y) Then
                                PH = True
                            Else
                                PH = False
                            End If
                        Else
                            If CInt(p4.Y) <= CInt(p5.Y) AndAlso CInt(p5.Y) <= CInt(p3.Y) Then
                                PH = True
                            Else
                                PH = False
                            End If
                        End If
                    Else
                        PH = False
                    End If
                Else
                    If CInt(p4.X) <= CInt(p5.X) AndAlso CInt(p5.X) <= CInt(p3.X) Then
                        If p3.Y < p4.Y Then
                            If CInt(p3.Y) <= CInt(p5.Y) AndAlso CInt(p5.Y) <= CInt(p4.Y) Then
                                PH = True
                            Else
                                PH = False
                            End If
                        Else
                            If CInt(p4.Y) <= CInt(p5.Y) AndAlso CInt(p5.Y) <= CInt(p3.Y) Then
                                PH = True
                            Else
                                PH = False
                            End If
                        End If
                    Else
                        PH = False
                    End If
                End If
                If PL = True AndAlso PH = True Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' 获取srcObj与overObjs的并集
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="Obj1"></param>
    ''' <param name="overObjs"></param>
    ''' <param name="UnionObjs"></param>
    Public Shared Sub GetOverGraphy_Old(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, ByVal overObjs() As GraphicsBlock, ByRef UnionObjs() As UnionBlock)
        ' The ByRef result is cleared first, so a caller never sees results from an earlier call
        ' when this method returns early.
        UnionObjs = Nothing
        If Obj1 Is Nothing Or overObjs Is Nothing Then Return
        ''--添加判断，主线为圆时，直接执行相减
        If TypeOf Obj1 Is EllipseBlock Then
            ' The circle is rebuilt as two arcs, 0 to 180 and 180 to 360, joined in one
            ' UnionBlock, so that later steps get boundary pieces with end points instead of a
            ' closed curve.
            Dim originpoint As PointDouble = GetOriginPtByMbr(Obj1.DblMbr)
            Dim Radius As Double = GetRadiusByMbr(Obj1.DblMbr)
            Dim arcblocks(1) As ArcBlock
            arcblocks(0) = CType(ConstructGraphy(originpoint, Radius, 0, 180), ArcBlock)
            arcblocks(1) = CType(ConstructGraphy(originpoint, Radius, 180, 360), ArcBlock)

            Obj1 = CType(ConstructGraphy(Nothing, arcblocks), UnionBlock)
        End If
        Dim tmpblocks() As GraphicsBlock = Nothing
        For Each tmpobj As GraphicsBlock In overObjs

            ' tmpblocks grows by one slot per over object, and each object is stored after any
            ' EllipseBlock has been rebuilt the same way as Obj1.
            If tmpblocks Is Nothing Then
                ReDim tmpblocks(0)
            Else
                ReDim Preserve tmpblocks(tmpblocks.Length)
            End If
            If TypeOf tmpobj Is EllipseBlock Then
                Dim originpoint As PointDouble = GetOriginPtByMbr(tmpobj.DblMbr)
                Dim Radius As Double = GetRadiusByMbr(tmpobj.DblMbr)
                Dim arcblocks(1) As ArcBlock
                arcblocks(0) = CType(ConstructGraphy(originpoint, Radius, 0, 180), ArcBlock)
                arcblocks(1) = CType(ConstructGraphy(originpoint, Radius, 180, 360), ArcBlock)

                tmpobj = CType(ConstructGraphy(Nothing, arcblocks), UnionBlock)
            End If
            tmpblocks(tmpblocks.Length - 1) = tmpobj
        Next
        ' tmpblocks stays Nothing only when overObjs is an empty array.
        If tmpblocks Is Nothing Then Return
        Dim InputData As New GraphicsMathLib.GraphicsBlockDataClass

        For Each tmpobj As GraphicsBlock In tmpblocks
            InputData.DrawObj(tmpobj, 3)

        Next


        Dim ClassJ As Collection() = Nothing
        ''多个重叠的面  目前只是获取了所有的封闭区域 没有做面的判断
        ''bug：会获取到重合面的的封闭面。获取所有封闭区域的时候，先判断面是否重叠  暂时在cadcore没有添加重叠面，只是有面的覆盖，不是重叠
        Dim LS As New CloseClassNew
        LS.SetData(InputData.Tkeylist, InputData.BlockInfoDic)

        ' GetMaxCloseArea is asked for the largest closed areas formed by all the over objects
        ' together, and each one becomes a UnionBlock in unionobj.
        LS.GetMaxCloseArea(ClassJ, Nothing)

        Dim unionobj() As GraphicsBlock = Nothing
        If Not ClassJ Is Nothing Then
            For j As Integer = 0 To ClassJ.Length - 1
                ''用最大封闭区域构造面
                Dim resultAreaobj As UnionBlock = Nothing
                LS.UnionPsToUnion(ClassJ(j), resultAreaobj)

                If unionobj Is Nothing Then
                    ReDim unionobj(0)
                Else
                    ReDim Preserve unionobj(unionobj.Length)
                End If
                unionobj(unionobj.Length - 1) = resultAreaobj

            Next


        End If

        ClassJ = Nothing

        If Not unionobj Is Nothing Then
            ' Entering and then leaving the lock right away only waits until any other holder of
            ' threadLock has released it.
            Try
                Monitor.Enter(CadObj.threadLock)
            Catch ex As Exception
            Finally
                Monitor.Exit(CadObj.threadLock)
            End Try
            Dim tmpobjArr() As GraphicsBlock = Nothing
            For Each obj As GraphicsBlock In unionobj
                ' The call is qualified with OverlayClass, so it runs the library's GetOverGraphy
                ' rather than the overload in this class. Each resulting piece is cast to
                ' UnionBlock before it is appended, so any other block type would throw.
                OverlayClass.GetOverGraphy(CadObj, Obj1, obj, tmpobjArr)
                If tmpobjArr Is Nothing Then Continue For
                For Each tmpobj As GraphicsBlock In tmpobjArr
                    If UnionObjs Is Nothing Then
                        ReDim UnionObjs(0)
                    Else
                        ReDim Preserve UnionObjs(UnionObjs.Length)
                    End If
                    UnionObjs(UnionObjs.Length - 1) = CType(tmpobj, UnionBlock)
                Next
            Next
        End If

    End Sub

    Public Shared Sub GetOverGraphy(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, ByVal overObjs() As GraphicsBlock,
                                    ByRef UnionObjs() As UnionBlock)

        UnionObjs = Nothing
        ' Or evaluates both sides, which is harmless here because neither side can throw.
        If Obj1 Is Nothing Or overObjs Is Nothing Then Return
        ''--添加判断，主线为圆时，直接执行相减
        If TypeOf Obj1 Is EllipseBlock Then
            Dim originpoint As PointDouble = GetOriginPtByMbr(Obj1.DblMbr)
            Dim Radius As Double = GetRadiusByMbr(Obj1.DblMbr)
            Dim arcblocks(1) As ArcBlock
            arcblocks(0) = CType(ConstructGraphy(originpoint, Radius, 0, 180), ArcBlock)
            arcblocks(1) = CType(ConstructGraphy(originpoint, Radius, 180, 360), ArcBlock)

            Obj1 = CType(ConstructGraphy(Nothing, arcblocks), UnionBlock)

        End If

        Dim tmpblocks() As GraphicsBlock = Nothing

        For Each tmpobj As GraphicsBlock In overObjs

            If tmpblocks Is Nothing Then
                ReDim tmpblocks(0)
            Else
                ReDim Preserve tmpblocks(tmpblocks.Length)
            End If
            If TypeOf tmpobj Is EllipseBlock Then
                Dim originpoint As PointDouble = GetOriginPtByMbr(tmpobj.DblMbr)
                Dim Radius As Double = GetRadiusByMbr(tmpobj.DblMbr)
                Dim arcblocks(1) As ArcBlock
                arcblocks(0) = CType(ConstructGraphy(originpoint, Radius, 0, 180), ArcBlock)
                arcblocks(1) = CType(ConstructGraphy(originpoint, Radius, 180, 360), ArcBlock)

                tmpobj = CType(ConstructGraphy(Nothing, arcblocks), UnionBlock)
            End If
            tmpblocks(tmpblocks.Length - 1) = tmpobj
        Next
        If tmpblocks Is Nothing Then Exit Sub
        Dim sumpath1 As Drawing2D.GraphicsPath = Nothing

        ' Obj1 is turned into a GraphicsPath; if that fails there is nothing to test the over
        ' objects against, and the method ends with UnionObjs still Nothing.
        GraphyTransPath(Obj1, sumpath1)

        If sumpath1 Is Nothing Then Exit Sub


        ' As their types state, tmparc receives the PolyLineBlock pieces and tmppoly the ArcBlock
        ' pieces; the same holds for tplparc and tplpobj.
        Dim tmparc() As PolyLineBlock = Nothing

        Dim tmppoly() As ArcBlock = Nothing


        Dim layerMbr1 As MBRDoubleVar
        Dim tmpcol1 As Collection = Nothing

        ' The bounding rectangle and collection of Obj1 are computed once and reused for every
        ' over object.
        layerMbr1 = GetMbrByAreaObj(Obj1, tmpcol1)



        Dim inputData As New GraphicsBlockDataClass


        Dim objpath As Drawing2D.GraphicsPath = Nothing


        Dim tplparc() As PolyLineBlock = Nothing

        Dim tplpobj() As ArcBlock = Nothing

        Dim layerMbr3 As MBRDoubleVar
        Dim tmpcol3 As Collection = Nothing
        For Each tmpobj As GraphicsBlock In tmpblocks
            ' The previous object's path is disposed before a new one is built, so only the last
            ' path is still alive after the loop.
            If Not objpath Is Nothing Then objpath.Dispose() : objpath = Nothing
            GraphyTransPath(tmpobj, objpath)


            If objpath Is Nothing Then Continue For

            layerMbr3 = GetMbrByAreaObj(tmpobj, tmpcol3)

            ' GetOverLineArc runs in both directions: first with Obj1's boundary against the over
            ' object's path, then with the over object's boundary against Obj1's path, so pieces
            ' from both outlines enter inputData.
            GetOverLineArc(Obj1, layerMbr1, tmpcol1, tmpobj, layerMbr3, tmpcol3, objpath, tmparc, tmppoly, True)


            GetOverLineArc(tmpobj, layerMbr3, tmpcol3, Obj1, layerMbr1, tmpcol1, sumpath1, tplparc, tplpobj, True)

            ' An over object that yields no pieces in either direction adds nothing to inputData.
            If tmparc Is Nothing AndAlso tmppoly Is Nothing AndAlso tplparc Is Nothing AndAlso tplpobj Is Nothing Then Continue For

            inputData.DrawObj(CType(tmparc, GraphicsBlock()))
            inputData.DrawObj(CType(tmppoly, GraphicsBlock()))
            inputData.DrawObj(CType(tplparc, GraphicsBlock()))
            inputData.DrawObj(CType(tplpobj, GraphicsBlock()))
        Next


        Dim closeTool As New CloseClassNew
        closeTool.SetData(inputData.Tkeylist, inputData.BlockInfoDic)

        Dim classJ As Collection() = Nothing

        ' GetAllClose collects every closed loop formed by the pieces drawn from all over objects,
        ' and each loop becomes one UnionBlock in UnionObjs.
        closeTool.GetAllClose(classJ)

        If Not classJ Is Nothing Then

            For j As Integer = 0 To classJ.Length - 1

                Dim resultAreaobj As UnionBlock = Nothing
                closeTool.UnionPsToUnion(classJ(j), resultAreaobj)

                If UnionObjs Is Nothing Then
                    ReDim UnionObjs(0)
                Else
                    ReDim Preserve UnionObjs(UnionObjs.Length)
                End If
                UnionObjs(UnionObjs.Length - 1) = resultAreaobj
            Next


        End If



        ' Both paths are disposed here because no early exit after their creation skips this step.
        If Not sumpath1 Is Nothing Then
            sumpath1.Dispose()

            sumpath1 = Nothing
        End If

        If Not objpath Is Nothing Then
            objpath.Dispose()

            objpath = Nothing
        End If

        Try
            ' As above, the lock is only entered and left; an exception shows its message in a box
            ' instead of being raised.
            Monitor.Enter(CadObj.threadLock)
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Monitor.Exit(CadObj.threadLock)
        End Try

    End Sub


    ''' <summary>
    ''' 删除重复的线
    ''' </summary>
    ''' <param name="lineOjb1"></param>
    ''' <param name="lineObj2"></param>
    ''' <returns></returns>
    Public Shared Function DeleteRepeateLine(ByVal lineOjb1() As GraphicsBlock, ByVal lineObj2() As GraphicsBlock) As GraphicsBlock()


        ' Either list being Nothing returns Nothing, and so does a result where every line in
        ' lineObj2 is repeated.
        If lineOjb1 Is Nothing OrElse lineObj2 Is Nothing Then Return Nothing

        Dim tmpResult() As PolyLineBlock = Nothing

        Dim obj2StartPoint As New PointDouble
        Dim obj2EndPoint As New PointDouble

        ''先判断2的每个对象有没有与1的每个对象有一样的线段，如果有，则不需要加到结果集
        For Each obj2 As GraphicsBlock In lineObj2
            obj2.GetBegEndPoint(obj2StartPoint, obj2EndPoint)
            Dim repeate As Boolean = False

            Dim obj1StartPoint As New PointDouble
            Dim obj1EndPoint As New PointDouble

            For Each obj1 As GraphicsBlock In lineOjb1

                obj1.GetBegEndPoint(obj1StartPoint, obj1EndPoint)

                ' Two lines match when their end points agree in either direction, so (0,0)-(5,0)
                ' in lineObj2 is dropped when lineOjb1 holds (5,0)-(0,0).
                If (IsSamePoint(obj2StartPoint, obj1StartPoint) AndAlso IsSamePoint(obj2EndPoint, obj1EndPoint)) OrElse (IsSamePoint(obj2StartPoint, obj1EndPoint) AndAlso IsSamePoint(obj1StartPoint, obj2EndPoint)) Then
                    repeate = True
                    Exit For
                End If

            Next

            If repeate = False Then
                If tmpResult Is Nothing Then
                    ReDim tmpResult(0)
                Else
                    ReDim Preserve tmpResult(tmpResult.Length)
                End If
                ' Each kept element is cast to PolyLineBlock, so any other block type in lineObj2
                ' throws; the returned PolyLineBlock array is passed back as a GraphicsBlock
                ' array.
                tmpResult(tmpResult.Length - 1) = CType(obj2, PolyLineBlock)
            End If

        Next

        Return tmpResult

    End Function

    ''' <summary>
    ''' 删除重复的弧线
    ''' </summary>
    ''' <param name="arcOjb1"></param>
    ''' <param name="arcObj2"></param>
    ''' <returns></returns>
    Public Shared Function DeleteRepeateArc(ByVal arcOjb1() As GraphicsBlock, ByVal arcObj2() As GraphicsBlock) As GraphicsBlock()

        ' Like DeleteRepeateLine, only the elements of the second list are returned, and Nothing
        ' means either input was Nothing or nothing was left.
        If arcOjb1 Is Nothing OrElse arcObj2 Is Nothing Then Return Nothing

        Dim tmpResult() As ArcBlock = Nothing


        Dim radius As Double = 0
        Dim origintempPoint As New PointDouble
        Dim length As Double = 0
        Dim EndAng As Double = 0
        Dim startAng As Double = 0

        ''先判断2的每个对象有没有与1的每个对象有一样的弧线，如果有，则不需要加到结果集
        For Each obj2 As GraphicsBlock In arcObj2
            radius = GetRadiusByMbr(obj2.DblMbr)
            origintempPoint = GetOriginPtByMbr(obj2.DblMbr)
            length = obj2.CalcLen

            ' Taking 360 minus both stored angles does not change their differences, so the
            ' tolerance test below compares the stored angles themselves; 359.5 and 0.5 differ by
            ' 359 and do not match.
            EndAng = 360 - CType(obj2, ArcBlock).EndAng
            startAng = 360 - CType(obj2, ArcBlock).StartAng

            Dim repeate As Boolean = False


            Dim radiusTmp As Double = 0
            Dim origintempPointTmp As New PointDouble
            Dim lengthTmp As Double = 0
            Dim EndAngTmp As Double = 0
            Dim startAngTmp As Double = 0

            For Each obj1 As GraphicsBlock In arcOjb1
                radiusTmp = GetRadiusByMbr(obj1.DblMbr)
                origintempPointTmp = GetOriginPtByMbr(obj1.DblMbr)
                lengthTmp = obj1.CalcLen
                EndAngTmp = 360 - CType(obj1, ArcBlock).EndAng
                startAngTmp = 360 - CType(obj1, ArcBlock).StartAng

                ' Radius, arc length and both angles must each agree within 1 unit, and the
                ' centres by IsSamePoint. Start is compared with start and end with end, so the
                ' same arc stored in the opposite direction is not treated as a repeat.
                If Math.Abs(radius - radiusTmp) < 1 AndAlso IsSamePoint(origintempPointTmp, origintempPoint) AndAlso Math.Abs(lengthTmp - length) < 1 AndAlso Math.Abs(EndAngTmp - EndAng) < 1 AndAlso Math.Abs(startAngTmp - startAng) < 1 Then

                    repeate = True
                    Exit For
                End If

            Next

            If repeate = False Then
                If tmpResult Is Nothing Then
                    ReDim tmpResult(0)
                Else
                    ReDim Preserve tmpResult(tmpResult.Length)
                End If
                ' Each kept element is cast to ArcBlock, so a non-arc element in arcObj2 throws.
                tmpResult(tmpResult.Length - 1) = CType(obj2, ArcBlock)
            End If

        Next

        Return tmpResult

    End Function

    Public Shared Sub GetOverGraphyCutObjs(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, ByVal overObjs() As GraphicsBlock, ByRef unionObjs() As UnionBlock)
        ' Unlike GetOverGraphy, this method does not rebuild an EllipseBlock as half-arcs; both
        ' shapes go to the helpers as given.
        unionObjs = Nothing
        If Obj1 Is Nothing Or overObjs Is Nothing Then Return
        Dim NotOverObjs() As GraphicsBlock = Nothing
        Dim overLineObjs() As GraphicsBlock = Nothing
        Dim inputData As New GraphicsBlockDataClass


        For Each tmpobj As GraphicsBlock In overObjs
            ''---获取未重叠部分
            GetOverNotObj1Line(CadObj, Obj1, tmpobj, overLineObjs)
            GetNotOverObj1Line(CadObj, tmpobj, Obj1, NotOverObjs)
            If Not NotOverObjs Is Nothing Then
                inputData.DrawObj(NotOverObjs)
            End If
            If Not overLineObjs Is Nothing Then
                inputData.DrawObj(overLineObjs)
            End If

        Next

        Dim closeTool As New CloseClassNew
        closeTool.SetData(inputData.Tkeylist, inputData.BlockInfoDic)

        Dim classJ As Collection() = Nothing

        ' Closed loops are found across the lines of all over objects at once, not per object.
        closeTool.GetAllClose(classJ)

        ' With no loops, the lock is only waited for, and unionObjs stays Nothing.
        If classJ Is Nothing Then
            Monitor.Enter(CadObj.threadLock)
            Try

            Finally
                Monitor.Exit(CadObj.threadLock)
            End Try
            Exit Sub
        End If

        For j As Integer = 0 To classJ.Length - 1

            Dim resultAreaobj As UnionBlock = Nothing
            closeTool.UnionPsToUnion(classJ(j), resultAreaobj)

            If unionObjs Is Nothing Then
                ReDim unionObjs(0)
            Else
                ReDim Preserve unionObjs(unionObjs.Length)
            End If
            ' Each loop becomes one UnionBlock, in the order CloseClassNew returns them.
            unionObjs(unionObjs.Length - 1) = resultAreaobj
        Next

        Monitor.Enter(CadObj.threadLock)
        Try

        Finally
            Monitor.Exit(CadObj.threadLock)
        End Try

    End Sub
    ''' <summary>
    ''' 获取sourceGraphy与overObjs的差集
    ''' </summary>
    ''' <param name="cadObj"></param>
    ''' <param name="sourceGraphy"></param>
    ''' <param name="overObjs"></param>
    ''' <param name="notUnionObjs"></param>
    Public Shared Sub GetNotOverGraphy(ByVal cadObj As CadCore, ByVal sourceGraphy As GraphicsBlock, ByVal overObjs() As GraphicsBlock, ByRef notUnionObjs() As GraphicsBlock)


        Dim tmpUnion() As GraphicsBlock = Nothing
        ' The cut regions come from GetOverGraphyCutObjs and are filtered here.
        GetOverGraphyCutObjs(cadObj, sourceGraphy, overObjs, tmpUnion)

        ' With no regions, the result is replaced by a one-element array holding sourceGraphy
        ' itself, so the whole source counts as not overlapped.
        If tmpUnion Is Nothing Then
            ReDim notUnionObjs(0)
            notUnionObjs(0) = sourceGraphy
            Exit Sub
        End If

        For Each tmpObj As GraphicsBlock In tmpUnion
            Dim isOver = False
            For Each overObj As GraphicsBlock In overObjs

                ' A region is dropped as soon as IsOverGraphy1 matches it against any over object,
                ' and only regions that match none are kept.
                If IsOverGraphy1(tmpObj, overObj) Then
                    isOver = True
                    Exit For
                End If

            Next

            If isOver = False Then
                ' notUnionObjs is not cleared first, so kept regions are appended after anything
                ' the caller passed in; pass Nothing to get only this call's regions.
                If notUnionObjs Is Nothing Then
                    ReDim notUnionObjs(0)
                Else
                    ReDim Preserve notUnionObjs(notUnionObjs.Length)
                End If
                notUnionObjs(notUnionObjs.Length - 1) = tmpObj
            End If

        Next


    End Sub

    ''' <summary>
    ''' 获取sourceGraphy与overObjs的差集
    ''' </summary>
    ''' <param name="cadObj"></param>
    ''' <param name="sourceGraphy"></param>
    ''' <param name="overObjs"></param>
    ''' <param name="notUnionObjs"></param>
    Public Shared Sub GetNotOverGraphy1(ByVal cadObj As CadCore, ByVal sourceGraphy As GraphicsBlock, ByVal overObjs() As GraphicsBlock, ByRef notUnionObjs() As GraphicsBlock)

        Dim tmpUnion() As GraphicsBlock = Nothing
        ' Same filtering as GetNotOverGraphy, with one difference: when there are no regions, the
        ' method returns without adding sourceGraphy, and notUnionObjs is left as passed in.
        GetOverGraphyCutObjs(cadObj, sourceGraphy, overObjs, tmpUnion)

        If tmpUnion Is Nothing Then Exit Sub

        For Each tmpObj As GraphicsBlock In tmpUnion
            Dim isOver = False
            For Each overObj As GraphicsBlock In overObjs

                If IsOverGraphy1(tmpObj, overObj) Then
                    isOver = True
                    Exit For
                End If

            Next

            If isOver = False Then
                ' As in GetNotOverGraphy, regions are appended to the caller's array without
                ' clearing it first.
                If notUnionObjs Is Nothing Then
                    ReDim notUnionObjs(0)
                Else
                    ReDim Preserve notUnionObjs(notUnionObjs.Length)
                End If
                notUnionObjs(notUnionObjs.Length - 1) = tmpObj
            End If

        Next


    End Sub



End Class
