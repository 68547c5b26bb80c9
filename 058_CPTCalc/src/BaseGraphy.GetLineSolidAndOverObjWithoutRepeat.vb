' Three jobs are handled here: splitting a curve into the pieces that lie inside a solid,
' splitting a base curve into segments each owned by the lowest-priority-number overlapping
' element, and regrouping level records into height bands. The other job overlays one plan object
' with others and merges the covering objects' heights per closed region. The curve routines share
' one pattern: they collect break points, sort them with a ComparePointByLine comparer bound to
' the base curve, and walk adjacent pairs. Pairs closer than GeometryMath.Precision2 are skipped,
' and each surviving pair is rebuilt as a Line or as an Arc on the base curve. The overlay
' routines read family names through the class's m_doc document.
Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk.Revit.DB
Imports CptLib

Partial Public Class BaseGraphy

#Region "求与实体的相交线的方法1------190517"
    ''' <summary>
    ''' 求楼板与实体的交线
    ''' </summary>
    Public Function GetLineSolid(ByVal solid As Solid, ByVal curve As Curve) As List(Of Curve)
        ' Candidate split points are the base curve's ends that IsPointOnSolid accepts plus every
        ' face hit, so duplicates can occur (a hit on an edge shared by two faces, or an end lying
        ' on a face); the distance test below absorbs them.
        Dim listXYZ As New List(Of XYZ)
        Dim listCurve As New List(Of Curve)
        ' An end that is not accepted is left out, so a curve starting outside the solid has its
        ' first piece begin at the first face crossing.
        Dim point As XYZ = curve.GetEndPoint(0)
        Dim point1 As XYZ = curve.GetEndPoint(1)
        If CalcGeometry3D.IsPointOnSolid(point, solid) Then
            listXYZ.Add(point)
        End If
        If CalcGeometry3D.IsPointOnSolid(point1, solid) Then
            listXYZ.Add(point1)
        End If
        ' Each face is intersected on its own, and only an Overlap result contributes points. A
        ' curve missing every face adds nothing here.
        For Each f As Face In solid.Faces
            Dim intresArr As IntersectionResultArray = Nothing
            If f.Intersect(curve, intresArr) = SetComparisonResult.Overlap Then
                If intresArr IsNot Nothing Then
                    For Each result As IntersectionResult In intresArr
                        listXYZ.Add(result.XYZPoint)
                    Next
                End If
            End If
        Next
        ' After sorting, each consecutive pair of points bounds one candidate sub-curve along the
        ' base curve.
        Dim co As New ComparePointByLine
        co.Curve = curve
        listXYZ.Sort(co)
        ' With zero or one point the loop range is empty (0 To -1 or 0 To -2), so the result is an
        ' empty list rather than Nothing.
        For i As Integer = 0 To listXYZ.Count - 2
            ' Pairs closer than Precision2 are treated as one point, so duplicate hits never
            ' produce zero-length pieces.
            If listXYZ(i).DistanceTo(listXYZ(i + 1)) > GeometryMath.Precision2 Then
                Dim subCurve As Curve = Nothing
                ' Any curve that is not a Line is cast to Arc, so callers may pass only lines or
                ' arcs.
                If TypeOf curve Is Line Then
                    subCurve = Line.CreateBound(listXYZ(i), listXYZ(i + 1))
                Else
                    Dim _arc As Arc = curve
                    ' The third point for Arc.Create is the chord midpoint pushed out from the
                    ' centre to the radius. For example, centre (0,0,0), radius 10 and ends
                    ' (10,0,0), (0,10,0) give midpoint (5,5,0), direction (0.707,0.707,0) and
                    ' point (7.07,7.07,0), which lies on the arc between the ends.
                    Dim normal As XYZ = ((listXYZ(i) + listXYZ(i + 1)) / 2) - _arc.Center
                    Dim pp2 As XYZ = _arc.Center + normal.Normalize * _arc.Radius
                    subCurve = Arc.Create(listXYZ(i), listXYZ(i + 1), pp2)
                End If
                If subCurve IsNot Nothing Then
                    ' Evaluate(0.5, True) uses a normalized parameter, so it tests the piece's
                    ' middle. Pieces between two crossings that run outside the solid are dropped.
                    ' For example, a line passing through with both ends outside yields hits A and
                    ' B and keeps the single piece A–B.
                    If CalcGeometry3D.IsPointOnSolid(subCurve.Evaluate(0.5, True), solid) Then
                        listCurve.Add(subCurve)
                    End If
                End If
            End If
        Next
        ' Kept pieces come back in the sorted order of their start points.
        Return listCurve
    End Function
#End Region

#Region "GetOrderObjParamWithoutRepeat 获取以curve为基准，有序的参照物列表，中间无重复段"
    ''' <summary>
    ''' 获取以curve为基准，有序的基准物列表，中间无重复段
    ''' </summary>
    ''' <param name="curve">被穿的曲线</param>
    Public Sub GetOrderObjParamWithoutRepeat(ByVal curve As Curve, ByVal listInParam As List(Of LineOverLineInfo3D), ByRef listOutParam As List(Of LineOverLineInfo3D))
        '处理这样的问题，当n个线有重叠时，取优先级高的进行组合。
        listOutParam = New List(Of LineOverLineInfo3D)
        ' listOutParam has already been replaced, so a null or empty input yields an empty list,
        ' never Nothing.
        If listInParam Is Nothing OrElse listInParam.Count = 0 Then Exit Sub
        ' Break points are both ends of the base curve plus both ends of every input curve; the
        ' segments between them are then assigned owners.
        Dim listXYZ As New List(Of XYZ)
        Dim pt1 As XYZ = curve.GetEndPoint(0)
        Dim pt2 As XYZ = curve.GetEndPoint(1)
        listXYZ.Add(pt1)
        listXYZ.Add(pt2)
        For Each f As LineOverLineInfo3D In listInParam
            pt1 = f.curve.GetEndPoint(0)
            pt2 = f.curve.GetEndPoint(1)
            listXYZ.Add(pt1)
            listXYZ.Add(pt2)
        Next
        Dim co As New ComparePointByLine
        co.Curve = curve
        listXYZ.Sort(co)
        ' Each adjacent pair of sorted points is one candidate output segment; near-coincident
        ' pairs are skipped.
        For i As Integer = 0 To listXYZ.Count - 2
            If listXYZ(i).DistanceTo(listXYZ(i + 1)) > GeometryMath.Precision2 Then
                ' A priority0 of MaxValue means "no owner yet". Lower numbers win, and priority 1
                ' ends the search at once.
                Dim priority0 As Integer = Integer.MaxValue
                Dim dic0 As Element = Nothing
                ' Entries that cannot beat the current owner are skipped. Because the replacement
                ' uses a strict <, ties keep the earlier entry in list order.
                For Each p As LineOverLineInfo3D In listInParam
                    If p.priority <= priority0 Then
                        ' Sorting p's own ends with the same comparer makes listXYZ2(0) its start
                        ' in the base curve's ordering, so ownership can be judged at the segment
                        ' start.
                        Dim listXYZ2 As New List(Of XYZ)
                        listXYZ2.Add(p.curve.GetEndPoint(0))
                        listXYZ2.Add(p.curve.GetEndPoint(1))
                        listXYZ2.Sort(co)
                        ' p owns the segment if it starts at the segment start. p does not own it
                        ' if it ends there, which the empty branch deliberately skips. p also owns
                        ' it if the start lies on p within 1e-5. Example: base 0–10, A (priority
                        ' 2) on 2–6 and B (priority 3) on 4–8 give 2–4 to A, 4–6 to A, 6–8 to B,
                        ' and nothing for 0–2 or 8–10.
                        If listXYZ(i).DistanceTo(listXYZ2(0)) <= GeometryMath.Precision2 Then
                            If p.priority = 1 Then
                                priority0 = 1
                                dic0 = p.elem
                                Exit For
                            ElseIf p.priority < priority0 Then
                                priority0 = p.priority
                                dic0 = p.elem
                            End If
                        ElseIf listXYZ(i).DistanceTo(listXYZ2(1)) <= GeometryMath.Precision2 Then

                        ElseIf p.curve.Distance(listXYZ(i)) < 0.00001 Then '处理梁试图管道来说，偏差
                            ' This branch uses the same priority rule as the start-point branch.
                            If p.priority = 1 Then
                                priority0 = 1
                                dic0 = p.elem
                                Exit For
                            ElseIf p.priority < priority0 Then
                                priority0 = p.priority
                                dic0 = p.elem
                            End If
                        End If
                    End If
                Next
                ' Only segments that found an owner are emitted, so the output can have gaps and
                ' adjacent segments of one owner stay unmerged.
                If priority0 < Integer.MaxValue Then
                    Dim gg As New LineOverLineInfo3D
                    ' The geometry is rebuilt on the base curve between the two break points, not
                    ' taken from the owner's curve.
                    If TypeOf curve Is Line Then
                        gg.curve = Line.CreateBound(listXYZ(i), listXYZ(i + 1))
                    Else
                        ' This uses the same three-point arc rebuild as GetLineSolid.
                        Dim _arc As Arc = curve
                        Dim normal As XYZ = ((listXYZ(i) + listXYZ(i + 1)) / 2) - _arc.Center
                        Dim pp2 As XYZ = _arc.Center + normal.Normalize * _arc.Radius
                        gg.curve = Arc.Create(listXYZ(i), listXYZ(i + 1), pp2)
                    End If
                    ' The owner element and its winning priority travel with the segment.
                    gg.elem = dic0
                    gg.priority = priority0
                    listOutParam.Add(gg)
                End If
            End If
        Next
    End Sub
#End Region
    '20150827 ---对于面排出结果Level高度排序（先最大的，然后是小的，直到最后一个）
    Public Function OrderAreaGraphysByElevation(ByVal colLevelGraphy As Collection) As Collection
        ' A null collection returns Nothing. An empty one leaves dHeight as Nothing and returns an
        ' empty collection.
        If colLevelGraphy Is Nothing Then Return Nothing
        Dim colGoudDown As New Collection
        Dim dHeight() As Double = Nothing
        ' Every item's top and bottom heights are gathered into dHeight, adding a value only when
        ' no exact-equal value is already present.
        For Each x In colLevelGraphy
            Dim levelgrahy As LevelAreaGraphy
            If x Is Nothing Then
                levelgrahy = Nothing
            Else
                levelgrahy = x
            End If
            ' The first item always seeds two slots, even when its top equals its bottom; the
            ' dedup pass below removes such a repeat.
            If dHeight Is Nothing Then
                ReDim dHeight(1)
                dHeight(0) = levelgrahy.upheight
                dHeight(1) = levelgrahy.downheight
            Else
                Dim upHas As Boolean = False
                Dim downHas As Boolean = False
                For Each h As Double In dHeight
                    If h = levelgrahy.upheight Then upHas = True
                    If h = levelgrahy.downheight Then downHas = True
                Next
                If upHas = False Then '顶板面位置的高度无就需要添加
                    ' ReDim Preserve to the old Length grows the array by one slot, because VB
                    ' bounds are upper indices; the new value goes in that last slot.
                    ReDim Preserve dHeight(dHeight.Length)
                    dHeight(dHeight.Length - 1) = levelgrahy.upheight
                End If
                If downHas = False Then '底板面位置的高度无就需要添加
                    ReDim Preserve dHeight(dHeight.Length)
                    dHeight(dHeight.Length - 1) = levelgrahy.downheight
                End If
            End If
        Next
        ' Dedup uses ArrayList.Contains, which is exact Double equality with no tolerance, so
        ' heights differing by any amount stay distinct.
        Dim dHeightall As New ArrayList '对dHeight的值进行去重
        Dim retdHeight() As Double = Nothing
        If dHeight IsNot Nothing Then
            For Each h As Double In dHeight
                If dHeightall.Contains(h) = False Then
                    dHeightall.Add(h)
                    If retdHeight Is Nothing Then
                        ReDim retdHeight(0)
                    Else
                        ReDim Preserve retdHeight(retdHeight.Length)
                    End If
                    retdHeight(retdHeight.Length - 1) = h
                End If
            Next
        End If
        dHeight = retdHeight
        ' This is an exchange sort into descending order, for example {3000, 0, 6000} becomes
        ' {6000, 3000, 0}.
        If dHeight IsNot Nothing Then '对楼层面的高度从高到低排序
            For i As Integer = 0 To dHeight.Length - 2
                For ii As Integer = i + 1 To dHeight.Length - 1
                    Dim d As Double = 0
                    If dHeight(i) < dHeight(ii) Then
                        d = dHeight(i)
                        dHeight(i) = dHeight(ii)
                        dHeight(ii) = d
                    End If
                Next
            Next
        End If
        Dim colgraphys As New Collection
        If dHeight IsNot Nothing Then '把面的高度按有序的例表添加一次赋予一个新的面
            Dim grade As Integer = 0 '记录是第几个Collection
            ' n distinct heights give n-1 bands, each running from dHeight(i) down to
            ' dHeight(i+1). With 6000, 3000, 0 the bands are 6000–3000 and 3000–0, and each band
            ' gets one Collection.
            For i As Integer = 0 To dHeight.Length - 2    '按从高到低的方式将面进行排序，排成有序
                grade = i + 1
                Dim lastheight As Double = dHeight(i)
                Dim curheight As Double = dHeight(grade)
                Dim colS As New Collection '保存符合高度的区域
                For Each s In colLevelGraphy
                    Dim s2 As LevelAreaGraphy = s
                    ' CInt rounds to the nearest integer (half to even) before IsCross, so band
                    ' and item heights are compared as whole numbers; values outside the Integer
                    ' range throw OverflowException.
                    Dim a As Integer = CInt(lastheight)
                    Dim a2 As Integer = CInt(curheight)
                    Dim b As Integer = CInt(s2.upheight)
                    Dim b2 As Integer = CInt(s2.downheight)
                    Dim upintheight As Integer = 0
                    If IsCross(a, a2, b, b2, upintheight) Then
                        ' A match yields a new record clamped to the band's heights that shares
                        ' the source's areaGraphy and elem, so a source spanning several bands
                        ' appears once in each.
                        Dim levelgrahy As New LevelAreaGraphy
                        levelgrahy.upheight = lastheight
                        levelgrahy.downheight = curheight
                        levelgrahy.areaGraphy = s2.areaGraphy
                        levelgrahy.elem = s2.elem
                        colS.Add(levelgrahy)
                    End If
                Next
                ' Empty band collections are still added, so position k in the result always
                ' matches the k-th band from the top.
                colGoudDown.Add(colS)
            Next
        End If
        Return colGoudDown
    End Function

    ''' <summary>
    ''' This follows the same band algorithm as OrderAreaGraphysByElevation, for OverObjClass items.
    ''' </summary>
    Public Function OrderAreaGraphysByElevation1(ByVal colLevelGraphy As Collection) As Collection
        If colLevelGraphy Is Nothing Then Return Nothing
        Dim colGoudDown As New Collection
        Dim dHeight() As Double = Nothing
        ' The typed For Each casts each element, so every item must be an OverObjClass.
        For Each levelgrahy As OverObjClass In colLevelGraphy
            If dHeight Is Nothing Then
                ReDim dHeight(1)
                dHeight(0) = levelgrahy.upHeight
                dHeight(1) = levelgrahy.downHeight
            Else
                Dim upHas As Boolean = False
                Dim downHas As Boolean = False
                For Each h As Double In dHeight
                    If h = levelgrahy.upHeight Then upHas = True
                    If h = levelgrahy.downHeight Then downHas = True
                Next
                If upHas = False Then '顶板面位置的高度无就需要添加
                    ReDim Preserve dHeight(dHeight.Length)
                    dHeight(dHeight.Length - 1) = levelgrahy.upHeight
                End If
                If downHas = False Then '底板面位置的高度无就需要添加
                    ReDim Preserve dHeight(dHeight.Length)
                    dHeight(dHeight.Length - 1) = levelgrahy.downHeight
                End If
            End If
        Next
        Dim dHeightall As New System.Collections.ArrayList '对dHeight的值进行去重
        Dim retdHeight() As Double = Nothing
        If dHeight IsNot Nothing Then
            For Each h As Double In dHeight
                If dHeightall.Contains(h) = False Then
                    dHeightall.Add(h)
                    If retdHeight Is Nothing Then
                        ReDim retdHeight(0)
                    Else
                        ReDim Preserve retdHeight(retdHeight.Length)
                    End If
                    retdHeight(retdHeight.Length - 1) = h
                End If
            Next
        End If
        dHeight = retdHeight
        If dHeight IsNot Nothing Then '对楼层面的高度从高到低排序
            For i As Integer = 0 To dHeight.Length - 2
                For ii As Integer = i + 1 To dHeight.Length - 1
                    Dim d As Double = 0
                    If dHeight(i) < dHeight(ii) Then
                        d = dHeight(i)
                        dHeight(i) = dHeight(ii)
                        dHeight(ii) = d
                    End If
                Next
            Next
        End If
        Dim colgraphys As New Collection
        If dHeight IsNot Nothing Then '把面的高度按有序的例表添加一次赋予一个新的面
            Dim grade As Integer = 0 '记录是第几个Collection
            For i As Integer = 0 To dHeight.Length - 2    '按从高到低的方式将面进行排序，排成有序
                grade = i + 1
                Dim lastheight As Double = dHeight(i)
                Dim curheight As Double = dHeight(grade)
                Dim colS As New Collection '保存符合高度的区域
                For Each s As CptLib.OverObjClass In colLevelGraphy
                    ' The implicit Double-to-Integer assignment rounds the same way CInt does.
                    Dim a As Integer = lastheight
                    Dim a2 As Integer = curheight
                    Dim b As Integer = s.upHeight
                    Dim b2 As Integer = s.downHeight
                    Dim upintheight As Integer = 0
                    If IsCross(a, a2, b, b2, upintheight) Then
                        ' The clamped copy keeps obj, id and priority from the source.
                        Dim levelgrahy As New OverObjClass
                        levelgrahy.upHeight = lastheight
                        levelgrahy.downHeight = curheight
                        levelgrahy.obj = s.obj
                        levelgrahy.id = s.id
                        levelgrahy.priority = s.priority
                        colS.Add(levelgrahy)
                    End If
                Next
                ' As above, empty bands are kept so result positions line up with bands.
                colGoudDown.Add(colS)
            Next
        End If
        Return colGoudDown
    End Function
#Region "20181227 GetOverObjWithoutRepeat,过滤掉curOverObj的一层,,拆分"
    ''' <summary>
    ''' GetOverObjWithoutRepeat
    ''' 过滤掉curOverObj的一层
    ''' </summary>
    ''' <param name="curOverObj">被过滤的图层</param>
    ''' <param name="ObjParam">过滤的图层</param>
    Public Sub GetOverObjWithoutRepeat(ByVal curOverObj As OverObjClass, ByVal colClassname1 As Collection, ByVal colClassname2 As Collection, ByVal ObjParam As Collection, ByRef reObjParam As Collection)
        ' On null or empty ObjParam the method returns without assigning reObjParam, so the
        ' caller's variable keeps its prior value.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then Exit Sub
        Dim sucess As Boolean = False
        GraphicsMathLib.PubModule.CadObj.GetRealFno(1, 99)
        ' The current object is drawn first and then every other object, each tagged with its id.
        ' DelSameObj runs before SetData reads Tkeylist and BlockInfoDic, and GetAllClose then
        ' yields the groups that UnionPsToUnion turns into regions.
        Dim gDataObj As New GraphicsBlockDataClass
        gDataObj.DrawObj(curOverObj.obj, curOverObj.id)
        Dim iNum = ObjParam.Count
        Dim okObjparam As OverObjClass
        ' VB Collection indexing starts at 1, hence 1 To Count.
        For i = 1 To iNum
            okObjparam = ObjParam(i)
            gDataObj.DrawObj(okObjparam.obj, okObjparam.id)
        Next
        reObjParam = New Collection
        Dim oClosec As New CloseClassNew
        Dim ps() As Collection = Nothing
        gDataObj.DelSameObj()
        oClosec.SetData(gDataObj.Tkeylist, gDataObj.BlockInfoDic)
        oClosec.GetAllClose(ps)
        If ps IsNot Nothing Then
            For Each p1 As Collection In ps
                Dim unObj As CadLib.UnionBlock = Nothing
                Dim ID As Integer = 0
                oClosec.UnionPsToUnion(p1, unObj)
                ' One interior point per region decides visibility. A region is processed only
                ' when the current object is visible there and IsOverGraphy1 holds for it.
                Dim pt As CadLib.PointDouble = LayerObjectClass.GetUnionIntPt(unObj)
                If (LayerObjectClass.IsVisible(curOverObj.obj, pt)) Then

                    If OverlayClass.IsOverGraphy1(curOverObj.obj, unObj) Then
                        Dim insertObjs() As CptLib.OverObjClass = Nothing
                        ' Candidates are the objects that are visible at pt, fully contain the
                        ' region and pass IsOverGraphy1. A region with none is dropped.
                        For k As Integer = 1 To ObjParam.Count
                            okObjparam = ObjParam(k)
                            If LayerObjectClass.IsVisible(okObjparam.obj, pt) Then
                                If LayerObjectClass.IsFullContain(okObjparam.obj, unObj) Then
                                    If OverlayClass.IsOverGraphy1(okObjparam.obj, unObj) Then

                                        If insertObjs Is Nothing Then
                                            ReDim insertObjs(0)
                                        Else
                                            ReDim Preserve insertObjs(insertObjs.Length)
                                        End If
                                        insertObjs(insertObjs.Length - 1) = ObjParam(k)
                                    End If
                                End If
                            End If
                        Next
                        If insertObjs IsNot Nothing Then
                            '合并答案
                            Dim upHeight As Integer = Integer.MinValue
                            Dim downHeight As Integer = Integer.MaxValue
                            Dim priority As Integer = Integer.MaxValue

                            ' Merge rule: the first candidate whose family is in colClassname1
                            ' replaces everything and ends the loop. A candidate in colClassname2
                            ' is taken only while nothing better has been chosen. All others widen
                            ' the extent: upHeight takes the maximum, downHeight the minimum, and
                            ' ID follows whichever object last changed either. Example: A (3000/0)
                            ' then B (2800/−200) give 3000/−200 with B's id.
                            For Each cc As CptLib.OverObjClass In insertObjs
                                Dim objelem As Autodesk.Revit.DB.Element = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(cc.id))
                                ' The family is read from the element's "族" parameter.
                                ' Collection.Contains tests keys, so the two name collections must
                                ' be keyed by family name.
                                Dim classname As String = RevitLib.RevitDBOClass.GetProperValue(objelem, m_doc, "族")
                                If classname.Length > 0 Then
                                    If Not colClassname1 Is Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(classname) AndAlso priority > 1 Then
                                        upHeight = CInt(cc.upHeight)
                                        downHeight = CInt(cc.downHeight)
                                        ID = CInt(cc.id)
                                        priority = 1
                                        Exit For
                                    End If
                                    If Not colClassname2 Is Nothing AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(classname) AndAlso priority > 2 Then
                                        upHeight = CInt(cc.upHeight)
                                        downHeight = CInt(cc.downHeight)
                                        ID = CInt(cc.id)
                                        priority = 2
                                        Continue For
                                    End If

                                End If
                                ' A candidate in colClassname2 skips this step via Continue For,
                                ' but later unlisted candidates can still widen the heights and
                                ' take over ID.
                                If cc.upHeight > upHeight Then
                                    upHeight = CInt(cc.upHeight)
                                    ID = CInt(cc.id)
                                End If
                                If cc.downHeight < downHeight Then
                                    downHeight = CInt(cc.downHeight)
                                    ID = CInt(cc.id)
                                End If
                            Next
                            ' Each result carries the merged region, the chosen id and the
                            ' heights; the priority worked out above is not stored on it.
                            Dim re As New CptLib.OverObjClass
                            re.obj = unObj
                            re.id = ID
                            re.upHeight = upHeight
                            re.downHeight = downHeight
                            reObjParam.Add(re)

                            sucess = True
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 过滤掉curOverObj的一层
    ''' </summary>
    ''' <param name="curOverObj">被过滤的图层</param>
    ''' <param name="ObjParam">过滤的图层</param>
    Public Sub GetOverObjWithoutRepeat(ByVal curOverObj As OverObjClass, ByVal colClassname1 As Collection, ByVal colClassname2 As Collection, ByVal ObjParam As List(Of CptLib.OverObjClass), ByRef reObjParam As List(Of CptLib.OverObjClass))
        ' This works like the Collection overload, but with lists; again reObjParam stays
        ' untouched when ObjParam is null or empty.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then Exit Sub
        Dim sucess As Boolean = False
        GraphicsMathLib.PubModule.CadObj.GetRealFno(1, 99)
        Dim gDataObj As New GraphicsBlockDataClass
        gDataObj.DrawObj(curOverObj.obj, curOverObj.id)
        ' The draw order and the DelSameObj, SetData, GetAllClose sequence match the Collection
        ' overload.
        For Each s As OverObjClass In ObjParam
            gDataObj.DrawObj(s.obj, s.id)
        Next
        reObjParam = New List(Of CptLib.OverObjClass)
        Dim oClosec As New CloseClassNew
        Dim ps() As Collection = Nothing
        gDataObj.DelSameObj()
        oClosec.SetData(gDataObj.Tkeylist, gDataObj.BlockInfoDic)
        oClosec.GetAllClose(ps)
        If ps IsNot Nothing Then
            For Each p1 As Collection In ps
                Dim unObj As CadLib.UnionBlock = Nothing
                Dim ID As Integer = 0
                oClosec.UnionPsToUnion(p1, unObj)
                Dim pt As CadLib.PointDouble = LayerObjectClass.GetUnionIntPt(unObj)
                If (LayerObjectClass.IsVisible(curOverObj.obj, pt)) Then
                    If OverlayClass.IsOverGraphy1(curOverObj.obj, unObj) Then
                        Dim insertObjs() As CptLib.OverObjClass = Nothing
                        ' Candidate selection uses the same three tests against pt and the region.
                        For Each okObjparam As CptLib.OverObjClass In ObjParam
                            If LayerObjectClass.IsVisible(okObjparam.obj, pt) Then
                                If LayerObjectClass.IsFullContain(okObjparam.obj, unObj) Then
                                    If OverlayClass.IsOverGraphy1(okObjparam.obj, unObj) Then
                                        If insertObjs Is Nothing Then
                                            ReDim insertObjs(0)
                                        Else
                                            ReDim Preserve insertObjs(insertObjs.Length)
                                        End If
                                        insertObjs(insertObjs.Length - 1) = okObjparam
                                    End If
                                End If
                            End If
                        Next
                        If insertObjs IsNot Nothing Then
                            '合并答案
                            Dim upHeight As Integer = Integer.MinValue
                            Dim downHeight As Integer = Integer.MaxValue
                            Dim priority As Integer = Integer.MaxValue

                            ' The merge rule is the same as the Collection overload: a
                            ' colClassname1 hit wins and stops the loop, a colClassname2 hit is
                            ' taken while priority exceeds 2, and otherwise the extremes win.
                            For Each cc As CptLib.OverObjClass In insertObjs
                                Dim objelem As Autodesk.Revit.DB.Element = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(cc.id))
                                Dim classname As String = RevitLib.RevitDBOClass.GetProperValue(objelem, m_doc, "族")
                                If classname.Length > 0 Then
                                    If Not colClassname1 Is Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(classname) AndAlso priority > 1 Then
                                        upHeight = cc.upHeight
                                        downHeight = cc.downHeight
                                        ID = cc.id
                                        priority = 1
                                        Exit For
                                    End If
                                    If Not colClassname2 Is Nothing AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(classname) AndAlso priority > 2 Then
                                        upHeight = cc.upHeight
                                        downHeight = cc.downHeight
                                        ID = cc.id
                                        priority = 2
                                        Continue For
                                    End If

                                End If

                                ' Unlisted candidates widen the top and bottom, and ID moves to
                                ' whichever object changed them last.
                                If cc.upHeight > upHeight Then
                                    upHeight = cc.upHeight
                                    ID = cc.id
                                End If
                                If cc.downHeight < downHeight Then
                                    downHeight = cc.downHeight
                                    ID = cc.id
                                End If
                            Next
                            ' One merged OverObjClass is added per qualifying region, in the order
                            ' GetAllClose returned the regions.
                            Dim re As New CptLib.OverObjClass
                            re.obj = unObj
                            re.id = ID
                            re.upHeight = upHeight
                            re.downHeight = downHeight
                            reObjParam.Add(re)
                            sucess = True
                        End If
                    End If
                End If
            Next
        End If
    End Sub

#End Region

End Class
