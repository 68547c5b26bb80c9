' Measures how door, window and hole elements that cross a component cut into that component's
' line and area. The first GetGLDoorWindow overload starts from the component's line and trims it
' with each waiArea entry that meets a door or window top. Then, for each opening that is parallel
' to the component and hosted in a wall, it overlaps the trimmed pieces with an area built around
' each of the opening's level lines. It sums the overlapped length as its return value, and grows
' the ByRef area and toparea totals. The second overload overlaps a caller-given line with an area
' built around each parallel opening, and counts the overlap only when it reaches half the opening
' width. Both overloads record each counted opening in col3DCheckId, keyed by its id string.
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib

Partial Public Class QFGGirderClass
    Inherits BaseGraphy


    ''' <summary>
    ''' 获取构件门窗的面积与其顶面积
    ''' </summary>
    ''' <param name="glElem"></param>可攀登元素
    ''' <param name="crossMCD"></param>交叉的门窗
    ''' <param name="col3DCheckId"></param>计算过的id集合
    ''' <param name="area"></param>与构件实体相交的面积
    ''' <param name="toparea"></param>与构件顶面相交的面积
    Public Function GetGLDoorWindow(ByVal glElem As Element, ByVal crossMCD As Collection,
                                    ByRef col3DCheckId As Collection, ByRef area As Double, ByRef toparea As Double, ByVal waiArea As Collection) As Double
        ' Returns the summed length of trimmed component line that overlaps opening areas, not an
        ' area, despite the name mcdarea. It adds to the ByRef area and toparea without resetting
        ' them, so the caller sets their starting values.
        Dim lineheight As Double = 0
        Dim mcdarea As Double = 0  '面积
        If crossMCD Is Nothing OrElse crossMCD.Count = 0 Then
            ' An empty or missing opening list returns 0 and leaves area, toparea and col3DCheckId
            ' unchanged.
            Return 0
        End If

        Dim crossHeight As Double = 0
        Dim lineretCad As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, glElem)
        Dim level_obj_list As Collection = GetWallSideObj(glElem, False)
        Dim polygonLine1 As GraphicsBlock = Nothing
        Dim polygonLine2 As GraphicsBlock = Nothing

        ' The side lines are used only when GetWallSideObj returns exactly two objects. Otherwise
        ' both stay Nothing, and the later side-line tests receive Nothing.
        If level_obj_list IsNot Nothing AndAlso level_obj_list.Count = 2 Then  '获取边线
            polygonLine1 = level_obj_list(1)
            polygonLine2 = level_obj_list(2)
        End If
        Dim WallType As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(glElem, m_doc)
        Dim GLWallHeight As Double
        Dim GPUpHeight As Double
        ' GetQFAbsoluteUDHeight fills GPUpHeight and GLWallHeight by reference. Later they become
        ' GeMt and GBMt, and GBMt - GeMt is treated as the component's height span.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, glElem, GPUpHeight, GLWallHeight)
        Dim constructObj As GraphicsBlock = ConstructGirderAreaObj(glElem)  '构件的几何位置
        Dim levelCutCadObjGroup() As GraphicsBlock = Nothing '保留图元集合
        ' The working set of line pieces starts as a one-element array holding only the component
        ' line. Each waiArea pass below replaces it with the pieces that survive.
        ReDim levelCutCadObjGroup(0)
        levelCutCadObjGroup(levelCutCadObjGroup.Length - 1) = lineretCad
        Dim cutCadGroup() As GraphicsBlock = Nothing
        ' Trimming runs only when waiArea has entries and the component line exists. Otherwise the
        ' whole component line is used for all later overlaps.
        If waiArea IsNot Nothing AndAlso waiArea.Count > 0 AndAlso lineretCad IsNot Nothing Then

            ' Entries are applied in turn, so cuts compound: the pieces left by one entry are the
            ' input of the next. If a pass leaves no pieces, levelCutCadObjGroup becomes Nothing,
            ' the loop stops, and no opening overlap is found later.
            For Each iforover As CptLib.OverObjClass In waiArea '计算临门一脚和之后的遮挡
                If levelCutCadObjGroup Is Nothing Then Exit For
                Dim curScopObj() As GraphicsBlock = Nothing

                For Each lineitem As GraphicsBlock In levelCutCadObjGroup  '多个动态成员线段
                    Dim iscross As Boolean = False
                    ' The cross test never looks at lineitem, so within one entry either every
                    ' piece is cut or every piece is kept. An entry counts when some opening's
                    ' bounding-box top lies inside [downHeight, upHeight], or when its upHeight
                    ' falls strictly between the box bottom and top. Example: a box from Z 0 to
                    ' 2100 meets a band of 1800 to 3000 by the first test, and a band of 500 to
                    ' 1500 by the second.
                    For Each item As Element In crossMCD  '门窗集合
                        Dim xyz As XYZ = Nothing
                        Dim soload As Solid = GetMCDSolid(item, xyz) '获取门窗外框体
                        Dim up As XYZ = soload.GetBoundingBox().Max
                        Dim [Low] As XYZ = soload.GetBoundingBox().Min
                        If iforover.upHeight >= up.Z AndAlso iforover.downHeight <= up.Z Then  '门洞框顶面被穿过

                            iscross = True
                        End If
                        If iforover.upHeight < up.Z AndAlso iforover.upHeight > [Low].Z Then '门洞族顶面在跨中被遮挡

                            iscross = True
                        End If
                    Next
                    If iscross = True Then
                        ' The pieces GetOverNotObj1Line returns in cutCadGroup for this piece and
                        ' entry shape are appended to this pass's result.
                        GraphicsMathLib.OverlayClass.GetOverNotObj1Line(GraphicsMathLib.PubModule.CadObj, lineitem, iforover.obj, cutCadGroup)
                        If cutCadGroup IsNot Nothing Then
                            For p As Integer = 0 To cutCadGroup.Length - 1
                                If curScopObj Is Nothing Then
                                    ReDim curScopObj(0)
                                Else
                                    ReDim Preserve curScopObj(curScopObj.Length)
                                End If
                                curScopObj(curScopObj.Length - 1) = cutCadGroup(p)
                            Next
                        End If
                    Else
                        ' When no opening meets the entry, the whole current group is carried
                        ' forward unchanged. Because every piece gets the same answer, this
                        ' assignment gives the same result for each piece.
                        curScopObj = levelCutCadObjGroup
                    End If
                Next
                levelCutCadObjGroup = curScopObj
            Next
        End If
        ' This second phase measures only elements whose class name is one of the four opening
        ' types against the trimmed pieces. Other elements are skipped.
        For Each curMcd As Element In crossMCD

            Dim itemMCDType = ElevationLib.MemoryProperDataClass.GetComponentClassName(curMcd, m_doc)
            If itemMCDType = ComponentLib.MaterialTypeNameClass.ContactTypeClass.KongDong OrElse
              itemMCDType = ComponentLib.MaterialTypeNameClass.ContactTypeClass.Contact_Door OrElse
              itemMCDType = ComponentLib.MaterialTypeNameClass.ContactTypeClass.Contact_Window OrElse
              itemMCDType = ComponentLib.MaterialTypeNameClass.ContactTypeClass.Contact_Hole Then
                Dim mwall As Autodesk.Revit.DB.Wall = Nothing
                Dim curMCDLine As GraphicsBlock = Nothing

                ' Openings and hosted family instances get their plan line from different
                ' builders. Only those parallel to CurGraphy go on.
                If TypeOf (curMcd) Is Opening Then
                    curMCDLine = ConstructHoleLocation(m_doc, curMcd)
                Else
                    curMCDLine = ConstructDoorWindowLocation(m_doc, curMcd)
                End If

                If LayerObjectClass.IsParallelObj(CurGraphy, curMCDLine) Then
                    '平行的洞口

                    If TypeOf (curMcd) Is FamilyInstance Then
                        mwall = TryCast(CType(curMcd, FamilyInstance).Host, Autodesk.Revit.DB.Wall)
                    ElseIf TypeOf curMcd Is Opening Then
                        mwall = TryCast(CType(curMcd, Opening).Host, Autodesk.Revit.DB.Wall)
                    End If
                    ' The opening is skipped when its host is not a Wall, because the wall midline
                    ' and wallPly are needed to build the area.
                    If mwall Is Nothing Then
                        Continue For
                    End If
                    Dim wallMid As GraphicsBlock = BaseGraphy.GetWallMidlineObj(mwall)
                    Dim wallPly As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, mwall)
                    ' scopeObj is an area built around the wall midline at wallPly / 2. Example: a
                    ' wallPly of 200 gives 100 on each side.
                    Dim scopeObj As GraphicsBlock = BaseGraphy.GetAreaObj(wallMid, wallPly / 2)
                    Dim isIn As Boolean = True  '是否在内开洞口处理
                    ' This chooses the line to measure. It is the component line if that line
                    ' crosses scopeObj, else the first side line that does; if none crosses, the
                    ' opening is skipped. isIn turns False whenever a side line crosses, even when
                    ' the component line also does, and a False isIn later halves the area added.
                    Dim curLineCad As GraphicsBlock = lineretCad
                    '判断柱与相交的墙的中线面
                    If Not OverlayClass.IsLineOverAreaGraphy(lineretCad, scopeObj) Then
                        '不相交,判断墙边界线
                        If OverlayClass.IsLineOverAreaGraphy(polygonLine1, scopeObj) Then
                            isIn = False
                            curLineCad = polygonLine1

                        ElseIf OverlayClass.IsLineOverAreaGraphy(polygonLine2, scopeObj) Then
                            isIn = False
                            curLineCad = polygonLine2

                        Else
                            Continue For
                        End If
                    Else
                        If OverlayClass.IsLineOverAreaGraphy(polygonLine1, scopeObj) Then
                            isIn = False
                        ElseIf OverlayClass.IsLineOverAreaGraphy(polygonLine2, scopeObj) Then
                            isIn = False
                        End If
                    End If

                    '判断本层线条中是否有构件的；门窗所在的洞口信息，并获取洞口和重合的线条
                    '处理方式与梁的计算相同，梁的处理是洞口靠近的顶标高为洞口的顶的处理，窗先不处理，梁先不处理
                    Dim wallLevelLine As Collection = ConstructMLCLocation(m_doc, curMcd)
                    ' levelCount counts every level line seen, parallel or not. So for the five
                    ' component types listed below, only the first level line of an opening can
                    ' add anything.
                    Dim levelCount As Double = 0

                    For Each llineitem In wallLevelLine
                        Dim levelitem As LevelLineGraphy = CType(llineitem, LevelLineGraphy)
                        levelCount = levelCount + 1  '洞在门之上
                        Dim llObj As Double = levelitem.upheight
                        Dim lowObj As Double = levelitem.downheight

                        ' Only level lines parallel to the current curLineCad are measured.
                        If LayerObjectClass.IsParallelObj(levelitem.lineGraphy, curLineCad) Then
                            '平行线
                            Dim areaObj = BaseGraphy.GetAreaObj(levelitem.lineGraphy, wallPly / 2)
                            If areaObj IsNot Nothing Then
                                ' newRemainObj collects the parts of all surviving pieces that
                                ' overlap this level line's area. newOverObjColumn holds where an
                                ' edge of that area overlaps constructObj, the component's area
                                ' object.
                                Dim newRemainObj() As GraphicsBlock = Nothing  '保留的部分
                                Dim newOverObj() As GraphicsBlock = Nothing
                                Dim newOverObjColumn() As GraphicsBlock = Nothing '洞口几何
                                ' The edges come from GetNotParallelEdges1 against the wall
                                ' midline. When exactly two return, the first edge's overlap with
                                ' constructObj is used, and the second edge is tried only if the
                                ' first gives none.
                                Dim parObjColl As Collection = GetNotParallelEdges1(wallMid, areaObj)
                                '先动态计算遮挡
                                '首先计算整个构件线的长度
                                If levelCutCadObjGroup IsNot Nothing AndAlso levelCutCadObjGroup.Count > 0 Then
                                    For Each llitem In levelCutCadObjGroup
                                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, llitem, areaObj, newOverObj)
                                        If newOverObj IsNot Nothing Then
                                            For jj As Integer = 0 To newOverObj.Length - 1
                                                If newRemainObj Is Nothing Then
                                                    ReDim newRemainObj(0)
                                                Else
                                                    ReDim Preserve newRemainObj(newRemainObj.Length)
                                                End If
                                                newRemainObj(newRemainObj.Length - 1) = newOverObj(jj)

                                            Next
                                        End If
                                    Next
                                End If
                                If parObjColl IsNot Nothing AndAlso parObjColl.Count = 2 Then
                                    Dim parPolygonLine1 As GraphicsBlock = Nothing
                                    Dim parPolygonLine2 As GraphicsBlock = Nothing
                                    parPolygonLine1 = parObjColl(1)
                                    parPolygonLine2 = parObjColl(2)
                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, parPolygonLine1, constructObj, newOverObjColumn)
                                    If newOverObjColumn Is Nothing Then
                                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, parPolygonLine2, constructObj, newOverObjColumn)
                                    End If
                                End If
                                ' Nothing is added for this level line unless some piece overlaps
                                ' its area.
                                If newRemainObj IsNot Nothing Then
                                    '表示洞口影响到构件面积的计算了
                                    Dim valiedLineLen As Double = 0 '洞口的有效留存线

                                    ' GBMt and GeMt are the component's height pair, and d1BMt and
                                    ' d1EMt are the level line's upheight and downheight. The
                                    ' first IsCross call fills crossHeight by reference, and
                                    ' lineheight ends up equal to it on every path below.
                                    Dim GBMt As Double = GLWallHeight
                                    Dim GeMt As Double = GPUpHeight

                                    Dim d1BMt = llObj
                                    Dim d1EMt = lowObj

                                    BaseGraphy.IsCross(d1BMt, d1EMt, GBMt, GeMt, crossHeight)
                                    ' lineheight becomes crossHeight except when there is no
                                    ' crossing and crossHeight is 0. In that case it is zeroed.
                                    If Not BaseGraphy.IsCross(d1BMt, d1EMt, GBMt, GeMt, 0) Then
                                        If crossHeight = 0 Then
                                            lineheight = 0
                                        Else
                                            lineheight = crossHeight
                                        End If
                                    Else
                                        lineheight = crossHeight
                                    End If

                                    ' inhoutp comes from GetGriderHeight for the component, and
                                    ' wall_ply comes from the host's wallPly. When the two are
                                    ' equal, the running total is zeroed below.
                                    Dim inhoutp As Integer = 0
                                    Dim wall_ply As Integer = 0
                                    Dim wall As Autodesk.Revit.DB.Element = Nothing
                                    If TypeOf (curMcd) Is FamilyInstance Then
                                        wall = CType(curMcd, FamilyInstance).Host
                                    ElseIf TypeOf curMcd Is Opening Then
                                        wall = CType(curMcd, Opening).Host
                                    End If
                                    If wall IsNot Nothing Then
                                        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, glElem, 0, inhoutp, Nothing) '洞口在内在外的处理
                                        wall_ply = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, wall)

                                        '底梁,顶柱，
                                        If WallType = ComponentLib.MaterialTypeNameClass.GirderTypeClass.ZuoQi OrElse WallType = ComponentLib.MaterialTypeNameClass.GirderTypeClass.KDangBan OrElse WallType = ComponentLib.MaterialTypeNameClass.GirderTypeClass.KuangLiang OrElse WallType = ComponentLib.MaterialTypeNameClass.GirderTypeClass.WQiKuang OrElse WallType = ComponentLib.MaterialTypeNameClass.GirderTypeClass.ZuoZhu Then
                                            ' Only the first level line is measured for these
                                            ' types. Both branches below add the same amounts. The
                                            ' first branch also requires valiedLineLen to differ
                                            ' from Me.width, so an edge overlap exactly equal to
                                            ' the width adds nothing there.
                                            If Not levelCount > 1 Then
                                                '垂直构件
                                                Dim ll As Double = 0
                                                ' This compares the distance from GeMt to the level
                                                ' line top with the component span. Example: GBMt
                                                ' 3000, GeMt 0 and d1BMt 2100 give 2100 < 3000, so
                                                ' the Else branch runs; d1BMt 3300 gives 3300 >=
                                                ' 3000 and takes this branch.
                                                If Math.Abs(GeMt - d1BMt) >= Math.Abs(GBMt - GeMt) Then
                                                    '判断门洞与构件的高度，起始点高相同，则全部扣除
                                                    For Each shinebbj In newRemainObj
                                                        ll = ll + shinebbj.CalcLen
                                                    Next
                                                    If newOverObjColumn IsNot Nothing Then
                                                        For Each item_1 In newOverObjColumn
                                                            valiedLineLen = valiedLineLen + item_1.CalcLen
                                                        Next
                                                    End If
                                                    If valiedLineLen <> Me.width Then
                                                        '如果构件与窗洞口有重叠，不是完全覆盖
                                                        Dim locwidth As Double = 0
                                                        Dim dtWPiont As Double = 0


                                                        ElevationLib.MemoryProperDataClass.GetMCDWH(m_doc, curMcd, locwidth, dtWPiont)

                                                        ' ll adds to the return value, and area gets ll
                                                        ' times lineheight, halved when isIn is False.
                                                        ' Example: ll 900 and lineheight 2100 add 1890000,
                                                        ' or 945000 when a side line was involved.
                                                        mcdarea = mcdarea + ll
                                                        If Not isIn Then
                                                            area = area + ll * lineheight / 2
                                                        Else
                                                            area = area + ll * lineheight
                                                        End If


                                                        ' toparea uses this opening's length ll times this
                                                        ' opening's column overlap. It is added only when
                                                        ' lineheight is more than 0.01 below the component
                                                        ' height GBMt - GeMt.
                                                        If ((lineheight - (GBMt - GeMt)) < -0.01) Then
                                                            ' Example: a span of 3000 and lineheight 2100 give
                                                            ' -900, which is below -0.01, so ll 900 times
                                                            ' valiedLineLen 200 adds 180000. When lineheight
                                                            ' equals the span, nothing is added.
                                                            toparea = toparea + ll * valiedLineLen
                                                        End If

                                                        ' Checking Contains first avoids the error
                                                        ' Collection.Add raises on a duplicate key. This way
                                                        ' an opening reached through several level lines is
                                                        ' recorded once, with its integer id as the item and
                                                        ' its string form as the key.
                                                        If Not col3DCheckId.Contains(curMcd.Id.IntegerValue.ToString) Then
                                                            col3DCheckId.Add(curMcd.Id.IntegerValue, curMcd.Id.IntegerValue.ToString)
                                                        End If
                                                        '口部宽必须设置成零
                                                        If inhoutp = wall_ply Then
                                                            ' This clears the whole running total, including
                                                            ' lengths already added for earlier openings, not
                                                            ' just this opening's share.
                                                            mcdarea = 0
                                                        End If
                                                    End If
                                                Else
                                                    ' This is the same accumulation as the branch above,
                                                    ' without the Me.width condition.
                                                    For Each shinebbj In newRemainObj
                                                        ll = ll + shinebbj.CalcLen
                                                    Next
                                                    If newOverObjColumn IsNot Nothing Then
                                                        For Each item_1 In newOverObjColumn
                                                            valiedLineLen = valiedLineLen + item_1.CalcLen
                                                        Next
                                                    End If
                                                    Dim bb As Double = 0
                                                    Dim dtWPiont As Double = 0


                                                    ElevationLib.MemoryProperDataClass.GetMCDWH(m_doc, curMcd, bb, dtWPiont)

                                                    mcdarea = mcdarea + ll
                                                    If Not isIn Then
                                                        area = area + ll * lineheight / 2
                                                    Else
                                                        area = area + ll * lineheight
                                                    End If


                                                    If ((lineheight - (GBMt - GeMt)) < -0.01) Then
                                                        toparea = toparea + ll * valiedLineLen
                                                    End If

                                                    If Not col3DCheckId.Contains(curMcd.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(curMcd.Id.IntegerValue, curMcd.Id.IntegerValue.ToString)
                                                    End If
                                                    '口部宽必须设置成零
                                                    If inhoutp = wall_ply Then
                                                        mcdarea = 0
                                                    End If

                                                End If


                                            End If

                                        Else
                                            ' Other component types measure every parallel level
                                            ' line, but only when GeMt lies within 100 of the
                                            ' level line's downheight d1EMt. Example: GeMt 2100
                                            ' against d1EMt 2050 passes, and against 1900 it does
                                            ' not.
                                            Dim ll As Double = 0
                                            If Math.Abs(GeMt - d1EMt) < 100 Then

                                                For Each shinebbj In newRemainObj
                                                    ll = ll + shinebbj.CalcLen
                                                Next
                                                If newOverObjColumn IsNot Nothing Then
                                                    For Each item_1 In newOverObjColumn
                                                        valiedLineLen = valiedLineLen + item_1.CalcLen
                                                    Next
                                                End If

                                                Dim bb As Double = 0
                                                ElevationLib.MemoryProperDataClass.GetMCDWH(m_doc, curMcd, bb, 0)

                                                mcdarea = mcdarea + ll


                                                ' Here toparea grows only when GBMt lies inside the
                                                ' level line's height range, inclusive at both ends.
                                                ' Example: GBMt 2400 with a range of 2100 to 2700
                                                ' adds ll times valiedLineLen.
                                                If (GBMt <= d1BMt) AndAlso (GBMt >= d1EMt) Then
                                                    toparea = toparea + ll * valiedLineLen

                                                End If

                                                If Not isIn Then
                                                    area = area + ll * lineheight / 2
                                                Else
                                                    area = area + ll * lineheight
                                                End If

                                                ' This branch has no zeroing against wall_ply,
                                                ' unlike the five listed types.
                                                If Not col3DCheckId.Contains(curMcd.Id.IntegerValue.ToString) Then
                                                    col3DCheckId.Add(curMcd.Id.IntegerValue, curMcd.Id.IntegerValue.ToString)
                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        End If

                    Next
                End If
            End If
        Next
        ' The return value is the summed overlapped length. area and toparea have already been
        ' updated through their ByRef parameters.
        Return mcdarea
        '复杂构件与基本构件的处理模式不同

    End Function
    ''' <summary>
    '''  获取构件遮挡面积的允许的当前洞口顶部计算方式
    ''' </summary>
    ''' <param name="glElem"></param>可攀登元素
    ''' <param name="crossMCD"></param>交叉的门窗
    ''' <param name="col3DCheckId"></param>计算过的id集合

    Public Function GetGLDoorWindow(ByVal glElem As Element, ByVal glObj As GraphicsBlock, ByVal crossMCD As Collection,
                                    ByRef col3DCheckId As Collection, Optional ByVal IsGl As Boolean = False) As Double
        ' For each qualifying opening hosted in a wall and parallel to glObj, this sums the length
        ' of glObj inside an area built around the opening's line at half wall_ply. An opening
        ' counts only when that length reaches half its width. Unlike the other overload, it takes
        ' the line from the caller and does no waiArea trimming, no area and no toparea.
        Dim mcdarea As Double = 0  '面积
        If crossMCD Is Nothing OrElse crossMCD.Count = 0 Then
            Return 0
        End If

        Dim WallType As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(glElem, m_doc)
        ' IsGl forces the KuangLiang rules, so the height test below becomes the IsCross range
        ' test whatever the component's class is.
        If IsGl = True Then
            WallType = ComponentLib.MaterialTypeNameClass.GirderTypeClass.KuangLiang
        End If
        Dim GLWallHeight As Double
        Dim GPUpHeight As Double
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, glElem, GPUpHeight, GLWallHeight)
        For Each curMcd As Element In crossMCD
            Dim itemMCDType = ElevationLib.MemoryProperDataClass.GetComponentClassName(curMcd, m_doc)
            ' Besides the four opening types, this overload also accepts the RECTTYPE and
            ' Contact_Beam classes.
            If itemMCDType = ComponentLib.MaterialTypeNameClass.ContactTypeClass.KongDong OrElse
              itemMCDType = ComponentLib.MaterialTypeNameClass.ContactTypeClass.Contact_Door OrElse
              itemMCDType = ComponentLib.MaterialTypeNameClass.ContactTypeClass.Contact_Window OrElse
              itemMCDType = ComponentLib.MaterialTypeNameClass.ContactTypeClass.RECTTYPE OrElse
              itemMCDType = ComponentLib.MaterialTypeNameClass.ContactTypeClass.Contact_Beam OrElse
              itemMCDType = ComponentLib.MaterialTypeNameClass.ContactTypeClass.Contact_Hole Then
                Dim McdS2 As Double = 0
                Dim MCdE2 As Double = 0
                ' GetMCDRealUDHeight fills the opening's own height pair McdS2 and MCdE2 by
                ' reference.
                ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, curMcd, McdS2, MCdE2)
                ' For these four types, the opening stays only when IsCross finds the component's
                ' and the opening's height ranges crossing. ZuoZhu is not in this list, so it
                ' falls to the Else test.
                If WallType = ComponentLib.MaterialTypeNameClass.GirderTypeClass.ZuoQi OrElse WallType = ComponentLib.MaterialTypeNameClass.GirderTypeClass.KDangBan OrElse WallType = ComponentLib.MaterialTypeNameClass.GirderTypeClass.KuangLiang OrElse WallType = ComponentLib.MaterialTypeNameClass.GirderTypeClass.WQiKuang Then

                    If Not BaseGraphy.IsCross(GLWallHeight, GPUpHeight, McdS2, MCdE2, 0) Then
                        Continue For
                    End If
                Else
                    ' Other types keep the opening only when its MCdE2 lies within 100 of
                    ' GPUpHeight. Example: 2100 against 2050 passes, and 2300 does not.
                    If Math.Abs(GPUpHeight - MCdE2) >= 100 Then
                        Continue For
                    End If
                End If
                Dim wall_ply As Integer = 0
                Dim wallobj As Autodesk.Revit.DB.Element = Nothing


                If TypeOf (curMcd) Is FamilyInstance Then
                    wallobj = CType(curMcd, FamilyInstance).Host
                ElseIf TypeOf curMcd Is Opening Then
                    wallobj = CType(curMcd, Opening).Host
                End If
                ' Openings without a host, or whose host is not a Wall, are skipped.
                If wallobj Is Nothing Then
                    Continue For
                End If
                If TypeOf (wallobj) Is Wall Then


                    ' wallLine is only checked for Nothing. The area is built from the opening's
                    ' own line, not from the wall's line.
                    Dim wallLine As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wallobj)

                    wall_ply = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, wallobj)
                    '柱插入墙中处理
                    If wallLine IsNot Nothing Then
                        Dim mcdLineCad As GraphicsBlock = Nothing     '门窗线位置

                        Dim McDAreaCad As GraphicsBlock = Nothing
                        If TypeOf curMcd Is Opening Then
                            mcdLineCad = ConstructHoleLocation(m_doc, curMcd)
                        Else
                            mcdLineCad = ConstructDoorWindowLocation(m_doc, curMcd)
                        End If
                        ' Only openings parallel to glObj are measured, and the area extends
                        ' wall_ply / 2 on each side of the opening line.
                        If mcdLineCad IsNot Nothing AndAlso LayerObjectClass.IsParallelObj(mcdLineCad, glObj) Then
                            McDAreaCad = BaseGraphy.GetAreaObj(mcdLineCad, wall_ply / 2)
                            If McDAreaCad IsNot Nothing Then
                                Dim cadlineobj() As GraphicsBlock = Nothing
                                ' cadlineobj receives the parts of glObj that overlap the
                                ' opening's area, and their lengths are summed.
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, glObj, McDAreaCad, cadlineobj)
                                If cadlineobj IsNot Nothing Then
                                    Dim TotalLineLen As Double = 0
                                    For Each citem2 In cadlineobj
                                        TotalLineLen = TotalLineLen + citem2.CalcLen
                                    Next
                                    Dim locwidth As Double = 0
                                    Dim dtWPiont As Double = 0


                                    ElevationLib.MemoryProperDataClass.GetMCDWH(m_doc, curMcd, locwidth, dtWPiont)
                                    ' Half the opening width from GetMCDWH is the threshold.
                                    ' Example: with locwidth 900, an overlap of 450 or more is
                                    ' added and 449 is not.
                                    If TotalLineLen >= locwidth / 2 Then
                                        mcdarea = mcdarea + TotalLineLen
                                        ' This is the same duplicate-key guard as in the other
                                        ' overload, so each opening is recorded once.
                                        If Not col3DCheckId.Contains(curMcd.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(curMcd.Id.IntegerValue, curMcd.Id.IntegerValue.ToString)
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' The return value is the summed overlap length, and col3DCheckId is the only other
        ' output.
        Return mcdarea
        '复杂构件与基本构件的处理模式不同

    End Function

End Class
