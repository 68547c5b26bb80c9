' Works out how much of the current wall's length, and how much volume, is taken over by the walls
' that meet or overlap it, so those parts can be deducted. The method first filters the crossing
' elements down to walls of the accepted kinds that share its vertical range, and notes which of
' them join each end of the cut line. It then intersects each neighbour's plan area with the
' current wall's area and graphics. A cascade of geometric and type tests decides whether the
' neighbour takes each overlap; if it does, the overlap goes either into the returned length or,
' scaled by a shared height, into the ByRef volume. Handled neighbours' areas are appended to
' colWallAreaObj and shear walls to wallObjs, so later neighbours, and later calls given the same
' collections, are clipped against them.
Imports Cpt.DecomposeOperateClass
Imports CadLib
Imports GraphicsMathLib
Imports CptLib
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentLib
Imports RevitCXConversionLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
#Region "CalcSubLen"
    ''' <summary>
    ''' Returns the deducted length; volume deductions go to reVol, and the ids of neighbours that
    ''' took an overlap go to col3DCheckId and colSubVolPole. An empty or missing crossing
    ''' collection returns 0 before any ByRef argument is touched, so in that case colWallAreaObj
    ''' can still be Nothing afterwards.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function CalcSubLen(colCrossWall As Collection, _
                                cutObj As GraphicsBlock, _
                                ByVal ply As Double, _
                                ByVal isUltra As Boolean, _
                                ByVal idQqOrDE As Boolean, _
                                ByVal Poleobjs() As GraphicsBlock, _
                                ByRef colWallAreaObj As Collection, _
                                ByRef wallObjs() As GraphicsBlock, _
                                ByRef reVol As Double, _
                                ByRef col3DCheckId As Collection) As Integer
        Dim SubLen As Double = 0
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Return 0
        ' Created here because the code below counts it, clips against it and appends to it; being
        ' ByRef, the new collection reaches the caller.
        If colWallAreaObj Is Nothing Then colWallAreaObj = New Collection

        Dim curUp As Integer = upheight
        Dim curDown As Integer = downHeight

        '20170308明确需要拆分：'20170307为要求仅CGB才拆分而添加
        If isUltra Then
            ' For the isUltra case the bottom of the range is raised by CGCondition before any
            ' overlap test, and if nothing is left above it there is no deduction. For example,
            ' upheight 3000, downHeight 0 and CGCondition 500 give a range of 500 to 3000, while
            ' upheight 400 returns 0 at once.
            If curUp <= curDown + CGCondition Then Return 0
            curDown += CGCondition
        End If

        Dim curBeg As New PointDouble
        Dim curEnd As New PointDouble
        ' The ends of the cut line are matched against neighbour ends in both loops to find walls
        ' that meet it end to end.
        cutObj.GetBegEndPoint(curBeg, curEnd)

        Dim curPly As Double = ply

        Dim CuryObj As GraphicsBlock = Nothing '构件自身的面域对象
        ' The current element's own plan area: a wall-area class is built straight from the
        ' element, any other class from the current graphics and ply.
        Dim curname As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(curEle, m_doc, 墙宽)
        If curname = 图纸墙面积 Then
            CuryObj = BaseGraphy.ConstructWallAreaObj(curEle)
        Else
            CuryObj = BaseGraphy.GetWallGraphy(curEle, CurGraphy, ply)
        End If

        ' Compared with each neighbour's height in the tie-breaks, and with the shared height
        ' TempHeight when choosing volume over length.
        Dim curheight As Integer = GetWallHeight(m_doc, curEle)

        Dim singleJudge As New Judgement

        '为排除T,28Q,暗柱的分层 20130624
        Dim col As New Collection
        ' col gathers neighbours whose line touches the start of the cut line, and col1 those
        ' touching its end. A count above one at an end later turns a junction deduction from
        ' length into volume.
        Dim col1 As New Collection

        Dim curObj As Element
        Dim curid As String
        Dim curUpHeight As Integer
        Dim curDownHeight As Integer
        Dim tempBeg As PointDouble
        Dim tempEnd As PointDouble

        ' This first pass only classifies end-to-end junctions; it books no deductions.
        For Each curObj In colCrossWall
            If TypeOf curObj Is Wall Then
                curid = ElevationLib.MemoryProperDataClass.GetComponentClassName(curObj, m_doc, 墙宽)
                ' Only T walls, Q walls, wall-area objects and the TableIndex1 class take part. A
                ' T wall is compared only with other T walls, and a dark_Column or GapWall current
                ' element ignores wall-area neighbours. The second loop repeats this filter
                ' exactly, so both passes see the same neighbours.
                If IsTWall(curObj) OrElse IsQWall(curObj) OrElse _
                    curid = 图纸墙面积 OrElse curid = TableIndex1 Then
                    If IsTWall(curEle) Then
                        If Not IsTWall(curObj) Then Continue For
                    Else
                        If (curname = dark_Column OrElse curname = GapWall) AndAlso _
                            curid = 图纸墙面积 Then Continue For
                    End If

                    '20170320这里原本是判断是否壁龛则直接返回0的功能要取消：
                    curUpHeight = 0
                    curDownHeight = 0
                    ' Absolute top and bottom of the neighbour, tested below against the current
                    ' range.
                    ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curObj, curUpHeight, curDownHeight)

                    Dim curObjPly As Double = GetWallPly(curObj, idQqOrDE)

                    Dim TempHeight As Integer = 0
                    ' Neighbours whose vertical range does not meet the current one are ignored;
                    ' TempHeight receives the height later used to turn areas into volumes.
                    If IsCross(curUp, curDown, curUpHeight, curDownHeight, TempHeight) Then
                        Dim curObjHeight As Integer = GetWallHeight(m_doc, curObj)
                        Dim crossObj As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curObj)
                        If Not crossObj Is Nothing Then
                            crossObj.GetBegEndPoint(tempBeg, tempEnd)
                            '墙X于修改墙的起始点
                            '检验必须是首尾相接的
                            If ComponentMath.IsSamePoint(curBeg, tempBeg) OrElse ComponentMath.IsSamePoint(curBeg, tempEnd) Then
                                col.Add(curObj)
                            End If
                            If ComponentMath.IsSamePoint(curEnd, tempBeg) OrElse ComponentMath.IsSamePoint(curEnd, tempEnd) Then
                                col1.Add(curObj)
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' Second pass: for each qualifying neighbour, builds its line and area, finds the
        ' overlaps, decides which wall takes each one and books the deduction.
        Dim overlay As New OverlayClass
        For Each curObj In colCrossWall
            '2016暗柱不进行遮挡
            If TypeOf curObj Is Wall Then '2016这是可以改，暗柱不切割且不遮挡
                Dim curObjID As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(curObj, m_doc, 墙宽)
                If IsTWall(curObj) OrElse IsQWall(curObj) OrElse _
                    curObjID = 图纸墙面积 OrElse curObjID = TableIndex1 Then
                    If IsTWall(curEle) Then
                        If Not IsTWall(curObj) Then Continue For
                    Else
                        If (curname = dark_Column OrElse curname = GapWall) AndAlso curObjID = 图纸墙面积 Then Continue For
                    End If
                    Dim curObjUpHeight As Integer = 0
                    Dim curObjDownHeight As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curObj, curObjUpHeight, curObjDownHeight)
                    Dim curObjPly As Double = GetWallPly(curObj, idQqOrDE)
                    Dim TempHeight As Integer = 0
                    If IsCross(curUp, curDown, curObjUpHeight, curObjDownHeight, TempHeight) Then
                        Dim curObjHeight As Integer = GetWallHeight(m_doc, curObj)
                        Dim crossPolygonObj As GraphicsBlock = Nothing
                        Dim crossPolygonObjb As GraphicsBlock = Nothing

                        ' A wall-area neighbour takes its line and area from the element. Any
                        ' other neighbour has its midline extended to meet the current element,
                        ' and its area is built from that line with half its type thickness; if
                        ' the extension yields Nothing, the neighbour is skipped.
                        If curObjID = 图纸墙面积 Then
                            crossPolygonObj = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curObj)
                            crossPolygonObjb = BaseGraphy.ConstructWallAreaObj(curObj)
                        Else
                            '先延长到地脚墙墙中
                            Dim tempCol As New Collection
                            tempCol.Add(curEle)
                            crossPolygonObj = BaseGraphy.GetWallMidlineObj(curObj)
                            crossPolygonObj = GetExtendWallLocation(crossPolygonObj, curObj, curEle)
                            If crossPolygonObj Is Nothing Then Continue For
                            Dim crossPl As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, curObj)
                            crossPolygonObjb = BaseGraphy.GetAreaObj(crossPolygonObj, crossPl / 2)
                        End If

                        If Not crossPolygonObj Is Nothing Then
                            Dim crossBeg As New PointDouble
                            Dim crossEnd As New PointDouble
                            crossPolygonObj.GetBegEndPoint(crossBeg, crossEnd)

                            If Not crossPolygonObjb Is Nothing Then
                                Dim overObjs1() As GraphicsBlock = Nothing
                                ' Pieces of the current graphics that overlap the neighbour's
                                ' area. Each piece becomes one WallOverClass below, and their
                                ' lengths are what may be deducted; if there are none, the
                                ' neighbour adds nothing.
                                overlay.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, crossPolygonObjb, overObjs1)
                                If Not overObjs1 Is Nothing Then

                                    Dim issetObj As Boolean = False
                                    Dim isBegMidP As Boolean = False
                                    Dim isEndMidP As Boolean = False

                                    ' issetObj marks an end-to-end junction with the extended
                                    ' neighbour line, and isBegMidP and isEndMidP record which end
                                    ' of the cut line meets it.
                                    If ComponentMath.IsSamePoint(curBeg, crossBeg) OrElse ComponentMath.IsSamePoint(curBeg, crossEnd) Then
                                        issetObj = True '表示在中线上
                                        isBegMidP = True
                                    End If
                                    If ComponentMath.IsSamePoint(curEnd, crossBeg) OrElse ComponentMath.IsSamePoint(curEnd, crossEnd) Then
                                        issetObj = True ' 表示在中线上
                                        isEndMidP = True ' 表示在中线上
                                    End If

                                    ' Used only as the last tie-breaker in two of the same-type
                                    ' branches below.
                                    Dim curObjce As Boolean = IsBigger(curEle, curObj, False)

                                    '判断端点是否在墙面积对象内
                                    Dim isEndPartInCurVisible As Boolean = False
                                    Dim isBegPInCrvPath As Boolean = False
                                    ' A point on an area's path counts as inside as well, so a
                                    ' boundary hit sets both flags, while the ElseIf sets only the
                                    ' visible flag; the path flag is therefore the stricter of the
                                    ' two.
                                    If OverlayClass.IsOnObjPath(CuryObj, crossBeg) OrElse OverlayClass.IsOnObjPath(CuryObj, crossEnd) Then
                                        isBegPInCrvPath = True
                                        isEndPartInCurVisible = True
                                    ElseIf LayerObjectClass.IsVisible(CuryObj, crossBeg) OrElse _
                                        LayerObjectClass.IsVisible(CuryObj, crossEnd) Then '以上两个表示关联对象端点在墙面积对象内'
                                        isEndPartInCurVisible = True
                                    End If
                                    Dim isBegStartInCurVisible As Boolean = False
                                    Dim isBegStart As Boolean = False
                                    ' The same test the other way round: ends of the current cut
                                    ' line against the neighbour's area.
                                    If OverlayClass.IsOnObjPath(crossPolygonObjb, curBeg) OrElse OverlayClass.IsOnObjPath(crossPolygonObjb, curEnd) Then
                                        isBegStart = True
                                        isBegStartInCurVisible = True
                                    ElseIf LayerObjectClass.IsVisible(crossPolygonObjb, curBeg) OrElse LayerObjectClass.IsVisible(crossPolygonObjb, curEnd) Then
                                        isBegStartInCurVisible = True
                                    End If

                                    Dim isSameType As Boolean = singleJudge.IsSameTypeWall(m_doc, curObj, curEle)

                                    ' isparallel stays True only if every side-parallel line of
                                    ' the current wall lies over the neighbour's area, and also
                                    ' when there are no such lines. It then steers the deduction
                                    ' to length and makes the recorded area use the GetWallPly
                                    ' thickness.
                                    Dim allCurLines() As GraphicsBlock = GetWallSideParallelMidLine(curEle, False)
                                    Dim isparallel As Boolean = True
                                    For Each curObjLine As GraphicsBlock In allCurLines
                                        If Not OverlayClass.IsLineOverAreaGraphy(curObjLine, crossPolygonObjb) Then
                                            isparallel = False
                                            Exit For
                                        End If
                                    Next
                                    '再求关联对象被本身verArea重叠的部分
                                    Dim unionObjs() As GraphicsBlock = Nothing
                                    ' The overlap of the two areas; without one there is nothing
                                    ' to deduct and the neighbour is skipped, even when overObjs1
                                    ' found pieces.
                                    overlay.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, _
                                                          CuryObj, crossPolygonObjb, _
                                                          unionObjs)
                                    If unionObjs Is Nothing OrElse unionObjs.Count = 0 Then Continue For

                                    Dim col2 As New Collection
                                    ' Each piece is paired only with the first overlap block,
                                    ' because of the Exit For below, so every WallOverClass for
                                    ' this neighbour shares the same overArea. overSideLine
                                    ' collects the parts of that block that are parallel to the
                                    ' current graphics and lie on the current area's boundary.
                                    For Each item As GraphicsBlock In overObjs1
                                        Dim Collinear As New WallOverClass
                                        Collinear.overLine = item
                                        Dim unionObj As UnionBlock
                                        For Each unionObj In unionObjs
                                            Collinear.overArea = unionObj
                                            Dim curOb As GraphicsBlock
                                            For Each curOb In unionObj.data
                                                If LayerObjectClass.IsParallelObj(curOb, CurGraphy) AndAlso OverlayClass.IsOnObjPath(CuryObj, curOb) Then
                                                    If Collinear.overSideLine Is Nothing Then
                                                        ' Grows the array by one slot per matching part,
                                                        ' keeping the earlier entries.
                                                        ReDim Collinear.overSideLine(0)
                                                    Else
                                                        ReDim Preserve Collinear.overSideLine(Collinear.overSideLine.Length)
                                                    End If
                                                    Collinear.overSideLine(Collinear.overSideLine.Length - 1) = curOb
                                                End If
                                            Next
                                            Exit For
                                        Next
                                        col2.Add(Collinear)
                                    Next

                                    If col2.Count = 0 Then Continue For

                                    For Each curCollinear As WallOverClass In col2
                                        Dim LineLen As Double = 0
                                        Dim centerLine As GraphicsBlock = curCollinear.overLine
                                        Dim overCenRes() As GraphicsBlock = Nothing
                                        Dim overObjs() As GraphicsBlock = Nothing
                                        Dim isOverArea As Boolean = False
                                        ReDim overCenRes(0)
                                        ' overCenRes starts as the single piece and is narrowed by
                                        ' the clipping below.
                                        overCenRes(overCenRes.Length - 1) = curCollinear.overLine
                                        Dim cenLineAreaBlock As GraphicsBlock = curCollinear.overArea

                                        Dim curAreaBlock As GraphicsBlock = cenLineAreaBlock
                                        Dim i As Integer = 0

                                        Dim OverObjIsPole As Boolean = False
                                        ' OverObjIsPole is set when any column object overlaps the
                                        ' shared area; such overlaps are then booked only as
                                        ' volume.
                                        If Not Poleobjs Is Nothing Then
                                            For i = 0 To Poleobjs.Length - 1
                                                If overlay.IsOverGraphy(Poleobjs(i), curAreaBlock) Then
                                                    OverObjIsPole = True '面积对象和柱子相交
                                                    Exit For
                                                End If
                                            Next
                                        End If

                                        '需要过滤 10013151  10026033
                                        '当重叠对象，不和柱子相交时 才做以下判断
                                        If Not colWallAreaObj Is Nothing Then '得到条件里面积出来的面积对象
                                            ' The pieces are clipped against every area recorded
                                            ' so far, which includes the areas added for earlier
                                            ' neighbours and for earlier pieces of this neighbour.
                                            ' The Collection index is 1-based.
                                            Dim CountColWallAreaObj As Integer = colWallAreaObj.Count
                                            For i = 1 To CountColWallAreaObj
                                                Dim keptRes As New System.Collections.Generic.List(Of GraphicsBlock)
                                                For Each ploletmp As GraphicsBlock In overCenRes
                                                    Dim overCenResEx() As GraphicsBlock = Nothing
                                                    ' Only the pieces returned in the last output are
                                                    ' kept as the remaining length. If one recorded area
                                                    ' leaves nothing, isOverArea is set and stays set,
                                                    ' so LineLen stays 0 for this piece.
                                                    overlay.FGLineObj1Graphy(GraphicsMathLib.PubModule.CadObj, ploletmp, CType(colWallAreaObj(i).obj, GraphicsBlock), overCenResEx, _
                                                                                           overObjs)
                                                    If Not overObjs Is Nothing Then
                                                        keptRes.AddRange(overObjs)
                                                    End If
                                                Next
                                                If keptRes.Count > 0 Then
                                                    overCenRes = keptRes.ToArray()
                                                Else
                                                    isOverArea = True
                                                End If
                                            Next
                                        End If

                                        '需要过滤 10013151  10026033
                                        If Not wallObjs Is Nothing AndAlso Not OverObjIsPole Then
                                            '面积对象和柱子相交
                                            For i = 0 To wallObjs.Length - 1
                                                If overlay.IsOverGraphy(wallObjs(i), curAreaBlock) Then
                                                    OverObjIsPole = True
                                                    Exit For
                                                End If
                                            Next
                                            ' After Exit For, i is below Length, while a full pass
                                            ' leaves i equal to Length. For example, two shear
                                            ' areas with no overlap end with i = 2, so the piece
                                            ' goes on.
                                            If i < wallObjs.Length Then Continue For
                                        End If

                                        If Not isOverArea Then '如果孔洞对象会遮盖住面积对象就不必计算面积了 
                                            ' LineLen is the total length of whatever pieces
                                            ' survive the clipping.
                                            Dim CountoverObjs As Integer = overCenRes.Count - 1
                                            For i = 0 To CountoverObjs
                                                LineLen += overCenRes(i).CalcLen()
                                            Next
                                        End If

                                        ' reval is True when the neighbour takes the overlap. The
                                        ' branches are tried in order, so a junction is judged
                                        ' only by type and height, even if the walls are also
                                        ' parallel. Heights are integers, so the 0.00001 height
                                        ' tests amount to equality.
                                        Dim reval As Boolean = False
                                        If issetObj Then '相邻墙垂直，此处应该重新组织，当不是同类墙时，墙U或者D大于当前墙的U或者D时才能为True
                                            If isSameType Then
                                                If curObjHeight > curheight Then reval = True
                                            Else
                                                reval = True
                                            End If
                                        ElseIf LayerObjectClass.IsParallelObj(cutObj, crossPolygonObj) Then
                                            '平行墙不遮挡，若是同类墙重叠者则不尽然，这时求得墙厚最大的一个，但问题是如同时有多堵同一类重叠墙
                                            If isSameType Then
                                                If curPly < curObjPly Then
                                                    reval = True
                                                ElseIf Math.Abs(curPly - curObjPly) < 0.00001 Then
                                                    If curheight < curObjHeight Then
                                                        reval = True
                                                    ElseIf Math.Abs(curheight - curObjHeight) < 0.00001 Then
                                                        If (curEle.Id.IntegerValue < curObj.Id.IntegerValue) Then
                                                            reval = True
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                reval = True
                                            End If
                                        ElseIf Not isBegStartInCurVisible AndAlso Not isEndPartInCurVisible Then
                                            If isSameType Then
                                                If curPly < curObjPly Then
                                                    reval = True
                                                ElseIf Math.Abs(curPly - curObjPly) < 0.00001 Then
                                                    If curheight < curObjHeight Then
                                                        reval = True
                                                    ElseIf Math.Abs(curheight - curObjHeight) < 0.00001 Then
                                                        If curObjce Then reval = True
                                                    End If
                                                End If
                                            Else
                                                reval = True
                                            End If
                                        ElseIf isBegStartInCurVisible AndAlso Not isEndPartInCurVisible Then
                                            '改为只要当前为同一墙类，该重叠墙就被遮盖
                                            If isSameType Then
                                                If curheight <= curObjHeight Then reval = True
                                            Else
                                                reval = True
                                            End If
                                        ElseIf isEndPartInCurVisible AndAlso Not isBegStartInCurVisible Then
                                            If isSameType Then
                                                If curheight < curObjHeight Then reval = True
                                            Else
                                                reval = True
                                            End If
                                        ElseIf Not isBegStart AndAlso isBegPInCrvPath Then
                                            If isSameType Then
                                                If curheight <= curObjHeight Then reval = True
                                            Else
                                                reval = True
                                            End If
                                        ElseIf isBegStart AndAlso isBegPInCrvPath Then
                                            If isSameType Then
                                                If curPly < curObjPly Then
                                                    reval = True
                                                ElseIf Math.Abs(curPly - curObjPly) < 0.00001 Then
                                                    If curheight < curObjHeight Then
                                                        reval = True
                                                    ElseIf Math.Abs(curheight - curObjHeight) < 0.00001 Then
                                                        If curObjce Then reval = True
                                                    End If
                                                End If
                                            Else
                                                reval = True
                                            End If
                                        End If

                                        If reval Then
                                            ' Column case: the shared area times TempHeight is
                                            ' added to reVol; for example, an area of 0.06 with
                                            ' TempHeight 2800 adds 168. Then, within the shared
                                            ' vertical band, each previously recorded area
                                            ' returned by GetOverObjWithoutRepeat with a non-zero
                                            ' id is subtracted as its area times the height it
                                            ' shares with that band.
                                            If OverObjIsPole Then
                                                Dim tempSarea As Double = 0
                                                If Not curAreaBlock Is Nothing Then
                                                    tempSarea = curAreaBlock.CalcArea
                                                End If

                                                reVol += tempSarea * TempHeight

                                                Dim tempAreaS As Collection = OrderAreaGraphysByElevation1(colWallAreaObj)
                                                If Not tempAreaS Is Nothing AndAlso tempAreaS.Count > 0 Then
                                                    Dim curObj3D As New OverObjClass
                                                    curObj3D.obj = curAreaBlock
                                                    ' The shared band runs from the higher of the two
                                                    ' bottoms to the lower of the two tops: a current
                                                    ' range of 0 to 3000 and a neighbour range of 500 to
                                                    ' 3600 give 500 to 3000.
                                                    curObj3D.upHeight = Math.Min(curUp, curObjUpHeight)
                                                    curObj3D.downHeight = Math.Max(curDown, curObjDownHeight)
                                                    curObj3D.id = curObj.Id.IntegerValue
                                                    Dim upDownCol2 As Collection
                                                    For Each upDownCol1 As Collection In tempAreaS
                                                        upDownCol2 = Nothing
                                                        GetOverObjWithoutRepeat(curObj3D, upDownCol1, upDownCol2)
                                                        If Not upDownCol2 Is Nothing AndAlso upDownCol2.Count > 0 Then
                                                            For Each curObj3D1 As OverObjClass In upDownCol2
                                                                If Not IsDBNull(curObj3D1.id) AndAlso curObj3D1.id <> 0 Then
                                                                    Dim reheight3 As Integer = 0
                                                                    If IsCross(curObj3D.upHeight, curObj3D.downHeight, _
                                                                               curObj3D1.upHeight, curObj3D1.downHeight, reheight3) Then
                                                                        reVol -= curObj3D1.obj.CalcArea * reheight3
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    Next
                                                End If

                                                ' Keyed by the neighbour's id, so each neighbour is
                                                ' added once, however many pieces or calls reach it.
                                                If Not colSubVolPole.Contains(curObj.Id.IntegerValue) Then
                                                    colSubVolPole.Add(curObj.Id.IntegerValue, curObj.Id.IntegerValue)
                                                End If
                                            Else
                                                ' Non-column case. A neighbour covering less than
                                                ' the wall's height is booked as volume; for
                                                ' example, curheight 3000 and TempHeight 1200 add
                                                ' the area times 1200. A full-height overlap goes to
                                                ' length when parallel, and to volume when the
                                                ' neighbour's end is inside the current area but not
                                                ' on its boundary. A junction goes to volume only
                                                ' when more than one neighbour meets that end.
                                                Dim tempSarea As Double = 0
                                                If Not curAreaBlock Is Nothing Then
                                                    tempSarea = curAreaBlock.CalcArea
                                                End If
                                                If TempHeight < curheight Then
                                                    reVol += tempSarea * TempHeight
                                                    If Not colSubVolPole.Contains(curObj.Id.IntegerValue) Then colSubVolPole.Add(curObj.Id.IntegerValue, curObj.Id.IntegerValue)
                                                ElseIf isparallel Then
                                                    SubLen += LineLen
                                                ElseIf Not isBegPInCrvPath AndAlso isEndPartInCurVisible Then
                                                    reVol += tempSarea * TempHeight
                                                    If Not colSubVolPole.Contains(curObj.Id.IntegerValue) Then colSubVolPole.Add(curObj.Id.IntegerValue, curObj.Id.IntegerValue)
                                                Else
                                                    If issetObj Then
                                                        If isBegMidP AndAlso col.Count > 1 Then '起点在墙中线上
                                                            reVol += tempSarea * TempHeight
                                                            If Not colSubVolPole.Contains(curObj.Id.IntegerValue) Then colSubVolPole.Add(curObj.Id.IntegerValue, curObj.Id.IntegerValue)
                                                        ElseIf isEndMidP AndAlso col1.Count > 1 Then
                                                            reVol += tempSarea * TempHeight
                                                            If Not colSubVolPole.Contains(curObj.Id.IntegerValue) Then colSubVolPole.Add(curObj.Id.IntegerValue, curObj.Id.IntegerValue)
                                                        Else
                                                            SubLen += LineLen
                                                            ' Setting isparallel here makes the recorded area
                                                            ' below use the GetWallPly thickness.
                                                            isparallel = True
                                                        End If
                                                    Else
                                                        SubLen += LineLen
                                                        isparallel = True
                                                    End If
                                                End If
                                            End If
                                            ' Each neighbour that took an overlap is recorded once
                                            ' in col3DCheckId, keyed by its id string.
                                            If Not col3DCheckId.Contains(curObj.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(curObj.Id.IntegerValue, curObj.Id.IntegerValue.ToString)
                                            End If
                                        End If

                                        ' Each measured piece, whatever reval was, records the
                                        ' neighbour's area with the neighbour's own absolute
                                        ' heights in colWallAreaObj. Later pieces and neighbours
                                        ' are clipped against it above, and later column volumes
                                        ' are reduced by it.
                                        Dim objTemp As New OverObjClass
                                        objTemp.obj = crossPolygonObjb
                                        objTemp.id = curObj.Id.IntegerValue
                                        objTemp.upHeight = curObjUpHeight
                                        objTemp.downHeight = curObjDownHeight
                                        ' When isparallel, the area is rebuilt from the extended
                                        ' midline with half of curObjPly, the thickness from
                                        ' GetWallPly under idQqOrDE, instead of the type
                                        ' thickness; if the extension fails, nothing is recorded
                                        ' for this piece.
                                        If isparallel Then
                                            Dim crossPolygonObj1 As GraphicsBlock = BaseGraphy.GetWallMidlineObj(curObj)
                                            crossPolygonObj1 = GetExtendWallLocation(crossPolygonObj1, curObj, curEle)
                                            If crossPolygonObj1 Is Nothing Then Continue For
                                            Dim crossPl As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, curObj)
                                            objTemp.obj = BaseGraphy.GetAreaObj(crossPolygonObj1, curObjPly / 2)
                                        End If
                                        colWallAreaObj.Add(objTemp)
                                    Next
                                    ' A shear wall is added to wallObjs only after all its pieces
                                    ' are handled, so the overlap check above skips later
                                    ' neighbours only; being ByRef, the array also reaches the
                                    ' caller.
                                    If curObjID = PubModule.txt_shear OrElse curObjID = PubModule.txt_shearWall Then
                                        If wallObjs Is Nothing Then
                                            ReDim wallObjs(0)
                                        Else
                                            ReDim Preserve wallObjs(wallObjs.Length)
                                        End If
                                        wallObjs(wallObjs.Length - 1) = crossPolygonObjb
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return SubLen
    End Function
#End Region


End Class
