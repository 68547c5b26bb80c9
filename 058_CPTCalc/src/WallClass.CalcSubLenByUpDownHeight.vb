' Works out how the walls in colCrossWall that meet the current element curEle share its space,
' and splits each shared piece into a length or a volume. For each crossing wall whose class and
' height range qualify, it builds a line and an area outline. It overlaps these with the current
' wall's outline curGrap and runs a chain of flags to decide, piece by piece, whether the crossing
' wall counts. Counted pieces either add area times crossing height to reVol, with deductions for
' overlap already stored in colWallAreaObj, or add their length to the returned total.
' colSubVolPole, col3DCheckId, colWallAreaObj and wallObjs carry state from one crossing wall to
' the next within the same loop.
Imports Autodesk.Revit.DB
Imports CADLib
Imports ComponentLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib


Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns the summed length of counted overlap pieces that are not turned into volume, and
    ''' reports volume through reVol. cutObj and col3DCheckId are used without a Nothing test, so
    ''' callers must supply both. reVol is only ever added to or subtracted from, so its value on
    ''' entry carries through.
    ''' </summary>
    Private Function CalcSubLen(ByVal wallUpheight As Double, ByVal wallDownheight As Double, ByVal colCrossWall As Collection, ByVal cutObj As GraphicsBlock, ByVal Poleobjs() As GraphicsBlock, ByRef colWallAreaObj As Collection, ByRef wallObjs() As GraphicsBlock, ByRef reVol As Double, ByRef col3DCheckId As Collection) As Integer
        ' The length is summed as a Double and rounded only once, on return, so the fractions of
        ' several pieces are not lost one by one.
        Dim newLen As Double = 0
        ' A missing or empty list returns 0 at once, and reVol, colWallAreaObj and wallObjs are
        ' left unchanged.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Return 0
        ' A new collection is made here so the caller gets back one it can pass on. Counted pieces
        ' are appended to it further down.
        If colWallAreaObj Is Nothing Then colWallAreaObj = New Collection
        Dim upHeight As Double = 0
        ' CInt rounds half to even, so for example 2999.5 becomes 3000 and 2500.5 becomes 2500.
        ' These integer bounds feed IsCross and the Min/Max range used for deductions.
        Dim Uheight As Integer = CInt(wallUpheight)
        Dim Dheight As Integer = CInt(wallDownheight)
        Dim curBegPt As New PointDouble
        Dim curEndPt As New PointDouble
        ' The cut line's end points are used twice: in the shared-end-point test and in the test
        ' for whether the cut ends lie on or in a crossing wall's area.
        cutObj.GetBegEndPoint(curBegPt, curEndPt)

        ' The current wall's thickness is the first tie-breaker against a crossing wall of the
        ' same type.
        Dim curWallPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, curEle)

        Dim curGrap As GraphicsBlock = Nothing
        Dim wallType As String = MemoryProperDataClass.GetComponentClassName(curEle, m_doc, Ary分类)
        ' curGrap is the outline every overlap test compares against. For class "TQPT" it is built
        ' from the element itself; otherwise it is taken from CurGraphy.
        If wallType = "TQPT" Then
            curGrap = BaseGraphy.ConstructWallAreaObj(curEle)
        Else
            curGrap = BaseGraphy.GetWallGraphy(curEle, CurGraphy)
        End If
        ' The current wall's height, rounded to an integer, is used in the tie-breaks and decides
        ' volume versus length for pieces that touch neither poles nor recorded walls.
        Dim curHeight As Integer = CInt(GetWallHeight(m_doc, curEle))
        Dim eachWall As Element
        Dim judgeClass As New Judgement
        For Each eachWall In colCrossWall
            ' Elements that are not Revit Wall objects are skipped without any effect.
            If TypeOf eachWall Is Wall Then
                Dim type As String = MemoryProperDataClass.GetComponentClassName(eachWall, m_doc, Ary分类)
                ' Only walls that pass IsTWall or IsQWall, or whose class is "TQPT", "20GJT" or
                ' "kjT", take part. Any other wall is ignored.
                If IsTWall(eachWall) OrElse IsQWall(eachWall) OrElse type = "TQPT" OrElse type = "20GJT" OrElse type = "kjT" Then
                    ' When the current element is a T wall, only other T walls are considered. For
                    ' current classes "bTTB" and "Tk", "TQPT" neighbours are skipped.
                    If IsTWall(curEle) Then
                        If Not IsTWall(eachWall) Then Continue For
                    Else
                        If wallType = "bTTB" OrElse wallType = "Tk" Then
                            If type = "TQPT" Then Continue For
                        End If
                    End If

                    Dim upperHei As Integer = 0
                    Dim LowerHei As Integer = 0
                    ' These are the crossing wall's absolute upper and lower heights. They are
                    ' stored with each counted piece and clamp the deduction range.
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, eachWall, upperHei, LowerHei)
                    Dim thisPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, eachWall)
                    Dim upOverHeight As Integer = 0
                    ' Only walls whose height range crosses the current range go on. The value
                    ' IsCross writes to upOverHeight is the height multiplier whenever a piece is
                    ' turned into volume.
                    If BaseGraphy.IsCross(Uheight, Dheight, upperHei, LowerHei, upOverHeight) Then
                        Dim theHeight As Integer = CInt(GetWallHeight(m_doc, eachWall))
                        Dim lineObj As GraphicsBlock = Nothing
                        Dim areaObj As GraphicsBlock = Nothing
                        ' For "TQPT" both shapes come from the component's own graphics. Other
                        ' walls use their midline, extended toward curEle, and an area built with
                        ' half the thickness, for example 240 giving 120, rounded by CInt.
                        If type = "TQPT" Then
                            lineObj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, eachWall)
                            areaObj = BaseGraphy.ConstructWallAreaObj(eachWall)
                        Else
                            Dim tmpExcludeObjs As New Collection
                            tmpExcludeObjs.Add(curEle)
                            lineObj = BaseGraphy.GetWallMidlineObj(eachWall)
                            lineObj = Me.GetExtendWallLocation(lineObj, eachWall, curEle)
                            ' When no extended line can be made, the wall is dropped before any of
                            ' the flags are worked out.
                            If lineObj Is Nothing Then Continue For
                            Dim plyValue As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, eachWall) / 2
                            areaObj = BaseGraphy.GetAreaObj(lineObj, CInt(plyValue))
                        End If
                        ' When the chosen line does not overlap curGrap, each of the wall's two
                        ' side lines is tried and the first that overlaps replaces it. If neither
                        ' overlaps, the line is kept.
                        If Not OverlayClass.IsOverGraphy1(lineObj, curGrap) Then
                            Dim sideObjs As Collection = GetWallSideObj(eachWall, False)
                            If sideObjs IsNot Nothing AndAlso sideObjs.Count = 2 Then
                                Dim Obj1 As GraphicsBlock = sideObjs.Item(1)
                                Dim Obj2 As GraphicsBlock = sideObjs.Item(2)
                                If OverlayClass.IsOverGraphy1(Obj1, curGrap) Then
                                    lineObj = Obj1
                                ElseIf OverlayClass.IsOverGraphy1(Obj2, curGrap) Then
                                    lineObj = Obj2
                                End If
                            End If
                        End If
                        If lineObj IsNot Nothing Then
                            Dim tmpBegPt As PointDouble
                            Dim tmpEndPt As PointDouble
                            ' These end points of the crossing line feed the shared-end-point test
                            ' and the on-path test.
                            lineObj.GetBegEndPoint(tmpBegPt, tmpEndPt)
                            If areaObj IsNot Nothing Then
                                Dim retObj() As GraphicsBlock = Nothing
                                ' retObj receives the pieces of lineObj that overlap areaObj. Each
                                ' piece is judged on its own below.
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineObj, areaObj, retObj)
                                If retObj IsNot Nothing Then
                                    Dim isHasJunPoint As Boolean = False
                                    ' A junction means an end of the cut line coincides with an
                                    ' end of the crossing line. Any of the four pairings is
                                    ' enough.
                                    If ComponentMath.IsSamePoint(curBegPt, tmpBegPt) OrElse ComponentMath.IsSamePoint(curBegPt, tmpEndPt) OrElse _
                                        ComponentMath.IsSamePoint(curEndPt, tmpBegPt) OrElse ComponentMath.IsSamePoint(curEndPt, tmpEndPt) Then
                                        isHasJunPoint = True
                                    End If
                                    ' This comparison is used only as the last tie-break, when
                                    ' type, thickness and height are all equal.
                                    Dim theParallelObj As Boolean = Me.IsBigger(Me.curEle, eachWall, False)
                                    Dim isHasSideOverLine As Boolean = False
                                    Dim isOverSideObj As Boolean = False
                                    ' isOverSideObj means a crossing end point lies on curGrap's
                                    ' path, and it also sets isHasSideOverLine. So isOverSideObj
                                    ' True always implies isHasSideOverLine True, which the ElseIf
                                    ' chain further down relies on.
                                    If OverlayClass.IsOnObjPath(curGrap, tmpBegPt) OrElse OverlayClass.IsOnObjPath(curGrap, tmpEndPt) Then
                                        isOverSideObj = True
                                        isHasSideOverLine = True
                                    ElseIf LayerObjectClass.IsVisible(curGrap, tmpBegPt) OrElse LayerObjectClass.IsVisible(curGrap, tmpEndPt) Then
                                        isHasSideOverLine = True
                                    End If
                                    Dim isOverBigPoint As Boolean = False
                                    Dim hasOverBigPoint As Boolean = False
                                    ' The same pattern checks the cut line's ends against areaObj:
                                    ' hasOverBigPoint True always implies isOverBigPoint True.
                                    If OverlayClass.IsOnObjPath(areaObj, curBegPt) OrElse OverlayClass.IsOnObjPath(areaObj, curEndPt) Then
                                        hasOverBigPoint = True
                                        isOverBigPoint = True
                                    ElseIf LayerObjectClass.IsVisible(areaObj, curBegPt) OrElse LayerObjectClass.IsVisible(areaObj, curEndPt) Then
                                        isOverBigPoint = True
                                    End If
                                    Dim IsSameWall As Boolean = judgeClass.IsSameTypeWall(m_doc, eachWall, curEle)
                                    ' IsOverSideSide stays True only when every parallel side
                                    ' midline of the current wall overlaps areaObj. An empty array
                                    ' leaves it True.
                                    Dim sideMidLines() As GraphicsBlock = GetWallSideParallelMidLine(curEle, False)
                                    Dim IsOverSideSide As Boolean = True
                                    For Each eachLine As GraphicsBlock In sideMidLines
                                        If OverlayClass.IsLineOverAreaGraphy(eachLine, areaObj) = False Then
                                            IsOverSideSide = False
                                            Exit For
                                        End If
                                    Next
                                    Dim unBlocks() As UnionBlock = Nothing
                                    ' unBlocks are the regions where curGrap and areaObj overlap.
                                    ' With none, this wall adds nothing, not even to wallObjs.
                                    OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, curGrap, areaObj, unBlocks)
                                    If unBlocks IsNot Nothing AndAlso unBlocks.Length <> 0 Then
                                        Dim colOverObjs As New Collection
                                        ' For every line piece, only the first union block is
                                        ' examined because of the Exit For. So each piece's
                                        ' overArea is unBlocks(0), and its overSideLine lists that
                                        ' block's edges that are parallel to cutObj and lie on
                                        ' curGrap.
                                        For Each EachOverObj As GraphicsBlock In retObj
                                            Dim tmpWallOverClassObj As New WallOverClass
                                            tmpWallOverClassObj.overLine = EachOverObj
                                            For Each eachOverBaseObj As UnionBlock In unBlocks
                                                tmpWallOverClassObj.overArea = eachOverBaseObj
                                                For Each tempSideObj As GraphicsBlock In eachOverBaseObj.data
                                                    If LayerObjectClass.IsParallelObj(tempSideObj, cutObj) Then
                                                        If OverlayClass.IsOnObjPath(curGrap, tempSideObj) Then
                                                            If tmpWallOverClassObj.overSideLine Is Nothing Then
                                                                ' The array grows by one slot per match. Nothing
                                                                ' becomes length 1, otherwise the length goes up by
                                                                ' one, so Length - 1 is always the new slot.
                                                                ReDim tmpWallOverClassObj.overSideLine(0)
                                                            Else
                                                                ReDim Preserve tmpWallOverClassObj.overSideLine(tmpWallOverClassObj.overSideLine.Length)
                                                            End If
                                                            tmpWallOverClassObj.overSideLine(tmpWallOverClassObj.overSideLine.Length - 1) = tempSideObj
                                                        End If
                                                    End If
                                                Next tempSideObj
                                                Exit For
                                            Next
                                            colOverObjs.Add(tmpWallOverClassObj)
                                        Next
                                        If colOverObjs.Count <> 0 Then
                                            For Each oneWallOverObj As WallOverClass In colOverObjs
                                                Dim EachOverObj As GraphicsBlock = oneWallOverObj.overLine
                                                Dim retEachDecreObj As GraphicsBlock = oneWallOverObj.overArea
                                                Dim isOverPoleObj As Boolean = False
                                                ' isOverPoleObj is set when the piece's overlap
                                                ' region meets any pole or any area already in
                                                ' wallObjs. That includes areas appended earlier in
                                                ' this same loop for "DbGQ" or "DbTq" walls.
                                                If Poleobjs IsNot Nothing Then
                                                    For j As Integer = 0 To Poleobjs.Length - 1
                                                        If OverlayClass.IsOverGraphy(Poleobjs(j), retEachDecreObj) Then
                                                            isOverPoleObj = True
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                                If wallObjs IsNot Nothing Then
                                                    For j As Integer = 0 To wallObjs.Length - 1
                                                        If OverlayClass.IsOverGraphy(wallObjs(j), retEachDecreObj) Then
                                                            isOverPoleObj = True
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                                ' upHeight holds the piece's length from CalcLen,
                                                ' and that length is what gets added to newLen.
                                                upHeight = EachOverObj.CalcLen
                                                ' tempClass records the whole areaObj with the
                                                ' crossing wall's id and absolute heights. It is
                                                ' stored only when the piece counts.
                                                Dim tempClass As New OverObjClass
                                                tempClass.obj = areaObj
                                                tempClass.id = eachWall.Id.IntegerValue
                                                tempClass.upHeight = upperHei
                                                tempClass.downHeight = LowerHei
                                                ' isJian decides whether the piece counts. With a
                                                ' junction, a wall of another type always counts; a
                                                ' wall of the same type counts only if it is
                                                ' strictly taller, so 3000 against 3000 does not.
                                                Dim isJian As Boolean = False
                                                If isHasJunPoint Then
                                                    If IsSameWall Then
                                                        If theHeight > curHeight Then
                                                            isJian = True
                                                        End If
                                                    Else
                                                        isJian = True
                                                    End If
                                                Else
                                                    ' With no junction and parallel lines, same-type
                                                    ' walls are ordered by thickness, then height, then
                                                    ' element id. For example, with equal plies of 200
                                                    ' and equal heights of 3000, current id 101 against
                                                    ' 205 counts, but 205 against 101 would not.
                                                    If LayerObjectClass.IsParallelObj(cutObj, lineObj) Then
                                                        If IsSameWall Then
                                                            If curWallPly < thisPly Then
                                                                isJian = True
                                                            ElseIf Math.Abs(curWallPly - thisPly) < 0.00001 Then
                                                                If curHeight < theHeight Then
                                                                    isJian = True
                                                                ElseIf Math.Abs(curHeight - theHeight) < 0.00001 Then
                                                                    If curEle.Id.IntegerValue < eachWall.Id.IntegerValue Then
                                                                        isJian = True
                                                                    End If
                                                                End If
                                                            End If
                                                        Else
                                                            isJian = True
                                                        End If
                                                    Else
                                                        ' Non-parallel walls are split by the two point
                                                        ' flags. Since the on-path flags imply the broader
                                                        ' ones, the branch for hasOverBigPoint False with
                                                        ' isOverSideObj True is reached only when
                                                        ' isOverBigPoint and isHasSideOverLine are both
                                                        ' True.
                                                        If isOverBigPoint = False AndAlso isHasSideOverLine = False Then
                                                            If IsSameWall Then
                                                                If curWallPly < thisPly Then
                                                                    isJian = True
                                                                ElseIf Math.Abs(curWallPly - thisPly) < 0.00001 Then
                                                                    If curHeight < theHeight Then
                                                                        isJian = True
                                                                    ElseIf Math.Abs(curHeight - theHeight) < 0.00001 Then
                                                                        If theParallelObj Then
                                                                            isJian = True
                                                                        End If
                                                                    End If
                                                                End If
                                                            Else
                                                                isJian = True
                                                            End If
                                                        ElseIf isOverBigPoint AndAlso isHasSideOverLine = False Then
                                                            If IsSameWall Then
                                                                If curHeight <= theHeight Then
                                                                    isJian = True
                                                                End If
                                                            Else
                                                                isJian = True
                                                            End If
                                                        ElseIf isHasSideOverLine AndAlso isOverBigPoint = False Then
                                                            If IsSameWall Then
                                                                If curHeight < theHeight Then
                                                                    isJian = True
                                                                End If
                                                            Else
                                                                isJian = True
                                                            End If
                                                        ElseIf hasOverBigPoint = False AndAlso isOverSideObj = True Then
                                                            If IsSameWall Then
                                                                If curHeight <= theHeight Then
                                                                    isJian = True
                                                                End If
                                                            Else
                                                                isJian = True
                                                            End If
                                                        ElseIf hasOverBigPoint Then
                                                            If isOverSideObj Then
                                                                If IsSameWall Then
                                                                    If curWallPly < thisPly Then
                                                                        isJian = True
                                                                    ElseIf Math.Abs(curWallPly - thisPly) < 0.00001 Then
                                                                        If curHeight < theHeight Then
                                                                            isJian = True
                                                                        ElseIf Math.Abs(curHeight - theHeight) < 0.00001 Then
                                                                            If theParallelObj Then
                                                                                isJian = True
                                                                            End If
                                                                        End If
                                                                    End If
                                                                Else
                                                                    isJian = True
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                                If isJian Then
                                                    If isOverPoleObj Then
                                                        ' Near poles or recorded walls, the overlap region's
                                                        ' area times upOverHeight is added. For example,
                                                        ' 0.06 × 3000 adds 180, before any deductions.
                                                        Dim bigVol As Double = 0
                                                        If retEachDecreObj IsNot Nothing Then
                                                            bigVol = retEachDecreObj.CalcArea
                                                        End If
                                                        reVol += bigVol * upOverHeight
                                                        ' Overlap with areas already recorded is then taken
                                                        ' back out. The piece's range is the intersection of
                                                        ' both walls: Uheight 3000 with upperHei 2800 gives
                                                        ' 2800, and Dheight 0 with LowerHei 100 gives 100.
                                                        Dim allBigAreaObjs As Collection = OrderAreaGraphysByElevation1(colWallAreaObj)
                                                        If allBigAreaObjs IsNot Nothing AndAlso allBigAreaObjs.Count > 0 Then
                                                            Dim tmpSingleObj As New OverObjClass
                                                            tmpSingleObj.obj = retEachDecreObj
                                                            tmpSingleObj.upHeight = Math.Min(Uheight, upperHei)
                                                            tmpSingleObj.downHeight = Math.Max(Dheight, LowerHei)
                                                            tmpSingleObj.id = eachWall.Id.IntegerValue
                                                            For Each singleEleClassItem As Collection In allBigAreaObjs
                                                                Dim retLis As Collection = Nothing
                                                                GetOverObjWithoutRepeat(tmpSingleObj, singleEleClassItem, retLis)
                                                                If retLis IsNot Nothing AndAlso retLis.Count > 0 Then
                                                                    For Each tmpSingleClassItem As OverObjClass In retLis
                                                                        ' Recorded entries with id 0 are skipped. Every
                                                                        ' other crossing entry subtracts its area times the
                                                                        ' crossing height that IsCross reports.
                                                                        If IsDBNull(tmpSingleClassItem.id) OrElse tmpSingleClassItem.id = 0 Then Continue For
                                                                        Dim superunHei As Integer = 0
                                                                        If BaseGraphy.IsCross(tmpSingleObj.upHeight, tmpSingleObj.downHeight, tmpSingleClassItem.upHeight, tmpSingleClassItem.downHeight, superunHei) Then
                                                                            reVol -= tmpSingleClassItem.obj.CalcArea * superunHei
                                                                        End If
                                                                    Next
                                                                End If
                                                            Next
                                                        End If
                                                        ' The Contains check keeps the wall id in the
                                                        ' collection only once, since Collection.Add raises
                                                        ' an error for a key that already exists.
                                                        If colSubVolPole.Contains(CStr(eachWall.Id.IntegerValue)) = False Then colSubVolPole.Add(eachWall.Id.IntegerValue, CStr(eachWall.Id.IntegerValue))
                                                    Else
                                                        Dim smallVol As Double = 0
                                                        If retEachDecreObj IsNot Nothing Then
                                                            smallVol = retEachDecreObj.CalcArea
                                                        End If
                                                        ' With no pole or recorded wall involved, a crossing
                                                        ' height within the current wall's height gives
                                                        ' volume. For example, upOverHeight 2800 against
                                                        ' curHeight 3000 adds area times 2800.
                                                        If upOverHeight <= curHeight Then
                                                            reVol += smallVol * upOverHeight
                                                            If colSubVolPole.Contains(CStr(eachWall.Id.IntegerValue)) = False Then colSubVolPole.Add(eachWall.Id.IntegerValue, CStr(eachWall.Id.IntegerValue))
                                                        ElseIf IsOverSideSide Then
                                                            newLen += upHeight
                                                        ElseIf isOverSideObj = False AndAlso isHasSideOverLine = True Then
                                                            reVol += smallVol * upOverHeight
                                                        Else
                                                            newLen += upHeight
                                                        End If
                                                    End If
                                                    ' The wall id is recorded once per wall, keyed by
                                                    ' its string form, even when several pieces count.
                                                    If col3DCheckId.Contains(eachWall.Id.IntegerValue.ToString) = False Then col3DCheckId.Add(eachWall.Id.IntegerValue, eachWall.Id.IntegerValue.ToString)
                                                    ' One entry is added per counted piece, so a wall
                                                    ' can appear more than once. Later deductions read
                                                    ' these entries through
                                                    ' OrderAreaGraphysByElevation1.
                                                    colWallAreaObj.Add(tempClass)
                                                End If
                                            Next
                                            ' For "DbGQ" and "DbTq" walls the area is appended
                                            ' after all pieces, whether or not any piece counted.
                                            ' Walls handled later in the loop then treat overlap
                                            ' with it as they treat overlap with a pole.
                                            If type = "DbGQ" OrElse type = "DbTq" Then
                                                If wallObjs Is Nothing Then
                                                    ReDim wallObjs(0)
                                                Else
                                                    ReDim Preserve wallObjs(wallObjs.Length)
                                                End If
                                                wallObjs(wallObjs.Length - 1) = areaObj
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' The total is rounded half to even, so a sum of 1250.5 returns 1250.
        Return CInt(newLen)
    End Function

End Class
