' Runs a Revit external command that passes a gate check, stores the current application objects
' in shared PubModule fields, and opens the single-object calculation dockable pane when something
' is selected. The same class also holds geometry helpers for offsetting closed outlines.
' GetExtendGraphy works on GraphicsBlock area objects: it moves each edge sideways, then rebuilds
' the corners from where neighbouring edges meet. ScaleCurves does the same for a Revit
' CurveArray, with arcs changed by radius, and hands the result to PruneCurves to rejoin the
' pieces and drop overlapping loops. ShowTime finds closed polygons formed by two selected
' elements and times the work.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports RevitLib
Imports Func
Imports LockClass
Imports CptLib
Imports RevitGeometryLib
Imports CadLib
Imports ElevationLib
Imports ComponentLib
Imports BaseControlLib
Imports CadLib.CadPub
Imports GraphicsMathLib
Imports Graphics2DLib
Imports System.Windows.Forms
Imports AdWindows
Imports ComponentLib.ComponentPub
Imports System.Diagnostics
Imports RevitCXConversionLib
''' <summary>
''' Manual transaction mode means the command must open its own transactions for any model change,
''' as UnJoinGeometry does.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class RoomCalc
    Implements IExternalCommand

    ''' <summary>
    ''' 命令入口
    ''' </summary>
    ''' <param name="commandData"></param>
    ''' <param name="message"></param>
    ''' <param name="elements"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' If CheckDog returns False, the command ends with Failed before any shared state is
        ' touched.
        If False = WELSAVIOLockClass.CheckDog Then
            Return Result.Failed
        End If

        '将所有用到的对象赋值给用户模型
        '给全局变量赋值

        LogTextClass.WriteLogText("是否允许")


        Dim m_app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim m_doc As Autodesk.Revit.DB.Document = commandData.Application.ActiveUIDocument.Document
        Dim m_uiApp As UIApplication = commandData.Application

        ' Later code reads these shared PubModule fields, so they are set from the active document
        ' before initialisation and before the pane is shown.
        PubModule.m_doc = m_doc
        PubModule.m_app = m_app
        PubModule.m_commandData = commandData
        PubModule.m_uiApp = commandData.Application
        Dim Init As New Init
        Init.InitData(m_doc)
        ' When IsExistFloor returns False for the project level list, the user is asked through
        ' Prompt. A False answer aborts with Failed before any calculation flag is set.
        If Elevation.IsExistFloor(m_doc, PubModule.listProjectLevel) = False Then
            Dim prompt As New Prompt
            If prompt.ShowUnDiviseFloorMessage() = False Then
                Return Result.Failed
            End If
        End If

        ' The flags are set before the pane opens, marking this as a single-object room
        ' calculation with caption calculation off.
        PubModule.isClickSingleRoomCalcCmd = True
        PubModule.isClickSingleCalcCmd = True
        PubModule.isCaptionCalc = False
        ' With an empty selection the user only sees an error box, but the command still returns
        ' Succeeded.
        If m_uiApp.ActiveUIDocument.Selection.GetElementIds.Count > 0 Then
            ShowSingleCalcDockPane(m_uiApp)
        Else
            MsgBox("请选择要计算的对象！", vbOKOnly, "错误")
        End If
        Return Result.Succeeded

    End Function

    ''' <summary>
    ''' This is a timing routine. It reads selection ids 0 and 1 directly, so it needs at least two
    ''' selected elements. Each element's graphic is split into line objects and fed to
    ''' GraphicsBlockDataClass. Closed loops are then found, and their areas are reported together
    ''' with the elapsed milliseconds.
    ''' </summary>
    Private Sub ShowTime(ByVal commandData As ExternalCommandData, ByVal app As Autodesk.Revit.ApplicationServices.Application)
        Dim stw As New Stopwatch
        stw.Start()
        Dim BlockDataClass As New GraphicsBlockDataClass
        Dim el As Element = PubModule.m_doc.GetElement(commandData.Application.ActiveUIDocument.Selection.GetElementIds(0))
        '通过元素获取图形对象
        Dim g As GraphicsBlock = Nothing
        Graphics2D.GetGraphy(PubModule.m_doc, app, el, g)
        If g IsNot Nothing Then
            Dim gs = CalcTransform.TransAreaobjToLineObj(g)
            For Each item In gs
                If TypeOf item Is PolyLineBlock Then
                    ' Only the first two points of each polyline are used, so each one counts as a
                    ' single segment tagged with its element id. Items that are not polylines are
                    ' skipped.
                    BlockDataClass.DrawLine(TryCast(item, PolyLineBlock).ps(0), TryCast(item, PolyLineBlock).ps(1), el.Id.IntegerValue)
                End If

            Next
        End If

        Dim el2 As Element = PubModule.m_doc.GetElement(commandData.Application.ActiveUIDocument.Selection.GetElementIds(1))
        '通过元素获取图形对象
        Dim g2 As GraphicsBlock = Nothing
        Graphics2D.GetGraphy(PubModule.m_doc, app, el2, g2)
        If g2 IsNot Nothing Then
            Dim gs = CalcTransform.TransAreaobjToLineObj(g2)
            For Each item In gs
                If TypeOf item Is PolyLineBlock Then
                    BlockDataClass.DrawLine(TryCast(item, PolyLineBlock).ps(0), TryCast(item, PolyLineBlock).ps(1), el2.Id.IntegerValue)
                End If

            Next
        End If


        Dim CClass As New CloseClassNew
        '字符串多边形的数组集合,
        Dim strs() As Collection = Nothing
        ' Duplicate segments are removed before the keys and block data are handed to
        ' CloseClassNew, which then collects every closed string polygon into strs.
        BlockDataClass.DelSameObj()
        CClass.SetData(BlockDataClass.Tkeylist, BlockDataClass.BlockInfoDic)
        CClass.GetAllClose(strs)
        If strs Is Nothing Then
            Return
        End If
        Dim message = String.Empty
        Dim iSEqNum = 0
        If Not strs Is Nothing Then
            For i As Integer = 0 To strs.Length - 1

                Dim UnionBlock As UnionBlock = Nothing
                '获取单个字符串多边形, 并且对字符串多边形排序
                CClass.UnionPsToUnion(strs(i), UnionBlock)

                ' A loop that fails to union is skipped without using up a number, so the labels
                ' stay consecutive. For example, if loop 1 of loops 0, 1, 2 fails, the others are
                ' labelled 1 and 2.
                If UnionBlock Is Nothing Then Continue For
                iSEqNum = iSEqNum + 1
                message = message & iSEqNum.ToString() & "号多边形面积：" & UnionBlock.CalcArea().ToString() & vbCrLf

            Next
        End If
        stw.Stop()
        MsgBox(message & vbCrLf & stw.ElapsedMilliseconds.ToString)
    End Sub

    ''' <summary>
    ''' Builds an offset of an area graphic by extendLen. The graphic is first unioned and split
    ''' into edges. With two or fewer edges, the work goes to LayerObjectClass.GetExtenGraphy.
    ''' Otherwise each edge is moved, extended and re-cornered here. Returns Nothing when the union
    ''' fails.
    ''' </summary>
    Public Shared Function GetExtendGraphy(obj As GraphicsBlock, extendLen As Double, Optional inFlag As Boolean = False) As GraphicsBlock
        Dim uniongraphy As GraphicsBlock = Nothing
        LayerObjectClass.UionObjToUnion(obj, uniongraphy)
        If uniongraphy Is Nothing Then Return uniongraphy

        Dim unionOBJs = RevitCXConversionLib.TransformGraphy.TransAreaobjToLineObj(uniongraphy)
        Dim extendObj As GraphicsBlock = Nothing
        If unionOBJs.Count <= 2 Then

            LayerObjectClass.GetExtenGraphy(GraphicsMathLib.PubModule.CadObj, obj, extendLen, extendObj, inFlag)
            Return extendObj
        End If

        Dim ples() As PolyLineBlock = Nothing
        Dim arcs() As ArcBlock = Nothing

        ' unionOBJs is a 1-based Collection. The last edge pairs with item 1, so the outline is
        ' treated as closed.
        For i As Integer = 1 To unionOBJs.Count
            Dim ObjBlock As GraphicsBlock = unionOBJs.Item(i)
            Dim nextBlock As GraphicsBlock = Nothing
            If i + 1 <= unionOBJs.Count Then
                nextBlock = unionOBJs.Item(i + 1)

            Else
                nextBlock = unionOBJs.Item(1)
            End If

            Dim movedObj As GraphicsBlock = Nothing
            Dim angle As Double = 0

            If TypeOf ObjBlock Is PolyLineBlock Then
                Dim pl0 As New PointDouble
                Dim pl1 As New PointDouble
                ObjBlock.GetBegEndPoint(pl0, pl1)
                Dim pn0 As New PointDouble
                Dim pn1 As New PointDouble
                nextBlock.GetBegEndPoint(pn0, pn1)
                Dim unionObj As GraphicsBlock = Nothing
                Dim offsetPt As New PointDouble
                Dim bpo As New PointDouble
                ' The endpoint the edge shares with the next edge is found. unionObj joins the two
                ' far ends, and bpo is the next edge's far end. If no endpoint is shared, unionObj
                ' stays Nothing and this edge is left out of the result.
                If ComponentMath.IsSamePoint(pl0, pn0) = True Then
                    unionObj = LayerObjectClass.ConstructGraphy(pl1, pn1)
                    bpo = pn1
                ElseIf ComponentMath.IsSamePoint(pl0, pn1) = True Then
                    unionObj = LayerObjectClass.ConstructGraphy(pl1, pn0)
                    bpo = pn0
                ElseIf ComponentMath.IsSamePoint(pl1, pn0) = True Then
                    unionObj = LayerObjectClass.ConstructGraphy(pl0, pn1)
                    bpo = pn1
                ElseIf ComponentMath.IsSamePoint(pl1, pn1) = True Then
                    unionObj = LayerObjectClass.ConstructGraphy(pl0, pn0)
                    bpo = pn0
                End If
                If unionObj Is Nothing Then Continue For
                ' The move direction runs between bpo and the point NormalLineInterSect gives on
                ' this edge. It is flipped depending on whether the chord unionObj lies over the
                ' original area. Edges that are not polylines keep angle 0.
                offsetPt = ComponentMath.NormalLineInterSect(bpo, pl0, pl1)
                If OverlayClass.IsLineOverAreaGraphy(unionObj, obj) = True Then
                    angle = ComponentMath.GetLineAngle(offsetPt, bpo)
                Else
                    angle = ComponentMath.GetLineAngle(bpo, offsetPt)
                End If
            End If

            ' The edge is moved by extendLen at the chosen angle, then lengthened by extendLen so
            ' that neighbouring moved edges still cross.
            LayerObjectClass.GetMoveObj(ObjBlock, extendLen, angle, movedObj)
            If movedObj Is Nothing Then Continue For
            Dim eOBj As GraphicsBlock = LayerObjectClass.GetExtendLineArc(movedObj, extendLen)
            If eOBj Is Nothing Then Continue For
            If TypeOf eOBj Is ArcBlock Then
                ' The array grows by one slot per item, and the new item goes in the last slot.
                If arcs Is Nothing Then ReDim arcs(0) Else ReDim Preserve arcs(arcs.Length)
                arcs(arcs.Length - 1) = CType(eOBj, ArcBlock)
            ElseIf TypeOf eOBj Is PolyLineBlock Then
                If ples Is Nothing Then ReDim ples(0) Else ReDim Preserve ples(ples.Length)
                ples(ples.Length - 1) = CType(eOBj, PolyLineBlock)
            End If
        Next


        Dim pl0s As PolyLineBlock() = Nothing
        If Not ples Is Nothing Then
            ' Corners are rebuilt only when more than two moved lines exist. Otherwise pl0s stays
            ' Nothing and is passed as such to ConstructAreaGraphy.
            If ples.Length > 2 Then
                For i = 0 To ples.Length - 1
                    Dim item As PolyLineBlock = ples(i)
                    Dim boItem As GraphicsBlock = Nothing
                    If i = 0 Then
                        boItem = ples(ples.Length - 1)
                    Else
                        boItem = ples(i - 1)
                    End If

                    Dim aoItem As GraphicsBlock = Nothing
                    If i + 1 <= ples.Length - 1 Then
                        aoItem = ples(i + 1)
                    Else
                        aoItem = ples(0)
                    End If
                    Dim al0 = New PointDouble
                    Dim al1 = New PointDouble
                    item.GetBegEndPoint(al0, al1)
                    Dim bl0 = New PointDouble
                    Dim bl1 = New PointDouble
                    boItem.GetBegEndPoint(bl0, bl1)
                    Dim cl0 = New PointDouble
                    Dim cl1 = New PointDouble
                    aoItem.GetBegEndPoint(cl0, cl1)


                    ' Each new edge runs from its crossing with the previous line to its crossing
                    ' with the next one, cyclically. For a 10 by 10 square whose sides all moved
                    ' outward by 1, the corners come out at (-1,-1), (11,-1), (11,11) and (-1,11).
                    ' An edge is kept only when both crossings exist.
                    Dim inSect1 As PointDouble = ComponentMath.GetTowLineIntersecPt(al0, al1, bl0, bl1)
                    Dim inSect2 As PointDouble = ComponentMath.GetTowLineIntersecPt(al0, al1, cl0, cl1)

                    If ComponentMath.IsPtDblNothing(inSect1) = False AndAlso ComponentMath.IsPtDblNothing(inSect2) = False Then
                        Dim segObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(inSect1, inSect2)
                        If Not segObj Is Nothing Then
                            If pl0s Is Nothing Then ReDim pl0s(0) Else ReDim Preserve pl0s(pl0s.Length)
                            pl0s(pl0s.Length - 1) = CType(segObj, PolyLineBlock)
                        End If

                    End If

                Next
            End If

        End If

        Return LayerObjectClass.ConstructAreaGraphy(pl0s, Nothing)
    End Function
    ''' <summary>
    ''' Offsets every curve of a closed loop by outLength. Lines are shifted sideways and arcs
    ''' change radius. The pieces are then trimmed and rejoined by PruneCurves. An outLength below
    ''' 0.001 in size returns the input array itself. Curves that are neither Line nor Arc are
    ''' dropped.
    ''' </summary>
    Public Shared Function ScaleCurves(ByVal curves As CurveArray, ByVal outLength As Double, _
                                   Optional ByVal bSN As Boolean = False) As CurveArray
        If Math.Abs(outLength) < 0.001 Then Return curves

        Dim newCurveArray As New CurveArray
        For index As Integer = 0 To curves.Size - 1
            Dim tmpCurve As Curve = curves.Item(index)
            Dim curDirCurve As Curve = Nothing
            If index = curves.Size - 1 Then
                curDirCurve = curves.Item(0)
            Else
                curDirCurve = curves.Item(index + 1)
            End If
            '延伸长度
            Dim tmpLength = Math.Abs(outLength * 11.5)
            Dim scaledCurve As Curve = Nothing
            '先延伸边
            Dim extndTmp As Curve = ComponentLib.GeometryMath.ExtendCurve(tmpCurve, tmpLength, 2, -9999)

            If TypeOf extndTmp Is Line Then '如果被延伸曲线为直线
                Dim tmpLine As Line = Line.CreateBound(tmpCurve.GetEndPoint(1), tmpCurve.GetEndPoint(0)) '找到被延伸线的方向向量
                Dim curDirLine As Line = Line.CreateBound(curDirCurve.GetEndPoint(0), curDirCurve.GetEndPoint(1)) '找到从该线开始的方向向量
                '找到curveArray中，处于curve终点右手侧的边
                Dim c As New XYZ(0, 0, -1) '方向向量a转向b，根据右手定则，垂直x-y平面向下为负Z轴
                ' This is the angle from the reversed current direction to the next curve's
                ' direction, measured about -Z. It decides which side of the current line the next
                ' curve lies on.
                Dim angle = tmpLine.Direction.AngleOnPlaneTo(curDirLine.Direction, c) '向量A到B的角度
                Dim PointCenter As XYZ = ComponentLib.GeometryMath.GetCenterPtForCurve(curDirCurve)
                '临时计算，在计算边不延长时求垂足会偏离，所以用一个很长的假想线代替
                Dim se As Double = tmpCurve.GetEndParameter(0)
                Dim ee As Double = tmpCurve.GetEndParameter(1)
                ' Unbinding lets Project drop a perpendicular even when the next curve's centre
                ' point lies past the segment ends. MakeBound with the saved parameters restores
                ' the original extent afterwards.
                tmpCurve.MakeUnbound()
                Dim result As IntersectionResult = tmpCurve.Project(PointCenter) '作垂线 
                Dim PointC As New XYZ()
                ' c is fixed at -Z, so the first branch applies. An angle up to π (within 0.001)
                ' takes the vector from the foot to the centre point, and larger angles take its
                ' reverse.
                If c.Z < 0 Then '逆时针方向为负
                    If angle <= Math.PI OrElse Math.Abs(angle - Math.PI) < 0.001 Then
                        PointC = PointCenter - result.XYZPoint
                    Else
                        PointC = result.XYZPoint - PointCenter
                    End If
                Else
                    If angle <= Math.PI OrElse Math.Abs(angle - Math.PI) < 0.001 Then
                        PointC = result.XYZPoint - PointCenter
                    Else
                        PointC = PointCenter - result.XYZPoint
                    End If
                End If

                PointC = PointC.Normalize()

                tmpCurve.MakeBound(se, ee)
                ' Both ends of the extended line are moved by the unit side vector times
                ' outLength, so a negative outLength moves it the other way.
                Dim dis As XYZ = PointC * outLength
                scaledCurve = ComponentLib.GeometryClass.CreateLine(extndTmp.GetEndPoint(0) + dis, extndTmp.GetEndPoint(1) + dis)
            ElseIf TypeOf extndTmp Is Arc Then '如果被延伸曲线为圆弧

                ' For arcs, the chord is rotated 90° about Z and negated unless bSN. It is then
                ' compared with the vector from the arc centre to the arc's centre point. An angle
                ' above 90° sets coeff to -1.
                Dim normalV As XYZ = tmpCurve.GetEndPoint(1) - tmpCurve.GetEndPoint(0) '开始点指向结束点的向量
                normalV = RevitGeometryLib.MeMatrix.MatrixRotationOnZ(normalV, Math.PI / 2) '方向向量与X轴正方向旋转90度
                normalV = normalV.Normalize() '单位化
                If Not bSN Then normalV = -normalV '如果是负值 则反向
                Dim normalV2 As XYZ = ComponentLib.GeometryMath.GetCenterPtForCurve(extndTmp) - CType(extndTmp, Arc).Center
                Dim coeff As Integer = 1
                Dim checkArc As Double = normalV.AngleTo(normalV2)
                If checkArc > Math.PI / 2 Then coeff = -1

                ' An arc spanning more than π has its midpoint on the far side of the chord, so
                ' coeff is flipped again.
                If Math.Abs(extndTmp.GetEndParameter(1) - extndTmp.GetEndParameter(0)) > Math.PI Then coeff = -coeff

                Dim tmpArc As Arc = CType(extndTmp, Arc)
                ' Same centre, parameters and axes, with a new radius. For example, radius 5 with
                ' outLength 1 and coeff -1 gives radius 4.
                scaledCurve = Arc.Create(tmpArc.Center, tmpArc.Radius + coeff * outLength, _
                 tmpArc.GetEndParameter(0), tmpArc.GetEndParameter(1), tmpArc.XDirection, tmpArc.YDirection)
            End If
            If Not scaledCurve Is Nothing Then newCurveArray.Append(scaledCurve)
        Next
        Return PruneCurves(newCurveArray, curves, True)

    End Function

    ''' <summary>
    ''' First pass: for each cyclic pair of offset curves, one join point goes into pts. With no
    ''' intersection data, a Disjoint pair gives the midpoint of the gap. Otherwise both touching
    ''' ends are kept, and the second one's index is recorded in peds. One intersection is used as
    ''' it is. With two, the one nearer the current curve's end wins.
    ''' </summary>
    Private Shared Function PruneCurves(ByVal sCurves As CurveArray, ByVal Curves As CurveArray, Optional ByVal bAdjust As Boolean = True) As CurveArray
        Dim pts As New List(Of XYZ)
        Dim peds As New List(Of Integer)
        For index As Integer = 0 To sCurves.Size - 1
            Dim tmpCurve As Curve = sCurves.Item(index)
            Dim curDirCurveIndex As Integer = -1
            Dim curDirCurve As Curve = Nothing
            If index = sCurves.Size - 1 Then
                curDirCurveIndex = 0
                curDirCurve = sCurves.Item(curDirCurveIndex)
            Else
                curDirCurveIndex = index + 1
                curDirCurve = sCurves.Item(curDirCurveIndex)
            End If

            Dim intResultArray As IntersectionResultArray = Nothing '获取曲线相交的信息
            Dim pt As XYZ = Nothing
            Dim pt2 As XYZ = Nothing
            Dim scr As SetComparisonResult = tmpCurve.Intersect(curDirCurve, intResultArray) '获取相交的结果

            '四种可能，分别为不相交Disjoint、相交Intersection、一个曲线包含在另一个曲线中Subset
            '第一种、第三种情况，intResultArray为Nothing 第二种 为1和2
            If intResultArray Is Nothing Then '如果没有相交点.
                If scr = SetComparisonResult.Disjoint Then
                    pt = (sCurves(index).GetEndPoint(1) + sCurves(curDirCurveIndex).GetEndPoint(0)) / 2
                Else
                    pt = sCurves(index).GetEndPoint(1)
                    pt2 = sCurves(curDirCurveIndex).GetEndPoint(0)
                End If

            ElseIf intResultArray.Size = 1 Then
                '如果只有一个交点，那么切割后的其中一边将完全不存在
                '原始边是直线，计算出的另一边也是直线
                '原始边是圆弧，计算出的另一边也可能是圆弧 
                '这种情况是curDirCurve包含的tmpCurve的一部分
                pt = intResultArray.Item(0).XYZPoint
            ElseIf intResultArray.Size = 2 Then
                '如果有两个相交点，那么需要舍去其中一段
                '这种情况是与曲线tmpCurve存在两个交点，根据距离这两个点的距离远近确立需要保留的点
                Dim to1 As XYZ = tmpCurve.GetEndPoint(1)
                '那个点距离最远，就舍弃那一条
                If to1.DistanceTo(intResultArray(0).XYZPoint) < to1.DistanceTo(intResultArray(1).XYZPoint) Then
                    pt = intResultArray(0).XYZPoint
                Else
                    pt = intResultArray(1).XYZPoint
                End If
            End If
            pts.Add(pt)
            If Not pt2 Is Nothing Then
                pts.Add(pt2)
                peds.Add(pts.Count - 1)
            End If
        Next

        '组合线段
        Dim newCurves As New CurveArray
        Dim newPeds As New List(Of Integer)
        Dim curveIndex As Integer = 0
        ' Second pass: each non-peds point closes one curve that starts at the previous point,
        ' with index 0 linking from the last point. curveIndex advances only here, which keeps it
        ' aligned with sCurves even though pts can hold extra peds points.
        For index As Integer = 0 To pts.Count - 1
            If Not peds.Contains(index) Then
                Dim curve As Curve = Nothing
                Dim basePoint As XYZ = pts(index)
                Dim linkPoint As XYZ = Nothing
                If index = 0 Then
                    linkPoint = pts(pts.Count - 1)
                Else
                    linkPoint = pts(index - 1)
                End If
                '添加曲线
                Dim baseCurve As Curve = sCurves(curveIndex)
                curveIndex += 1
                If TypeOf baseCurve Is Line Then
                    curve = ComponentLib.GeometryClass.CreateLine(linkPoint, basePoint)
                ElseIf TypeOf baseCurve Is Arc Then
                    Dim centerPoint As XYZ = ComponentLib.GeometryMath.GetCenterPtForCurve(baseCurve)
                    ' The value GetCenterPtForCurve gives for the source arc is passed as the
                    ' point the new arc must pass through between the two join points.
                    curve = Arc.Create(linkPoint, basePoint, centerPoint)
                End If
                If Not curve Is Nothing Then newCurves.Append(curve)

                '记录缩小至0的边
                If curve Is Nothing Then
                    newPeds.Add(newCurves.Size - 1)
                Else
                    '记录已经合并过的边
                    Dim v1 As XYZ = baseCurve.GetEndPoint(1) - baseCurve.GetEndPoint(0)
                    Dim v2 As XYZ = curve.GetEndPoint(1) - curve.GetEndPoint(0)
                    If ComponentLib.GeometryMath.double_equals(v1.AngleTo(v2), Math.PI) Then '反向二者是夹角为180度，约等于
                        newPeds.Add(newCurves.Size - 1)
                    End If


                End If

            End If
        Next
        ' Overlap cleanup: each curve is tested against every curve that is not its cyclic
        ' neighbour. On the first Overlap, the loop is split into two cyclic runs between the pair
        ' and the longer run is kept. With 6 curves where 1 overlaps 4, the runs are 1,2,3,4 and
        ' 4,5,0,1. The kept run is pruned again, recursively, until no overlap remains.
        If 1 = 1 Then
            '清理重叠
            Dim isOk = True
            Dim finalCurveArrat As New CurveArray

            For index As Integer = 0 To newCurves.Size - 1
                Dim tmpCurve As Curve = newCurves.Item(index)
                If tmpCurve Is Nothing Then Continue For
                Dim endIndex As Integer = 0
                For otherIndex As Integer = 0 To newCurves.Size - 1
                    '两个移位
                    If otherIndex = index + 1 OrElse otherIndex = index - 1 Then

                    ElseIf index = 0 AndAlso otherIndex = newCurves.Size - 1 Then

                    ElseIf index = newCurves.Size - 1 AndAlso otherIndex = 0 Then

                    Else
                        Dim other As Curve = newCurves.Item(otherIndex)
                        If other Is Nothing Then Continue For
                        Dim result As IntersectionResultArray = Nothing
                        If tmpCurve.Intersect(other, result) = SetComparisonResult.Overlap Then
                            isOk = False
                            endIndex = 0
                            Dim clb1 = New CurveArray
                            Dim clb2 = New CurveArray
                            Dim l1 As Double = 0
                            Dim l2 As Double = 0
                            ' When the run must wrap past the last curve, endIndex is raised by
                            ' Size. ctem then brings each index back into range.
                            If index > otherIndex Then
                                endIndex = newCurves.Size + otherIndex
                            Else
                                endIndex = otherIndex
                            End If
                            For i = index To endIndex
                                Dim ctem = i
                                If ctem >= newCurves.Size Then ctem -= newCurves.Size
                                clb1.Append(newCurves.Item(ctem))
                                l1 += newCurves.Item(ctem).Length
                            Next

                            If otherIndex > index Then
                                endIndex = newCurves.Size + index
                            Else
                                endIndex = index
                            End If
                            For i = otherIndex To endIndex
                                Dim ctem = i
                                If ctem >= newCurves.Size Then ctem -= newCurves.Size
                                clb2.Append(newCurves.Item(ctem))
                                l2 += newCurves.Item(ctem).Length
                            Next
                            If l1 > l2 Then
                                finalCurveArrat = clb1
                            Else
                                finalCurveArrat = clb2
                            End If
                            Exit For
                        End If
                    End If
                Next
                If isOk = False Then Exit For
            Next
            If isOk = False Then
                newCurves = PruneCurves(finalCurveArrat, finalCurveArrat)
            End If

        End If
        Return newCurves
    End Function
    ''' <summary>
    ''' 显示大屏幕的单体计算视图菜单界面
    ''' </summary>
    Private Sub ShowSingleCalcDockPane(ByVal uiApp As UIApplication)

        ' This GUID must match the one under which the dockable pane was registered, or
        ' GetDockablePane cannot find the pane.
        Dim id As New Guid("FFF8847C-DF43-43e0-AD91-3AED72793DFF")
        Dim dockableID As DockablePaneId = New DockablePaneId(id)
        Dim dockablePane As DockablePane = uiApp.GetDockablePane(dockableID)
        dockablePane.Show()

    End Sub

    ''' <summary>
    ''' 是否选择的范围空
    ''' </summary>
    ''' <param name="listElem"></param>
    ''' <param name="retriveElem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsCalcElemNothing(ByVal listElem As List(Of Element), ByRef retriveElem As Element) As Boolean
        ' Returns True for a null or empty list, or when the first element is Nothing. Otherwise
        ' the first element comes back through retriveElem. On an empty list, retriveElem is left
        ' unchanged.
        If listElem Is Nothing OrElse listElem.Count = 0 Then
            Return True
        End If
        For Each elem As Element In listElem
            retriveElem = elem
            Exit For
        Next
        If retriveElem Is Nothing Then
            Return True
        End If
        Return False
    End Function

    Private Sub ShowSingleCalcForm(ByVal result As Collection, ByVal ZDYResult As Collection)
    End Sub

    Private Sub UnJoinGeometry(ByVal doc As Document, ByVal curElem As Element)
        ' The unjoin runs in its own transaction because the command uses manual transaction mode.
        ' Any exception rolls it back and is swallowed, so the caller gets no error.
        Dim tran As New Transaction(doc, "反连接")
        tran.Start()
        Try
            RevitLib.RevitVersionClass.UnjoinGeometry(doc, curElem)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try
    End Sub

    ' <summary>  
    ' 判断点的位置  
    ' </summary>  
    ' <returns></returns>  
    Public Function JudgePtOrientation(ByVal linePt0 As PointDouble, ByVal linePt1 As PointDouble, ByVal pt As PointDouble) As String
        ' oValue is the signed implicit-line value of pt against the line from linePt0 to linePt1.
        ' For line (0,0) to (1,0) and point (0,1), it is 0 + 1·1 + 0 − 0 = 1, positive for a point
        ' left of the direction. A size under 0.0001 counts as on the line.
        Dim oValue As Double = (linePt0.Y - linePt1.Y) * pt.X + _
                            (linePt1.X - linePt0.X) * pt.Y + _
                            linePt0.X * linePt1.Y - linePt1.X * linePt0.Y
        Dim ptDes As String = String.Empty
        If (Math.Abs(oValue) < 0.0001) Then
            ptDes = ""
        ElseIf (oValue < 0) Then
            ptDes = ""
        ElseIf (oValue > 0) Then
            ptDes = ""

        End If
        Return ptDes
    End Function
End Class
