' Builds the placement range graphics for the rebar detail line held in DetailLineData and works
' out how far each end of that rebar extends or anchors. The range is built in one of two ways,
' chosen by isDt. Both ways look among the cached OverSifs for supports that the vertical group
' line runs through. They project a line from the foot point on such a support's midline, with a
' length derived from the Tc values, and combine it with the vertical group block through
' TwoLineArea. If no support is found, the parallel block is used instead. The anchoring overrides
' match each rebar end to a board: ends outside every board go through the exposed path, which may
' move the point, and other ends go through the support or no-support handlers.
Imports CadLib
Imports CxGeometryLib
Public Class FjByLine
    Inherits DetailLineClass

    Private _fjIsDtSp As Boolean
    ''' <summary>
    ''' The value is worked out from DetailLineData on each read and is True only when Qswz equals
    ''' "水平".
    ''' </summary>
    ReadOnly Property FjIsDtSp As Boolean
        Get
            Return CType(DetailLineData, RebarEngine.Calculate.CalFjDetailLine).Qswz = "水平"
        End Get
    End Property

    ''' <summary>
    ''' Cache of the supports that intersect ActualBoardList; it stays Nothing until the getter
    ''' first builds it.
    ''' </summary>
    Private _overSifs As List(Of SupportInformation)
    Property OverSifs As List(Of SupportInformation)
        Get
            ' The cache is rebuilt only while the field is Nothing, so assigning Nothing through
            ' the setter makes the next read recompute it from the current board list.
            If _overSifs Is Nothing Then
                Dim netSupports As List(Of RebarEngine.Calculate.CalBase) = BoardIntersection.GetIntersectSupports(ActualBoardList)
                BoardNetObj.storeSupportInformation(netSupports, _overSifs)
            End If
            Return _overSifs
        End Get
        Set(value As List(Of SupportInformation))
            _overSifs = value
        End Set
    End Property

#Region "产生放置范围"
    ''' <summary>
    ''' Chooses between the two range builders by the isDt flag on the detail data. Each builder
    ''' returns either Nothing or an array with a single block, which GetArrangeGraphForCommon then
    ''' reads at index 0.
    ''' </summary>
    Private Function ConstructionFjRangeObjs() As GraphicsBlock()
        Dim fjSpanObjs() As GraphicsBlock = Nothing
        If CType(DetailLineData, RebarEngine.Calculate.CalFjDetailLine).isDt Then
            fjSpanObjs = MakeNewDtFjRangeObjs()
        Else
            fjSpanObjs = MakeNewStFjRangeObjs()
        End If
        Return fjSpanObjs
    End Function

    ''' <summary>
    ''' Uses the first support that the vertical group line runs through and whose projection
    ''' succeeds. If no such support exists, it falls back to the parallel group block. If supports
    ''' exist but every projection returns Nothing, the fallback is skipped and the result is
    ''' Nothing.
    ''' </summary>
    Private Function MakeNewDtFjRangeObjs() As GraphicsBlock()
        Dim fjAttachSupports As List(Of SupportInformation) = GetFjAttachSupports(OverSifs)
        Dim fjParallelObj As GraphicsBlock = CType(DetailLineData, RebarEngine.Calculate.CalFjDetailLine).GetGroupParallelGraphBlock
        Dim fjVerObj As GraphicsBlock = CType(DetailLineData, RebarEngine.Calculate.CalFjDetailLine).GetGroupVerticalGraphBlock
        Dim retFjObjs() As GraphicsBlock = Nothing
        Dim isHaveSupportAttach As Boolean = False
        For Each attachSif As SupportInformation In fjAttachSupports
            isHaveSupportAttach = True
            Dim tempFjObj As GraphicsBlock = CreateDtProjectFjLine(attachSif)
            If tempFjObj Is Nothing Then Continue For
            Dim resGraphy As GraphicsBlock = Nothing
            ' TwoLineArea builds resGraphy from the projected line and the vertical group block,
            ' and that block becomes the range.
            TwoLineArea(tempFjObj, fjVerObj, resGraphy)
            If retFjObjs Is Nothing Then
                ReDim retFjObjs(0)
            Else
                ReDim retFjObjs(retFjObjs.Length)
            End If
            retFjObjs(UBound(retFjObjs)) = resGraphy
            ' Exit For keeps only the first successful projection, so the array never holds more
            ' than one element.
            Exit For
        Next
        Dim tempFjParallelObj As GraphicsBlock
        Dim rngJoinObj As GraphicsBlock = Nothing
        ' This branch runs only when GetFjAttachSupports returned an empty list.
        If Not isHaveSupportAttach Then
            tempFjParallelObj = fjParallelObj
            TwoLineArea(tempFjParallelObj, fjVerObj, rngJoinObj)
            ReDim retFjObjs(0)
            retFjObjs(0) = rngJoinObj
        End If
        Return retFjObjs
    End Function

    ''' <summary>
    ''' Has the same structure as MakeNewDtFjRangeObjs, but the projected line reaches to both sides
    ''' of the support through CreateStProjectFjLine.
    ''' </summary>
    Private Function MakeNewStFjRangeObjs() As GraphicsBlock()
        Dim fjAttachSupports As List(Of SupportInformation) = GetFjAttachSupports(OverSifs)
        Dim fjParallelObj As GraphicsBlock = CType(DetailLineData, Calculate.CalFjDetailLine).GetGroupParallelGraphBlock
        Dim fjVerObj As GraphicsBlock = CType(DetailLineData, Calculate.CalFjDetailLine).GetGroupVerticalGraphBlock
        Dim retFjObjs() As GraphicsBlock = Nothing
        Dim isHaveSupportAttach As Boolean = False
        For Each attachSif As SupportInformation In fjAttachSupports
            isHaveSupportAttach = True
            Dim tempFjObj As GraphicsBlock = CreateStProjectFjLine(attachSif)
            If tempFjObj Is Nothing Then Continue For
            Dim resGraphy As GraphicsBlock = Nothing
            TwoLineArea(tempFjObj, fjVerObj, resGraphy)
            If retFjObjs Is Nothing Then
                ReDim retFjObjs(0)
            Else
                ReDim Preserve retFjObjs(retFjObjs.Length)
            End If
            retFjObjs(UBound(retFjObjs)) = resGraphy
            Exit For
        Next
        Dim tempFjParallelObj As GraphicsBlock
        Dim rngJoinObj As GraphicsBlock = Nothing
        If Not isHaveSupportAttach Then
            tempFjParallelObj = fjParallelObj
            TwoLineArea(tempFjParallelObj, fjVerObj, rngJoinObj)
            ReDim retFjObjs(0)
            retFjObjs(0) = rngJoinObj
        End If
        Return retFjObjs
    End Function

    '建立断跨的投影线
    Public Function CreateDtProjectFjLine(attachSif As SupportInformation) As GraphicsBlock
        ' Overlays the vertical group block on the support outline and takes the centre of the
        ' first overlapping piece. It projects that centre onto the support midline to get footPt,
        ' the point where the group crosses the support axis. overVerObjs(0) assumes the overlay
        ' produced at least one piece.
        Dim fjDetailData As Calculate.CalFjDetailLine = CType(DetailLineData, Calculate.CalFjDetailLine)
        Dim fjVerObj As GraphicsBlock = fjDetailData.GetGroupVerticalGraphBlock
        Dim overVerObjs() As GraphicsBlock = Nothing
        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, fjVerObj, attachSif.graphyObj, overVerObjs)
        Dim verObjCenterPt As PointDouble = CxGeometryLib.Cx2DGeometry.GetLineCenterPt(overVerObjs(0))
        Dim footPt As PointDouble = Nothing
        BoardGraph.PointToLineFootPoint(verObjCenterPt, attachSif.midLineObj, footPt)
        Dim fjParallelObj As GraphicsBlock = fjDetailData.GetGroupParallelGraphBlock
        Dim fjLineAng As Double
        getObjAngle(fjParallelObj, fjLineAng)
        ' A line through footPt at the group's angle. Moving the parallel block onto it gives
        ' girOneSideObj, a copy of the group line that passes through the support.
        Dim girParLinegroupParallelGraphBlock As GraphicsBlock = TwoDimensionGraphHandle.pointGetLineParallel(footPt, fjLineAng)
        Dim girOneSideObj As GraphicsBlock = Nothing
        BoardGraph.GetObjAfterMove(fjParallelObj, girParLinegroupParallelGraphBlock, girOneSideObj)

        Dim girOneSideObjFt As PointDouble
        Dim girOneSideObjSc As PointDouble
        ' Splits the moved line into its end that lies in the support and its end on the board
        ' side. girOneSideObjSc then sets the direction of the projection.
        GetSupportPtAndBoardPt(girOneSideObj, attachSif.graphyObj, girOneSideObjFt, girOneSideObjSc)
        Dim tempHandleBoard As RebarEngine.Calculate.CalBase
        Dim tc As Double
        ' Only the first board is used to project the Tc length. With no boards, no line can be
        ' built.
        If ActualBoardList Is Nothing OrElse ActualBoardList.Count = 0 Then Return Nothing
        tempHandleBoard = ActualBoardList(0)
        FjOrKbmjTcProject(girOneSideObjFt, girOneSideObjSc, fjDetailData.SideTc, tempHandleBoard, tc)
        Dim realTcLen As Integer = 0
        ' Non-positive lengths after the Qswz adjustment give Nothing, and the caller then skips
        ' this support.
        DtFjTcLength(fjDetailData.Qswz, attachSif, True, tc, realTcLen)
        If realTcLen <= 0 Then Return Nothing
        ' The line starts half a support width from footPt toward the board side and runs
        ' realTcLen further. For width 300 and realTcLen 900, it spans 150 to 1050 from footPt.
        Dim lineBg As PointDouble = GetPtMovePt(footPt, girOneSideObjSc, attachSif.width / 2)
        Dim lineEd As PointDouble = GetPtMovePt(lineBg, girOneSideObjSc, realTcLen)
        Dim retFjProjectionObj As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(lineBg, lineEd)
        Return retFjProjectionObj
    End Function

    ''' <summary>
    ''' Builds a two-sided line through footPt. Each side gets its own board and its own Tc (LeftTc
    ''' for the begin end, RightTc for the end end).
    ''' </summary>
    Private Function CreateStProjectFjLine(attachSif As SupportInformation) As GraphicsBlock
        Dim fjDetailData As Calculate.CalFjDetailLine = CType(DetailLineData, Calculate.CalFjDetailLine)
        Dim fjVerObj As GraphicsBlock = fjDetailData.GetGroupVerticalGraphBlock
        Dim overVerObjs() As GraphicsBlock = Nothing
        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, fjVerObj, attachSif.graphyObj, overVerObjs)
        Dim verObjCenterPt As PointDouble = CxGeometryLib.Cx2DGeometry.GetLineCenterPt(overVerObjs(0))
        Dim footPt As PointDouble = Nothing
        BoardGraph.PointToLineFootPoint(verObjCenterPt, attachSif.midLineObj, footPt)
        Dim fjParallelObj As GraphicsBlock = fjDetailData.GetGroupParallelGraphBlock
        Dim fjLineAng As Double
        getObjAngle(fjParallelObj, fjLineAng)
        Dim girParLinegroupParallelGraphBlock As GraphicsBlock = TwoDimensionGraphHandle.pointGetLineParallel(footPt, fjLineAng)
        Dim girOneSideObj As GraphicsBlock = Nothing
        BoardGraph.GetObjAfterMove(fjParallelObj, girParLinegroupParallelGraphBlock, girOneSideObj)

        Dim ft As PointDouble
        Dim sc As PointDouble
        Dim m_ft As PointDouble
        Dim m_sc As PointDouble
        girOneSideObj.GetBegEndPoint(ft, sc)
        ' The moved line's endpoints are reordered by GetLocationForGroup into m_ft and m_sc, so
        ' the left and right Tc values attach to consistent ends.
        BoardGeometry.GetLocationForGroup(ft, sc, m_ft, m_sc)

        Dim ftBd As RebarEngine.Calculate.CalBase = Nothing
        Dim scBd As RebarEngine.Calculate.CalBase = Nothing
        Dim usedBoards As List(Of RebarEngine.Calculate.CalBase) = Me.ActualBoardList
        Dim ftTc As Double
        Dim scTc As Double
        Dim realFtTc As Double
        Dim realScTc As Double
        ' Takes the first board whose bottom outline contains m_ft. The next loop does the same
        ' for m_sc.
        For i As Integer = 0 To usedBoards.Count - 1
            Dim bdBottomObj As GraphicsBlock = usedBoards(i).GetBottomGraph
            If GraphicsMathLib.LayerObjectClass.IsVisible(bdBottomObj, m_ft) Then
                ftBd = usedBoards(i)
                Exit For
            End If
        Next
        For i As Integer = 0 To usedBoards.Count - 1
            Dim bdBottomObj As GraphicsBlock = usedBoards(i).GetBottomGraph
            If GraphicsMathLib.LayerObjectClass.IsVisible(bdBottomObj, m_sc) Then
                scBd = usedBoards(i)
                Exit For
            End If
        Next
        ' If only one end lands on a board, both sides use that board. If neither does, no
        ' projection is possible.
        If ftBd Is Nothing AndAlso scBd IsNot Nothing Then
            ftBd = scBd
        ElseIf scBd Is Nothing AndAlso ftBd IsNot Nothing Then
            scBd = ftBd
        ElseIf ftBd Is Nothing AndAlso scBd Is Nothing Then
            Return Nothing
        End If
        FjOrKbmjTcProject(footPt, m_ft, fjDetailData.LeftTc, ftBd, ftTc)
        FjOrKbmjTcProject(footPt, m_sc, fjDetailData.RightTc, scBd, scTc)
        ' Center-line starts use the projected Tc as is. Inner-edge starts add half the support
        ' width, rounded by CInt with round-half-to-even: width 245 adds CInt(122.5) = 122, and
        ' width 250 adds 125. Any other Qswz leaves both lengths at 0, so both ends sit at footPt.
        Select Case fjDetailData.Qswz
            Case "支座中心线", "梁中心线"
                realFtTc = ftTc
                realScTc = scTc
            Case "支座内边线", "梁内边线"
                realFtTc = ftTc + CInt(attachSif.width / 2)
                realScTc = scTc + CInt(attachSif.width / 2)
        End Select
        Dim lineBg As PointDouble = GetPtMovePt(footPt, m_ft, realFtTc)
        Dim lineEd As PointDouble = GetPtMovePt(footPt, m_sc, realScTc)
        Dim retFjProjectionObj As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(lineBg, lineEd)
        Return retFjProjectionObj
    End Function

    ''' <summary>
    ''' Splits the supports into those where the vertical line ends and those it runs through. The
    ''' line is cut at the end supports into pieces collected in takeColGirs. A run-through support
    ''' is returned when any piece overlaps its outline, and Exit For adds each support at most
    ''' once.
    ''' </summary>
    Private Function GetFjAttachSupports(overSifs As List(Of SupportInformation)) As List(Of SupportInformation)
        Dim verObj As GraphicsBlock = CType(DetailLineData, RebarEngine.Calculate.CalFjDetailLine).GetGroupVerticalGraphBlock
        Dim endSifs As List(Of SupportInformation) = Nothing
        Dim runThroughSifs As List(Of SupportInformation) = Nothing
        GetFbjOverSupports(overSifs, verObj, endSifs, runThroughSifs)
        Dim takeColGirs As New Collection
        Dim retAttachSups As New List(Of SupportInformation)
        GetLinesTakeOutGir(verObj, New List(Of Integer), endSifs, takeColGirs)
        For Each tempRunSif As SupportInformation In runThroughSifs
            For Each tempFbjObj As GraphicsBlock In takeColGirs
                If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(tempFbjObj, tempRunSif.graphyObj) Then
                    retAttachSups.Add(tempRunSif)
                    Exit For
                End If
            Next
        Next
        Return retAttachSups
    End Function

    ''' <summary>
    ''' 计算断跨筋的真实TC长度
    ''' </summary>
    ''' <param name="qswz">起始位置</param>
    ''' <param name="isLeft">是否是左边TC</param>
    ''' <param name="tc">线性编号的TC长度</param>
    ''' <param name="realTc">TC实际的长度</param>
    Private Sub DtFjTcLength(qswz As String, sif As SupportInformation, isLeft As Boolean, tc As Double, ByRef realTc As Double)
        ' Converts the projected Tc into a length measured from the support edge, according to
        ' where the start is referenced. For tc 1000 and width 300: outer edge gives 700, center
        ' line gives 1000 - 150 = 850, inner edge gives 1000, and "水平长度" gives 850. Any other qswz
        ' leaves realTc as the caller passed it.
        Dim sifWidth As Double = sif.width
        If qswz = "梁外边线" OrElse qswz = "支座外边线" Then
            realTc = tc - sifWidth
        ElseIf qswz = "梁中心线" OrElse qswz = "支座中心线" Then
            realTc = tc - CInt(sifWidth / 2)
        ElseIf qswz = "梁内边线" OrElse qswz = "支座内边线" Then
            realTc = tc
        ElseIf qswz = "水平长度" Then
            realTc = tc - CInt(sifWidth / 2)
        End If
    End Sub

    ''' <summary>
    ''' If the begin point lies in or on the support outline, it is the support-side point.
    ''' Otherwise the end point is taken as the support-side point without checking it.
    ''' </summary>
    Private Sub GetSupportPtAndBoardPt(obj As GraphicsBlock, supportGraph As GraphicsBlock, ByRef girPt As PointDouble, ByRef boardPt As PointDouble)
        Dim objft As PointDouble
        Dim objsc As PointDouble
        obj.GetBegEndPoint(objft, objsc)
        If GraphicsMathLib.LayerObjectClass.IsVisible(supportGraph, objft) OrElse
            GraphicsMathLib.ComponentMath.IsOnArea(objft, supportGraph) Then
            girPt = objft
            boardPt = objsc
        Else
            girPt = objsc
            boardPt = objft
        End If
    End Sub

    ''' <summary>
    ''' A support whose sides both cross the line counts as run-through. Otherwise it counts as an
    ''' end support only if either endpoint of the line is inside or on its outline. Supports
    ''' matching neither test go into neither list.
    ''' </summary>
    Private Sub GetFbjOverSupports(allGirderEles As List(Of SupportInformation), fbjObj As GraphicsBlock, ByRef endSifs As List(Of SupportInformation), ByRef runThroughSifs As List(Of SupportInformation))
        endSifs = New List(Of SupportInformation)
        runThroughSifs = New List(Of SupportInformation)
        Dim objft As PointDouble
        Dim objSc As PointDouble
        fbjObj.GetBegEndPoint(objft, objSc)
        Dim girMid As GraphicsBlock = Nothing
        Dim girMcObj As GraphicsBlock = Nothing
        Dim commonFun As New CommonF
        For Each tempSif As SupportInformation In allGirderEles
            girMid = tempSif.midLineObj
            girMcObj = tempSif.graphyObj
            If commonFun.IsLineIntersectGirSides(fbjObj, tempSif) Then
                runThroughSifs.Add(tempSif)
            Else
                If GraphicsMathLib.ComponentMath.IsOnArea(objft, girMcObj) OrElse
                   GraphicsMathLib.LayerObjectClass.IsVisible(girMcObj, objft) Then
                    endSifs.Add(tempSif)
                ElseIf GraphicsMathLib.ComponentMath.IsOnArea(objSc, girMcObj) OrElse
                     GraphicsMathLib.LayerObjectClass.IsVisible(girMcObj, objSc) Then
                    endSifs.Add(tempSif)
                End If
            End If
        Next
    End Sub
#End Region

#Region "计算伸出方向长度"
    ''' <summary>
    ''' Decides between the two anchoring paths by whether pt falls inside a used board. Only the
    ''' exposed path can fail and return False. It can also move pt, which reaches the caller
    ''' through ByRef.
    ''' </summary>
    Public Overrides Function CalcRebarAnchoring(ByRef pt As PointDouble, otherPt As PointDouble, isLeft As Boolean,
                                                 anchoringParameter As AnchoringBasicParameter, ByRef bvc As BoardValueClass) As Boolean
        Dim targetBoardEle As RebarEngine.Calculate.CalBase = Nothing
        Dim usedBoards As List(Of RebarEngine.Calculate.CalBase) = Me.ActualBoardList
        BoardGraph.PointMatchBoard(pt, usedBoards, targetBoardEle)
        If targetBoardEle Is Nothing Then
            If Not GetFjRebarSplenAndWzlenForExposed(pt, otherPt, usedBoards, OverSifs, isLeft, bvc) Then
                Return False
            End If
        Else
            ' anchoringParameter must be an FjAnchoringAdditionParameter, or this CType throws.
            GetFjRebarSplenAndWzlenForNotExposed(pt, otherPt, targetBoardEle, anchoringParameter.edgeSupports, isLeft, CType(anchoringParameter, FjAnchoringAdditionParameter).isHole, bvc)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Picks the governing support among those at pt. If the rebar runs parallel to that support's
    ''' midline, the LaE expression supplies the extension. If the rebar crosses the support, it
    ''' anchors through ComeAcrossSupport. Without a support, it anchors into the board, and a hole
    ''' first applies the cover parameter.
    ''' </summary>
    Sub GetFjRebarSplenAndWzlenForNotExposed(pt As PointDouble, otherPt As PointDouble, targetBoardEle As RebarEngine.Calculate.CalBase, graphSupports As List(Of SupportInformation), isLeft As Boolean, isHole As Boolean, ByRef bvc As BoardValueClass)
        Dim sp As SupportInformation = Nothing
        Dim getBoardSupports As List(Of SupportInformation) = Nothing 'temp supportInformation
        GetPointSelfSupports(graphSupports, pt, getBoardSupports)
        SupportPriority(pt, otherPt, getBoardSupports, sp)
        If sp IsNot Nothing Then
            Dim tempObj As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt, otherPt)
            ' The rebar segment is checked against the support midline: parallel means it runs
            ' along the support rather than into it.
            If GraphicsMathLib.LayerObjectClass.IsParallelObj(tempObj, sp.midLineObj) Then
                Dim expression As New BoardExPression(Me)
                expression.GetSpSectionParameter("LaE", isLeft, bvc, "伸入长度", Nothing)
            Else
                Dim sp_AnchoringParameter As New FjSupportAnchoringParameter(pt, otherPt, sp, isLeft, bvc)
                ComeAcrossSupport(sp_AnchoringParameter)
                bvc = sp_AnchoringParameter.bvc
            End If
        Else
            If isHole Then
                GetSpSectionParameterBoardBhc(isLeft, bvc)
            End If
            Dim targetBoard As RebarEngine.Calculate.CalBase
            targetBoard = targetBoardEle
            Dim nsap As New FjNoSupportAnchoringParameter(targetBoard, isLeft, bvc)
            NoSupport(nsap)
            bvc = nsap.bvc
        End If
    End Sub

    ''' <summary>
    ''' pt lies outside every board. GetActualPtForNotExposed must first bring it back onto the
    ''' boards, and if that fails the whole anchoring fails.
    ''' </summary>
    Function GetFjRebarSplenAndWzlenForExposed(ByRef pt As PointDouble, otherPt As PointDouble, boardList As List(Of RebarEngine.Calculate.CalBase), graphSupports As List(Of SupportInformation), isLeft As Boolean, ByRef bvc As BoardValueClass) As Boolean
        '超出范围需要后退的点
        Dim usedBoards As List(Of RebarEngine.Calculate.CalBase) = boardList
        Dim targetBoardEle As RebarEngine.Calculate.CalBase = Nothing
        If GetActualPtForNotExposed(pt, otherPt, boardList.ToArray) Then
            BoardGraph.PointMatchBoard2(pt, usedBoards, targetBoardEle)
            Dim sp As SupportInformation = Nothing
            Dim getBoardSupports As List(Of SupportInformation) = Nothing 'temp supportInformation
            GetPointSelfSupports(graphSupports, pt, getBoardSupports)
            SupportPriority(pt, otherPt, getBoardSupports, sp)
            If sp IsNot Nothing Then
                ' A support at the adjusted point needs a valid back point, or the anchoring is
                ' abandoned.
                If Not GetBackPoint(pt, otherPt, sp) Then Return False
                Dim sp_AnchoringParameter As New FjSupportAnchoringParameter(pt, otherPt, sp, isLeft, bvc)
                ComeAcrossSupport(sp_AnchoringParameter)
                ' The point is written back from the parameter so the caller sees where
                ' ComeAcrossSupport left it.
                pt = sp_AnchoringParameter.Pt
                bvc = sp_AnchoringParameter.bvc
            Else
                ' Unlike the not-exposed path, the cover parameter is applied here whether or not
                ' there is a hole.
                GetSpSectionParameterBoardBhc(isLeft, bvc)
                Dim targetBoard As RebarEngine.Calculate.CalBase
                targetBoard = targetBoardEle
                Dim nsap As New FjNoSupportAnchoringParameter(targetBoard, isLeft, bvc)
                NoSupport(nsap)
                bvc = nsap.bvc
            End If
            ' The net length is built from the final pt in both branches, after any moves.
            ConstructNetLong(pt, otherPt, bvc)
            Return True
        Else
            Return False
        End If
    End Function

    Public Overridable Sub GetSpSectionParameterBoardBhc(isLeft As Boolean, ByRef bvc As BoardValueClass, Optional annotation As String = "-保护层", Optional spVector As CXSolidClass.CxXYZ = Nothing)

    End Sub
#End Region

#Region "获取cb范围"
    ''' <summary>
    ''' The board list is the set returned by RangeBoxBrushBoard for CBase.
    ''' </summary>
    Protected Overrides Function GetActualBoardListForCommon() As List(Of RebarEngine.Calculate.CalBase)
        Return RangeBoxBrushBoard(CBase)
    End Function
#End Region

#Region "构件成线"
    ''' <summary>
    ''' Returns the single range block, or Nothing when no range could be built.
    ''' </summary>
    Protected Overrides Function GetArrangeGraphForCommon() As GraphicsBlock
        Dim fjRangeObjs() As GraphicsBlock = Me.ConstructionFjRangeObjs
        If fjRangeObjs Is Nothing OrElse fjRangeObjs.Count = 0 Then Return Nothing
        Return fjRangeObjs(0)
    End Function

#End Region

#Region "钢筋伸入支座"
    ''' <summary>
    ''' Wraps the vertical support in a parameter object, and the resulting value is copied back
    ''' into bvc after ComeAcrossSupport.
    ''' </summary>
    Public Overrides Sub ComeAcrossJclHandle(pt As PointDouble, otherPt As PointDouble, isLeft As Boolean, verticalSupport As SupportInformation, ByRef bvc As BoardValueClass)
        Dim fjSupportAnchoring As New FjSupportAnchoringParameter(pt, otherPt, verticalSupport, isLeft, bvc)
        ComeAcrossSupport(fjSupportAnchoring)
        bvc = fjSupportAnchoring.bvc
    End Sub
#End Region

#Region "遇到空区域"
    ''' <summary>
    ''' 遇到板洞口，需要取下一个支座锚固
    ''' </summary>
    Public Overrides Sub ComeAcrossNullRegion(ByRef pt As PointDouble, otherPt As PointDouble, arrangeNetGraph As GraphicsBlock, orignGraphObj As GraphicsBlock, supportCol As List(Of SupportInformation),
                                              isLeft As Boolean, isHole As Boolean, ByRef bvc As BoardValueClass)
        ' Always marks the request as a hole, whatever the isHole argument. The boundary supports
        ' are passed as edgeSupports, which the not-exposed path searches. The Boolean result of
        ' CalcRebarAnchoring is discarded, but moves of pt still reach the caller.
        Dim fjAnchoringAddtionParameter As New FjAnchoringAdditionParameter
        fjAnchoringAddtionParameter.edgeSupports = supportCol
        fjAnchoringAddtionParameter.isHole = True
        CalcRebarAnchoring(pt, otherPt, isLeft, fjAnchoringAddtionParameter, bvc)
    End Sub
#End Region

End Class
