' Works out how much of the crossing walls or girders that meet one wall or girder should be
' counted against it, returning the results through ByRef arguments. GetTempleteCrossArea removes
' the pole-covered parts from a side graphic. For each crossing wall that IsCross accepts, it adds
' piece lengths to len or piece length times shared height to area. CalcSubLen measures how far a
' girder's midline runs inside each crossing girder's area, less pole cover, and splits that
' length into bigger or relater by bottom height. Both record each counted element's id once in
' col3DCheckId, keyed by the id string.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CADLib
Imports CptLib
Imports Elevationlib
Imports GraphicsMathLib
Imports RevitCXConversionLib
Imports RevitGeometryLib


Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 得到topWall的大样
    ''' </summary>
    Private Sub GetTempleteCrossArea(curWall As Element, poleObjs() As GraphicsBlock, colCrossTWall As Collection, sideObj As GraphicsBlock,
                                     ByRef len As Double, ByRef area As Double, ByRef col3DCheckId As Collection)
        ' Nothing happens when there are no crossing walls; len and area are only added to and
        ' never reset, so the caller sets their starting values.
        If colCrossTWall IsNot Nothing AndAlso colCrossTWall.Count <> 0 Then
            Dim _curWallHeight As Double = 0.0
            Dim _curWallBottomHeight As Double = 0.0
            ' The current wall's absolute top and bottom heights are fetched once and passed to
            ' IsCross with each crossing wall's heights.
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curWall, _curWallHeight, _curWallBottomHeight)
            Dim curWallMidLine As GraphicsBlock = GetWallMidlineObj(curWall)
            Dim curWallMidLiabegPt As New PointDouble
            Dim curWallMidLineendPt As New PointDouble
            ' These midline end points are used below to drop crossing walls that share an end
            ' with this wall and to test whether either end lies in or on a crossing wall's
            ' outline.
            curWallMidLine.GetBegEndPoint(curWallMidLiabegPt, curWallMidLineendPt)
            Dim curWallGraphy As GraphicsBlock = GetWallGraphy(curWall)
            ' curWallhigh is compared with each shared height within a tolerance of 10 to decide
            ' whether a piece counts as length or as area.
            Dim curWallhigh As Double = GetWallHeight(m_doc, curWall)
            '========================================================================
            '下面计算进入墙的过梁墙的立面面积和体积，(主要用在窗扣柱来领导指定了一个没有被墙覆盖的窗台的情况)
            '当过梁没有柱遮挡时，这个过梁的长度和 立梁的面积要加到窗台上
            '========================================================================
            Dim colPole() As GraphicsBlock = Nothing
            ' With no poles, the whole side graphic is the only piece to measure.
            If poleObjs Is Nothing Then
                ReDim colPole(0)
                colPole(0) = sideObj
            Else
                Dim notPole() As GraphicsBlock = Nothing
                Dim notOverObj() As GraphicsBlock = Nothing
                ' Each pole is laid over the side graphic, and every piece GetOverObj1Graphy
                ' returns is appended to notPole; GetNotOverPart then turns those pieces into
                ' colPole.
                For Each onepole In poleObjs
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideObj, onepole, notOverObj)
                    If notOverObj Is Nothing Then Continue For
                    For Each ol In notOverObj
                        If notPole Is Nothing Then
                            ReDim notPole(0)
                        Else
                            ' ReDim Preserve to the old Length grows the array by one, so the next
                            ' line fills the new last slot; for example, length 2 becomes 3 and
                            ' index 2 is written.
                            ReDim Preserve notPole(notPole.Length)
                        End If
                        notPole(notPole.Length - 1) = ol
                    Next
                Next
                GetNotOverPart(sideObj, notPole, colPole)
                ' If GetNotOverPart yields nothing, the whole side graphic is used so the crossing
                ' walls are still measured.
                If colPole Is Nothing Then
                    ReDim colPole(0)
                    colPole(0) = sideObj
                End If
            End If
            '=================过梁墙===========================================================================================
            For Each onepole In colPole
                For Each crossWall As Element In colCrossTWall
                    Dim crossWallHeight As Double = 0.0
                    Dim crossWallBottomHeight As Double = 0.0
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, crossWall, crossWallHeight, crossWallBottomHeight)
                    Dim overWallHeight As Double = 0.0
                    ' IsCross returns the shared height in overWallHeight; when it is false, the
                    ' crossing wall is skipped for this piece.
                    If IsCross(_curWallHeight, _curWallBottomHeight, crossWallHeight, crossWallBottomHeight, overWallHeight) Then
                        Dim crossWallMidLine As GraphicsBlock = GetWallMidlineObj(crossWall)
                        If crossWallMidLine Is Nothing Then Continue For
                        Dim crossWallMidLiabegPt As New PointDouble
                        Dim crossWallMidLineendPt As New PointDouble
                        crossWallMidLine.GetBegEndPoint(crossWallMidLiabegPt, crossWallMidLineendPt)
                        '湖北省本墙的头和尾不能搭接在过梁透视体之内，否则扣减
                        Dim crossWallGraphy As GraphicsBlock = GetWallGraphy(crossWall)
                        If crossWallGraphy Is Nothing Then Continue For
                        ' A crossing wall that begins or ends at either end of this wall's midline
                        ' is skipped, so walls that only meet end to end add nothing.
                        If ComponentMath.IsSamePoint(curWallMidLiabegPt, crossWallMidLiabegPt) Then Continue For
                        If ComponentMath.IsSamePoint(curWallMidLiabegPt, crossWallMidLineendPt) Then Continue For

                        If ComponentMath.IsSamePoint(curWallMidLineendPt, crossWallMidLiabegPt) Then Continue For
                        If ComponentMath.IsSamePoint(curWallMidLineendPt, crossWallMidLineendPt) Then Continue For
                        Dim ColOverObj() As GraphicsBlock = Nothing
                        ' The first branch handles a crossing wall outline in which either midline
                        ' end is visible; the Else branch handles the case where neither is.
                        If LayerObjectClass.IsVisible(crossWallGraphy, curWallMidLiabegPt) OrElse
                            LayerObjectClass.IsVisible(crossWallGraphy, curWallMidLineendPt) Then
                            '如果进入主墙的交点中有一个不在过梁的正投影上，那么取这个部分的过梁的两点面积扣减到窗台的面积上
                            If GraphicsMathLib.OverlayClass.IsOnObjPath(crossWallGraphy, curWallMidLiabegPt) = False AndAlso
                                GraphicsMathLib.OverlayClass.IsOnObjPath(crossWallGraphy, curWallMidLineendPt) = False Then
                                ' Neither end lies on the crossing wall's path, so the pieces stay
                                ' in ColOverObj and are counted by the shared tally at the end of
                                ' the loop body.
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, onepole, crossWallGraphy, ColOverObj)

                            Else
                                ' At least one end lies on the crossing wall's path here, and
                                ' whether the midline itself lies over the crossing wall decides
                                ' how the pieces are counted.
                                If GraphicsMathLib.OverlayClass.IsOnObjPath(crossWallGraphy, curWallMidLiabegPt) OrElse
                                    GraphicsMathLib.OverlayClass.IsOnObjPath(crossWallGraphy, curWallMidLineendPt) Then
                                    '如果本墙的中心线压在了过梁上
                                    If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(curWallMidLine, crossWallGraphy) Then
                                        ' When the midline lies over the crossing wall and
                                        ' IsBigger holds, the pieces go to the shared tally;
                                        ' otherwise only pieces not on the crossing wall's path
                                        ' are counted right here.
                                        If IsBigger(curWall, crossWall, False) = True Then
                                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, onepole, crossWallGraphy, ColOverObj)

                                        Else
                                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, onepole, crossWallGraphy, ColOverObj)
                                            If ColOverObj Is Nothing Then Continue For
                                            For Each oneMinObj As GraphicsBlock In ColOverObj
                                                If Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossWallGraphy, oneMinObj) Then
                                                    ' Same rule as the shared tally: a shared height
                                                    ' within 10 of the wall height counts as length,
                                                    ' otherwise piece length times shared height is
                                                    ' added as area.
                                                    If Math.Abs(overWallHeight - curWallhigh) < 10 Then
                                                        len += oneMinObj.CalcLen
                                                    Else
                                                        area += oneMinObj.CalcLen * overWallHeight
                                                    End If
                                                    ' Collection.Add throws on a duplicate key, so this
                                                    ' Contains check lets the same crossing wall be met
                                                    ' again for another piece without error.
                                                    If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Next
                                            ' Continue For skips the shared tally below, which
                                            ' would otherwise count these pieces a second time.
                                            Continue For
                                        End If
                                    Else
                                        '求交一部分
                                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, onepole, crossWallGraphy, ColOverObj)
                                    End If
                                Else
                                    '求非交部分
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, onepole, crossWallGraphy, ColOverObj)
                                    If ColOverObj Is Nothing Then Continue For
                                    ' A piece counts if IsOverGraphy1 reports no overlap between
                                    ' the two wall outlines, or if the piece is not on the
                                    ' crossing wall's path.
                                    For Each ol4 In ColOverObj
                                        '如果两个墙的左右线重叠到一起
                                        If Not GraphicsMathLib.OverlayClass.IsOverGraphy1(curWallGraphy, crossWallGraphy) OrElse
                                            Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossWallGraphy, ol4) Then
                                            If Math.Abs(overWallHeight - curWallhigh) < 10 Then  '说明过梁刚好在墙的顶部，是过梁，而不是窗台
                                                len += ol4.CalcLen
                                            Else
                                                area += ol4.CalcLen * overWallHeight
                                            End If
                                            If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    Next
                                    Continue For
                                End If
                            End If
                        Else
                            '求交一部分
                            '如果进入主墙的交点都不在过梁的正投影上，
                            '，那么从他们所交的区域开始，到远端，取这个矩形部分的两边面积，然后应该扣减到立面上
                            If (GraphicsMathLib.OverlayClass.IsOnObjPath(crossWallGraphy, curWallMidLiabegPt) OrElse
                                GraphicsMathLib.OverlayClass.IsOnObjPath(crossWallGraphy, curWallMidLineendPt)) Then
                                '如果本墙的中心线压在了过梁上
                                If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(curWallMidLine, crossWallGraphy) Then
                                    ' The decision matches the visible branch: the IsBigger
                                    ' outcome chooses between the shared tally and counting only
                                    ' off-path pieces here.
                                    If IsBigger(curWall, crossWall, False) = True Then
                                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, onepole, crossWallGraphy, ColOverObj)

                                    Else
                                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, onepole, crossWallGraphy, ColOverObj)
                                        If ColOverObj Is Nothing Then Continue For
                                        For Each oneMinObj As GraphicsBlock In ColOverObj
                                            If Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossWallGraphy, oneMinObj) Then
                                                If Math.Abs(overWallHeight - curWallhigh) < 10 Then
                                                    len += oneMinObj.CalcLen
                                                Else
                                                    area += oneMinObj.CalcLen * overWallHeight
                                                End If
                                                If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) Then
                                                    col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                                End If
                                            End If
                                        Next
                                        Continue For
                                    End If
                                Else
                                    '求交一部分
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, onepole, crossWallGraphy, ColOverObj)
                                End If
                            Else
                                '求非交部分
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, onepole, crossWallGraphy, ColOverObj)

                                ' This filtered tally mirrors the one in the visible branch and
                                ' ends with Continue For for the same reason.
                                If ColOverObj Is Nothing Then Continue For
                                For Each ol4 In ColOverObj
                                    '如果两个墙的左右线重叠到一起
                                    If Not GraphicsMathLib.OverlayClass.IsOverGraphy1(curWallGraphy, crossWallGraphy) OrElse
                                        Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossWallGraphy, ol4) Then
                                        If Math.Abs(overWallHeight - curWallhigh) < 10 Then  '说明过梁刚好在墙的顶部，是过梁，而不是窗台
                                            len += ol4.CalcLen
                                        Else
                                            area += ol4.CalcLen * overWallHeight
                                        End If
                                        If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                Next
                                Continue For
                            End If
                        End If
                        ' The shared tally counts every piece left in ColOverObj whole. For
                        ' example, with curWallhigh 3000 and overWallHeight 2995 the difference is
                        ' 5, so a 1200 piece adds 1200 to len; with overWallHeight 600 it adds
                        ' 1200 × 600 = 720000 to area.
                        If ColOverObj IsNot Nothing Then
                            If Math.Abs(overWallHeight - curWallhigh) < 10 Then
                                For Each ol In ColOverObj
                                    len += ol.CalcLen
                                Next
                                '如果是一样高，只加入碰撞3D中
                                If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                End If
                            Else
                                For Each ol In ColOverObj
                                    area += ol.CalcLen * overWallHeight
                                Next
                                If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                End If
                            End If

                        End If
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' 计算跨越的部分的长度
    ''' </summary>
    ''' <param name="girderParam">如果有yes，那么是NO，如果没有，那么是True，第一部分是3D碰撞少的,或者为空的，第二部分是跨到的图形</param>
    Private Sub CalcSubLen(colCrossGirder As Collection, GriderMidLine As GraphicsBlock, girderElem As Element,
                           ByRef bigger As Integer, ByRef relater As Integer, Poleobjs() As GraphicsBlock,
                           ByRef col3DCheckId As Collection, ByRef girderParam As Collection)
        ' Unlike the wall method's len and area, bigger and relater are reset on each call; both
        ' are Integers, so the lengths added to them are whole numbers.
        bigger = 0 '都有时长
        relater = 0
        Dim girderHei As Integer = 0
        Dim girderBottomHei As Integer = 0
        ' girderParam is created when the caller passes Nothing, so entries can be appended; an
        ' existing collection keeps its entries and gets more.
        If girderParam Is Nothing Then
            girderParam = New Collection
        End If
        ' Bottom height comes before top height in this call, and the reference girder's top
        ' height girderHei is what the under-wall checks below use.
        MemoryProperDataClass.GetGriderHeight(m_doc, girderElem, girderBottomHei, girderHei, m_app)
        Dim curgridercrossobj As GraphicsBlock
        Dim oneCrossGridercrossobj As GraphicsBlock
        ' OverlayGraphyLine is reused for every crossing girder and cleared before each LineArea
        ' call, which fills it with x1, y1, x2, y2 at the Collection's 1-based indices 1 to 4.
        Dim OverlayGraphyLine As New Collection
        If colCrossGirder IsNot Nothing AndAlso
            colCrossGirder.Count <> 0 Then
            For Each onegirder As Object In colCrossGirder
                Dim curgirderBottomHei As Integer = 0
                Dim curgirderHei As Integer = 0
                ' The crossing girder's absolute heights are kept for the OverObjClass record if
                ' its length is counted.
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, onegirder, curgirderBottomHei, curgirderHei)
                '求此条过梁的中心线
                oneCrossGridercrossobj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, onegirder)
                ' A crossing girder is skipped when HaveGirderUnderWall holds in either direction
                ' between the two midlines.
                If LayerObjectClass.HaveGirderUnderWall(GriderMidLine, girderHei, oneCrossGridercrossobj) Then Continue For
                If LayerObjectClass.HaveGirderUnderWall(oneCrossGridercrossobj, girderHei, GriderMidLine) Then Continue For
                Dim crossgraphObjbottomHei As Integer, crossgraphObjHei As Integer
                MemoryProperDataClass.GetGriderHeight(m_doc, onegirder, crossgraphObjbottomHei, crossgraphObjHei, m_app)

                ' The crossing girder's area outline, not its midline, is what the reference
                ' midline is overlaid on and what is stored in girderParam.
                curgridercrossobj = ConstructGirderAreaObj(onegirder)
                OverlayGraphyLine.Clear()
                ' A positive LineArea result means the reference midline runs into the area, and
                ' the overlap's two end points are then in OverlayGraphyLine.
                If ComponentMath.LineArea(GriderMidLine, curgridercrossobj, OverlayGraphyLine) > 0 Then
                    '求出了重叠的部分,此部分的长度
                    Dim inLine As GraphicsBlock = Nothing
                    ' inLine rebuilds the overlap as a straight segment or, for an arc midline, as
                    ' an arc with the same centre and radius; other midline types leave it
                    ' Nothing.
                    If TypeOf GriderMidLine Is PolyLineBlock Then
                        inLine = LayerObjectClass.ConstructGraphy(New PointDouble(CDbl(OverlayGraphyLine(1)), CDbl(OverlayGraphyLine(2))),
                             New PointDouble(CDbl(OverlayGraphyLine(3)), CDbl(OverlayGraphyLine(4))))
                    ElseIf TypeOf GriderMidLine Is ArcBlock Then
                        Dim objOrigin As PointDouble = ComponentMath.GetOriginPtByMbr(GriderMidLine.DblMbr)
                        Dim rad As Double = ComponentMath.GetRadiusByMbr(GriderMidLine.DblMbr)
                        Dim startAngle As Double = ComponentMath.GetLineAngle(New PointDouble(CDbl(OverlayGraphyLine(1)), CDbl(OverlayGraphyLine(2))), objOrigin)
                        Dim endAngle As Double = ComponentMath.GetLineAngle(New PointDouble(CDbl(OverlayGraphyLine(3)), CDbl(OverlayGraphyLine(4))), objOrigin)
                        ' The angles are swapped so the arc always runs from the smaller to the
                        ' larger angle about the centre.
                        If startAngle > endAngle Then
                            Dim tempt As Double = startAngle
                            startAngle = endAngle
                            endAngle = tempt
                        End If
                        inLine = LayerObjectClass.ConstructGraphy1(objOrigin, rad, startAngle, endAngle)
                    End If
                    '减去里边的柱子的部分
                    Dim j As Integer = 0
                    Dim overlen As Double = 0.0
                    If Poleobjs IsNot Nothing Then

                        ' A pole that fully contains the overlap stops the loop early, leaving j
                        ' below Poleobjs.Length, and the crossing girder is then skipped; after a
                        ' full run j equals Poleobjs.Length.
                        For j = 0 To Poleobjs.Length - 1
                            '如果包含，那么跳出，不计算
                            If LayerObjectClass.IsFullContain(Poleobjs(j), inLine) Then
                                Exit For
                            End If
                            Dim poleInOverlayGraphyLine As New Collection
                            ' The LineArea result is used as a Boolean here, so any nonzero value
                            ' adds that pole's overlapping segment length to overlen.
                            If ComponentMath.LineArea(inLine, Poleobjs(j), poleInOverlayGraphyLine) Then
                                overlen += CadLib.MathClass.CalcDistance(CDbl(poleInOverlayGraphyLine(1)), CDbl(poleInOverlayGraphyLine(2)), CDbl(poleInOverlayGraphyLine(3)), CDbl(poleInOverlayGraphyLine(4)))
                            End If
                        Next
                        If j < Poleobjs.Length Then Continue For
                    End If
                    ' Net length is the overlap minus pole cover; for example, an overlap of 2400
                    ' with 400 covered gives 2000, while cover of 2400 or more skips this girder.
                    ' Assigning to Integer rounds the distance.
                    Dim len As Integer = ComponentMath.CalcDistance(CDbl(OverlayGraphyLine(1)), CDbl(OverlayGraphyLine(2)), CDbl(OverlayGraphyLine(3)), CDbl(OverlayGraphyLine(4)))
                    If len - overlen <= 0 Then Continue For
                    len = len - overlen

                    Dim begPt As PointDouble
                    Dim endPt As PointDouble
                    ' begPt and endPt first hold the crossing girder's midline ends and are later
                    ' overwritten with the reference midline's ends.
                    oneCrossGridercrossobj.GetBegEndPoint(begPt, endPt)
                    ' An overlap whose second point falls on either end of the crossing girder's
                    ' midline is not counted.
                    Dim tempPt As New PointDouble(CDbl(OverlayGraphyLine(3)), CDbl(OverlayGraphyLine(4)))
                    If ComponentMath.IsSamePoint(begPt, tempPt) = True Then Continue For
                    If ComponentMath.IsSamePoint(endPt, tempPt) = True Then Continue For

                    '添加一个比较，来检验这个底部高度与参考梁的底部高度相比较
                    '确定他们的交点，计算交点到两点的距离，哪个远，哪个就是比较，不能再用中心线比较，因为太多了，所以用中心线的端点比较
                    Dim glinePt As PointDouble = LayerObjectClass.GetTowGraphyPt(GriderMidLine, oneCrossGridercrossobj)
                    ' A crossing girder whose bottom sits higher than the reference girder's adds
                    ' its length to bigger and is recorded in girderParam with its area outline,
                    ' id and heights.
                    If crossgraphObjbottomHei > girderBottomHei Then
                        bigger += len
                        Dim overObjParam As New OverObjClass
                        overObjParam.obj = curgridercrossobj
                        overObjParam.id = onegirder.Id.IntegerValue
                        overObjParam.upHeight = curgirderHei
                        overObjParam.downHeight = curgirderBottomHei
                        girderParam.Add(overObjParam)

                        If Not col3DCheckId.Contains(onegirder.Id.IntegerValue.ToString) Then
                            col3DCheckId.Add(onegirder.Id.IntegerValue, onegirder.Id.IntegerValue.ToString)
                        End If
                        '把每个进入参考梁头部的所有过梁的相同部分加入到一个同一个参数中返回，调用者判断
                    Else
                        ' With equal bottoms, IsBigger decides: when it holds, the length goes to
                        ' relater, the same record is kept, and the loop moves on.
                        If crossgraphObjbottomHei = girderBottomHei Then
                            If IsBigger(girderElem, onegirder, False) Then
                                relater = relater + len
                                Dim overObjParam As New OverObjClass
                                overObjParam.obj = curgridercrossobj
                                overObjParam.id = onegirder.Id.IntegerValue
                                overObjParam.upHeight = curgirderHei
                                overObjParam.downHeight = curgirderBottomHei
                                girderParam.Add(overObjParam)
                                If Not col3DCheckId.Contains(onegirder.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(onegirder.Id.IntegerValue, onegirder.Id.IntegerValue.ToString)
                                End If
                                Continue For
                            End If
                        End If
                        '过梁相同高度，也没有梁，进行判断

                        GriderMidLine.GetBegEndPoint(begPt, endPt)
                        ' Otherwise, when the meeting point is an end of the reference midline and
                        ' GetTowGraphyPt also finds a point the other way round, only the crossing
                        ' girder's id is recorded for the 3D check, with no length added.
                        If ComponentMath.IsSamePoint(glinePt, begPt) Or ComponentMath.IsSamePoint(glinePt, endPt) Then
                            Dim crossGirderPtGline As PointDouble
                            crossGirderPtGline = LayerObjectClass.GetTowGraphyPt(oneCrossGridercrossobj, GriderMidLine)
                            If ComponentMath.IsPtDblNothing(crossGirderPtGline) = True Then Continue For
                            Dim tempLen As Double = ComponentMath.CalcDistance(crossGirderPtGline, New PointDouble(CDbl(OverlayGraphyLine(1)), CDbl(OverlayGraphyLine(2))))
                            If col3DCheckId.Contains(onegirder.Id.IntegerValue.ToString) Then Continue For
                            col3DCheckId.Add(onegirder.Id.IntegerValue, onegirder.Id.IntegerValue.ToString)
                        End If

                    End If
                End If
            Next
        End If
    End Sub

End Class
