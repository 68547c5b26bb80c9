' Gathers and sorts the structural members that a reinforcement layout line crosses or overlaps in
' a Revit document. getGirderBeamsTypeDj intersects the layout element's centre line with the
' outline of each candidate girder and collects the overlapping piece, then orders the results
' along the line. GetGirderZz reads the "是否上节点" and "重叠上构件" properties of each element to build a
' keep list (listCol), a drop list (delList) and a graphics cache (ZzListObj) keyed by ID string.
' PoleAndWall takes lists of the same shape and settles each column-versus-wall overlap at the two
' ends of the layout, removing the losers from both lists. GetCalcPropertyValue looks up a cover
' setting, from in-memory batch data or from the database.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports RevitLib.RevitDBOClass
Imports CadLib
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.ComponentPropertyClass
Imports Graphics2DLib.Graphics2D
Imports RevitLib.PublicDocumentModule
Imports RevitLib
Imports RebarEngine.SqlRebarData
Imports ElevationLib
Imports SqlDbOperating
Partial Public Class RebarGriderClass

#Region "加强筋搜索算法实现"

    ''' <summary>
    ''' 获取梁并整理
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="ele"></param>
    ''' <param name="reColObj"></param>
    ''' <param name="eleIdList"></param>
    ''' <remarks></remarks>
    Public Shared Sub getGirderBeamsTypeDj(ByVal doc As Document, ByVal app As Application, ByVal ele As Element, ByRef reColObj As Collection, ByVal eleIdList As List(Of ElementId))
        Dim mid As New List(Of Element)
        ' midObj is the layout element's own centre line, and fisrtPt and endPt are its end
        ' points; midObj stays the reference for the parallel test, the intersection count and the
        ' final ordering.
        Dim midObj As GraphicsBlock = GetLocationGraphy(doc, app, ele)
        Dim fisrtPt As New PointDouble
        Dim endPt As New PointDouble
        midObj.GetBegEndPoint(fisrtPt, endPt) '获取中心线的开始、终止点坐标
        Dim midLineObj As GraphicsBlock = Nothing
        ' A straight layout is rebuilt with both ends moved outward by the same distance, with the
        ' point order swapped between the two calls. An arc is rebuilt as a full circle whose
        ' centre and radius come from its bounding rectangle (DblMbr). This widened search shape
        ' is used only when a girder is crossed exactly once.
        If TypeOf midObj Is PolyLineBlock Then '如果是线类型，固定向两端延长2000mm
            Dim p1 As PointDouble = GetExtendPt(fisrtPt, endPt, 2000)
            Dim p2 As PointDouble = GetExtendPt(endPt, fisrtPt, 2000)
            midLineObj = ConstructGraphy(p1, p2)  '重新构建线对象
        Else '在圆弧的情况下，按原半径构建整圆
            Dim centerPt As PointDouble = GetOriginPtByMbr(midObj.DblMbr)
            Dim rr As Double = GetRadiusByMbr(midObj.DblMbr)
            midLineObj = ConstructGraphy(centerPt, rr, 0, 360)  '重新构建圆弧对象
        End If
        Dim ele1 As Element = Nothing
        Dim nextObjColl As New Collection
        Dim eleHeight As Double = 0
        ' Only the layout element's height is read here; half of it is the offset passed when
        ' building every candidate girder's outline.
        MemoryProperDataClass.GetGriderHeight(doc, ele, 0, eleHeight, Nothing)
        For Each elid As ElementId In eleIdList
            ele1 = doc.GetElement(elid)
            Dim objGirder1 As GraphicsBlock = BeamClass.ConstructGirder(doc, app, ele1, eleHeight / 2)

#Region "处理梁分为一端或两端相连的情况"
            ' 查找要求附加筋与主筋方向平行的构件，并加入列表nextObjColl 
            ' 计算中心轴线与各梁的图形的焦点，将图形分成 0个、1个和2个的焦点（不要遍历对象，因为对象太多）  "为跳转到1个和2个焦点创造条件

            Dim currentGraph As GraphicsBlock = GetLocationGraphy(doc, app, ele1)   '获取梁的中心线
            ' A candidate whose centre line is parallel to the layout line is never collected,
            ' whatever its overlap.
            Dim isGeo As Boolean = IsParallelObj(currentGraph, midObj)
            If isGeo Then Continue For ' 平行直接跳过
            Dim midInterface As Collection = Nothing
            ' LineArea returns how many times the layout line crosses the candidate's outline.
            Dim midInterNumber As Integer = LineArea(midObj, objGirder1, midInterface)
            ' midInterNumber==0 说明：梁的轮廓没有与加强筋布置线相交，直接不考虑该梁
            If midInterNumber = 0 AndAlso TryCast(midObj, ArcBlock) Is Nothing Then Continue For
            ' 获取分离部分的所有单元
            Dim shareFushu() As GraphicsBlock = Nothing
            Dim kSGriderData As New KSGriderData
            ' Exactly one crossing means the layout ends inside the girder. The widened line or
            ' full circle then yields the whole piece across that girder; otherwise, with 0
            ' crossings on an arc or with 2 or more, the original layout is used. For example, a
            ' layout stopping midway through a girder gives one crossing, so the widened shape is
            ' clipped.
            If midInterNumber = 1 Then '加强筋对象与搜索范围内的对象有1个交点，才取重叠的部分   '这只两种情况：1.加强筋布置在梁的两端 2．加强筋布置在圆梁加强筋布置在梁的中段
                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, midLineObj, objGirder1, shareFushu)
            Else
                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, midObj, objGirder1, shareFushu)
            End If
            If Not shareFushu Is Nothing AndAlso shareFushu.Count > 0 Then
                ' Only the first overlap piece is stored. The record is tagged with type index 2
                ' and carries the element, its integer ID, that piece and the girder outline.
                kSGriderData.typeIndeSet(2).elementSet(ele1).eleIdSet(ele1.Id.IntegerValue).lineObjSet(shareFushu(0)).areObjSet(objGirder1)
                nextObjColl.Add(kSGriderData)
            End If
        Next
#End Region
        ' When nothing was collected, the else branch still returns exactly one entry: the layout
        ' element itself, with its own outline and no left or right neighbour.
        reColObj = Nothing  '返回搜索的对象
        If nextObjColl.Count > 0 Then
            ' OrderObjParam sorts the collected records by their position along midObj.
            OrderObjParam(midObj, nextObjColl, reColObj, ele) '将返回的列表按照轴线的位置进行排序
        Else
            Dim ngInfo As New NewGriderInfo
            Dim areObj As GraphicsBlock = BeamClass.ConstructGirder(doc, app, ele, midObj)
            ngInfo.ObjeleIdSet(ele.Id.IntegerValue).ObjelementSet(ele).ObjlineObjSet(midObj).ObjareObjSet(areObj).leftObjSet(Nothing).rightObjSet(Nothing)
            reColObj = New Collection
            reColObj.Add(ngInfo)
        End If
    End Sub

    ''' <summary>
    ''' 获取所有的梁
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="eleIdList"></param>
    ''' <param name="listCol"></param>
    ''' <remarks></remarks>
    Private Shared Sub GetGirderZz(ByVal m_doc As Document, ByVal eleIdList As List(Of ElementId), ByRef listCol As Collection, ByRef delList As List(Of String), ByVal ZzListObj As Dictionary(Of String, GraphicsBlock))
        ' Both outputs are created fresh on each call. ZzListObj is not cleared, so graphics
        ' already cached under an ID are never rebuilt, and the ContainsKey checks keep
        ' Dictionary.Add from throwing on a duplicate key.
        listCol = New Collection   '定义重叠上的集合对象
        delList = New List(Of String)  '定义要删除的集合
        Dim ele As Element = Nothing
        For i As Integer = 0 To eleIdList.Count - 1
            ele = m_doc.GetElement(eleIdList(i))
            ' "是否上节点" holds comma-separated element IDs whose members are to be excluded.
            Dim isSj As String = GetPropertyValue(ele, "是否上节点", m_doc)
            If Not isSj Is Nothing And Not isSj Is "" Then
                Dim delZzIdStrList As List(Of String) = isSj.Split(",").ToList() ' 排除掉属于“是否上节点”的构件
                For Each ide As String In delZzIdStrList
                    If ZzListObj.ContainsKey(ide) Then Continue For
                    ' Empty and non-numeric entries are skipped before CInt, which would otherwise
                    ' throw on them.
                    If ide Is Nothing OrElse ide = "" OrElse Not IsNumeric(ide) Then Continue For
                    ' Members already in the input list are not given cached graphics.
                    If eleIdList.Contains(New ElementId(CInt(ide))) Then Continue For
                    Dim getIdEle As Element = m_doc.GetElement(New ElementId(CInt(ide)))
                    If getIdEle Is Nothing Then Continue For
                    Dim getTypeStr As String = GetPropertyValue(getIdEle, "Type", m_doc)
                    If getTypeStr Is Nothing OrElse getTypeStr = "" Then Continue For
                    Dim delZzGraphy As GraphicsBlock = Nothing
                    ' Type names containing 梁 or 柱, other than exactly 梁图元, get a girder-style
                    ' outline; any other type goes through GetGraphy. A failed build caches
                    ' nothing.
                    If (getTypeStr.Contains("梁") OrElse getTypeStr.Contains("柱")) AndAlso Not getTypeStr = "梁图元" Then
                        delZzGraphy = BeamClass.ConstructGirder(m_doc, m_doc.Application, getIdEle, 0)
                    Else
                        GetGraphy(m_doc, m_doc.Application, getIdEle, delZzGraphy)
                    End If
                    If Not delZzGraphy Is Nothing Then ZzListObj.Add(ide, delZzGraphy)
                Next
                ' Every ID listed in the property goes to delList, including the ones skipped
                ' above.
                delList.AddRange(delZzIdStrList)
            End If
            Dim zzStr As String = GetPropertyValue(ele, "重叠上构件", m_doc)
            ' A Nothing property value also compares equal to "" in Visual Basic, so elements
            ' without the property are skipped.
            If zzStr = "" Then
                Continue For
            End If
            Dim zzIdStrList As List(Of String) = zzStr.Split(",").ToList()
            For lstN As Integer = 0 To zzIdStrList.Count - 1
                ' The ID string is both key and value. It is added to listCol before the numeric
                ' check, so empty or non-numeric entries can still appear in the keep list.
                If Not listCol.Contains(zzIdStrList(lstN).ToString) Then
                    listCol.Add(zzIdStrList(lstN), zzIdStrList(lstN).ToString)
                End If
                If ZzListObj.ContainsKey(zzIdStrList(lstN)) Then Continue For
                If zzIdStrList(lstN) Is Nothing OrElse zzIdStrList(lstN) = "" OrElse Not IsNumeric(zzIdStrList(lstN)) Then Continue For
                Dim zzEle As Element = m_doc.GetElement(New ElementId(CInt(zzIdStrList(lstN))))
                If eleIdList.Contains(New ElementId(CInt(zzIdStrList(lstN)))) Then Continue For
                If zzEle Is Nothing Then Continue For
                Dim zzTypeStr As String = GetPropertyValue(zzEle, "Type", m_doc)
                If zzTypeStr Is Nothing OrElse zzTypeStr = "" Then Continue For
                Dim zzGraphy As GraphicsBlock = Nothing
                If (zzTypeStr.Contains("梁") OrElse zzTypeStr.Contains("柱")) AndAlso Not zzTypeStr = "梁图元" Then
                    zzGraphy = BeamClass.ConstructGirder(m_doc, m_doc.Application, zzEle, 0)
                ElseIf zzTypeStr = "板图元" Then
                    GetBoardGraphy(m_doc, m_doc.Application, zzEle, zzGraphy)
                Else
                    GetGraphy(m_doc, m_doc.Application, zzEle, zzGraphy)
                End If
                If Not zzGraphy Is Nothing Then ZzListObj.Add(zzIdStrList(lstN), zzGraphy)
            Next
        Next
        ' Exclusion wins over overlap. If A lists "12,15" under 重叠上构件 and B lists "15" under
        ' 是否上节点, listCol ends with only "12".
        delList = delList.Distinct.ToList()
        For i As Integer = 0 To delList.Count - 1
            If listCol.Contains(delList(i).ToString) Then listCol.Remove(delList(i).ToString)
        Next
    End Sub

    ''' <summary>
    ''' 筛选柱和墙
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="poleList"></param>
    ''' <param name="WallList"></param>
    ''' <param name="listCol"></param>
    ''' <param name="fisrtObj"></param>
    ''' <param name="endObj"></param>
    ''' <remarks></remarks>
    Private Shared Sub PoleAndWall(ByVal doc As Document, ByVal app As Application, ByRef poleList As List(Of Element), ByRef WallList As List(Of Element), ByVal listCol As Collection, ByVal fisrtObj As GraphicsBlock, ByVal endObj As GraphicsBlock, ByRef delList As List(Of String), ByVal IsParalle As Boolean, ByVal floorNumber As Integer, ByVal className As String)
        ' An empty column list returns at once, leaving both lists and delList untouched.
        If poleList.Count = 0 Then
            Return
        End If
        Dim spt As New PointDouble
        Dim ept As New PointDouble
        Dim spt1 As New PointDouble
        Dim ept1 As New PointDouble
        ' spt1 is the first output point of GetLocationLeftAndRight for fisrtObj's centre line,
        ' and ept1 is the second output for endObj's. These two probe points decide which end
        ' object a column is tested against.
        fisrtObj.GetBegEndPoint(spt, ept) '获取中心线的开始、终止点坐标
        Dim tmpPt As New PointDouble
        RebarGeometry.GetLocationLeftAndRight(spt, ept, spt1, tmpPt)
        endObj.GetBegEndPoint(spt, ept) '获取中心线的开始、终止点坐标
        tmpPt = New PointDouble
        RebarGeometry.GetLocationLeftAndRight(spt, ept, tmpPt, ept1)
        ' pdType stays True for any class other than "墙". For "墙" it is reset for each column and
        ' becomes True only when the column's class resolves to "短柱".
        Dim pdType As Boolean = True
        For i As Integer = 0 To poleList.Count - 1
            ' Columns already dropped or in the keep list are neither tested nor used to drop
            ' walls.
            If delList.Contains(poleList(i).Id.ToString) Then '不重叠
                Continue For
            End If
            If listCol.Contains(poleList(i).Id.ToString) Then
                Continue For
            End If
            If className = "墙" Then
                pdType = False
                Dim typeNames = GetPropertyValue(poleList(i), "Type", doc)
                If typeNames = "墙图元" Then
                    ' The class name is read as CX_CLASSNAME through RebarDbClass. When that comes
                    ' back empty, the class name is taken from GetTypeNameBeamSub.
                    Dim ids As Integer = GetPudid(CInt(poleList(i).GetTypeId().ToString), floorNumber)
                    Dim result1 = ""
                    RebarDbClass.GetValueByName(CStr(ids), poleList(i), "CX_CLASSNAME", result1)
                    If result1 = "" Then
                        result1 = RebarDbClass.GetTypeNameBeamSub(className, floorNumber, poleList(i))
                    End If
                    If result1 = "短柱" Then
                        pdType = True
                    End If
                End If
            End If
            Dim tmpGraphy1 As GraphicsBlock = Nothing
            GetGraphy(doc, app, poleList(i), tmpGraphy1)
            Dim crossObj As GraphicsBlock = Nothing
            ' The probe at fisrtObj is tried first. A column matching neither probe point is left
            ' alone.
            If IsOnObjPath(tmpGraphy1, spt1) OrElse IsVisible(tmpGraphy1, spt1) Then '判断对象是不是在选择的正交方向上
                crossObj = fisrtObj
            ElseIf IsOnObjPath(tmpGraphy1, ept1) OrElse IsVisible(tmpGraphy1, ept1) Then
                crossObj = endObj
            End If
            If crossObj Is Nothing Then
                Continue For
            End If
            For j As Integer = 0 To WallList.Count - 1
                If delList.Contains(WallList(j).Id.ToString()) Then
                    Continue For
                End If
                If listCol.Contains(WallList(j).Id.ToString()) Then '如果是选择重叠上的构件直接不删除
                    Continue For
                End If
                Dim wallGraphy As GraphicsBlock = GetLocationGraphy(doc, app, WallList(j)) '获取墙的中心线
                Dim areaObj As GraphicsBlock = BeamClass.ConstructGirder(doc, app, WallList(j), 0)  '构建墙
                ' Only walls whose outline overlaps this column's graphic compete with it.
                Dim isOverWall As Boolean = IsOverGraphy(areaObj, tmpGraphy1)  '判断墙是不是跟柱重叠
                If Not isOverWall Then
                    Continue For
                End If
                Dim isWallParallel As Boolean = GraphicsMathLib.LayerObjectClass.IsParallelObj(wallGraphy, crossObj) '判断线是或者圆弧是不是跟墙平行
                ' Decision order: a wall parallel to the end object is dropped for a non-parallel
                ' layout, and the column is dropped for a parallel layout. Otherwise, a
                ' non-parallel layout with a column that is not a short wall column drops the
                ' wall; only the remaining cases go on to the length comparison.
                If (Not IsParalle AndAlso isWallParallel) Then '平行布置删除与布置线垂直的构件
                    delList.Add(WallList(j).Id.ToString)
                    Continue For
                ElseIf IsParalle AndAlso isWallParallel Then
                    delList.Add(poleList(i).Id.ToString)
                    Continue For
                Else
                    If Not pdType AndAlso Not IsParalle Then
                        delList.Add(WallList(j).Id.ToString)
                        Continue For
                    End If
                    Dim findGraphy As GraphicsBlock() = Nothing ' 获取重叠墙上的图元部分
                    Dim onWallGraphy As GraphicsBlock() = Nothing  '获取重叠上的射线图元部分
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossObj, areaObj, findGraphy)  '获取重叠的部分
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossObj, tmpGraphy1, onWallGraphy) '获取重叠的部分
                    ' Only the first remaining piece of each is compared. Say the wall leaves a
                    ' 5000 stretch of the end object uncovered and the column leaves 5400: the
                    ' wall covers more, so the column is dropped. Equal lengths fall through to
                    ' the lengthened test.
                    If (Not findGraphy Is Nothing AndAlso Not onWallGraphy Is Nothing) Then '当两者都取到重叠部分时
                        Dim findWallNotGraphy As GraphicsBlock() = Nothing '墙上的图形 在Pline上
                        GetNotOverPart(crossObj, findGraphy, findWallNotGraphy)
                        Dim onWallNotgRAPH As GraphicsBlock() = Nothing
                        GetNotOverPart(crossObj, onWallGraphy, onWallNotgRAPH)
                        If findWallNotGraphy(0).CalcLen > onWallNotgRAPH(0).CalcLen Then
                            delList.Add(WallList(j).Id.ToString)
                            Continue For
                        ElseIf findWallNotGraphy(0).CalcLen < onWallNotgRAPH(0).CalcLen Then
                            delList.Add(poleList(i).Id.ToString)
                            Continue For
                        End If
                    End If
                    findGraphy = Nothing
                    ' crossObj is replaced here and not reset inside the wall loop, so later walls
                    ' for the same column start from this lengthened shape, and each visit
                    ' lengthens it again.
                    crossObj = GraphicsMathLib.LayerObjectClass.GetExtendLineArc(crossObj, 2000) '延长2000mm
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossObj, areaObj, findGraphy)  '获取重叠的部分
                    Dim lenFindGraphy As Double = 0
                    If Not findGraphy Is Nothing Then
                        For Each fp As GraphicsBlock In findGraphy
                            lenFindGraphy = lenFindGraphy + fp.CalcLen
                        Next
                    End If
                    onWallGraphy = Nothing
                    Dim lenOnWallgraphy As Double = 0
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossObj, tmpGraphy1, onWallGraphy) '获取重叠的部分
                    If onWallGraphy IsNot Nothing Then
                        For Each fp As GraphicsBlock In onWallGraphy
                            lenOnWallgraphy = lenOnWallgraphy + fp.CalcLen
                        Next
                    End If
                    ' Total overlap lengths are compared. Column 900 against wall 600 drops the
                    ' wall; a tie, or column 600 against wall 800, drops the column.
                    If lenOnWallgraphy > lenFindGraphy Then
                        delList.Add(WallList(j).Id.ToString)
                    Else
                        delList.Add(poleList(i).Id.ToString)
                    End If
                End If
            Next
        Next
        ' Removal runs backwards so RemoveAt does not shift items not yet visited. Any ID in
        ' delList is removed, including IDs that came in with the list.
        For i As Integer = poleList.Count - 1 To 0 Step -1
            If delList.Contains(poleList(i).Id.ToString) Then
                poleList.RemoveAt(i)
            End If
        Next
        For i As Integer = WallList.Count - 1 To 0 Step -1
            If delList.Contains(WallList(i).Id.ToString) Then
                WallList.RemoveAt(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the third field of the "净保护层厚度坐标系01" setting, as text. Lookup order is layer
    ''' instance (insId), then instance property (pid), then class name. Only the first collection
    ''' that holds the key is read; if it lacks the setting, the other collections are not tried.
    ''' </summary>
    Private Shared Function GetCalcPropertyValue(ByVal classname As String, ByVal pid As String, ByVal insId As String) As String
        If RebarEngine.PubModule.CalDoc.IsPro Then
            Dim propSetDicObj As New Dictionary(Of String, String())
            If RebarEngine.PubModule.CalDoc.PrjMgr.BatchData.lay_cpt_item_rebar_property_calcSetCol.Contains(insId) Then
                propSetDicObj = RebarEngine.PubModule.CalDoc.PrjMgr.BatchData.lay_cpt_item_rebar_property_calcSetCol.Item(insId.ToString())
            ElseIf RebarEngine.PubModule.CalDoc.PrjMgr.BatchData.ins_cpt_item_rebar_property_calcSetCol.Contains(pid) Then
                propSetDicObj = RebarEngine.PubModule.CalDoc.PrjMgr.BatchData.ins_cpt_item_rebar_property_calcSetCol.Item(pid.ToString())
            ElseIf RebarEngine.PubModule.CalDoc.PrjMgr.BatchData.ins_cpt_item_rebar_calcSetCol.Contains(classname) Then
                propSetDicObj = RebarEngine.PubModule.CalDoc.PrjMgr.BatchData.ins_cpt_item_rebar_calcSetCol.Item(classname.ToString())
            End If
            If propSetDicObj.ContainsKey("净保护层厚度坐标系01") Then
                Dim setArr = propSetDicObj("净保护层厚度坐标系01")
                Return setArr(2)
            End If
        Else

            ' insId is concatenated without quotes, so this query runs only when insId is numeric.
            ' The next two queries double single quotes instead.
            Dim strSql As String = "SELECT * FROM lay_cpt_item_rebar_property_calcSet where pid=" & insId & ""
            Dim ds As DataSet = Nothing
            If IsNumeric(insId) Then SqlPublicModule.g_db.QueryInterfacePara(strSql, ds, "")
            If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                ' The first row of the first table with any rows wins, and its InitialValue is
                ' returned converted to String.
                Return ds.Tables(0).Rows(0).Item("InitialValue")
            End If
            strSql = "SELECT * FROM ins_cpt_item_rebar_property_calcSet where pid='" & Replace(pid, "'", "''") & "'"
            ds = Nothing
            SqlPublicModule.g_db.QueryInterfacePara(strSql, ds, "")
            If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                Return ds.Tables(0).Rows(0).Item("InitialValue")
            End If
            strSql = "SELECT * FROM ins_cpt_item_rebar_calcSet where className='" & Replace(classname, "'", "''") & "'"
            ds = Nothing
            SqlPublicModule.g_db.QueryInterfacePara(strSql, ds, "")
            If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                Return ds.Tables(0).Rows(0).Item("InitialValue")
            End If
        End If
        ' "100" is returned when no source yields a value.
        Return "100"
    End Function
#End Region

End Class
