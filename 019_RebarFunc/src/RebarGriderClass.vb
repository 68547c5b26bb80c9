' Orders the outline pieces and Revit curves of a chain of connected girders so they run head to
' tail in one direction, then aligns each girder's left and right side outlines and centre line to
' that direction before rebar flush faces are computed. GetEveryGirderData runs the sequence:
' centre-line conversion, direction ordering, side-outline flipping, then up/down faces for each
' girder, with each step recursing into a girder's ObjCol of secondary spans. Direction is stored
' on the shared objects themselves. Polyline outlines are rebuilt end to begin, while arc outlines
' keep their geometry and only have LeftRightNormal cleared, so readers swap arc end points
' themselves. GetArrangeGriderKsCol and its overloads build, from a host beam, the girder
' collection that these steps then work on.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports CadLib
Imports CadLib.Helper
Imports CadLib.CadConvertClass
Imports CadLib.LayerClass
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports CxGeometryLib
Imports RevitLib.RevitDbOClass
Imports Func
Partial Public Class RebarGriderClass
    Private Shared InsEleHeightCol As New Collection
    ''' <summary>
    ''' 梁名称
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared CanGirderValue As String = "L"
    ''' <summary>
    ''' key=标高 value=key=类型（Ld 或va=出图梁）nodeSubEleId集合
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared FloorClassDicEle As New Dictionary(Of String, Dictionary(Of String, List(Of ElementId)))
    ''' <summary>
    ''' 求单根梁所连接的所有梁（连续主跨和连续次跨）
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="m_app"></param>
    ''' <param name="reObj"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetEveryGirderData(ByVal m_doc As Autodesk.Revit.DB.Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByRef reObj As Collection)
        '将reObj中的XYZ转化为mid中的CadLib
        RebarPublicClass.GetMidLineCurve(reObj)
        '先过滤左右方向
        GetGirderLeftRightDirectionByOrder(1, reObj)
        '再过滤左右物体
        GetGirderLeftRightObjByDirection(reObj)
        '求梁的主筋筋平齐面
        GetEveryGirderUpDownXYZ(m_doc, m_app, reObj)
    End Sub


    ''' <summary>
    ''' 按头尾相连方向有序排列梁集合
    ''' </summary>
    ''' <param name="BeginKNum"></param>
    ''' <param name="reObj"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetGirderLeftRightDirectionByOrder(ByVal BeginKNum As Integer, ByVal reObj As Collection)
        ' Walks the chain from BeginKNum to the end using 1-based Collection indexes. The
        ' recursive call below starts at 2, so the parent girder placed at index 1 is not
        ' reoriented a second time.
        If reObj Is Nothing Then Exit Sub
        Dim tempBeginK As Integer = BeginKNum
        Dim tempEndK As Integer = reObj.Count
        For k As Integer = tempBeginK To tempEndK
            Dim gInfo As NewGriderInfo = reObj.Item(k)

            '求相邻的梁GriderInfo
            Dim BeforegInfo As NewGriderInfo = Nothing
            Dim NextgInfo As NewGriderInfo = Nothing
            ' Before and Next stay Nothing at the first and last positions, because
            ' GetAdjacent_gInfo only assigns a neighbour that exists.
            GetAdjacent_gInfo(k, reObj, BeforegInfo, NextgInfo)
            '求cadlib可能从xyz转换不过来
            If gInfo.Obj.element Is Nothing Then Continue For
            ' The centre line or Revit curve may be missing if the earlier batch conversion did
            ' not produce them for this element. They are recomputed from the element here, and
            ' the girder is skipped when still no Revit curve results, since step three needs it.
            If gInfo.GirderMidLine Is Nothing Or gInfo.GirderCurve Is Nothing Then
                '求cadlib可能从xyz转换不过来
                RebarPublicClass.GetMidLineCurve(PubModule.m_doc, PubModule.m_app, gInfo.Obj.element, gInfo.GirderMidLine, gInfo.GirderMidLineAngle, gInfo.GirderCurve)
                If gInfo.GirderCurve Is Nothing Then Continue For
            End If

            '一、过滤轮廓线的方向
            Dim gBeginP As New PointDouble '点1
            Dim gEndP As New PointDouble '点2

            ' These are the outline end points before any flip. Outline types other than
            ' PolyLineBlock and ArcBlock leave both points at their default PointDouble values.
            If TypeOf gInfo.Obj.lineObj Is PolyLineBlock Then
                DirectCast(gInfo.Obj.lineObj, PolyLineBlock).GetBegEndPoint(gBeginP, gEndP)
            ElseIf TypeOf gInfo.Obj.lineObj Is ArcBlock Then
                DirectCast(gInfo.Obj.lineObj, ArcBlock).GetBegEndPoint(gBeginP, gEndP)
            End If
            ' A lone girder has no neighbour to orient against and keeps its drawn direction.
            If reObj.Count > 1 Then
                '一、判定前面的左右是否一致
                If k < reObj.Count Then
                    ' Every girder but the last is oriented so that its end faces the next girder.
                    ' If its begin point is nearer the next outline than its end point, it is
                    ' reversed. Example: begin 5 from the next outline and end 300 from it gives 5
                    ' < 300, so the outline is flipped and the old end becomes the begin.
                    If Not NextgInfo Is Nothing AndAlso Not NextgInfo.Obj Is Nothing AndAlso Not NextgInfo.Obj.lineObj Is Nothing Then
                        If TypeOf NextgInfo.Obj.lineObj Is PolyLineBlock Then
                            Dim NextgBeginP As New PointDouble '点1
                            Dim NextgEndP As New PointDouble '点2
                            DirectCast(NextgInfo.Obj.lineObj, PolyLineBlock).GetBegEndPoint(NextgBeginP, NextgEndP)
                            ' For a polyline neighbour the distance is measured to its segment by
                            ' GetMinPtToLine. For an arc neighbour, GetPtToArcBlock returns zero
                            ' on the arc and otherwise the distance to the nearer arc end.
                            If GetMinPtToLine(gBeginP, NextgBeginP, NextgEndP) < GetMinPtToLine(gEndP, NextgBeginP, NextgEndP) Then
                                ConstructGraphyReversed(gInfo.Obj.lineObj, gInfo.Obj.LeftRightNormal)
                            End If
                        ElseIf TypeOf NextgInfo.Obj.lineObj Is ArcBlock Then
                            If GetPtToArcBlock(gBeginP, NextgInfo.Obj.lineObj) < GetPtToArcBlock(gEndP, NextgInfo.Obj.lineObj) Then
                                ConstructGraphyReversed(gInfo.Obj.lineObj, gInfo.Obj.LeftRightNormal)
                            End If
                        End If
                    End If
                ElseIf k = reObj.Count Then
                    ' The last girder is oriented the other way round: it is reversed when its end
                    ' lies nearer the previous outline than its begin, so that its begin faces its
                    ' predecessor.
                    If Not BeforegInfo Is Nothing AndAlso Not BeforegInfo.Obj Is Nothing AndAlso Not BeforegInfo.Obj.lineObj Is Nothing Then
                        If TypeOf BeforegInfo.Obj.lineObj Is PolyLineBlock Then
                            Dim BeforegBeginP As New PointDouble '点1
                            Dim BeforegEndP As New PointDouble '点2
                            DirectCast(BeforegInfo.Obj.lineObj, PolyLineBlock).GetBegEndPoint(BeforegBeginP, BeforegEndP)
                            If GetMinPtToLine(gEndP, BeforegBeginP, BeforegEndP) < GetMinPtToLine(gBeginP, BeforegBeginP, BeforegEndP) Then
                                ConstructGraphyReversed(gInfo.Obj.lineObj, gInfo.Obj.LeftRightNormal)
                            End If
                        ElseIf TypeOf BeforegInfo.Obj.lineObj Is ArcBlock Then
                            If GetPtToArcBlock(gEndP, BeforegInfo.Obj.lineObj) < GetPtToArcBlock(gBeginP, BeforegInfo.Obj.lineObj) Then
                                ConstructGraphyReversed(gInfo.Obj.lineObj, gInfo.Obj.LeftRightNormal)
                            End If
                        End If
                    End If
                End If
            End If

            ' The points are read again because the reversal above may have replaced the polyline
            ' or cleared the arc flag. For an arc whose LeftRightNormal is False, the stored ends
            ' are swapped here, so gBeginP and gEndP follow the chosen direction even though the
            ' arc geometry is unchanged.
            gBeginP = New PointDouble '点1
            gEndP = New PointDouble '点2
            If TypeOf gInfo.Obj.lineObj Is PolyLineBlock Then
                DirectCast(gInfo.Obj.lineObj, PolyLineBlock).GetBegEndPoint(gBeginP, gEndP)
            ElseIf TypeOf gInfo.Obj.lineObj Is ArcBlock Then
                DirectCast(gInfo.Obj.lineObj, ArcBlock).GetBegEndPoint(gBeginP, gEndP)
                If gInfo.Obj.LeftRightNormal = False Then
                    Dim TempgEndP As PointDouble = gBeginP
                    gBeginP = gEndP
                    gEndP = TempgEndP
                End If
            End If

            '二、再过滤中心线方向
            If TypeOf gInfo.Obj.lineObj Is PolyLineBlock Then
                ' A straight centre line is compared with its outline by angle. A difference above
                ' 1, in the units GetLineAngle returns with True, means it points the other way,
                ' so it is rebuilt reversed and its angle is read again. The literal False passed
                ' ByRef only fills a temporary, so the flag is cleared on the following line.
                If Math.Abs(gInfo.GirderMidLineAngle - Cx2DGeometry.GetLineAngle(gInfo.Obj.lineObj, True)) > 1 Then
                    ConstructGraphyReversed(gInfo.GirderMidLine, False)
                    gInfo.GirderMidLineAngle = Cx2DGeometry.GetLineAngle(gInfo.GirderMidLine, True)
                    gInfo.LeftRightNormal_MidLine = False
                End If
            ElseIf TypeOf gInfo.Obj.lineObj Is ArcBlock Then
                Dim BeginP As New PointDouble
                Dim EndP As New PointDouble
                gInfo.GirderMidLine.GetBegEndPoint(BeginP, EndP) '中心线
                ' When the centre line is an arc on the same circle as the outline, direction is
                ' compared by turning sense. A Revit Arc is built through each curve's begin, end
                ' and middle point, and the sign of its normal's Z separates clockwise from
                ' counter-clockwise. A value left at 0 never counts as opposite.
                If TypeOf gInfo.GirderMidLine Is ArcBlock AndAlso LayerObjectClass.IsSameCircleArcObj(gInfo.GirderMidLine, gInfo.Obj.lineObj) Then
                    Dim pVec As PointDouble = GetLineArcMiddlePoint(gInfo.GirderMidLine)
                    Dim ConstructArc As Arc = Arc.Create(New XYZ(BeginP.X, BeginP.Y, 0), New XYZ(EndP.X, EndP.Y, 0), New XYZ(pVec.X, pVec.Y, 0))
                    Dim ConstructNormal As Double = 0
                    If ConstructArc IsNot Nothing AndAlso ConstructArc.Normal IsNot Nothing Then
                        ConstructNormal = ConstructArc.Normal.Z
                    End If

                    Dim pIdsVec As PointDouble = GetLineArcMiddlePoint(gInfo.Obj.lineObj)
                    Dim pIdsArc As Arc = Arc.Create(New XYZ(gBeginP.X, gBeginP.Y, 0), New XYZ(gEndP.X, gEndP.Y, 0), New XYZ(pIdsVec.X, pIdsVec.Y, 0))
                    Dim IdsNormal As Double = 0
                    If pIdsArc IsNot Nothing AndAlso pIdsArc.Normal IsNot Nothing Then
                        IdsNormal = pIdsArc.Normal.Z
                    End If
                    ' Opposite signs mean opposite directions. Reversing an arc centre line only
                    ' clears LeftRightNormal_MidLine, and the angle is then read with that flag so
                    ' that it reflects the logical direction.
                    If (ConstructNormal > 0 And IdsNormal < 0) Or (ConstructNormal < 0 And IdsNormal > 0) Then
                        '不同方向则统一
                        ConstructGraphyReversed(gInfo.GirderMidLine, gInfo.LeftRightNormal_MidLine)
                        '更新中心线为弧中线的角度
                        gInfo.GirderMidLineAngle = Cx2DGeometry.GetLineAngle(gInfo.GirderMidLine, gInfo.LeftRightNormal_MidLine)
                    End If
                Else
                    ' Otherwise the centre line counts as reversed when its begin lies nearer the
                    ' outline's end than the outline's begin, or its end lies nearer the outline's
                    ' begin. Example: centre begin (0,0), outline begin (0,100) and outline end
                    ' (5000,100) give 100 against about 5001, so the line is kept.
                    If CalcDistance(BeginP, gBeginP) > CalcDistance(BeginP, gEndP) OrElse CalcDistance(EndP, gEndP) > CalcDistance(EndP, gBeginP) Then
                        '不同方向则统一
                        ConstructGraphyReversed(gInfo.GirderMidLine, gInfo.LeftRightNormal_MidLine)
                        '更新中心线为弧中线的角度
                        gInfo.GirderMidLineAngle = Cx2DGeometry.GetLineAngle(gInfo.GirderMidLine, gInfo.LeftRightNormal_MidLine)
                    End If
                End If
            End If

            '三、再过滤中心线方向
            If TypeOf gInfo.GirderCurve Is Line Then
                ' For a straight Revit curve, both ends are converted to 2D and each is moved by
                ' 10 through GetExtendPt, with the other end as reference. The curve is then
                ' replaced by CreateReversed when either end lies nearer the opposite outline end.
                Dim GirderXYZBegin As XYZ = DirectCast(gInfo.GirderCurve, Line).GetEndPoint(0)
                Dim GirderXYZEnd As XYZ = DirectCast(gInfo.GirderCurve, Line).GetEndPoint(1)
                Dim GirderBegin As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(GirderXYZBegin)
                Dim GirderEnd As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(GirderXYZEnd)
                GirderBegin = GetExtendPt(GirderEnd, GirderBegin, 10)
                GirderEnd = GetExtendPt(GirderBegin, GirderEnd, 10)
                If CalcDistance(GirderBegin, gBeginP) > CalcDistance(GirderBegin, gEndP) OrElse CalcDistance(GirderEnd, gEndP) > CalcDistance(GirderEnd, gBeginP) Then
                    '不同方向则统一
                    gInfo.GirderCurve = gInfo.GirderCurve.CreateReversed()
                End If
            ElseIf TypeOf gInfo.GirderCurve Is Arc Then
                ' In the same-circle case, the turning sense of the outline arc, built from the
                ' direction-adjusted end points, is compared with the Revit arc's own Normal.Z.
                ' The curve is reversed when the two signs differ.
                If TypeOf gInfo.Obj.lineObj Is ArcBlock And TypeOf gInfo.GirderMidLine Is ArcBlock AndAlso LayerObjectClass.IsSameCircleArcObj(gInfo.GirderMidLine, gInfo.Obj.lineObj) Then
                    Dim pIdsVec As PointDouble = GetLineArcMiddlePoint(gInfo.Obj.lineObj)
                    Dim pIdsArc As Arc = Arc.Create(New XYZ(gBeginP.X, gBeginP.Y, 0), New XYZ(gEndP.X, gEndP.Y, 0), New XYZ(pIdsVec.X, pIdsVec.Y, 0))
                    Dim IdsNormal As Double = 0
                    If pIdsArc IsNot Nothing AndAlso pIdsArc.Normal IsNot Nothing Then
                        IdsNormal = pIdsArc.Normal.Z
                    End If
                    Dim GirderNormal As Double = 0
                    If DirectCast(gInfo.GirderCurve, Arc).Normal IsNot Nothing Then
                        GirderNormal = DirectCast(gInfo.GirderCurve, Arc).Normal.Z
                    End If
                    If (IdsNormal > 0 And GirderNormal < 0) Or (IdsNormal < 0 And GirderNormal > 0) Then
                        gInfo.GirderCurve = gInfo.GirderCurve.CreateReversed()
                    End If
                Else
                    ' Otherwise arcTemp is built through both ends and through the point opposite
                    ' the arc's midpoint across the centre (center + (center − mid)), which gives
                    ' the remaining part of the same circle between those ends.
                    Dim pBeginXYZ As XYZ = DirectCast(gInfo.GirderCurve, Arc).GetEndPoint(0)
                    Dim pEndXYZ As XYZ = DirectCast(gInfo.GirderCurve, Arc).GetEndPoint(1)
                    Dim pMiddXYZ As XYZ = DirectCast(gInfo.GirderCurve, Arc).Evaluate(0.5, True)
                    Dim pIntersect As XYZ = DirectCast(gInfo.GirderCurve, Arc).Center
                    Dim pgBegin As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(pBeginXYZ)
                    Dim pgEnd As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(pEndXYZ)
                    Dim pgMid As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(pMiddXYZ)
                    Dim arcTemp As Arc = Arc.Create(pBeginXYZ, pEndXYZ, pIntersect + (pIntersect.Subtract(pMiddXYZ)))
                    Dim m_arcDistance As Double = Unit.CovertToMilliMeters(arcTemp.Length)
                    ' When arcTemp is at least 10 mm long, the compared points are taken 10 mm in
                    ' from each end using normalized parameters. For example, a 200 mm arcTemp
                    ' gives parameters 0.05 and 0.95. A shorter arcTemp keeps the raw end points.
                    If m_arcDistance >= 10 Then
                        pBeginXYZ = arcTemp.Evaluate(10 / m_arcDistance, True)
                        pEndXYZ = arcTemp.Evaluate((m_arcDistance - 10) / m_arcDistance, True)
                        pgBegin = RevitCXConversionLib.TransformGraphy.XYToPointDouble(pBeginXYZ)
                        pgEnd = RevitCXConversionLib.TransformGraphy.XYToPointDouble(pEndXYZ)
                    End If
                    ' The reversal rule matches the straight case: either end nearer the opposite
                    ' outline end flips the curve.
                    If CalcDistance(pgBegin, gBeginP) > CalcDistance(pgBegin, gEndP) OrElse CalcDistance(pgEnd, gEndP) > CalcDistance(pgEnd, gBeginP) Then
                        '不同方向则统一
                        gInfo.GirderCurve = gInfo.GirderCurve.CreateReversed()
                    End If
                End If
            End If

            ' Secondary spans are ordered by a recursive call on a new collection with this girder
            ' first. Starting at 2 means every span except the last is oriented against the span
            ' after it. The parent is used as the previous neighbour only by the last span. The
            ' span objects are shared with gInfo.ObjCol, so the results land there.
            If gInfo.ObjCol IsNot Nothing AndAlso gInfo.ObjCol.Count > 0 Then
                Dim tempColObj As New Collection
                tempColObj.Add(gInfo)
                For Each tempobj As NewGriderInfo In gInfo.ObjCol
                    tempColObj.Add(tempobj)
                Next
                GetGirderLeftRightDirectionByOrder(2, tempColObj)
            End If
        Next
    End Sub


    ''' <summary>
    ''' 按方向过滤左右边控件（主跨）
    ''' </summary>
    ''' <param name="reObj"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetGirderLeftRightObjByDirection(ByVal reObj As Collection)
        ' For each girder, this makes the left side outline end at the girder and the right side
        ' outline begin there, measured against the girder's direction-adjusted outline. It then
        ' recurses into ObjCol. It reads the LeftRightNormal flags, so it runs after
        ' GetGirderLeftRightDirectionByOrder.
        If reObj Is Nothing Then Exit Sub
        Dim tempEndK As Integer = reObj.Count
        For k As Integer = 1 To tempEndK
            Dim gInfo As NewGriderInfo = reObj.Item(k)
            If gInfo.Obj.element Is Nothing Then Continue For
            '一、过滤轮廓线的方向
            Dim gBeginP As New PointDouble '点1
            Dim gEndP As New PointDouble '点2

            If TypeOf gInfo.Obj.lineObj Is PolyLineBlock Then
                DirectCast(gInfo.Obj.lineObj, PolyLineBlock).GetBegEndPoint(gBeginP, gEndP)
            ElseIf TypeOf gInfo.Obj.lineObj Is ArcBlock Then
                DirectCast(gInfo.Obj.lineObj, ArcBlock).GetBegEndPoint(gBeginP, gEndP)
                If gInfo.Obj.LeftRightNormal = False Then
                    Dim TempgEndP As PointDouble = gBeginP
                    gBeginP = gEndP
                    gEndP = TempgEndP
                End If
            End If

            If Not gInfo.leftObj Is Nothing AndAlso Not gInfo.leftObj.lineObj Is Nothing Then
                If TypeOf gInfo.leftObj.lineObj Is PolyLineBlock Then
                    Dim LgBeginP As New PointDouble '点1
                    Dim LgEndP As New PointDouble '点2
                    DirectCast(gInfo.leftObj.lineObj, PolyLineBlock).GetBegEndPoint(LgBeginP, LgEndP)
                    ' A left polyline is reversed when its begin is nearer the girder line than
                    ' its end, so afterwards its end touches the girder. For a left arc, nearness
                    ' is the smaller distance from each of its ends to either girder end point.
                    If GetMinPtToLine(LgBeginP, gBeginP, gEndP) < GetMinPtToLine(LgEndP, gBeginP, gEndP) Then
                        ConstructGraphyReversed(gInfo.leftObj.lineObj, gInfo.leftObj.LeftRightNormal)
                    End If
                ElseIf TypeOf gInfo.leftObj.lineObj Is ArcBlock Then
                    Dim LgBeginP As New PointDouble '点1
                    Dim LgEndP As New PointDouble '点2
                    DirectCast(gInfo.leftObj.lineObj, ArcBlock).GetBegEndPoint(LgBeginP, LgEndP)
                    If Math.Min(CalcDistance(LgBeginP, gBeginP), CalcDistance(LgBeginP, gEndP)) < Math.Min(CalcDistance(LgEndP, gBeginP), CalcDistance(LgEndP, gEndP)) Then
                        ConstructGraphyReversed(gInfo.leftObj.lineObj, gInfo.leftObj.LeftRightNormal)
                    End If
                End If
            End If

            If Not gInfo.rightObj Is Nothing AndAlso Not gInfo.rightObj.lineObj Is Nothing Then
                If TypeOf gInfo.rightObj.lineObj Is PolyLineBlock Then
                    Dim RgBeginP As New PointDouble '点1
                    Dim RgEndP As New PointDouble '点2
                    DirectCast(gInfo.rightObj.lineObj, PolyLineBlock).GetBegEndPoint(RgBeginP, RgEndP)
                    ' This mirrors the left side: the right outline is reversed when its end is
                    ' nearer the girder, so afterwards its begin touches the girder.
                    If GetMinPtToLine(RgEndP, gBeginP, gEndP) < GetMinPtToLine(RgBeginP, gBeginP, gEndP) Then
                        ConstructGraphyReversed(gInfo.rightObj.lineObj, gInfo.rightObj.LeftRightNormal)
                    End If
                ElseIf TypeOf gInfo.rightObj.lineObj Is ArcBlock Then
                    Dim RgBeginP As New PointDouble '点1
                    Dim RgEndP As New PointDouble '点2
                    DirectCast(gInfo.rightObj.lineObj, ArcBlock).GetBegEndPoint(RgBeginP, RgEndP)
                    If Math.Min(CalcDistance(RgEndP, gBeginP), CalcDistance(RgEndP, gEndP)) < Math.Min(CalcDistance(RgBeginP, gBeginP), CalcDistance(RgBeginP, gEndP)) Then
                        ConstructGraphyReversed(gInfo.rightObj.lineObj, gInfo.rightObj.LeftRightNormal)
                    End If
                End If
            End If

            ' Secondary spans go through the same pass. An empty ObjCol simply makes the inner
            ' loop run zero times.
            If Not gInfo.ObjCol Is Nothing Then
                GetGirderLeftRightObjByDirection(gInfo.ObjCol)
            End If
        Next
    End Sub
    ''' <summary>
    ''' 按照筋的平齐面，求拼接点
    ''' </summary>
    ''' <param name="idsCol"></param>
    ''' <param name="reColObj"></param>
    ''' <remarks></remarks>
    Private Shared Sub JudgeLeftRightObj(ByVal idsCol As Collection, ByVal idsColObjCol As Collection, ByRef reColObj As Collection)
        ' Concatenates the span lists held in idsColObjCol into reColObj, in the order of idsCol,
        ' with item k of one paired with item k of the other. Nothing is added unless both
        ' collections exist and have the same count.
        If Not idsColObjCol Is Nothing And Not idsCol Is Nothing Then
            If idsColObjCol.Count = idsCol.Count Then

                For k As Integer = 1 To idsCol.Count
                    Dim tempCol As Collection = idsColObjCol.Item(k)
                    If Not tempCol Is Nothing AndAlso tempCol.Count > 0 Then
                        ' A forward main girder keeps its spans in their order. Under a reversed
                        ' girder the spans are appended last to first, and each span's left and
                        ' right neighbours are exchanged so that sides still match the walking
                        ' direction. Example: spans A, B, C are appended as C, B, A.
                        If idsCol.Item(k).Obj.LeftRightNormal Then
                            For z As Integer = 1 To tempCol.Count
                                reColObj.Add(tempCol.Item(z))
                            Next
                        Else
                            For z As Integer = tempCol.Count To 1 Step -1
                                Dim tempInfo As NewGriderInfo = DirectCast(tempCol.Item(z), NewGriderInfo)
                                ' Each side is first copied into a new KSGriderData through its
                                ' chained setters, and only then are the sides cleared. This way
                                ' the swap never reads a side it has already overwritten. The
                                ' element is fetched again from the document by eleId.
                                Dim tempLeftData As KSGriderData = Nothing
                                If Not tempInfo.leftObj Is Nothing Then
                                    tempLeftData = New KSGriderData
                                    tempLeftData.typeIndeSet(tempInfo.leftObj.typeInde).elementSet(Func.PubModule.doc.GetElement(New ElementId(tempInfo.leftObj.eleId))).eleIdSet(tempInfo.leftObj.eleId).lineObjSet(tempInfo.leftObj.lineObj).areObjSet(tempInfo.leftObj.areObj)
                                End If
                                Dim tempRightData As KSGriderData = Nothing
                                If Not tempInfo.rightObj Is Nothing Then
                                    tempRightData = New KSGriderData
                                    tempRightData.typeIndeSet(tempInfo.rightObj.typeInde).elementSet(Func.PubModule.doc.GetElement(New ElementId(tempInfo.rightObj.eleId))).eleIdSet(tempInfo.rightObj.eleId).lineObjSet(tempInfo.rightObj.lineObj).areObjSet(tempInfo.rightObj.areObj)
                                End If
                                tempInfo.rightObj = Nothing
                                If Not tempLeftData Is Nothing Then
                                    tempInfo.rightObj = New KSGriderData
                                    tempInfo.rightObj.typeIndeSet(tempLeftData.typeInde).elementSet(Func.PubModule.doc.GetElement(New ElementId(tempLeftData.eleId))).eleIdSet(tempLeftData.eleId).lineObjSet(tempLeftData.lineObj).areObjSet(tempLeftData.areObj)
                                End If
                                tempInfo.leftObj = Nothing
                                If Not tempRightData Is Nothing Then
                                    tempInfo.leftObj = New KSGriderData
                                    tempInfo.leftObj.typeIndeSet(tempRightData.typeInde).elementSet(Func.PubModule.doc.GetElement(New ElementId(tempRightData.eleId))).eleIdSet(tempRightData.eleId).lineObjSet(tempRightData.lineObj).areObjSet(tempRightData.areObj)
                                End If
                                ' The union ids are swapped with the sides, then set again where
                                ' the new side has an element.
                                Dim tempUnion As String = tempInfo.leftObjUnion
                                tempInfo.leftObjUnion = tempInfo.rightObjUnion
                                tempInfo.rightObjUnion = tempUnion
                                If Not tempInfo.leftObj Is Nothing AndAlso Not tempInfo.leftObj.element Is Nothing Then
                                    tempInfo.leftObjUnion = tempInfo.leftObj.element.Id.ToString
                                End If
                                If Not tempInfo.rightObj Is Nothing AndAlso Not tempInfo.rightObj.element Is Nothing Then
                                    tempInfo.rightObjUnion = tempInfo.rightObj.element.Id.ToString
                                End If
                                reColObj.Add(tempCol.Item(z))
                            Next
                        End If
                    End If
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' 求单个梁的上下平齐面
    ''' </summary>
    ''' <param name="reObj"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetEveryGirderUpDownXYZ(ByVal m_doc As Autodesk.Revit.DB.Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByRef reObj As Collection)
        ' Computes flush faces for each main girder and then for each of its secondary spans, in
        ' collection order, with results written into each NewGriderInfo. ObjCol must be non-null
        ' here, since its Count is read without a check.
        For k As Integer = 1 To reObj.Count
            Dim gInfo As NewGriderInfo = reObj.Item(k)
            '求主跨
            RebarPublicClass.GetGirderUpDownXYZ(m_doc, m_app, gInfo.Obj.element, gInfo)
            '求次跨
            For n As Integer = 1 To gInfo.ObjCol.Count
                Dim gInfoN As NewGriderInfo = gInfo.ObjCol.Item(n)
                RebarPublicClass.GetGirderUpDownXYZ(m_doc, m_app, gInfoN.Obj.element, gInfoN)
            Next
        Next
    End Sub
    ''' <summary>
    ''' 获取前后物体
    ''' </summary>
    ''' <param name="i"></param>
    ''' <param name="reObj"></param>
    ''' <param name="BeforegInfo"></param>
    ''' <param name="NextgInfo"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetAdjacent_gInfo(ByVal i As Integer, ByVal reObj As Collection, ByRef BeforegInfo As NewGriderInfo, ByRef NextgInfo As NewGriderInfo)
        ' Indexes are 1-based. At the first or last position the matching ByRef argument is left
        ' as the caller passed it, so callers start both as Nothing.
        If i > 1 Then
            BeforegInfo = reObj.Item(i - 1)
        End If
        If i < reObj.Count Then
            NextgInfo = reObj.Item(i + 1)
        End If
    End Sub
    ''' <summary>
    ''' 求点到弧线的最短距离
    ''' </summary>
    ''' <param name="Point"></param>
    ''' <param name="ArcBlock"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetPtToArcBlock(ByVal Point As PointDouble, ByVal ArcBlock As ArcBlock) As Double
        ' Returns zero when IsOnArc places the point on the arc. Otherwise it returns the smaller
        ' distance to either arc end, not to the curve between them. Example: a point off the arc,
        ' 30 from the begin and 80 from the end, gives 30.
        Dim OutD As Double = Double.MaxValue
        If IsOnArc(Point, ArcBlock) = True Then
            OutD = 0
        Else
            Dim BeginP As New PointDouble '点1
            Dim EndP As New PointDouble '点2
            ArcBlock.GetBegEndPoint(BeginP, EndP)
            OutD = Math.Min(CalcDistance(BeginP, Point), CalcDistance(EndP, Point))
        End If
        Return OutD
    End Function
    Private Shared Sub ConstructGraphyReversed(ByRef lineObj As GraphicsBlock, ByRef LeftRightNormal As Boolean)
        ' Polylines are rebuilt end to begin through ConstructGraphy. Arcs keep their geometry and
        ' only have the flag cleared. The flag is set to False rather than toggled, so a second
        ' call leaves it False. Readers swap arc end points whenever the flag is False.
        If TypeOf lineObj Is PolyLineBlock Then
            Dim TlgBeginP As New PointDouble '点1
            Dim TlgEndP As New PointDouble '点2
            DirectCast(lineObj, PolyLineBlock).GetBegEndPoint(TlgBeginP, TlgEndP)
            lineObj = LayerObjectClass.ConstructGraphy(TlgEndP, TlgBeginP)
            LeftRightNormal = False
        ElseIf TypeOf lineObj Is ArcBlock Then
            LeftRightNormal = False
        End If
    End Sub
    ''' <summary>
    ''' 提取钢筋所在处的梁
    ''' </summary>
    ''' <param name="host"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Sub GetGriderKsNumber(ByVal host As Autodesk.Revit.DB.Element, ByRef reObj As Collection, ByRef FKDatacol As ArrayList, ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application)
        ' The girder collection is built from the host only when reObj is empty, so a collection
        ' the caller has already filled is reused. When a collection exists, FKDatacol is replaced
        ' by GirderFKModelClass.GetGriderKsAdd's result; otherwise it is left unchanged.
        Dim GirderCurveList As New List(Of GraphicsBlock)
        If reObj.Count = 0 Then
            RebarGriderClass.GetGriderKsCol(doc, app, host, reObj)
        End If
        If reObj.Count = 0 Then
            Exit Sub
        End If
        FKDatacol = GirderFKModelClass.GetGriderKsAdd(reObj)
        Exit Sub
    End Sub
    Public Shared Sub GetGriderKsCol(ByVal m_doc As Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByVal host As Autodesk.Revit.DB.Element, ByRef reColObj As Collection)
        ' This overload passes no level list. The host's type value decides whether the host
        ' stands alone or IntelligentFilter supplies the element ids. The element-id list returned
        ' through rftemplist is not kept.
        GetArrangeGriderKsCol(m_doc, host, reColObj, Nothing, Nothing)
    End Sub
    Public Shared Sub GetGriderKsCol(ByVal m_doc As Document, ByVal host As Autodesk.Revit.DB.Element, ByVal eleidList As List(Of ElementId), ByRef reColObj As Collection)
        ' This overload hands a ready element-id list straight to the six-argument form, so the
        ' host type check and IntelligentFilter are skipped.
        GetArrangeGriderKsCol(m_doc, host, eleidList, Nothing, Nothing, reColObj)
    End Sub
    ''' <summary>
    ''' 按宿主梁求连续梁集合
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="host"></param>
    ''' <param name="reColObj"></param>
    ''' <param name="ListAllLevels"></param>
    ''' <param name="rftemplist"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetArrangeGriderKsCol(ByVal m_doc As Document, ByVal host As Autodesk.Revit.DB.Element, ByRef reColObj As Collection, ByVal ListAllLevels As List(Of Autodesk.Revit.DB.Element), ByRef rftemplist As List(Of ElementId))
        ' rftemplist is replaced first, so callers receive a fresh empty list even on an early
        ' exit. A missing or invalid host returns quietly. A host without a curve location, or
        ' whose curve is neither Line nor Arc (ellipses included), throws.
        rftemplist = New List(Of ElementId)
        If host Is Nothing OrElse Not host.IsValidObject Then Exit Sub
        If TryCast(host.Location, LocationCurve) Is Nothing Then
            Throw New Exception("")
        End If
        Dim hostLocation As LocationCurve = DirectCast(host.Location, LocationCurve)
        If Not TypeOf hostLocation.Curve Is Line AndAlso TryCast(hostLocation.Curve, Arc) Is Nothing Then
            If TypeOf hostLocation.Curve Is Ellipse Then
                Throw New Exception("")
            End If
            Throw New Exception("")
        End If
        ' Unless CalDoc.IsPro is set, RebarDbClass.ClearMemoryProper runs on the document before
        ' the collection is built.
        If Not RebarEngine.PubModule.CalDoc.IsPro Then
            RebarDbClass.ClearMemoryProper(m_doc)
        End If
        Dim eleIdList As New List(Of ElementId)
        ' An empty property value ends the method without a result and without throwing.
        Dim typeValue As String = RevitLib.RevitDBOClass.GetPropertyValue(host, "", m_doc)
        If typeValue.Equals("") Then Exit Sub
        ' String.Contains is a substring test on CanGirderValue. With "L", a typeValue of "L"
        ' matches and the host alone is used. "KL" does not match, so IntelligentFilter collects
        ' the element ids instead. An empty value would match, but it has already exited above.
        If CanGirderValue.Contains(typeValue) Then
            eleIdList.Add(host.Id)
        Else
            Dim filterList As New List(Of Autodesk.Revit.DB.Element)
            IntelligentFilter(m_doc, host, PubModule.m_app, filterList, eleIdList)
        End If
        ' The six-argument overload fills reColObj, and an empty result throws.
        GetArrangeGriderKsCol(m_doc, host, eleIdList, ListAllLevels, rftemplist, reColObj)
        If reColObj.Count = 0 Then
            Throw New Exception("")
        End If
    End Sub

End Class
