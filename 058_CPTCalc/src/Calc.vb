Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices
Imports LockClass
Imports Func
Imports GraphicsMathLib
Imports RevitCXConversionLib
Imports ComponentLib
Imports RevitGeometryLib
Imports RevitLib

''' <summary>
''' Manual transaction mode means the command must open its own transactions, as UnJoinGeometry
''' does. Manual regeneration means the model is not regenerated automatically after each change.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
<Regeneration(RegenerationOption.Manual)> _
Public Class Calc
    Implements IExternalCommand
    ''' <summary>
    ''' The command runs these steps in order: dongle check, logging, storing the shared fields,
    ''' finding the active ribbon tab, initialisation, the floor check, the mode flags, then the
    ''' dock pane. It returns Failed when the dongle check fails or the user declines the floor
    ''' prompt. Otherwise it reaches Succeeded, including when nothing is selected.
    ''' </summary>
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        '-------------------用户权限检查------------------------
        If WELSAVIOLockClass.CheckDog Then
        Else
            Return Result.Failed
        End If
        '------------------------------------------------------
        LogTextClass.WriteLogText(ConstStr.txtStartCalc)
        Dim app As Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uiApp As UIApplication = commandData.Application

        '定义全局变量
        m_doc = doc
        m_app = app
        m_commandData = commandData
        m_uiApp = commandData.Application

        ' Every tab is visited with no early exit, so if several report IsActive the last one
        ' wins. If none is active, activeTab keeps whatever value it already had.
        Dim ribbonControl As Autodesk.Windows.RibbonControl = UIFramework.RevitRibbonControl.RibbonControl
        Dim listRibbonTabs As IList(Of Autodesk.Windows.RibbonTab) = ribbonControl.Tabs
        Dim ribbonTab As Autodesk.Windows.RibbonTab = Nothing
        For Each ribbonTab In listRibbonTabs
            If ribbonTab.IsActive Then
                activeTab = ribbonTab
            End If
        Next
        '初始化

        Dim objInit As New Init
        ' Initialisation runs before the floor check and before the calculation flags are set.
        objInit.InitData(doc)
        '--------------CPT02修改 2011年12月3日 
        '如果没有找到符合条件的楼板提示
        '-------------------
        If Not Elevation.IsExistFloor(doc, listProjectLevel) Then
            Dim objPrompt As New Prompt
            If objPrompt.ShowUnDiviseFloorMessage Then

            Else
                Return Result.Failed
            End If
        End If
        '------------CPT02修改 结束 2011年12月3日 ------------------------------------
        isClickSingleCalcCmd = True
        isClickSingleRoomCalcCmd = False
        isCaptionCalc = False
        '----单构件计算
        If uiApp.ActiveUIDocument.Selection.GetElementIds.Count > 0 Then
            ShowSingleCalcDockPane(uiApp)
        Else
            ' An empty selection shows a notice, and the command still returns Succeeded.
            MsgBox(ConstStr.noSelectelement, MsgBoxStyle.OkOnly, ConstStr.notice)
        End If

        Return Result.Succeeded
    End Function


    ''' <summary>
    ''' This timing routine is not called from Execute. It draws the 2D outlines of selected
    ''' elements 0 and 1 as segments into one pool, finds closed loops across both, and shows each
    ''' loop's area followed by the elapsed milliseconds.
    ''' </summary>
    Private Sub ShowTime(ByVal commandData As ExternalCommandData, ByVal app As Application)
        Dim myWatch As System.Diagnostics.Stopwatch = New System.Diagnostics.Stopwatch()

        myWatch.Start()
        Dim obj As New GraphicsMathLib.GraphicsBlockDataClass
        Dim elem As Element = m_doc.GetElement(commandData.Application.ActiveUIDocument.Selection.GetElementIds().ElementAtOrDefault(0))
        Dim gropy As CadLib.GraphicsBlock = Nothing
        Graphics2DLib.Graphics2D.GetGraphy(m_doc, app, elem, gropy)
        If Not gropy Is Nothing Then
            ' Area objects are split into pieces. Only polyline pieces are drawn, using just ps(0)
            ' and ps(1), so each piece is treated as a single straight segment tagged with its
            ' element id.
            Dim objTemp() As CadLib.GraphicsBlock = CalcTransform.TransAreaobjToLineObj(gropy)
            For Each objs As CadLib.GraphicsBlock In objTemp
                If TypeOf (objs) Is CadLib.PolyLineBlock Then
                    obj.DrawLine(CType(objs, CadLib.PolyLineBlock).ps(0), CType(objs, CadLib.PolyLineBlock).ps(1), elem.Id.IntegerValue)
                End If
            Next
        End If
        ' The second selected element goes through the same steps, and its segments join the same
        ' pool as the first element's.
        Dim elem1 As Element = m_doc.GetElement(commandData.Application.ActiveUIDocument.Selection.GetElementIds().ElementAtOrDefault(1))
        Dim grop1 As CadLib.GraphicsBlock = Nothing
        Graphics2DLib.Graphics2D.GetGraphy(m_doc, app, elem1, grop1)
        If Not grop1 Is Nothing Then
            Dim objTemp() As CadLib.GraphicsBlock = CalcTransform.TransAreaobjToLineObj(grop1)
            For Each objs As CadLib.GraphicsBlock In objTemp
                If TypeOf (objs) Is CadLib.PolyLineBlock Then
                    obj.DrawLine(CType(objs, CadLib.PolyLineBlock).ps(0), CType(objs, CadLib.PolyLineBlock).ps(1), elem1.Id.IntegerValue)
                End If
            Next
        End If
        Dim closeClass As New GraphicsMathLib.CloseClassNew
        Dim objs2() As Microsoft.VisualBasic.Collection = Nothing
        ' Duplicate segments are removed before the key list and block dictionary are handed to
        ' the loop finder, so shared edges are not counted twice.
        obj.DelSameObj()
        closeClass.SetData(obj.Tkeylist, obj.BlockInfoDic)
        ' objs2 receives one Collection per closed loop found and stays Nothing when there are
        ' none. In that case no message is shown and the stopwatch is never stopped.
        closeClass.GetAllClose(objs2)
        If Not objs2 Is Nothing Then
            Dim msg As String = String.Empty
            Dim idx As Integer = 0
            ' Loops that cannot be merged into a UnionBlock are skipped, and idx counts only the
            ' successful ones. For example, three loops with the second failing produce lines
            ' numbered 1 and 2, with no gap.
            For i As Integer = 0 To objs2.Length - 1
                Dim union As CadLib.UnionBlock = Nothing
                closeClass.UnionPsToUnion(objs2(i), union)
                If Not union Is Nothing Then
                    idx = idx + 1
                    msg = msg & idx.ToString & ":" & union.CalcArea().ToString & vbCrLf
                End If
            Next
            myWatch.Stop()

            MsgBox(msg + vbCrLf + myWatch.ElapsedMilliseconds.ToString)
        End If
    End Sub

    ''' <summary>
    ''' 获取延长后的图形  只考虑闭合图形边界延长
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="extendLen"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetExtendGraphy(ByVal obj As CadLib.GraphicsBlock, ByVal extendLen As Double, Optional ByVal inFlag As Boolean = False) As CadLib.GraphicsBlock
        ' The outline is first merged into a union. If that fails, Nothing is returned and no
        ' offset is attempted.
        Dim unionObj As CadLib.GraphicsBlock = Nothing
        LayerObjectClass.UionObjToUnion(obj, unionObj)
        If unionObj Is Nothing Then
            Return unionObj
        End If
        ' The union is broken into its boundary curves, held in a 1-based Collection in boundary
        ' order.
        Dim objColler As Microsoft.VisualBasic.Collection = TransformGraphy.TransAreaobjToLineObj(unionObj)
        Dim extendGraphy As CadLib.GraphicsBlock = Nothing
        'objColler.Count=2 是表示两条曲线组成的封闭曲线 
        If objColler.Count <= 2 Then
            LayerObjectClass.GetExtenGraphy(GraphicsMathLib.PubModule.CadObj, obj, extendLen, extendGraphy, inFlag)
            Return extendGraphy
        End If

        '获取位移后脱节的曲线
        Dim cadLine() As CadLib.PolyLineBlock = Nothing
        Dim cadArc() As CadLib.ArcBlock = Nothing

        '生成位移后的图形
        For i As Integer = 1 To objColler.Count
            Dim preObj As CadLib.GraphicsBlock = CType(objColler(i), CadLib.GraphicsBlock)
            Dim nextObj As CadLib.GraphicsBlock = Nothing
            If (i + 1) <= objColler.Count Then
                nextObj = CType(objColler(i + 1), CadLib.GraphicsBlock)
            Else
                nextObj = CType(objColler(1), CadLib.GraphicsBlock)
            End If
            Dim movObj As CadLib.GraphicsBlock = Nothing
            ' angle stays 0 for pieces that are not polylines (arcs), so GetMoveObj receives 0 for
            ' them.
            Dim angle As Double = 0
            '获取图形位移后脱节的曲线
            If TypeOf preObj Is CadLib.PolyLineBlock Then
                Dim prePtBeg As New CadLib.PointDouble
                Dim prePtEnd As New CadLib.PointDouble
                preObj.GetBegEndPoint(prePtBeg, prePtEnd)

                Dim nextPtBeg As New CadLib.PointDouble
                Dim nextPtEnd As New CadLib.PointDouble
                nextObj.GetBegEndPoint(nextPtBeg, nextPtEnd)
                Dim obj1 As CadLib.GraphicsBlock = Nothing
                Dim pt1 As CadLib.PointDouble = New CadLib.PointDouble
                Dim pt2 As CadLib.PointDouble = New CadLib.PointDouble
                If ComponentMath.IsSamePoint(prePtBeg, nextPtBeg) Then
                    obj1 = LayerObjectClass.ConstructGraphy(prePtEnd, nextPtEnd)
                    pt2 = nextPtEnd
                ElseIf ComponentMath.IsSamePoint(prePtBeg, nextPtEnd) Then
                    obj1 = LayerObjectClass.ConstructGraphy(prePtEnd, nextPtBeg)
                    pt2 = nextPtBeg
                ElseIf ComponentMath.IsSamePoint(prePtEnd, nextPtBeg) Then
                    obj1 = LayerObjectClass.ConstructGraphy(prePtBeg, nextPtEnd)
                    pt2 = nextPtEnd
                ElseIf ComponentMath.IsSamePoint(prePtEnd, nextPtEnd) Then
                    obj1 = LayerObjectClass.ConstructGraphy(prePtBeg, nextPtBeg)
                    pt2 = nextPtBeg
                End If
                ' If the segment shares no endpoint with the next piece, it is skipped and
                ' contributes no offset line.
                If obj1 Is Nothing Then
                    Continue For
                End If
                pt1 = ComponentMath.NormalLineInterSect(pt2, prePtBeg, prePtEnd)
                '如果线在图形内部
                If OverlayClass.IsLineOverAreaGraphy(obj1, obj) Then
                    angle = ComponentMath.GetLineAngle(pt1, pt2)
                Else
                    angle = ComponentMath.GetLineAngle(pt2, pt1)
                End If
            End If
            ' The piece is shifted by extendLen along angle. A failed move skips the piece.
            LayerObjectClass.GetMoveObj(preObj, extendLen, angle, movObj)
            If movObj Is Nothing Then
                Continue For
            End If
            ' The shifted piece is also lengthened by extendLen, so neighbours that moved apart
            ' can still be intersected below.
            Dim newObj As CadLib.GraphicsBlock = LayerObjectClass.GetExtendLineArc(movObj, extendLen)
            If newObj Is Nothing Then
                Continue For
            End If
            ' Arcs and segments go into separate arrays, each grown by one element per addition
            ' and kept in boundary order.
            If TypeOf newObj Is CadLib.ArcBlock Then
                If cadArc Is Nothing Then
                    ReDim Preserve cadArc(0)
                Else
                    ReDim Preserve cadArc(cadArc.Length)
                End If
                cadArc(cadArc.Length - 1) = newObj
            ElseIf TypeOf newObj Is CadLib.PolyLineBlock Then
                If cadLine Is Nothing Then
                    ReDim Preserve cadLine(0)
                Else
                    ReDim Preserve cadLine(cadLine.Length)
                End If
                cadLine(cadLine.Length - 1) = newObj
            End If
        Next

        '作相邻曲线延长线交点线段 20160929
        Dim tempArray() As CadLib.PolyLineBlock = Nothing
        ' Rejoining runs only with more than two segments. Each segment is cut between its
        ' intersections with the previous and next entries of cadLine, wrapping at the ends. Arcs
        ' take no part, so neighbours here are neighbours in cadLine, not necessarily on the
        ' boundary.
        If cadLine IsNot Nothing AndAlso cadLine.Length > 2 Then
            For j As Integer = 0 To cadLine.Length - 1
                Dim tempLine As CadLib.PolyLineBlock = cadLine(j)
                Dim prei As CadLib.GraphicsBlock = Nothing
                If j = 0 Then
                    prei = cadLine(cadLine.Length - 1)
                Else
                    prei = cadLine(j - 1)
                End If
                Dim postj As CadLib.GraphicsBlock = Nothing
                If j + 1 <= cadLine.Length - 1 Then
                    postj = cadLine(j + 1)
                Else
                    postj = cadLine(0)
                End If
                Dim tempPtBeg As New CadLib.PointDouble
                Dim tempPtEnd As New CadLib.PointDouble
                tempLine.GetBegEndPoint(tempPtBeg, tempPtEnd)
                Dim preiPtBeg As New CadLib.PointDouble
                Dim preiPtEnd As New CadLib.PointDouble
                prei.GetBegEndPoint(preiPtBeg, preiPtEnd)
                Dim postjPtBeg As New CadLib.PointDouble
                Dim postjPtEnd As New CadLib.PointDouble
                postj.GetBegEndPoint(postjPtBeg, postjPtEnd)
                Dim prePt As CadLib.PointDouble = ComponentMath.GetTowLineIntersecPt(tempPtBeg, tempPtEnd, preiPtBeg, preiPtEnd)
                Dim nextPt As CadLib.PointDouble = ComponentMath.GetTowLineIntersecPt(tempPtBeg, tempPtEnd, postjPtBeg, postjPtEnd)
                ' If either intersection is missing (as IsPtDblNothing reports), that segment is
                ' left out of the rebuilt outline.
                If Not ComponentMath.IsPtDblNothing(prePt) AndAlso Not ComponentMath.IsPtDblNothing(nextPt) Then
                    Dim obj1 As CadLib.GraphicsBlock = LayerObjectClass.ConstructGraphy(prePt, nextPt)
                    If obj1 IsNot Nothing Then
                        If tempArray Is Nothing Then
                            ReDim Preserve tempArray(0)
                        Else
                            ReDim Preserve tempArray(tempArray.Length)
                        End If
                        tempArray(tempArray.Length - 1) = obj1
                    End If
                End If
            Next
        End If
        ' The area is rebuilt from the rejoined segments and the untrimmed offset arcs. With two
        ' or fewer segments, tempArray stays Nothing and only arcs are supplied.
        extendGraphy = LayerObjectClass.ConstructAreaGraphy(tempArray, cadArc)
        Return extendGraphy
    End Function

    ''' <summary>
    ''' 向外扩张
    ''' </summary>
    ''' <param name="curves"></param>
    ''' <param name="outLength"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ScaleCurves(ByVal curves As CurveArray, ByVal outLength As Double, Optional ByVal bSN As Boolean = False) As CurveArray
        ' Offsets a closed chain of Revit curves by outLength and then trims the result with
        ' PruneCurves. Magnitudes under 0.001 return the input array itself, untouched.
        If Math.Abs(outLength) < 0.001 Then
            Return curves
        End If
        Dim sCurves As New CurveArray
        For i As Integer = 0 To curves.Size - 1
            Dim preCurve As Curve = curves.Item(i)
            Dim nextCurve As Curve = Nothing
            If i = curves.Size - 1 Then
                nextCurve = curves.Item(0)
            Else
                nextCurve = curves.Item(i + 1)
            End If
            ' Each curve is first extended using 11.5 times the offset size. For example,
            ' outLength 0.5 gives 5.75, leaving the offset copies room to cross their neighbours.
            Dim extendLen As Double = Math.Abs(outLength * 11.5)
            Dim tempCurve As Curve = Nothing
            Dim extendCurve As Curve = GeometryMath.ExtendCurve(preCurve, extendLen, 2, -9999)
            If TypeOf extendCurve Is Line Then

                ' preLine runs backwards along the current curve and nextLine forwards along the
                ' next one, and the angle between them is measured about the -Z axis.
                Dim preLine As Line = Line.CreateBound(preCurve.GetEndPoint(1), preCurve.GetEndPoint(0))
                Dim nextLine As Line = Line.CreateBound(nextCurve.GetEndPoint(0), nextCurve.GetEndPoint(1))
                Dim vector As XYZ = New XYZ(0, 0, -1)
                Dim angle As Double = preLine.Direction.AngleOnPlaneTo(nextLine.Direction, vector)

                ' The side to move towards is found from the next curve's midpoint. The vector
                ' between that midpoint and its projection onto the current curve gives the
                ' direction, and angle chooses its sign.
                Dim nextCenter As XYZ = GeometryMath.GetCenterPtForCurve(nextCurve)
                Dim beg As Double = preCurve.GetEndParameter(0)
                Dim ens As Double = preCurve.GetEndParameter(1)
                ' The curve is made unbound so the projection can land beyond its ends. It belongs
                ' to the caller's array, so its saved end parameters are restored before the
                ' shift.
                preCurve.MakeUnbound()
                Dim result As IntersectionResult = preCurve.Project(nextCenter)
                Dim dtPt As XYZ = New XYZ '方向
                If vector.Z < 0 Then '左侧偏移
                    ' An angle within 0.001 of pi counts as at most pi. For example, a straight
                    ' continuation with angle pi takes the first branch.
                    If angle <= Math.PI OrElse Math.Abs(angle - Math.PI) < 0.001 Then
                        dtPt = nextCenter - result.XYZPoint
                    Else
                        dtPt = result.XYZPoint - nextCenter
                    End If
                Else '右侧偏移
                    If angle <= Math.PI OrElse Math.Abs(angle - Math.PI) < 0.001 Then
                        dtPt = result.XYZPoint - nextCenter
                    Else
                        dtPt = nextCenter - result.XYZPoint
                    End If
                End If
                ' Normalising makes the shift exactly outLength long, and a negative outLength
                ' shifts to the opposite side. The extended line is what moves, not the original
                ' curve.
                dtPt = dtPt.Normalize
                preCurve.MakeBound(beg, ens)
                Dim moveVect As XYZ = dtPt * outLength
                tempCurve = GeometryClass.CreateLine(extendCurve.GetEndPoint(0) + moveVect, extendCurve.GetEndPoint(1) + moveVect)

            ElseIf TypeOf extendCurve Is Arc Then
                ' For arcs, vecA is the chord rotated 90 degrees about Z. It is negated unless bSN
                ' is True.
                Dim vecA As XYZ = preCurve.GetEndPoint(1) - preCurve.GetEndPoint(0)
                vecA = MeMatrix.MatrixRotationOnZ(vecA, Math.PI / 2)
                vecA = vecA.Normalize()
                If bSN = False Then '新加 用以解决方向问题
                    vecA = -vecA
                End If
                ' prePtCenter points from the arc centre to the arc's midpoint. dt is +1 (radius
                ' grows) when vecA is within 90 degrees of it, and -1 otherwise.
                Dim prePtCenter As XYZ = GeometryMath.GetCenterPtForCurve(extendCurve) - CType(extendCurve, Arc).Center
                Dim dt As Integer = 1

                If vecA.AngleTo(prePtCenter) > Math.PI / 2 Then
                    dt = -1
                End If
                ' A parameter span over pi marks a major arc, whose midpoint lies on the other
                ' side, so the radius direction is flipped.
                If Math.Abs(extendCurve.GetEndParameter(1) - extendCurve.GetEndParameter(0)) > Math.PI Then
                    dt = -dt
                End If
                '-------------------------
                Dim extArc As Arc = CType(extendCurve, Arc)
                ' The new arc keeps the centre and end parameters with only the radius changed.
                ' For example, radius 10, outLength 2 and dt -1 give radius 8.
                tempCurve = Arc.Create(extArc.Center, extArc.Radius + dt * outLength, extArc.GetEndParameter(0), extArc.GetEndParameter(1), extArc.XDirection, extArc.YDirection)

            End If
            ' Curves that are neither lines nor arcs produce no offset and are dropped, so indices
            ' in sCurves can differ from the input.
            If Not tempCurve Is Nothing Then
                sCurves.Append(tempCurve)
            End If

        Next
        Dim rcurves As CurveArray = PruneCurves(sCurves, curves, True)
        Return rcurves
    End Function

    ''' <summary>
    ''' Joins consecutive offset curves at their intersections into a closed chain. If two
    ''' non-adjacent curves then overlap, it keeps the longer of the two sub-loops and repeats
    ''' recursively.
    ''' </summary>
    Private Shared Function PruneCurves(ByVal sCurves As CurveArray, ByVal Curves As CurveArray, Optional ByVal bAdjust As Boolean = True) As CurveArray

        '求交点
        Dim intPt As New List(Of XYZ)
        Dim ptidx As New List(Of Integer)
        ' Each curve and its successor (wrapping) yield one joint point, appended to intPt in
        ' chain order.
        For i As Integer = 0 To sCurves.Size - 1
            Dim preCurve As Curve = sCurves.Item(i)
            Dim preCurveIdx As Integer = -1
            Dim nextCurve As Curve = Nothing
            If i = sCurves.Size - 1 Then
                preCurveIdx = 0
                nextCurve = sCurves.Item(preCurveIdx)
            Else
                preCurveIdx = (i + 1)
                nextCurve = sCurves.Item(preCurveIdx)
            End If
            Dim result As IntersectionResultArray = Nothing
            Dim points1 As XYZ = Nothing
            Dim points2 As XYZ = Nothing
            Dim reset As SetComparisonResult = preCurve.Intersect(nextCurve, result)
            ' With no intersection, an Equal result gives the midpoint of the touching ends.
            ' Otherwise both end points are stored, and the second one's index goes into ptidx to
            ' mark the gap.
            If result Is Nothing Then

                If reset = SetComparisonResult.Equal Then
                    points1 = (sCurves.Item(i).GetEndPoint(1) + sCurves.Item(preCurveIdx).GetEndPoint(0)) / 2
                Else
                    points1 = sCurves.Item(i).GetEndPoint(1)
                    points2 = sCurves.Item(preCurveIdx).GetEndPoint(0)
                End If

            ElseIf result.Size = 1 Then
                points1 = result.Item(0).XYZPoint
            ElseIf result.Size = 2 Then
                Dim pts As XYZ = preCurve.GetEndPoint(1)
                If pts.DistanceTo(result.Item(0).XYZPoint) < pts.DistanceTo(result.Item(1).XYZPoint) Then
                    points1 = result.Item(0).XYZPoint
                Else
                    points1 = result.Item(1).XYZPoint
                End If
            End If
            intPt.Add(points1)
            If points2 IsNot Nothing Then '查找脱节的交点
                intPt.Add(points2)
                ptidx.Add(intPt.Count - 1)
            End If
        Next
        Dim sCurves1 As New CurveArray
        Dim ptIndx As New List(Of Integer)
        ' Each joint not marked as a gap closes one rebuilt curve, running from the previous joint
        ' to this joint, with joint 0 paired with the last joint. With joints P0, P1 and P2 the
        ' curves are P2-P0, P0-P1 and P1-P2, each typed after sCurves at the same position.
        For i As Integer = 0 To intPt.Count - 1
            If Not ptidx.Contains(i) Then
                Dim ft As Curve = Nothing
                Dim pst As XYZ = intPt(i)
                Dim pst1 As XYZ
                If i = 0 Then
                    pst1 = intPt(intPt.Count - 1)
                Else
                    pst1 = intPt(i - 1)
                End If
                Dim preCurve As Curve = sCurves.Item(sCurves1.Size)
                If TypeOf preCurve Is Line Then
                    ft = GeometryClass.CreateLine(pst1, pst)
                ElseIf TypeOf preCurve Is Arc Then
                    ' An arc is rebuilt through both joints and the offset arc's midpoint.
                    Dim fCenter As XYZ = GeometryMath.GetCenterPtForCurve(preCurve)
                    ft = Arc.Create(pst1, pst, fCenter)
                End If
                If Not ft Is Nothing Then
                    sCurves1.Append(ft)
                End If
                If ft Is Nothing Then
                    ptIndx.Add(sCurves1.Size - 1)
                Else
                    ' An angle of pi between the source chord and the rebuilt chord means the
                    ' rebuilt piece runs in the reverse direction.
                    Dim vec1 As XYZ = preCurve.GetEndPoint(1) - preCurve.GetEndPoint(0)
                    Dim vec2 As XYZ = ft.GetEndPoint(1) - ft.GetEndPoint(0)
                    If GeometryMath.double_equals(vec1.AngleTo(vec2), Math.PI) Then
                        ptIndx.Add(sCurves1.Size - 1)
                    End If
                End If

            End If
        Next

        Dim isPrune As Boolean = True
        Dim rCurve2 As New CurveArray
        ' Each curve is tested against every curve except its direct neighbours, and the first and
        ' last count as neighbours of each other.
        For i As Integer = 0 To sCurves1.Size - 1
            Dim cur As Curve = sCurves1.Item(i)
            If cur Is Nothing Then
                Continue For
            End If
            Dim intCount As Integer = 0
            For j As Integer = 0 To sCurves1.Size - 1
                If j = i + 1 OrElse j = i - 1 Then
                    Continue For
                End If
                If (i = 0 AndAlso j = sCurves1.Size - 1) OrElse (i = sCurves1.Size - 1 AndAlso j = 0) Then
                    Continue For
                End If
                Dim cj As Curve = sCurves1.Item(j)
                If cj Is Nothing Then
                    Continue For
                End If
                Dim result As IntersectionResultArray = Nothing
                Dim reset As SetComparisonResult = cur.Intersect(cj, result)
                ' Only an Overlap result triggers a split. The first such pair ends both loops.
                If reset = SetComparisonResult.Overlap Then
                    isPrune = False
                    intCount = 0
                    Dim tempCurves1 As New CurveArray
                    Dim tempCurves2 As New CurveArray
                    Dim length1 As Double = 0
                    Dim length2 As Double = 0
                    ' Two runs are collected with wrap-around: from i forward to j, and from j
                    ' forward to i, both including i and j. Example: with size 6, i=1 and j=4, the
                    ' first run is 1..4 and the second is 4,5,0,1.
                    If i > j Then
                        intCount = sCurves1.Size + j
                    Else
                        intCount = j
                    End If
                    For nj As Integer = i To intCount
                        Dim index As Integer = nj
                        If index >= sCurves1.Size Then
                            index = index - sCurves1.Size
                        End If
                        tempCurves1.Append(sCurves1.Item(index))
                        length1 += sCurves1.Item(index).Length
                    Next
                    If j > i Then
                        intCount = sCurves1.Size + i
                    Else
                        intCount = i
                    End If
                    For nj As Integer = j To intCount
                        Dim index As Integer = nj
                        If index >= sCurves1.Size Then
                            index = index - sCurves1.Size
                        End If
                        tempCurves2.Append(sCurves1.Item(index))
                        length2 += sCurves1.Item(index).Length
                    Next
                    ' The run with the greater total length is kept. On a tie, the second run is
                    ' kept.
                    If length1 > length2 Then
                        rCurve2 = tempCurves1
                    Else
                        rCurve2 = tempCurves2
                    End If
                    Exit For
                End If
            Next
            If Not isPrune Then
                Exit For
            End If
        Next
        ' Recursion continues until no non-adjacent overlap is left. The kept run is passed as
        ' both arguments.
        If Not isPrune Then
            sCurves1 = PruneCurves(rCurve2, rCurve2, True)
        End If
        Return sCurves1


    End Function
    Private Sub ShowSingleCalcDockPane(ByVal uiApp As UIApplication)
        ' The pane is looked up by the GUID string held in ConstStr and then shown.
        Dim DPguid As Guid = New Guid(ConstStr.guidSingleCalcDockPane) '单构件计算
        Dim DPid As DockablePaneId = New DockablePaneId(DPguid)
        uiApp.GetDockablePane(DPid).Show()
    End Sub
    ''' <summary>
    ''' 鼠标选择的元素中，是否有可以计算的元素
    ''' </summary>
    ''' <param name="listElem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsCalcElemNothing(ByVal listElem As List(Of Element), ByRef retriveElem As Element) As Boolean
        ' Returns True for Nothing, an empty list, or a Nothing first element; otherwise it
        ' returns False with retriveElem set to the first element. On an empty list retriveElem
        ' keeps the caller's value.
        If listElem Is Nothing OrElse listElem.Count = 0 Then Return True

        For Each elem In listElem
            retriveElem = elem ' 采用第一个元素
            Exit For
        Next
        If retriveElem Is Nothing Then Return True

        Return False
    End Function
    Private Sub ShowSingleCalcForm(ByVal result As Microsoft.VisualBasic.Collection, ByVal ZDYResult As Microsoft.VisualBasic.Collection)

    End Sub

    Private Sub UnJoinGeometry(ByVal doc As Document, ByVal curElem As Element)
        ' The unjoin gets its own transaction because manual transaction mode requires one. Any
        ' exception rolls it back and is not rethrown, so the caller sees no failure.
        Dim tran As New Transaction(doc, "几何图形连接")
        tran.Start()
        Try
            Call RevitVersionClass.UnjoinGeometry(doc, curElem)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try
    End Sub

    Public Function JudgePtOrientation(ByVal linePt0 As CadLib.PointDouble, ByVal linePt1 As CadLib.PointDouble, ByVal pt As CadLib.PointDouble) As String

        '判断两点连线 与 某一点所在方向
        Dim value As Double = (linePt0.Y - linePt1.Y) * pt.X + (linePt1.X - linePt0.X) * pt.Y + linePt0.X * linePt1.Y - linePt1.X * linePt0.Y
        Dim str As String = String.Empty
        ' A magnitude under 0.0001 counts as lying on the line. Each case returns its own ConstStr
        ' text.
        If Math.Abs(value) < 0.0001 Then
            str = ConstStr.xdftjxg
        ElseIf value < 0 Then
            str = ConstStr.xdftjzx
        ElseIf value > 0 Then
            str = ConstStr.xdftjny
        End If
        Return str
    End Function
End Class
