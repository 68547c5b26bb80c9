' Splits a feature outline into pieces with merged heights, and derives height ranges for
' connected groups of graphics around a feature. GetOrderObjParam cuts a polyline or arc feature
' at the end points of the neighbouring objects. For each piece, it merges the height triples of
' the neighbours that start at, or pass through, the piece's start point. The GetOverObjs and
' GetOverObj overloads draw the feature and its neighbours into one graphics data set, drop
' duplicates, and group connected graphics into union blocks. For each union whose key point the
' feature can see, they combine the up and down heights of the neighbours that see and fully
' contain it. The public GetOverObj converts its Collection to a List and delegates to the private
' List overload, which also gives priority to pole-like elements looked up in m_doc.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
Imports CadLib
Imports GraphicsMathLib

Partial Public Class BaseGraphy

    '已知特征对象，获取与特征对象 “完全相交”的所有图元，并排序
    '包括：与端点相交的图元，以及在两个端点中间段横跨的图元
    'GraphyObj图元无需排序
    Public Sub GetOrderObjParam(ByVal GraphyObj As GraphicsBlock, ByVal ObjParam As Collection, ByRef reObjParam As Collection)
        ' reObjParam is replaced before the empty check, so a missing or empty ObjParam yields an
        ' empty collection rather than the caller's previous one.
        reObjParam = New Collection
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then
            Return
        End If
        ' zdpt is seeded with the feature's own start and end, so the feature's ends remain among
        ' the split points even when every neighbour is skipped.
        Dim zdpt(1) As PointDouble
        GraphyObj.GetBegEndPoint(zdpt(0), zdpt(1))
        Dim curobj As GraphicsBlock
        Dim i As Integer
        '把ObjParam中所有线段端点和各自的起点到terminalpt分割点添加到list列表
        For i = 1 To ObjParam.Count Step 4
            ' ObjParam is read in groups of four 1-based items: the block, then its first, second
            ' and third height; Step 4 lands on each block.
            curobj = ObjParam(i)
            ' Objects shorter than one unit add no split points, but the matching loops below
            ' still consider them for every piece.
            If curobj.CalcLen < 1 Then
                Continue For
            End If
            Dim Objptlist(1) As PointDouble
            curobj.GetBegEndPoint(Objptlist(0), Objptlist(1))
            If zdpt Is Nothing Then
                ReDim zdpt(1)
            Else
                ' Each ReDim Preserve adds two slots: with 2 points the new upper bound is 3,
                ' giving 4 slots whose last two take this object's ends, so two kept neighbours
                ' give 6 points.
                ReDim Preserve zdpt(zdpt.Length + 1)
            End If
            zdpt(zdpt.Length - 2) = Objptlist(0)
            zdpt(zdpt.Length - 1) = Objptlist(1)
        Next
        '排序（距离GraphyObj近者在前)
        If zdpt Is Nothing OrElse zdpt.Length = 0 Then
            Return
        End If
        ' The loops below pair each entry with the next one, so this in-place order defines which
        ' pieces are produced.
        ComponentMath.OrderLineArc(zdpt, GraphyObj)
        '得到排序结果，准备在相邻端点中间立柱，并把每个分割段的起始点结果交给obj_param
        '获取多数据表元素属性，用于对比元素阀值
        Dim tempx As Integer = 0, tempy As Integer = 0
        Dim tempfirst As Integer = 0, tempsecond As Integer = 0
        Dim firstheight As Integer = 0, secondheight As Integer = 0
        '只有多段线的时候才横跨中间段
        If TypeOf GraphyObj Is PolyLineBlock Then
            '得到zdpt两两成对的所有分割段
            For j1 As Integer = 0 To zdpt.Length - 2
                '不考虑相同点
                If ComponentMath.IsSamePoint(zdpt(j1), zdpt(j1 + 1)) Then
                    ' With n sorted points there are n-1 candidate pieces; coincident neighbours
                    ' are skipped, so a repeated split point, such as a neighbour ending where the
                    ' feature ends, produces no zero-length piece.
                    Continue For
                End If
                ' intersectobjindex collects the 1-based block positions in ObjParam of the
                ' neighbours touching this piece's start point, and stays Nothing when none do.
                Dim intersectobjindex() As Integer = Nothing
                Dim thirdheight As Integer = 0
                For j As Integer = 1 To ObjParam.Count Step 4
                    Dim tempobj As GraphicsBlock = ObjParam.Item(j)
                    Dim tempzdpt(1) As PointDouble
                    tempobj.GetBegEndPoint(tempzdpt(0), tempzdpt(1))
                    ' Each neighbour's ends are ordered against the feature, so tempzdpt(0) is
                    ' compared in the same order as the sorted split points.
                    ComponentMath.OrderLineArc(tempzdpt, GraphyObj)
                    '相同起点，且在线段obj内，则相交
                    If ComponentMath.IsSamePoint(zdpt(j1), tempzdpt(0)) Then
                        If intersectobjindex Is Nothing Then
                            ReDim intersectobjindex(0)
                        Else
                            ' ReDim Preserve to the current Length adds exactly one slot, which
                            ' the next line fills with the block position j.
                            ReDim Preserve intersectobjindex(intersectobjindex.Length)
                        End If
                        intersectobjindex(intersectobjindex.Length - 1) = j
                    ElseIf Not ComponentMath.IsSamePoint(zdpt(j1), tempzdpt(1)) AndAlso ComponentMath.IsBreakLine(tempzdpt(0), tempzdpt(1), zdpt(j1)) Then
                        If intersectobjindex Is Nothing Then
                            ReDim intersectobjindex(0)
                        Else
                            ReDim Preserve intersectobjindex(intersectobjindex.Length)
                        End If
                        intersectobjindex(intersectobjindex.Length - 1) = j
                    End If
                Next
                thirdheight = 0
                If intersectobjindex Is Nothing Then
                    ' A piece with no touching neighbour is emitted as a plain line between its
                    ' two split points with all three heights zero, keeping the four-item layout
                    ' of the input.
                    reObjParam.Add(LayerObjectClass.ConstructGraphy(zdpt(j1), zdpt(j1 + 1)))
                    reObjParam.Add(0)
                    reObjParam.Add(0)
                    reObjParam.Add(0)
                    Continue For
                End If
                Dim bfirstindex As Integer = intersectobjindex(0)
                tempfirst = 0
                tempsecond = 0
                ' The first match seeds the running first and second heights and also the third
                ' height.
                Dim intersectobj As GraphicsBlock = ObjParam(bfirstindex)
                tempfirst = ObjParam(bfirstindex + 1)
                tempsecond = ObjParam(bfirstindex + 2)
                thirdheight = ObjParam(bfirstindex + 3)
                ' Looping from index 1 skips the seeding match; with a single match the body never
                ' runs and the seed is emitted unchanged.
                For m2 As Integer = 1 To intersectobjindex.Length - 1
                    bfirstindex = intersectobjindex(m2)
                    intersectobj = ObjParam.Item(bfirstindex)
                    firstheight = ObjParam.Item(bfirstindex + 1)
                    secondheight = ObjParam.Item(bfirstindex + 2)
                    Dim curobj1zdpt(1) As PointDouble
                    intersectobj.GetBegEndPoint(curobj1zdpt(0), curobj1zdpt(1))
                    ComponentMath.OrderLineArc(curobj1zdpt, intersectobj)
                    '有交点
                    If IsCrossMax(tempfirst, tempsecond, firstheight, secondheight, _
                         tempx, tempy) Then
                        ' When IsCrossMax reports a crossing, the running pair becomes its tempx,
                        ' tempy; the third height comes from this neighbour only if its second
                        ' height is below its first and the previous running second exceeds tempy,
                        ' e.g. first 300, second 100, running second 200, tempy 150.
                        If secondheight < firstheight Then
                            If tempsecond > tempy Then
                                thirdheight = ObjParam.Item(bfirstindex + 3)
                            End If
                            tempfirst = tempx
                            tempsecond = tempy
                        Else
                            tempfirst = tempx
                            tempsecond = tempy
                        End If
                    End If

                Next
                ' Pieces are emitted in sorted split-point order, each followed by its merged
                ' first, second and third heights.
                reObjParam.Add(LayerObjectClass.ConstructGraphy(zdpt(j1), zdpt(j1 + 1)))
                reObjParam.Add(tempfirst)
                reObjParam.Add(tempsecond)
                reObjParam.Add(thirdheight)
            Next
        ElseIf TypeOf GraphyObj Is ArcBlock Then
            ' Every piece of an arc feature shares the feature's centre and radius, both derived
            ' from its bounding rectangle DblMbr.
            Dim midpt As PointDouble = ComponentMath.GetOriginPtByMbr(GraphyObj.DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(GraphyObj.DblMbr)
            '得到zdpt两两成对的所有分割段
            For j1 As Integer = 0 To zdpt.Length - 2
                '不考虑相同点
                If ComponentMath.IsSamePoint(zdpt(j1), zdpt(j1 + 1)) Then
                    Continue For
                End If
                Dim intersectobjindex() As Integer = Nothing
                Dim thirdheight As Integer = 0
                For j As Integer = 1 To ObjParam.Count Step 4
                    Dim tempobj As GraphicsBlock = ObjParam.Item(j)
                    Dim tempzdpt(1) As PointDouble
                    tempobj.GetBegEndPoint(tempzdpt(0), tempzdpt(1))
                    ' Unlike the polyline branch, the neighbour's ends are ordered against the
                    ' neighbour itself rather than against the feature.
                    ComponentMath.OrderLineArc(tempzdpt, tempobj)
                    ' Each neighbour is cast to ArcBlock and its angles are mirrored as 360 minus
                    ' end and start, so StartAng 30 and EndAng 90 give the range 270 to 330.
                    Dim curObjStartAng As Double = 360 - CType(tempobj, ArcBlock).EndAng
                    Dim curObjendAng As Double = 360 - CType(tempobj, ArcBlock).StartAng
                    '相同起点，且在线段obj内，则相交
                    If ComponentMath.IsSamePoint(zdpt(j1), tempzdpt(0)) Then
                        If intersectobjindex Is Nothing Then
                            ReDim intersectobjindex(0)
                        Else
                            ReDim Preserve intersectobjindex(intersectobjindex.Length)
                        End If
                        intersectobjindex(intersectobjindex.Length - 1) = j
                    ElseIf Not ComponentMath.IsSamePoint(zdpt(j1), tempzdpt(1)) AndAlso ComponentMath.IsBreakArc(midpt, radius, _
                                                        curObjStartAng, curObjendAng, zdpt(j1)) Then
                        ' The on-arc test uses the feature's centre and radius together with the
                        ' neighbour's mirrored angle range, so a neighbour counts when the piece
                        ' start falls inside that range on the feature's circle.
                        If intersectobjindex Is Nothing Then
                            ReDim intersectobjindex(0)
                        Else
                            ReDim Preserve intersectobjindex(intersectobjindex.Length)
                        End If
                        intersectobjindex(intersectobjindex.Length - 1) = j
                    End If
                Next
                thirdheight = 0
                If intersectobjindex Is Nothing Then
                    Dim cbegangle As Double = 0, cendangle As Double = 0
                    ' GetBegEndPtAngle turns the two split points into start and end angles on the
                    ' feature, so each piece becomes a sub-arc of the same circle.
                    LayerObjectClass.GetBegEndPtAngle(zdpt(j1), zdpt(j1 + 1), GraphyObj, cbegangle, cendangle)
                    reObjParam.Add(LayerObjectClass.ConstructGraphy(midpt, radius, cbegangle, cendangle))
                    reObjParam.Add(0)
                    reObjParam.Add(0)
                    reObjParam.Add(0)
                    Continue For
                End If
                Dim bfirstindex As Integer = intersectobjindex(0)
                tempfirst = 0
                tempsecond = 0
                ' Merging follows the polyline branch: the first match seeds the heights and later
                ' matches are combined through IsCrossMax.
                Dim intersectobj As GraphicsBlock = CType(ObjParam.Item(bfirstindex), GraphicsBlock)
                tempfirst = ObjParam.Item(bfirstindex + 1)
                tempsecond = ObjParam.Item(bfirstindex + 2)
                thirdheight = ObjParam.Item(bfirstindex + 3)
                For m2 As Integer = 1 To intersectobjindex.Length - 1
                    bfirstindex = intersectobjindex(m2)
                    intersectobj = CType(ObjParam.Item(bfirstindex), GraphicsBlock)
                    firstheight = CInt(ObjParam.Item(bfirstindex + 1))
                    secondheight = CInt(ObjParam.Item(bfirstindex + 2))
                    Dim curobj1zdpt(1) As PointDouble
                    intersectobj.GetBegEndPoint(curobj1zdpt(0), curobj1zdpt(1))
                    ComponentMath.OrderLineArc(curobj1zdpt, intersectobj)
                    '有交点
                    If IsCrossMax(tempfirst, tempsecond, firstheight, secondheight, _
                         tempx, tempy) Then
                        If secondheight < firstheight Then
                            If tempsecond > tempy Then
                                thirdheight = ObjParam.Item(bfirstindex + 3)
                            End If
                            tempfirst = tempx
                            tempsecond = tempy
                        Else
                            tempfirst = tempx
                            tempsecond = tempy
                        End If
                    End If

                Next
                Dim fbegangle As Double = 0, fendangle As Double = 0
                ' The piece is rebuilt as a sub-arc between its split points and carries the
                ' merged heights.
                LayerObjectClass.GetBegEndPtAngle(zdpt(j1), zdpt(j1 + 1), GraphyObj, fbegangle, fendangle)
                reObjParam.Add(LayerObjectClass.ConstructGraphy(midpt, radius, fbegangle, fendangle))
                reObjParam.Add(tempfirst)
                reObjParam.Add(tempsecond)
                reObjParam.Add(thirdheight)
            Next
        Else
            ' A feature that is neither a polyline nor an arc leaves reObjParam empty.
            Return
        End If

    End Sub

    '获取特征对象的OverObjClass。
    '先对传入的ObjParam生成唯一的图元，然后与特征图元相交，获取相交图元链表
    '再把相交图元链表按照节点是否重合，生成联合结构，获取所有联合结构的节点
    '生成每个节点的径向视线，传进OverObjClass，计算立管高度，并生成OverObjClass，填入多义链表reObjParam
    Public Sub GetOverObjs(ByVal curOverObj As CptLib.OverObjClass, ByVal ObjParam As Collection, ByRef reObjParam As Collection)
        ' On empty input reObjParam is left as the caller passed it; it is only reset further
        ' down.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then
            Return
        End If
        ' dataObj collects the feature and every neighbour, each tagged with its element id, into
        ' one set that the grouping below works on.
        Dim dataObj As New GraphicsMathLib.GraphicsBlockDataClass
        '根据特征构件生成图元集合
        dataObj.DrawObj(curOverObj.obj, curOverObj.id)
        Dim obj As GraphicsBlock
        For i1 As Integer = 1 To ObjParam.Count
            ' Here ObjParam holds OverObjClass items directly at positions starting from 1, not
            ' the groups of four used by GetOrderObjParam.
            obj = CType(ObjParam(i1), CptLib.OverObjClass).obj
            Dim objid As Integer = CType(ObjParam(i1), CptLib.OverObjClass).id
            dataObj.DrawObj(obj, objid)
        Next
        reObjParam = New Collection
        Dim closeobj As New CloseClassNew
        Dim firstGraphys() As Collection = Nothing
        ' Duplicates are removed before SetData so CloseClassNew receives the deduplicated key
        ' list and block dictionary; the sequence DrawObj, DelSameObj, SetData, GetAllClose is the
        ' same in every overload.
        dataObj.DelSameObj()
        closeobj.SetData(dataObj.Tkeylist, dataObj.BlockInfoDic)
        ' GetAllClose fills firstGraphys with one collection per group of connected graphics, or
        ' leaves it Nothing, in which case the result stays empty.
        closeobj.GetAllClose(firstGraphys)
        If firstGraphys Is Nothing Then
            Return
        End If
        For i3 As Integer = 0 To firstGraphys.Length - 1
            Dim temp4 As Collection = firstGraphys(i3)
            Dim unionobj As CadLib.UnionBlock = Nothing
            Dim curid As Integer = 0
            '根据每组相连图元生成唯一联合图元
            closeobj.UnionPsToUnion(temp4, unionobj)

            ' The union's key point is what gets tested for visibility, first from the feature and
            ' then from each neighbour.
            Dim reintpt As PointDouble = GraphicsMathLib.LayerObjectClass.GetUnionIntPt(unionobj)
            '判断节点可见性
            If Not GraphicsMathLib.LayerObjectClass.IsVisible(curOverObj.obj, reintpt) Then
                Continue For
            End If
            Dim getovers() As CptLib.OverObjClass = Nothing

            ' A neighbour contributes only if it sees the key point and its outline fully contains
            ' the whole union.
            For m1 As Integer = 1 To ObjParam.Count
                Dim curset As CptLib.OverObjClass = CType(ObjParam(m1), CptLib.OverObjClass)
                '判断视线与相近图元可见性
                If GraphicsMathLib.LayerObjectClass.IsVisible(curset.obj, reintpt) AndAlso _
                    GraphicsMathLib.LayerObjectClass.IsFullContain(curset.obj, unionobj) Then
                    If getovers Is Nothing Then
                        ReDim getovers(0)
                    Else
                        ReDim Preserve getovers(getovers.Length)
                    End If
                    getovers(getovers.Length - 1) = CType(ObjParam(m1), CptLib.OverObjClass)
                End If
            Next
            If getovers Is Nothing Then
                Continue For
            Else
                ' Starting from Int32.MinValue and Int32.MaxValue means the first contributor
                ' always sets both extremes.
                Dim maxheight As Integer = Int32.MinValue
                Dim minheight As Integer = Int32.MaxValue
                ' curid ends as the id of the last contributor that raised the top or lowered the
                ' bottom; e.g. A (up 10, down 0) then B (up 20, down 5) gives up 20, down 0 and id
                ' B.
                For Each objover As CptLib.OverObjClass In getovers
                    If objover.upHeight > maxheight Then
                        maxheight = objover.upHeight
                        curid = objover.id
                    End If
                    If objover.downHeight < minheight Then
                        minheight = objover.downHeight
                        curid = objover.id
                    End If
                Next
                ' Each qualifying union yields one new OverObjClass whose obj is the union block
                ' itself, not any neighbour's geometry.
                Dim setover As New CptLib.OverObjClass
                setover.obj = unionobj
                setover.id = curid
                setover.upHeight = maxheight
                setover.downHeight = minheight
                reObjParam.Add(setover)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs the same steps as the Collection overload with typed lists; reObjParam becomes a new
    ''' list only once the input is known to be non-empty.
    ''' </summary>
    Public Sub GetOverObjs(ByVal curOverObj As CptLib.OverObjClass, ByVal ObjParam As List(Of CptLib.OverObjClass), ByRef reObjParam As List(Of CptLib.OverObjClass))
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then
            Return
        End If
        Dim dataObj As New GraphicsMathLib.GraphicsBlockDataClass
        '根据特征构件生成图元集合
        dataObj.DrawObj(curOverObj.obj, curOverObj.id)
        For Each curchild As CptLib.OverObjClass In ObjParam
            Dim obj As CadLib.GraphicsBlock = curchild.obj
            Dim objid As Integer = curchild.id
            dataObj.DrawObj(obj, objid)
        Next
        ' From here on, a missing grouping or an invisible union leaves the returned list empty or
        ' shorter rather than failing.
        reObjParam = New List(Of CptLib.OverObjClass)
        Dim closeobj As New GraphicsMathLib.CloseClassNew
        Dim firstGraphys() As Microsoft.VisualBasic.Collection = Nothing
        dataObj.DelSameObj()
        closeobj.SetData(dataObj.Tkeylist, dataObj.BlockInfoDic)
        closeobj.GetAllClose(firstGraphys)
        If firstGraphys Is Nothing Then
            Return
        End If
        For i3 As Integer = 0 To firstGraphys.Length - 1
            Dim temp4 As Microsoft.VisualBasic.Collection = firstGraphys(i3)
            Dim unionobj As CadLib.UnionBlock = Nothing
            Dim curid As Integer = 0
            '根据每组相连图元生成唯一联合图元
            closeobj.UnionPsToUnion(temp4, unionobj)
            Dim reintpt As CadLib.PointDouble = GraphicsMathLib.LayerObjectClass.GetUnionIntPt(unionobj)
            '判断节点可见性
            If Not GraphicsMathLib.LayerObjectClass.IsVisible(curOverObj.obj, reintpt) Then
                Continue For
            End If
            Dim getovers() As CptLib.OverObjClass = Nothing

            ' Neighbours are checked in ObjParam order, so getovers keeps that order.
            For Each curset As CptLib.OverObjClass In ObjParam
                '判断视线与相近图元可见性
                If GraphicsMathLib.LayerObjectClass.IsVisible(curset.obj, reintpt) AndAlso _
                GraphicsMathLib.LayerObjectClass.IsFullContain(curset.obj, unionobj) Then
                    If getovers Is Nothing Then
                        ReDim getovers(0)
                    Else
                        ReDim Preserve getovers(getovers.Length)
                    End If
                    getovers(getovers.Length - 1) = curset
                End If
            Next
            If getovers Is Nothing Then
                Continue For
            Else
                ' The extremes and curid follow the same rule as in the Collection overload.
                Dim maxheight As Integer = Int32.MinValue
                Dim minheight As Integer = Int32.MaxValue
                For Each objover As CptLib.OverObjClass In getovers
                    If objover.upHeight > maxheight Then
                        maxheight = objover.upHeight
                        curid = objover.id
                    End If
                    If objover.downHeight < minheight Then
                        minheight = objover.downHeight
                        curid = objover.id
                    End If
                Next
                Dim setover As New CptLib.OverObjClass
                setover.obj = unionobj
                setover.id = curid
                setover.upHeight = maxheight
                setover.downHeight = minheight
                reObjParam.Add(setover)
            End If
        Next
    End Sub
    '范围性特殊构件，只找一个和特征构件的节点最近的范围性构件
    Public Sub GetOverObj(ByVal curOverObj As CptLib.OverObjClass, ByVal ObjParam As Collection, ByRef reObjParam As Collection)
        ' Empty input returns before any conversion, leaving reObjParam as passed.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then
            Return
        End If
        Dim curlist As New List(Of CptLib.OverObjClass)
        For i1 As Integer = 1 To ObjParam.Count
            ' CType throws if an item is not an OverObjClass.
            curlist.Add(CType(ObjParam(i1), CptLib.OverObjClass))
        Next
        Dim relist As New List(Of CptLib.OverObjClass)
        GetOverObj(curOverObj, curlist, relist)
        ' reObjParam is replaced only when the List overload produced at least one entry;
        ' otherwise the caller's collection is kept unchanged.
        If relist IsNot Nothing AndAlso relist.Count <> 0 Then
            reObjParam = New Collection
            For Each curover As CptLib.OverObjClass In relist
                reObjParam.Add(curover)
            Next
        End If
    End Sub
    '范围性特殊构件，只找一个和特征构件的节点最近的范围性构件
    Private Sub GetOverObj(ByVal curOverObj As CptLib.OverObjClass, ByVal ObjParam As List(Of CptLib.OverObjClass), ByRef reObjParam As List(Of CptLib.OverObjClass))
        ' Follows GetOverObjs step for step, except for how the heights of the contributors are
        ' combined.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then
            Return
        End If
        Dim dataObj As New GraphicsMathLib.GraphicsBlockDataClass
        '根据特征构件生成图元集合
        dataObj.DrawObj(curOverObj.obj, curOverObj.id)
        For Each curchild As CptLib.OverObjClass In ObjParam
            Dim obj As CadLib.GraphicsBlock = curchild.obj
            Dim objid As Integer = curchild.id
            dataObj.DrawObj(obj, objid)
        Next
        ' Unlike the public overload, this one always hands back a new list once the input is
        ' non-empty, even if no union qualifies.
        reObjParam = New List(Of CptLib.OverObjClass)
        Dim closeobj As New GraphicsMathLib.CloseClassNew
        Dim firstGraphys() As Microsoft.VisualBasic.Collection = Nothing
        dataObj.DelSameObj()
        closeobj.SetData(dataObj.Tkeylist, dataObj.BlockInfoDic)
        closeobj.GetAllClose(firstGraphys)
        If firstGraphys Is Nothing Then
            Return
        End If
        For i3 As Integer = 0 To firstGraphys.Length - 1
            Dim temp4 As Microsoft.VisualBasic.Collection = firstGraphys(i3)
            Dim unionobj As CadLib.UnionBlock = Nothing
            Dim curid As Integer = 0
            '根据每组相连图元生成唯一联合图元
            closeobj.UnionPsToUnion(temp4, unionobj)
            Dim reintpt As CadLib.PointDouble = GraphicsMathLib.LayerObjectClass.GetUnionIntPt(unionobj)
            '判断节点可见性
            If Not GraphicsMathLib.LayerObjectClass.IsVisible(curOverObj.obj, reintpt) Then
                Continue For
            End If

            Dim getovers() As CptLib.OverObjClass = Nothing
            ' getovers keeps ObjParam order, which decides which pole-like element wins below.
            For Each curset As CptLib.OverObjClass In ObjParam
                '判断视线与相近图元可见性
                If GraphicsMathLib.LayerObjectClass.IsVisible(curset.obj, reintpt) AndAlso _
                GraphicsMathLib.LayerObjectClass.IsFullContain(curset.obj, unionobj) Then
                    If getovers Is Nothing Then
                        ReDim getovers(0)
                    Else
                        ReDim Preserve getovers(getovers.Length)
                    End If
                    getovers(getovers.Length - 1) = curset
                End If
            Next
            If getovers Is Nothing Then
                Continue For
            Else
                Dim maxheight As Integer = Int32.MinValue
                Dim minheight As Integer = Int32.MaxValue
                For Each objover As CptLib.OverObjClass In getovers
                    '坡道边界与坡道及坡屋顶相交，向下找一个高度复合要求的构件
                    If IsPole(m_doc.GetElement(New ElementId(objover.id))) OrElse IsLBQHJD(m_doc.GetElement(New ElementId(objover.id))) Then
                        maxheight = objover.upHeight
                        minheight = objover.downHeight
                        curid = objover.id
                        Exit For
                    End If
                    ' Without such an element the extremes and id follow the same last-improver
                    ' rule as GetOverObjs.
                    If objover.upHeight > maxheight Then
                        maxheight = objover.upHeight
                        curid = objover.id
                    End If
                    If objover.downHeight < minheight Then
                        minheight = objover.downHeight
                        curid = objover.id
                    End If
                Next
                ' One entry is added per visible union that has at least one contributor.
                Dim setover As New CptLib.OverObjClass
                setover.obj = unionobj
                setover.id = curid
                setover.upHeight = maxheight
                setover.downHeight = minheight
                reObjParam.Add(setover)
            End If
        Next
    End Sub
End Class
