' Lays out distribution bars for a slab detail line. Calc picks a source: in range mode the line's
' own boards, otherwise a perpendicular "负筋" or "跨板面筋" line whose arrange graph fully contains
' this line. ArrFjFbj or ArrKbfbj then gather net areas, boards, supports and link boards for
' SameStepOfFbj. SameStepOfFbj cuts each net area at supports and by board, resolves rebar text
' and spacing, removes dj areas found against other bar groups, and draws bars that FbjSubSection
' segments. ArrFjFbj stores a slope flag that GetNetCurves reads, and ComeAcrossNullRegion sets
' bar ends at holes and supports.
Imports CadLib
Imports RebarEngine.Calculate
Imports CXSolidClass
Imports GraphicsMathLib

Public Class PlankFbjByLine
    Inherits DetailLineClass

    ''' <summary>
    ''' RebarInforData is built from this value. After a non-unified run it holds the string of the
    ''' last board piece processed.
    ''' </summary>
    Protected Property MomentRebarInfor As String

    ''' <summary>
    ''' Only ArrFjFbj sets this flag, and GetNetCurves reads it. The ArrKbfbj path keeps the
    ''' previous value, which is False on a new instance.
    ''' </summary>
    Private _isDifferentSlope As Boolean

    Public Overrides ReadOnly Property RebarInforData As RebarInformation
        Get
            Return CreateSpecificRebarInformation(MomentRebarInfor)
        End Get
    End Property

    ''' <summary>
    ''' The position set here is what SameStepOfFbj passes to GetDeductBhcCxOutLine for every board
    ''' piece.
    ''' </summary>
    Public Sub New()
        isRaft = False
        position = enumPosition.top
    End Sub

    ''' <summary>
    ''' This is a substring test. "单挑板负筋" and "双挑板负筋" contain "负筋" and return True. "跨板面筋" returns
    ''' False, which sends Calc to ArrKbfbj.
    ''' </summary>
    Private Function IsFjFbj(ByVal affiliateDetailLineData As DetailLineClass) As Boolean
        If affiliateDetailLineData.ClassName.Contains("负筋") Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Range mode seeks no partner line and lays bars over this line's own boards. Otherwise, a
    ''' missing partner means no bars are produced.
    ''' </summary>
    Public Overrides Sub Calc()

        If DetailLineData.isRangeArrange Then
            ArrFjFbj(Me, Nothing)
        Else
            Dim affiliateDetailLineData As DetailLineClass = FindFjOrKbmjCalculateForSelectStressRebar()
            If affiliateDetailLineData Is Nothing Then Return
            If IsFjFbj(affiliateDetailLineData) Then
                ArrFjFbj(Me, affiliateDetailLineData)
            Else
                ArrKbfbj(Me, affiliateDetailLineData)
            End If
        End If
    End Sub

    Public Sub ArrFjFbj(ByVal groupEle As PlankFbjByLine, ByVal FjGroupEle As PlankFjByLine)

        arrRebarName = "分布筋"
        ' With no partner line, the boards, the net and the slope flag all come from this line
        ' itself.
        Dim getBoardDataClass As DetailLineClass = FjGroupEle
        If getBoardDataClass Is Nothing Then getBoardDataClass = groupEle
        ' The flag is stored in the field that GetNetCurves reads.
        _isDifferentSlope = IsNeedPiecewiseInverseProjection(getBoardDataClass.ActualBoardList)
        '获取构件AND防线，获取网状的所得面
        Dim lineNet As New LineGetNetObj(getBoardDataClass)
        Dim boardDataAboutNet As CompoBoardInformation = lineNet.GetNetObj
        Dim arrangeNetGraphs() As GraphicsBlock = boardDataAboutNet.NetObjs
        If arrangeNetGraphs Is Nothing Then Return

        Dim differPlanarOverFjSifs As List(Of SupportInformation) = Nothing
        ' Only the first net graph is passed here. The resulting support list is reused for every
        ' net graph in SameStepOfFbj.
        bGraph.RangeGetInsectSupportsContainLineOver(arrangeNetGraphs(0), boardDataAboutNet.InterGirWallsifs, differPlanarOverFjSifs)
        Dim linkBoardList As List(Of Calculate.CalBase) = Nothing
        GetKbFbjLinkBoardList(getBoardDataClass.ActualBoardList, linkBoardList)

        SameStepOfFbj(FjGroupEle, arrangeNetGraphs, getBoardDataClass.ActualBoardList, differPlanarOverFjSifs, linkBoardList, True)

    End Sub

    Public Sub ArrKbfbj(ByVal groupEle As PlankFbjByLine, ByVal KbmjGroupEle As PlankKbmjByLine)
        arrRebarName = "跨板分布筋"
        '获取构件AND跨板面筋，获取网状的所得面
        Dim lineNet As New LineGetNetObj(KbmjGroupEle)
        Dim boardDataAboutNet As CompoBoardInformation = lineNet.GetNetObj
        ' Returns early when the cross-slab line yields no net objects. The layout area, boards,
        ' supports and link boards then all come from that line's Kbfbj and Kbmj members.
        If boardDataAboutNet.NetObjs Is Nothing Then Return
        Dim arrangeNetGraphs() As GraphicsBlock = boardDataAboutNet.NetObjs
        If arrangeNetGraphs Is Nothing Then Return
        Dim differPlanarOverFjSifs As List(Of SupportInformation) = boardDataAboutNet.InterGirWallsifs
        Dim netGraphs() As GraphicsBlock = KbmjGroupEle.KbfbjArrangeArea()
        If netGraphs Is Nothing Then Return
        Dim netBoards As List(Of Calculate.CalBase) = KbmjGroupEle.KbfbjAreaBoards
        Dim fdSis As List(Of SupportInformation) = KbmjGroupEle.KbfbjAreaSupports
        Dim linkBoards As List(Of Calculate.CalBase) = KbmjGroupEle.KbmjLinkBoards

        ' The cross-slab line is passed as the partner, so its Id is used when SameStepOfFbj
        ' searches intersecting bar groups.
        SameStepOfFbj(KbmjGroupEle, netGraphs, netBoards, fdSis, linkBoards, False)
    End Sub

    ''' <summary>
    ''' For each net object, this cuts pieces at supports and splits each piece by board. It
    ''' resolves rebar text and spacing, skips pieces claimed by an intersecting bar group,
    ''' subtracts dj areas, and draws bars in what remains.
    ''' </summary>
    Public Sub SameStepOfFbj(affiliateGroupEle As DetailLineClass, netObjs As GraphicsBlock(), actualBoardList As List(Of Calculate.CalBase), differPlanarOverFjSifs As List(Of SupportInformation), linkBoardList As List(Of Calculate.CalBase), isFjFbj As Boolean)

        Dim fbjIsUnification As Boolean
        fbjIsUnification = DirectCast(DetailLineData, Calculate.CalFbjDetailLine).FbjIsUnification
        Dim qbjl As Integer 'r筋间距
        Dim rebarInforOfDifferentThickness As Dictionary(Of String, String) = Nothing
        ' Unified mode uses one rebar string and spacing for the whole line, and stops if that
        ' string is empty. Otherwise a thickness-range table is read here and matched against each
        ' board piece below.
        If fbjIsUnification Then
            MomentRebarInfor = DetailLineData.RebarInfor
            If MomentRebarInfor = "" Then Return
            HandleAboutRebarInfomation(qbjl)
        Else
            rebarInforOfDifferentThickness = BoardDatabaseOperation.ReadRebarInformationofFbjFromData()
        End If

        ' Without the line's parallel graph nothing can be laid, so the method stops.
        Dim netContainLinework As GraphicsBlock = DetailLineData.GetGroupParallelGraphBlock
        If netContainLinework Is Nothing Then Return
        '计算设置-分布筋-'分布筋布置方式：分布筋单独与负筋(跨板面筋)布置，'分布筋与负筋(跨板面筋)搭接计算
        Dim fbjArrangeWay As String = GetCalcSetValueByName("分布筋_CDJSFS")
        Dim islapcalc As Boolean
        ' Lap calculation turns on only for this exact setting text. Any other value leaves
        ' islapcalc False, and Fj intersections are then never searched.
        If fbjArrangeWay = "与负筋(跨板面筋)搭接计算" Then islapcalc = True
        ' This is the Id of the partner line, or 0 when bars are laid from this line alone. It is
        ' passed to the intersection searches below.
        Dim id As Integer = 0
        If affiliateGroupEle IsNot Nothing Then
            id = affiliateGroupEle.DetailLineData.Id
        End If
        Dim VirtualCompoGraph As GraphicsBlock = bGraph.GetCompoboardGraph(actualBoardList)
        For i As Integer = 0 To netObjs.Length - 1
            Dim netObj As GraphicsBlock = netObjs(i)
            ' A Nothing entry returns from the whole method, so later net objects are not
            ' processed either.
            If netObj Is Nothing Then Return
            Dim identifySis As New List(Of SupportInformation)
            Dim notCrossGirders As New List(Of SupportInformation)
            Dim sameNetBlocks As New Collection
            ' Cuts the net object at supports. notCrossGirders is filled here and later drives
            ' support segmenting in FbjSubSection.
            Dim fgObjs As Collection = InsideSupportFgFace(netContainLinework, differPlanarOverFjSifs, netObj, identifySis, notCrossGirders, True, Nothing)
            For Each fgObj As GraphicsBlock In fgObjs
                Dim fbjObjToPlankBoard() As GraphicsBlock = Nothing
                '单挑板分布筋都是沿本构件，不按板布置，并且也没有跨板分布筋的概念
                BoardDivideFbj(fbjIsUnification, fgObj, actualBoardList, fbjObjToPlankBoard)
                ' No board outline overlaps this piece.
                If fbjObjToPlankBoard Is Nothing Then Continue For
                For k As Integer = 0 To fbjObjToPlankBoard.Length - 1
                    Dim boardGraph As GraphicsBlock = fbjObjToPlankBoard(k)
                    ' Non-unified mode picks the rebar string from the thickness of the board
                    ' under this piece. A piece with no matching range is skipped, and spacing is
                    ' recomputed for each piece.
                    If Not fbjIsUnification Then
                        MomentRebarInfor = GraphSuitRebarInformation(boardGraph, actualBoardList, rebarInforOfDifferentThickness)
                        If MomentRebarInfor = "" Then Continue For
                        HandleAboutRebarInfomation(qbjl)
                    End If
                    '底筋要考虑其是否可以直通
                    HostDeductCxOutLine = GetDeductBhcCxOutLine(position)

                    Dim djAreasAboutKbmj() As GraphicsBlock = Nothing, kbmjahjlxAreas() As GraphicsBlock = Nothing, djAreasAboutFj() As GraphicsBlock = Nothing, fjahjlxAreas() As GraphicsBlock = Nothing, djAreasAboutMj() As GraphicsBlock = Nothing, mjahjlxAreas() As GraphicsBlock = Nothing
                    ' Each search returns True when this piece should be skipped entirely.
                    ' Otherwise it fills the dj and ahjlx arrays for its bar group. The Fj search
                    ' runs only in lap mode, so in other modes its two arrays stay Nothing.
                    If NewBoardLineFoundfbjKbfbjYuKbmjIntersectionGraphy(linkBoardList, id, netContainLinework,
                                                                         boardGraph, djAreasAboutKbmj, kbmjahjlxAreas) Then Continue For
                    If NewBoardLineFoundFbjKbfbjYuMjIntersectionGraphy(linkBoardList, id, netContainLinework,
                                                                       boardGraph, djAreasAboutMj, mjahjlxAreas) Then Continue For
                    If islapcalc Then
                        If NewBoardLineFoundFbjKbfbjYuFjIntersectionGraphy(linkBoardList, id, netContainLinework,
                                                                           boardGraph, djAreasAboutFj, fjahjlxAreas) Then Continue For
                    End If


                    Dim holeArea() As GraphicsBlock = Nothing
                    ' Only the dj arrays are subtracted from the piece. holeArea is what remains,
                    ' and a piece with nothing left gets no bars.
                    NetDeductionAboutAcrossDjAreas(boardGraph, djAreasAboutFj, djAreasAboutKbmj, djAreasAboutMj, holeArea)
                    If holeArea Is Nothing Then Continue For
                    ' All six arrays are merged into one and passed as FbjSubSection's first lap
                    ' argument. Its second lap argument is Nothing.
                    Dim djAreas() As GraphicsBlock = AddArray({djAreasAboutFj, fjahjlxAreas, djAreasAboutKbmj, kbmjahjlxAreas, djAreasAboutMj, mjahjlxAreas})
                    For Each objGraph As GraphicsBlock In holeArea
                        Dim anchoringPar As New MjAnchoringAdditionParameter With {.arrangeNetGraph = objGraph, .qbjl = qbjl}
                        ' Bars are drawn inside each remaining region using the spacing resolved
                        ' for this piece.
                        Dim objCols As Collection = DrawRebarLine(anchoringPar)
                        FbjSubSection(objCols, objGraph, notCrossGirders, djAreas, Nothing, arrRebarName)
                    Next
                Next

            Next
        Next
    End Sub


    ''' <summary>
    ''' Runs a fixed chain of integer-keyed dictionaries, each stage consuming the previous output.
    ''' The stages are: hole subsectioning against netArea, support subsectioning with
    ''' notCrossGirders, and two lap passes (djAreasAboutFj, then djAreasAboutKbmj). A null-region
    ''' pass and rebar creation under groupName follow.
    ''' </summary>
    Public Sub FbjSubSection(ByVal objCol As Collection, ByVal netArea As GraphicsBlock, ByVal notCrossGirders As List(Of SupportInformation), ByVal djAreasAboutFj() As GraphicsBlock, djAreasAboutKbmj() As GraphicsBlock, ByVal groupName As String)

        Dim borderObjColByBoardDic As Dictionary(Of Integer, Collection) = BoardTransForm.ColTransformDic(objCol)

        Dim holeObjColByBoardDic As New Dictionary(Of Integer, Collection)
        GetHoleSubSectionCol(borderObjColByBoardDic, netArea, holeObjColByBoardDic)

        Dim mergeSupportsOppositeSideCSEComareDic As Dictionary(Of Integer, Collection) = Nothing
        GetDllSubSectionCol(holeObjColByBoardDic, notCrossGirders, Nothing, mergeSupportsOppositeSideCSEComareDic, Nothing)
        Dim djObjColAreasFjColDic As Dictionary(Of Integer, Collection) = Nothing
        GetLapSubSectionCol(mergeSupportsOppositeSideCSEComareDic, groupName, djAreasAboutFj, djObjColAreasFjColDic)
        Dim djObjColAreasMjColDic As Dictionary(Of Integer, Collection) = Nothing
        GetLapSubSectionCol(djObjColAreasFjColDic, groupName, djAreasAboutKbmj, djObjColAreasMjColDic)
        Dim nullRegionColDic As Dictionary(Of Integer, Collection) = Nothing
        GetNullRegionSubSectionCol(djObjColAreasMjColDic, nullRegionColDic)
        CreateRebarAndRebarDetail(nullRegionColDic, groupName)

    End Sub

    ''' <summary>
    ''' 主要作用底筋直通的存在，与 直接融入至成为ExpandSupportsForFbj一起考虑(向外扩可直通，向外扩要有一个都可直通)
    ''' 也存在只有一块板，但是是两个不同厚度板的情况，所以这种情况是被分成两个图元，也是为此函数所增加
    ''' (对于这种情况中间向外扩的图元是其中一个扩两个图元，相对于另一个扩时不仅负Bhc(底筋直通还是不直通)，
    ''' 向外扩还是不相同，在向外扩中也只考虑不支座本板，)
    ''' </summary>
    Public Sub BoardDivideFbj(ByVal fbjIsUnification As Boolean, ByVal fgObj As GraphicsBlock, boardList As List(Of Calculate.CalBase), ByRef fbjObjsByBoard() As GraphicsBlock)
        ' Unified mode intersects the piece with each board's bottom outline. Non-unified mode
        ' uses outlines merged by equal thickness, giving one piece per thickness group.
        Dim bottomGraphs() As GraphicsBlock = Nothing
        If fbjIsUnification Then
            GetBoardListBottomGraphs(boardList, bottomGraphs)
        Else
            bottomGraphs = ArrangeBoardObjByBoardThickness(boardList)
        End If

        '单挑板的分布筋也是沿本板布置，无搭接之说，故判断是否存在单挑板，也不存在
        For i As Integer = 0 To bottomGraphs.Length - 1
            Dim board As GraphicsBlock = bottomGraphs(i)
            Dim fg() As GraphicsBlock = Nothing

            ' Only fg(0), the first overlap piece, is kept for each outline. The output array
            ' grows by one for each overlapping outline and stays Nothing if none overlaps.
            OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, fgObj, board, fg)
            If fg Is Nothing Then Continue For
            If fbjObjsByBoard Is Nothing Then
                ReDim fbjObjsByBoard(0)
            Else
                ReDim Preserve fbjObjsByBoard(fbjObjsByBoard.Length)
            End If
            fbjObjsByBoard(fbjObjsByBoard.Length - 1) = fg(0)

        Next
    End Sub

    ''' <summary>
    ''' Merges greedily: each board's bottom outline absorbs later boards of exactly equal height
    ''' whose outlines overlap the growing outline, and absorbed Ids are not emitted again. Example:
    ''' A and B both 120 and overlapping, with C at 150, gives two outlines, A merged with B, and C.
    ''' </summary>
    Public Function ArrangeBoardObjByBoardThickness(boardList As List(Of Calculate.CalBase)) As GraphicsBlock()

        Dim boardGraphs() As GraphicsBlock = Nothing
        Dim boardIds As New List(Of Integer)
        For i As Integer = 0 To boardList.Count - 1
            Dim boardData As Calculate.CalBase = boardList(i)
            Dim boardThick As Integer = DirectCast(boardData, Calculate.CalBoard).GetHeight
            Dim boardBottomGraph As GraphicsBlock = boardData.GetBottomGraph
            ' boardIds holds only boards absorbed by an earlier one. The current board's own Id is
            ' never added.
            If boardIds.Contains(boardData.Id) Then Continue For
            For j As Integer = i + 1 To boardList.Count - 1
                Dim boardData1 As Calculate.CalBase = boardList(j)
                If boardIds.Contains(boardData1.Id) Then Continue For
                Dim boardThick1 As Integer = DirectCast(boardData1, Calculate.CalBoard).GetHeight
                If boardThick = boardThick1 Then
                    Dim boardBottomGraph1 As GraphicsBlock = boardData1.GetBottomGraph
                    If Not OverlayClass.IsOverGraphy(boardBottomGraph, boardBottomGraph1) Then Continue For
                    Dim finalArr() As GraphicsBlock = bGraph.DrawObjsMaxGraph({boardBottomGraph, boardBottomGraph1}, False)
                    ' If DrawObjsMaxGraph cannot combine the two outlines, the later board stays
                    ' separate and gets its own entry.
                    If finalArr Is Nothing Then Continue For
                    boardIds.Add(boardData1.Id)
                    boardBottomGraph = finalArr(0)
                End If
            Next

            If boardGraphs Is Nothing Then
                ReDim boardGraphs(0)
            Else
                ReDim Preserve boardGraphs(boardGraphs.Length)
            End If
            boardGraphs(boardGraphs.Length - 1) = boardBottomGraph
        Next
        Return boardGraphs
    End Function

    Public Function GraphSuitBoard(ByVal graph As GraphicsBlock, boardList As List(Of Calculate.CalBase)) As Calculate.CalBase
        '假定分布筋不可能是全跨板布置，个人想法
        Dim board As Calculate.CalBase = Nothing
        If boardList Is Nothing OrElse boardList.Count = 0 Then Return Nothing
        ' Returns the first board, in list order, whose bottom outline passes IsOverGraphy1
        ' against graph.
        For i As Integer = 0 To boardList.Count - 1
            Dim boardGraph As GraphicsBlock = boardList(i).GetBottomGraph
            If OverlayClass.IsOverGraphy1(graph, boardGraph) Then
                board = boardList(i)
                Exit For
            End If
        Next
        Return board
    End Function

    Public Function GraphSuitRebarInformation(ByVal graph As GraphicsBlock, actualBoardList As List(Of Calculate.CalBase), ByVal rebarInformationOfDifferentThickness As Dictionary(Of String, String)) As String

        Dim board As Calculate.CalBase = GraphSuitBoard(graph, actualBoardList)
        Dim boardThickness As Integer = DirectCast(board, Calculate.CalBoard).GetHeight
        Dim rebarInfomation As String = ""
        For Each kyp As KeyValuePair(Of String, String) In rebarInformationOfDifferentThickness
            Dim bhstr As String = kyp.Key
            ' Keys are "lower-upper" thickness ranges, with the lower bound exclusive and the
            ' upper bound inclusive. The first match in dictionary order wins. Example: key
            ' "100-150" matches 120 and 150 but not 100.
            Dim bhEstr As String = bhstr.Split("-")(0)
            Dim bhLstr As String = bhstr.Split("-")(1)
            Dim bhEint As Integer = CInt(bhEstr)
            Dim bhLint As Integer = CInt(bhLstr)
            If boardThickness > bhEint AndAlso Not boardThickness > bhLint Then
                rebarInfomation = kyp.Value
                Exit For
            End If
        Next
        ' An empty result makes SameStepOfFbj skip the piece.
        Return rebarInfomation
    End Function

    Public Sub HandleAboutRebarInfomation(ByRef qbjl As Integer)
        ' Reset to 0 before PlankQbjl fills it from arrRebarName. ArrFjFbj or ArrKbfbj must
        ' therefore have set the name first.
        qbjl = Nothing
        PlankQbjl(arrRebarName, TempFJM, qbjl)
    End Sub


    Private Function FindFjOrKbmjCalculateForSelectStressRebar() As DetailLineClass
        ' The partner line's parallel graph must be perpendicular to ours, and its arrange graph
        ' must fully contain ours. The first such line wins, and its ClassName is copied onto the
        ' created object so that IsFjFbj can test it.
        Dim parallelGraph As GraphicsBlock = DetailLineData.GetGroupParallelGraphBlock
        If parallelGraph Is Nothing Then Return Nothing
        Dim affiliateGroupEle As DetailLineClass = Nothing
        Dim dis As List(Of Calculate.CalBase) = BoardIntersection.GetSpecificNameIntersectComponent(ActualBoardList, "单挑板负筋, 双挑板负筋, 跨板面筋")

        If dis IsNot Nothing Then
            For i As Integer = 0 To dis.Count - 1
                Dim data As Calculate.CalDetailLine = dis(i)
                Dim netContainLinework1 As GraphicsBlock = data.GetGroupParallelGraphBlock
                If netContainLinework1 Is Nothing Then Continue For
                If LayerObjectClass.IsVirticalObj(netContainLinework1, parallelGraph) Then
                    Dim fjd As DetailLineClass = PubModule.CalDoc.CreateCptCalBase(data, data.ClassName)
                    Dim fjEntityObj As GraphicsBlock = fjd.ArrangeGraph
                    If LayerObjectClass.IsFullContain(fjEntityObj, parallelGraph) Then
                        fjd.ClassName = data.ClassName
                        affiliateGroupEle = fjd
                        Exit For
                    End If
                End If
            Next
        End If
        Return affiliateGroupEle
    End Function
    Private Function FindFjOrKbmjCalculateForRange() As DetailLineClass
        Dim parallelGraph As GraphicsBlock = DetailLineData.GetGroupParallelGraphBlock
        If parallelGraph Is Nothing Then Return Nothing
        ' Same-level lines parallel to ours are skipped. Of the lines whose arrange graph overlaps
        ' ours, the one with the largest MaxDiameter wins, and ties keep the earliest.
        Dim dis As List(Of Calculate.CalBase) = PubModule.CalDoc.GetSpecificNameAndLevelComponent("单挑板负筋,双挑板负筋,跨板面筋", DetailLineData.Level)
        Dim affiliateGroupEle As DetailLineClass = Nothing
        If dis IsNot Nothing Then
            Dim comDiameters As New List(Of DetailLineClass)
            For i As Integer = 0 To dis.Count - 1
                Dim data As Calculate.CalDetailLine = dis(i)
                Dim netContainLinework1 As GraphicsBlock = data.GetGroupParallelGraphBlock
                If netContainLinework1 Is Nothing Then Continue For
                If LayerObjectClass.IsParallelObj(netContainLinework1, parallelGraph) Then
                    Continue For
                End If
                Dim fjd As DetailLineClass = PubModule.CalDoc.CreateCptCalBase(data, data.ClassName)
                Dim fjEntityObj As GraphicsBlock = fjd.ArrangeGraph
                If OverlayClass.IsOverGraphy1(fjEntityObj, ArrangeGraph) Then
                    comDiameters.Add(fjd)
                End If
            Next
            If comDiameters Is Nothing OrElse comDiameters.Count = 0 Then Return Nothing
            Dim maxDiameter As Double = Double.MinValue
            For Each fjdCls As DetailLineClass In comDiameters
                If fjdCls.MaxDiameter > maxDiameter Then
                    maxDiameter = fjdCls.MaxDiameter
                    affiliateGroupEle = fjdCls
                End If
            Next
        End If
        Return affiliateGroupEle
    End Function

    Public Overrides Function GetNetCurves(objs() As GraphicsBlock) As List(Of CxCurve)
        Dim fgNetLines As List(Of CxCurve) = Nothing
        ' When ArrFjFbj found boards needing piecewise inverse projection, net curves are
        ' projected across ActualBoardList piece by piece. Otherwise the base computation is used.
        If _isDifferentSlope Then
            PiecewiseInverseProjection(objs, ActualBoardList, fgNetLines)
        Else
            fgNetLines = MyBase.GetNetCurves(objs)
        End If

        Return fgNetLines
    End Function

    Public Overrides Function HookStr() As String
        Return CBase.GetCalcSetValueByName("分布筋_YJMDSFSZWG")
    End Function

    ''' <summary>
    ''' A hole end only gets the "-保护层" section value, written into bvc by BoardExPression.
    ''' </summary>
    Public Sub fbjComeAcrossHole(ByVal isLeft As Boolean, ByRef bvc As BoardValueClass)
        Dim bex As New BoardExPression(Me)
        '这里扣保护层的话，在计算时已经立即考虑过了，是扣保护层的，所以这里无需再扣，因为可能是穿孔，柱，墙，支座，所以带有支座的扣保护层对他无效
        '引用同一位置大钢筋的给爆了，主要是存在梁没有与墙体偏梁的情况
        bex.GetSpSectionParameterPlankBhc(isLeft, bvc, "-保护层", Nothing)
    End Sub

    Public Overrides Function CalcRebarAnchoring(ByRef pt As PointDouble, otherPt As PointDouble, ByVal isLeft As Boolean, anchoringParameter As AnchoringBasicParameter, ByRef bvc As BoardValueClass) As Boolean
        ' A spacing of "0" leaves bvc untouched. Any other value sets the end through the "-水平长度"
        ' section, and both paths return True.
        Dim qbjl As String = GetFbjWfjQbjl()
        If qbjl = "0" Then Return True
        Dim bex As New BoardExPression(Me)
        bex.GetSpSectionParameter(qbjl, isLeft, bvc, "-水平长度", Nothing)

        Return True
    End Function

    Public Overrides Sub ComeAcrossNullRegion(ByRef pt As PointDouble, otherPt As PointDouble, ByVal arrangeNetGraph As GraphicsBlock, ByVal orignGraphObj As GraphicsBlock, supportCol As List(Of SupportInformation), ByVal isLeft As Boolean, ByVal isHole As Boolean, ByRef bvc As BoardValueClass)
        ' Holes take the cover-only end. Other null regions go through CalcRebarAnchoring with no
        ' anchoring parameter.
        If isHole Then
            fbjComeAcrossHole(isLeft, bvc)
        Else
            CalcRebarAnchoring(pt, otherPt, isLeft, Nothing, bvc)
        End If
    End Sub

    Protected Overrides Function GetAdjustmentValueForRebarAvoid() As Double
        ' The partner line's largest bar diameter becomes the avoidance offset when the project
        ' flag GJSFBR is on. The partner is found with whichever search matches how the line was
        ' laid. The result is 0 when the flag is off or no partner is found.
        If Not PubModule.CalDoc.PrjMgr.GJSFBR Then Return 0
        Dim affiliateGroupEle As DetailLineClass = Nothing
        If DetailLineData.isRangeArrange Then
            affiliateGroupEle = FindFjOrKbmjCalculateForRange()
        Else
            affiliateGroupEle = FindFjOrKbmjCalculateForSelectStressRebar()
        End If

        If affiliateGroupEle Is Nothing Then Return 0

        Return affiliateGroupEle.MaxDiameter

    End Function
End Class
