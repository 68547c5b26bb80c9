' Computes, for the element held in curEle, the plan areas cut by columns, walls and other girders
' that reach its top or bottom level; it also computes hole-reduced slab areas and the length of
' wall side lines lying on a slab outline. Each crossing element is kept only when the current
' element's top (or bottom) elevation falls inside that element's absolute up/down height range. A
' kept element becomes a CadLib outline wrapped in an OverObjClass with its heights and id.
' GetOverObjWithoutRepeat resolves overlaps among those objects and the current outline, and the
' surviving pieces are summed by class name into three ByRef totals. Several methods read shared
' class fields such as curEle, CurGraphy, CadObj, colWall, m_doc and m_app.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports ElevationLib
Imports GraphicsMathLib
Imports CadLib
Imports Graphics2DLib
Imports CadLib.CadCore
Imports CadLib.GraphicsBlock
Imports CptLib
Partial Public Class DecorateClass : Inherits BaoWenDecorateBase

    '计算柱、槽网梁相交所作出的面积
    Private Sub CalcPoleWallGirderArea(ByVal girderElem As Element, ByVal girderAreaGraphy As CadLib.GraphicsBlock, ByVal isTop As Boolean, ByVal colCrossPole As Collection, ByVal colCrossWall As Collection, ByVal colCrossGirder As Collection, ByRef poleArea As Double, ByRef wallArea As Double, ByRef girderArea As Double, _
    ByRef col3DCheckId As Collection)
        ' Nothing is computed unless at least one of the three crossing collections has items; in
        ' that case the ByRef totals and col3DCheckId are left untouched. Nothing and empty
        ' collections are treated alike.
        If (Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0) OrElse (Not colCrossWall Is Nothing AndAlso colCrossWall.Count <> 0) OrElse (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0) Then
            Dim curEleUpHeight As Double = 0.0
            Dim curEleDownHeight As Double = 0.0
            ' These are the elevations of curEle, the class-level current element, not of
            ' girderElem; every crossing element below is filtered against these two values.
            MemoryProperDataClass.GetComponentElevation(m_doc, curEle, curEleUpHeight, curEleDownHeight)
            Dim colOverObj As New Collection()
            If Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0 Then
                For Each elem As Element In colCrossPole
                    Dim curEleUpH As Integer = 0
                    Dim curEleDownH As Integer = 0
                    ' Column heights come back as Integer while the current element's heights are
                    ' Double, so the range tests compare a Double against a whole number.
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elem, curEleUpH, curEleDownH)
                    '如果是顶板，找交点处于距离范围内的构件
                    If isTop Then
                        ' For a top slab a column is kept only when curEleDownH <= curEleUpHeight
                        ' <= curEleUpH, with both ends inclusive. Example: a top at 3000 keeps
                        ' columns spanning 0–3000 and 3000–6000 but drops one spanning 3100–6000,
                        ' since 3000 >= 3100 fails.
                        If curEleUpHeight > curEleUpH Then
                            Continue For
                        End If
                        If curEleUpHeight >= curEleDownH Then
                        Else
                            Continue For
                        End If
                    Else
                        '说明是底板，找交点处于距离范围内的构件
                        If curEleDownHeight > curEleUpH Then
                            ' For a bottom slab the same inclusive test is made on
                            ' curEleDownHeight. With a bottom at 2900, a column spanning 0–3000 is
                            ' kept, and one spanning 2950–6000 is dropped by the check below.
                            Continue For
                        End If
                        If curEleDownHeight < curEleDownH Then
                            Continue For
                        End If
                    End If
                    Dim curCouple As CadLib.GraphicsBlock = Nothing
                    ' A column with no plan outline is dropped silently; otherwise the outline is
                    ' stored with the column's own heights and element id, so the overlap step can
                    ' tell what lies above or below.
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elem, curCouple)
                    If Not curCouple Is Nothing Then
                        Dim curOverObj As New CptLib.OverObjClass()
                        curOverObj.obj = curCouple
                        curOverObj.upHeight = curEleUpH
                        curOverObj.downHeight = curEleDownH
                        curOverObj.id = elem.Id.IntegerValue
                        colOverObj.Add(curOverObj)
                    End If
                Next
            End If
            ' One Judgement instance is reused for every neighbouring element tested by IsTWall
            ' below.
            Dim judge As New Judgement()
            If Not colCrossWall Is Nothing AndAlso colCrossWall.Count > 0 Then
                For Each elem As Element In colCrossWall
                    ' Items that are not Revit Wall instances are skipped and contribute no area.
                    If TypeOf elem Is Wall Then
                        Dim wlHei As Integer = 0
                        Dim wlDisHei As Integer = 0
                        ' Walls use the same inclusive range test as columns, with wlHei as the
                        ' top and wlDisHei as the bottom.
                        MemoryProperDataClass.GetWallAbsoluteUDHeight(elem.Document, elem, wlHei, wlDisHei)
                        '如果是顶板中的墙体孔
                        If isTop Then
                            If curEleUpHeight > wlHei Then
                                Continue For
                            End If
                            If curEleUpHeight >= wlDisHei Then
                            Else
                                Continue For
                            End If
                        Else
                            '说明是底板，找交点处于距离范围内的构件
                            If curEleDownHeight > wlHei Then
                                Continue For
                            End If
                            If curEleDownHeight < wlDisHei Then
                                Continue For
                            End If
                        End If
                        ' The wall's midline graphic, extended below, is the base of its area
                        ' strip.
                        Dim curElemObj As CadLib.GraphicsBlock = GetWallMidlineObj(elem)
                        Dim listExpendWall As New Collection()

                        Dim listExpendElem As List(Of Element) = Nothing
                        '按照单体计算的时候，只找到所要计算的单体，其他不进行延伸
                        If IsSingleComponentCalc OrElse IsSomeComponentCalc Then
                            ' In single or selected-component runs only walls directly
                            ' intersecting this wall are looked up, so the midline is extended
                            ' just to those. In a whole-floor run every element in the wall's
                            ' bounding box is gathered.
                            listExpendElem = Intersect.GetIntersectElementWithoutExpend(m_doc, elem, GetType(Wall), BuiltInCategory.OST_Walls)
                        Else '全层的时候，要进行所有墙体延伸
                            listExpendElem = Intersect.GetAllIntersectElemInBox(elem.Document, elem, False, False, False)
                        End If

                        If Not listExpendElem Is Nothing Then
                            For Each curElements As Element In listExpendElem
                                ' Only neighbours that IsTWall accepts are handed to
                                ' GetExtendWallLocation as walls the midline may be extended to.
                                If judge.IsTWall(m_doc, curElements) Then
                                    listExpendWall.Add(curElements)
                                End If
                            Next
                        End If
                        curElemObj = GetExtendWallLocation(curElemObj, elem, listExpendWall)
                        ' If extension yields no midline, the wall contributes nothing.
                        If Not curElemObj Is Nothing Then
                            Dim wallPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, elem)
                            ' The extended midline is offset by half the type thickness, rounded
                            ' to Integer by CInt, to build the wall's area strip; a thickness of
                            ' 240 gives an offset of 120.
                            Dim curWallArea As CadLib.GraphicsBlock = GetAreaObj(curElemObj, CInt(wallPly / 2))
                            If Not curWallArea Is Nothing Then
                                Dim curOverObj As New CptLib.OverObjClass()
                                curOverObj.obj = curWallArea
                                curOverObj.upHeight = wlHei
                                curOverObj.downHeight = wlDisHei
                                curOverObj.id = elem.Id.IntegerValue
                                colOverObj.Add(curOverObj)
                            End If
                        End If
                    End If
                Next
            End If
            If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
                For Each elem As Element In colCrossGirder
                    '跳过本身
                    If girderElem Is Nothing OrElse Not elem.Id.IntegerValue = girderElem.Id.IntegerValue Then
                        Dim gdUpHei As Integer = 0
                        Dim gdDownHei As Integer = 0
                        ' This helper takes the down height before the up height, the reverse of
                        ' the column and wall helpers, so gdDownHei and gdUpHei are passed in that
                        ' order.
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, gdDownHei, gdUpHei)
                        '如果是顶板中的梁
                        If isTop Then
                            If curEleUpHeight > gdUpHei Then
                                Continue For
                            End If
                            If curEleUpHeight >= gdDownHei Then
                            Else
                                Continue For
                            End If
                        Else
                            '说明是底板，找交点处于距离范围内的构件
                            If curEleDownHeight > gdUpHei Then
                                Continue For
                            End If
                            If curEleDownHeight < gdDownHei Then
                                Continue For
                            End If
                        End If
                        ' Girders that pass the same inclusive range test become area outlines
                        ' carrying their own heights and id.
                        Dim girderAreaObj As CadLib.GraphicsBlock = ConstructGirderAreaObj(elem)
                        If Not girderAreaObj Is Nothing Then
                            Dim curOverObj As New CptLib.OverObjClass()
                            curOverObj.obj = girderAreaObj
                            curOverObj.upHeight = gdUpHei
                            curOverObj.downHeight = gdDownHei
                            curOverObj.id = elem.Id.IntegerValue
                            colOverObj.Add(curOverObj)
                        End If
                    End If
                Next
            End If
            '然后进行往上的柱子和墙体孔的减梁的判断，如果有交的话，看一下他们的标高是否在范围内，比如高于顶板低于顶板0.1米，不算；但是低于顶板0.1米，高于顶板0.2米就要算了
            '另外柱子和洞口到底了不算，墙体洞口到梁底就不用再往上找了 
            Dim colOverPolewall As New Collection()
            ' These are the class-name groups handed to GetOverObjWithoutRepeat. Collection.Add
            ' with a key throws on a duplicate key, so each name appears only once per group.
            colOverPolewall.Add("GANGJIEZHU", "GANGJIEZHU")
            colOverPolewall.Add("GANGREZHU", "GANGREZHU")
            colOverPolewall.Add("TG_BIANZHU", "TG_BIANZHU")
            Dim colOverDidianceKongdong As New Collection()
            colOverDidianceKongdong.Add("DIDIAN_GUADIAN", "DIDIAN_GUADIAN")
            colOverDidianceKongdong.Add("DIDIAN_DUANDIAO", "DIDIAN_DUANDIAO")
            Dim colBuildQiang As New Collection()
            colBuildQiang.Add("BUILD_QIANG", "BUILD_QIANG")
            colBuildQiang.Add("BUILDING_DUANDIAOGANG", "BUILDING_DUANDIAOGANG")
            colBuildQiang.Add("LIANGJING", "LIANGJING")
            colBuildQiang.Add("GAOSHUI", "GAOSHUI")
            Dim colQiangkongdong As New Collection()
            colQiangkongdong.Add("QIANGKONGDONG", "QIANGKONGDONG")
            colQiangkongdong.Add("LIANGJING_DUANDIAO_GANG", "LIANGJING_DUANDIAO_GANG")
            ' No overlap work is done when every crossing element was filtered out or had no
            ' outline.
            If colOverObj.Count > 0 Then
                Dim girderOverObj As New CptLib.OverObjClass()
                ' The current element is described by the caller's girderAreaGraphy outline, but
                ' with curEle's id and elevations.
                girderOverObj.obj = girderAreaGraphy
                girderOverObj.id = curEle.Id.IntegerValue
                girderOverObj.upHeight = curEleUpHeight
                girderOverObj.downHeight = curEleDownHeight
                Dim colRestrictCheckOverObj As Collection = Nothing
                '有顺序要求
                GetOverObjWithoutRepeat(girderOverObj, colOverPolewall, colOverDidianceKongdong, colBuildQiang, colQiangkongdong, Nothing, colOverObj, colRestrictCheckOverObj)
                If Not colRestrictCheckOverObj Is Nothing AndAlso colRestrictCheckOverObj.Count > 0 Then
                    '计算出所有相交的体积（面积），用下面的体积（面积）都跟这一层的最底下的面积求一个差
                    Dim ii As Integer
                    For ii = 1 To colRestrictCheckOverObj.Count
                        Dim tmOverObj As CptLib.OverObjClass = CType(colRestrictCheckOverObj.Item(ii), CptLib.OverObjClass)
                        ' Each result is looked up by its integer id so its class name can be read
                        ' from the document.
                        Dim className As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(tmOverObj.id)), m_doc, CLASS_NAME_VAL_STR)
                        ' The branches form an ElseIf chain, so the first match wins:
                        ' BUILDING_DUANDIAOGANG, LIANGJING_DUANDIAO_GANG and GAOSHUI, which are
                        ' listed in more than one branch, land in poleArea. Class names found in
                        ' none of the lists add no area, but their id is still recorded below.
                        If className = "GANGJIEZHU" OrElse className = "TG_BIANZHU" OrElse className = "GANGREZHU" OrElse className = "BUILDING_DUANDIAOGANG" OrElse className = "LIANGJING_DUANDIAO_GANG" OrElse className = "GAOSHUI" Then
                            ' Totals are added to, not reset, so the caller's starting values
                            ' carry through into the results.
                            poleArea += tmOverObj.obj.CalcArea()
                        ElseIf className = "DIDIAN_DUANDIAO" OrElse className = "DIDIAN_GUADIAN" OrElse className = "LIANGJING_DUANDIAO_GANG" OrElse className = "QIANGKONGDONG" Then
                            wallArea += tmOverObj.obj.CalcArea()
                        ElseIf className = "BUILD_QIANG" OrElse className = "BUILDING_DUANDIAOGANG" OrElse className = "LIANGJING" OrElse className = "GAOSHUI" Then
                            girderArea += tmOverObj.obj.CalcArea()
                        End If
                        ' Ids are keyed by their string form, so an element met again in a later
                        ' call is recorded only once; col3DCheckId is used directly and must
                        ' already exist.
                        If Not col3DCheckId.Contains(tmOverObj.id.ToString()) Then
                            col3DCheckId.Add(tmOverObj.id, tmOverObj.id.ToString())
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    '墙的类型
    Private Function GetWalltype(ByVal wallElem As Element) As Integer
        ' Maps a class name to a wall kind code: 2 for TG_BIANZHU, 3 for GANGJIEZHU, and 1 for any
        ' other name, including an empty one.
        Dim className As String = MemoryProperDataClass.GetComponentClassName(wallElem, m_doc, CLASS_NAME_VAL_STR)
        If className = "TG_BIANZHU" Then
            Return 2
        ElseIf className = "GANGJIEZHU" Then
            Return 3
        Else
            Return 1
        End If
    End Function

    Private Function GetDownGriderHeight(ByVal wallObj As CadLib.GraphicsBlock) As Integer
    End Function

    ''' <summary>
    ''' Sums, over every edge loop of every board in listBoard, the area where that loop overlaps
    ''' the class-level CurGraphy outline rather than a parameter. A loop is counted only when its
    ''' overlap exceeds holeCondition times 1,000,000.
    ''' </summary>
    Private Function SubHoleArea(ByVal listBoard As List(Of Element), ByVal holeCondition As Double) As Double
        ' A Nothing or empty board list yields 0.
        If listBoard Is Nothing OrElse listBoard.Count = 0 Then
            Return 0
        Else
            Dim totalArea As Double = 0
            For Each currentBoard As Element In listBoard
                Dim curCollEdge As Collection = BoardClass.GetBoardEdgeColl(m_doc, m_app, currentBoard)
                If Not curCollEdge Is Nothing AndAlso curCollEdge.Count > 0 Then
                    For Each colTemp As Collection In curCollEdge
                        Dim tmpGraphy As CadLib.GraphicsBlock = Nothing
                        ' Each inner collection is one closed edge loop of the board; loops that
                        ' cannot be turned into a graphic are skipped.
                        Graphics2D.GetGraphyByObjCol(colTemp, tmpGraphy)
                        If Not tmpGraphy Is Nothing Then
                            Dim overGraphy1 As CadLib.GraphicsBlock() = Nothing
                            OverlayClass.GetOverGraphy(CadObj, CurGraphy, tmpGraphy, overGraphy1)
                            If Not overGraphy1 Is Nothing Then
                                Dim curArea As Double = 0
                                For Each graph As CadLib.GraphicsBlock In overGraphy1
                                    curArea += graph.CalcArea()
                                Next
                                ' All pieces of one loop's overlap are summed before a strict
                                ' test. With holeCondition 0.3 the threshold is 300000, so an
                                ' overlap of exactly 300000 is ignored and one of 300001 is
                                ' counted.
                                If curArea > holeCondition * 1000 * 1000 Then
                                    totalArea += curArea
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            Return totalArea
        End If
    End Function

    ''' <summary>
    ''' 获得扣除板洞后的面积
    ''' </summary>
    Private Function GetDDArea(ByVal curGraphy As CadLib.GraphicsBlock, ByVal elem As Element) As Double
        Dim ddArea As Double = 0
        Dim curCollEdge As Collection = BoardClass.GetBoardEdgeColl(m_doc, m_app, elem)
        If Not curCollEdge Is Nothing AndAlso curCollEdge.Count > 0 Then
            For Each colTemp As Collection In curCollEdge
                Dim tmpGraphy As CadLib.GraphicsBlock = Nothing
                Graphics2D.GetGraphyByObjCol(colTemp, tmpGraphy)
                Dim overGraphy1 As CadLib.GraphicsBlock() = Nothing
                OverlayClass.GetOverGraphy(CadObj, curGraphy, tmpGraphy, overGraphy1)
                If Not overGraphy1 Is Nothing Then
                    Dim curArea As Double = 0
                    For Each graph As CadLib.GraphicsBlock In overGraphy1
                        curArea += graph.CalcArea()
                    Next
                    ' This is the same strict threshold SubHoleArea applies with holeCondition
                    ' 0.3. Example: an outline of 10,000,000 with loop overlaps of 500,000 and
                    ' 200,000 returns 9,500,000, because the smaller overlap is ignored.
                    If curArea > 300000 Then
                        ddArea += curArea
                    End If
                End If
            Next
        End If
        Return curGraphy.CalcArea() - ddArea
    End Function

    ''' <summary>
    ''' 求出墙体边线在板面积范围内的长度，并扣除落在其他墙体范围内的部分
    ''' </summary>
    ''' <param name="curElem">板构件</param>
    ''' <param name="curGraphy">板的面积线</param>
    ''' <param name="colXfLine">收集面积线中的各段</param>
    ''' <remarks></remarks>
    Private Function GetXFLen(ByVal curElem As Element, ByVal curGraphy As CadLib.GraphicsBlock, ByVal colXfLine As Collection) As Double
        If colWall Is Nothing OrElse colWall.Count = 0 Then
            Return 0
        Else
            Dim boardUpHei As Double = 0.0
            '在数据库中，有些板的厚度要取其顶角点的坐标的z值为板的描边高度，而不是构件上的标高信息
            Dim arrayBoard As CurveArrArray = GetBoardEdgeArray1(m_doc, m_app, curElem)
            Dim boardArr As CurveArray = Nothing
            If Not arrayBoard Is Nothing AndAlso arrayBoard.Size > 0 Then
                boardArr = arrayBoard(0)
            End If
            If Not boardArr Is Nothing AndAlso boardArr.Size > 0 Then
                ' This reads the start point of the second curve of the first loop; multiplying by
                ' 304.8 converts Revit's internal feet to millimetres, so Z = 10 gives 3048.
                boardUpHei = boardArr(1).GetEndPoint(0).Z * 304.8
            End If
            Dim totalLen As Double = 0.0
            If TypeOf curGraphy Is CadLib.UnionBlock Then
                For Each elem As Element In colWall
                    '因为没有往上50，下50的所以这个地方要判断构件的范围是不是包含了板的标高，被包含的看则，不被包含的不考虑
                    If TypeOf elem Is Wall Then
                        Dim curWallLineObjColl As Collection = GetWallSideObj(elem, False)
                        Dim curWallSideLine1 As CadLib.GraphicsBlock = Nothing
                        Dim curWallSideLine2 As CadLib.GraphicsBlock = Nothing
                        ' Both side lines are taken only when GetWallSideObj returns exactly two
                        ' items; otherwise they stay Nothing.
                        If Not curWallLineObjColl Is Nothing AndAlso curWallLineObjColl.Count = 2 Then
                            curWallSideLine1 = CType(curWallLineObjColl.Item(1), CadLib.GraphicsBlock)
                            curWallSideLine2 = CType(curWallLineObjColl.Item(2), CadLib.GraphicsBlock)
                        End If
                        Dim wlHei As Integer = 0
                        Dim wlDisHei As Integer = 0
                        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, wlHei, wlDisHei)
                        ' A wall counts only if the board top lies inside its bottom–top range
                        ' inclusively. A board top of 3048 keeps a wall spanning 0–3048 and drops
                        ' one spanning 3100–6000.
                        If wlDisHei <= boardUpHei AndAlso boardUpHei <= wlHei Then
                            Dim curWallDoorArea As CadLib.GraphicsBlock = BaseGraphy.ConstructWallAreaObj(elem)
                            ' When IsOverGraphy1 reports no overlap between the board outline and
                            ' the wall's area, both side lines are clipped to the board and their
                            ' lengths are added.
                            If Not OverlayClass.IsOverGraphy1(curGraphy, curWallDoorArea) Then
                                Dim overResult11 As CadLib.GraphicsBlock() = Nothing
                                OverlayClass.GetOverObj1Graphy(CadObj, curWallSideLine2, curGraphy, overResult11)
                                If Not overResult11 Is Nothing Then
                                    For Each gc As GraphicsBlock In overResult11
                                        totalLen += gc.CalcLen()
                                    Next
                                End If
                                OverlayClass.GetOverObj1Graphy(CadObj, curWallSideLine1, curGraphy, overResult11)
                                If Not overResult11 Is Nothing Then
                                    For Each gc As GraphicsBlock In overResult11
                                        totalLen += gc.CalcLen()
                                    Next
                                End If
                                '找到不是当前墙的在自己门范围内的线段  
                                For Each oneSlave As Element In colWall
                                    If Not elem.Id = oneSlave.Id Then
                                        Dim wallCurDoor As CadLib.GraphicsBlock = BaseGraphy.ConstructWallAreaObj(oneSlave)
                                        Dim overResult1 As CadLib.GraphicsBlock() = Nothing
                                        OverlayClass.GetOverObj1Graphy(CadObj, curWallSideLine1, wallCurDoor, overResult1)
                                        If Not overResult1 Is Nothing Then
                                            For Each gc As GraphicsBlock In overResult1
                                                totalLen -= gc.CalcLen()
                                            Next
                                        End If
                                        overResult1 = Nothing
                                        OverlayClass.GetOverObj1Graphy(CadObj, curWallSideLine2, wallCurDoor, overResult1)

                                        If Not overResult1 Is Nothing Then
                                            For Each gc As GraphicsBlock In overResult1
                                                totalLen -= gc.CalcLen()
                                            Next
                                        End If
                                    End If
                                Next
                                Continue For
                            Else
                                ' Otherwise only one side line is measured with
                                ' GetLineAreaCrossLen: curWallSideLine1 if it overlaps the board,
                                ' else curWallSideLine2. Its parts inside other walls are
                                ' subtracted as above, and if neither line overlaps, the wall adds
                                ' nothing.
                                If OverlayClass.IsOverGraphy1(curGraphy, curWallSideLine1) Then
                                    totalLen += GraphyMath.GetLineAreaCrossLen(curWallSideLine1, curGraphy)
                                    '找到不是当前墙的在自己门范围内的线段  
                                    For Each oneSlave As Element In colWall
                                        If Not elem.Id = oneSlave.Id Then
                                            Dim wallCurDoor As CadLib.GraphicsBlock = BaseGraphy.ConstructWallAreaObj(oneSlave)
                                            Dim overResult1 As CadLib.GraphicsBlock() = Nothing
                                            OverlayClass.GetOverObj1Graphy(CadObj, curWallSideLine1, wallCurDoor, overResult1)
                                            If Not overResult1 Is Nothing Then
                                                For Each gc As GraphicsBlock In overResult1
                                                    totalLen -= gc.CalcLen()
                                                Next
                                            End If
                                        End If
                                    Next
                                    Continue For
                                End If
                                ' This is reached only when curWallSideLine1 did not overlap the
                                ' board outline.
                                If OverlayClass.IsOverGraphy1(curGraphy, curWallSideLine2) Then
                                    totalLen += GraphyMath.GetLineAreaCrossLen(curWallSideLine2, curGraphy)
                                    '找到不是当前墙的在自己门范围内的线段  
                                    For Each oneSlave As Element In colWall
                                        If Not elem.Id = oneSlave.Id Then
                                            Dim wallCurDoor As CadLib.GraphicsBlock = BaseGraphy.ConstructWallAreaObj(oneSlave)
                                            Dim overResult1 As CadLib.GraphicsBlock() = Nothing
                                            OverlayClass.GetOverObj1Graphy(CadObj, curWallSideLine2, wallCurDoor, overResult1)
                                            If Not overResult1 Is Nothing Then
                                                For Each gc As GraphicsBlock In overResult1
                                                    totalLen -= gc.CalcLen()
                                                Next
                                            End If
                                        End If
                                    Next
                                    Continue For
                                End If
                            End If
                        Else
                            Continue For
                        End If
                    End If
                Next
            Else
                Return 0
            End If
            ' After the walls, every segment of the union outline is added to the caller's
            ' colXfLine, keyed by its hash code, so a segment already present from an earlier call
            ' is not added again.
            For i As Integer = 1 To CType(curGraphy, CadLib.UnionBlock).data.Count
                Dim curCouple As CadLib.GraphicsBlock = CType(curGraphy, CadLib.UnionBlock).data.Item(i)
                If Not colXfLine.Contains(CStr(curCouple.GetHashCode())) Then
                    colXfLine.Add(curCouple, CStr(curCouple.GetHashCode()))
                End If
            Next
            Return totalLen
        End If
    End Function

End Class
