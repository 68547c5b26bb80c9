' Collects Revit elements by a classification value read from the ElementProperty table, groups
' them by level, and breaks their geometry joins, solid cuts, void cuts and wall end joins before
' later calculation. GetModelCheckProgress and both GetModelCheckProgress1 overloads gather
' element ids and pass them to UnjoinAllGeometry, which in one transaction routes each element and
' its joined partners to a handler chosen by class value. Results go into shared module state:
' ColLevelTypeInstance maps a level id string to a Collection of element lists keyed by class
' name, and IsModelChecked records whether that map was filled. GetElementOrderByLevel fills
' caller-supplied collections with a level, then class name, then element nesting. The wall
' helpers disallow joins at end 0 and end 1 and set the join type there; UnjoinWallSingle,
' UnjoinWallChain and ShowUnjoinWallProgress open their own transactions, while the other helpers
' change the model directly and need a transaction that is already open.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CPTCalc.DocumentUtil
Imports CPTCalc.PubModule
Imports CPTCalc.ReadWriteCfg
Imports System.Windows.Forms
Imports RevitLib
Imports SqlDbOperating
Imports CPTCalc.Elevation
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Public Class UnJoinElems

    ''' <summary>
    ''' Within this class, read by GetClassNameArray, which removes any of these class names from
    ''' the database list, so GetModelCheckProgress1(doc) never looks up or unjoins elements of
    ''' these classes.
    ''' </summary>
    Public Shared s_rebarClass() As String = {"MBARRD", "MBARRR", "MBARRW", "MBARRAD", "MBARRAR", "MBARRAW", "MBARRH", "MBARDH", "MBARDFP", "MBARBHD"} '直接生成配筋的族

    ''' <summary>
    ''' Scans every non-type element, fills the shared level grouping through
    ''' GetElementOrderByLevel, queues the elements whose g_StructColPart value is non-empty, and
    ''' unjoins them; it leaves ColLevelTypeInstance empty and IsModelChecked False.
    ''' </summary>
    Public Shared Sub GetModelCheckProgress(ByVal doc As Document)
        Dim listUnjoinElemIds As List(Of ElementId) = New List(Of ElementId)() '需要断开的关联的构件集合
        Dim Classname As String = String.Empty
        ' Starts at 1 so the progress clamp below has a positive limit even when the model returns
        ' no elements.
        Dim totalCount As Integer = 1
        ' Reset here and not refilled by this method, so per-level data from an earlier run is
        ' dropped.
        ColLevelTypeInstance = New Collection
        Dim singleProgressForm As FrmSingleProgress = New FrmSingleProgress()

        Dim listElemInst As List(Of Element)
        listElemInst = New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElements()
        ' The form is shown only when there are elements, but it is closed and disposed below in
        ' every case.
        If listElemInst IsNot Nothing AndAlso listElemInst.Count > 0 Then
            singleProgressForm.pSngBar.Maximum = listElemInst.Count
            totalCount = listElemInst.Count
            singleProgressForm.Text = "构造柱分配"
            singleProgressForm.Show()
        End If

        ' Fills the shared colLevelClassnameElem and colClassnameInDB through ByRef before the
        ' scan; it sits outside the Try, so an exception from it leaves this method before
        ' anything is unjoined.
        GetElementOrderByLevel(doc, listElemInst, colLevelClassnameElem, colClassnameInDB)
        Try
            If listElemInst IsNot Nothing AndAlso listElemInst.Count > 0 Then
                If listElemInst Is Nothing Then Exit Sub

                For Each elem As Element In listElemInst
                    '获取构件的类别分类
                    Classname = RevitDBOClass.GetProperValue(elem, doc, g_StructColPart)

                    ' Nothing and "" both mean the element has no class value and is not unjoined.
                    If Classname IsNot Nothing AndAlso Classname.Length > 0 Then
                        listUnjoinElemIds.Add(elem.Id)
                    End If

                    '进度条部分
                    If singleProgressForm.pSngBar.Value < totalCount Then
                        singleProgressForm.pSngBar.Value += 1
                        ' DoEvents lets the form repaint while this loop holds the UI thread.
                        System.Windows.Forms.Application.DoEvents()
                    Else
                        singleProgressForm.pSngBar.Value = totalCount
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        ' Reached whether the scan finished or stopped on an exception; ids queued before a
        ' failure are still unjoined below.
        singleProgressForm.pSngBar.Dispose()
        singleProgressForm.Close()
        singleProgressForm.Dispose()

        '结合ZM中在进行计算时，屏蔽掉关联关系，解表面锁后再次强制关联。
        '554355 奇砖的拼接关系需要再解，不解的话生成的砖是缺少切除洞口的。
        Try
            ' UnjoinAllGeometry starts its own transaction, so this method must be called while no
            ' transaction is open on doc.
            UnjoinAllGeometry(doc, listUnjoinElemIds)
        Catch ex As Exception

        End Try

        ' False here, unlike the GetModelCheckProgress1 variants, which fill ColLevelTypeInstance
        ' and set True.
        IsModelChecked = False

    End Sub

    '板变底坡（二层现浇板带坡度）
    Public Shared Sub SplitFloor(ByVal doc As Document)
        ' Works in two passes over the same floor ids: first it unjoins every floor from all
        ' geometry joined to it inside one transaction, then it rebuilds floors whose class value
        ' is one of five named classes through CreationClass.CreateFloorByEdgeArray.
        Dim singleProgressForm As FrmSingleProgress = New FrmSingleProgress()
        singleProgressForm.Text = "板变底坡"
        singleProgressForm.Show()

        ' The ids are collected once and reused by both passes; an id whose element no longer
        ' resolves is skipped by the Nothing checks.
        Dim listFloorIds As List(Of ElementId) = New FilteredElementCollector(doc).OfClass(GetType(CeilingAndFloor)).WhereElementIsNotElementType().ToElementIds()
        Dim Classname As String = String.Empty
        Dim m_Class As New CreationClass
        Dim totalCount As Integer = 1
        If listFloorIds IsNot Nothing AndAlso listFloorIds.Count > 0 Then
            ' Each floor advances the bar once per pass, so the Maximum is twice the count: with 5
            ' floors the first pass stops at 5 and the second at 10.
            singleProgressForm.pSngBar.Maximum = listFloorIds.Count * 2
            totalCount = listFloorIds.Count
        End If

        ' All unjoins share one transaction, which is committed before the rebuild pass starts.
        Dim t3 As Transaction = New Transaction(doc, "分离板")
        t3.Start()
        For Each eleid As ElementId In listFloorIds
            Dim showFloor As CeilingAndFloor = doc.GetElement(eleid)
            If showFloor IsNot Nothing Then
                Dim elemIds As List(Of ElementId) = Nothing
                Try
                    ' If the joined list cannot be read, elemIds stays Nothing; the floor keeps
                    ' its joins but the bar still advances.
                    elemIds = JoinGeometryUtils.GetJoinedElements(doc, showFloor)
                Catch ex As Exception
                End Try
                If elemIds IsNot Nothing AndAlso elemIds.Count > 0 Then
                    Dim jelem As Element = Nothing
                    For Each id2 As ElementId In elemIds
                        jelem = doc.GetElement(id2)
                        '打断
                        If (JoinGeometryUtils.AreElementsJoined(doc, showFloor, jelem)) Then
                            JoinGeometryUtils.UnjoinGeometry(doc, showFloor, jelem)
                        End If
                    Next
                End If

                '进度条部分
                If singleProgressForm.pSngBar.Value < totalCount Then
                    singleProgressForm.pSngBar.Value += 1
                    System.Windows.Forms.Application.DoEvents()
                Else
                    singleProgressForm.pSngBar.Value = totalCount
                    System.Windows.Forms.Application.DoEvents()
                End If
            End If
        Next
        t3.Commit()
        Dim board As New BoardClass

        For Each eleid As ElementId In listFloorIds
            Dim showFloor As CeilingAndFloor = doc.GetElement(eleid)
            If showFloor IsNot Nothing Then
                ' The class is read through ElevationLib for the g_StructColPart property, the
                ' same source GetElementOrderByLevel uses.
                Classname = ElevationLib.MemoryProperDataClass.GetComponentClassName(showFloor, doc, g_StructColPart)
                If singleProgressForm.pSngBar.Value < totalCount * 2 Then
                    singleProgressForm.pSngBar.Value += 1
                    System.Windows.Forms.Application.DoEvents()
                Else
                    singleProgressForm.pSngBar.Value = totalCount * 2
                    System.Windows.Forms.Application.DoEvents()
                End If

                ' Only these five classes are rebuilt; other floors only lose their joins in the
                ' first pass.
                If Classname = CultureClassName1 OrElse Classname = CultureClassName2 OrElse Classname = WaterClass OrElse Classname = SlopeDome1 OrElse Classname = SlopeDome2 Then
                    m_Class.CreateFloorByEdgeArray(doc, doc.Application, showFloor, Nothing)
                End If
            End If
        Next
        ' Forced to the Maximum because floors whose id no longer resolves skip their progress
        ' steps.
        singleProgressForm.pSngBar.Value = singleProgressForm.pSngBar.Maximum
        singleProgressForm.pSngBar.Dispose()
        singleProgressForm.Close()
        singleProgressForm.Dispose()
    End Sub
    ''' <summary>
    ''' 获取楼层(为标高)构件排序显示表，其中构件名称(即族实例名称)的排序按照config.xml中的（Class3Element3d.ini）配置确定
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listElems"></param>
    ''' <param name="colLevelClassElem">需要赋值的集合</param>
    ''' <remarks></remarks>
    Public Shared Sub GetElementOrderByLevel(doc As Document, listElems As List(Of Element), ByRef colLevelClassElem As Collection, ByRef colExistClassname As Collection, Optional isLink As Boolean = False)
        ' On an empty list, both ByRef collections are left as the caller passed them;
        ' colExistClassname is replaced only after this check.
        If listElems Is Nothing OrElse listElems.Count = 0 Then Exit Sub
        colExistClassname = New Collection

        Dim DS As DataSet = Nothing
        Dim sqlCMD As String = "Select distinct 分类 from ElementProperty"      '查询分类属性--colClassnameInDB集合中
        g_db.SqlParameters.Clear()
        ' On a failed query the method exits with colExistClassname empty and colLevelClassElem
        ' untouched.
        Dim reValue As Boolean = g_db.QueryInterfacePara(sqlCMD, DS, "ElementProperty")
        If Not reValue Then Exit Sub
        Dim dataT As DataTable = Nothing
        If (DS IsNot Nothing AndAlso DS.Tables.Count > 0) Then
            dataT = DS.Tables(0)
        End If
        Dim ClassName As String
        If dataT IsNot Nothing AndAlso dataT.Rows.Count > 0 Then
            For Each dr As DataRow In dataT.Rows
                ' Null and DBNull rows are skipped; VB Collection keys are case-insensitive, so
                ' Contains also guards Add against names that differ only in case, which would
                ' throw.
                If dr("分类") IsNot Nothing AndAlso (Not IsDBNull(dr("分类"))) Then
                    ClassName = dr("分类")
                    If Not colExistClassname.Contains(ClassName) Then
                        colExistClassname.Add(ClassName, ClassName)
                    End If
                End If
            Next
        End If

        ' If the table yields no class names, the method exits before the fixed names below are
        ' added and before any element is grouped.
        If colExistClassname Is Nothing OrElse colExistClassname.Count = 0 Then Exit Sub
        ' The fixed names are added so elements without a class value, which are renamed below to
        ' the landing, slab edge or room class, still pass the existence test.
        If Not colExistClassname.Contains(C_YB_CLASSNAME) Then
            colExistClassname.Add(C_YB_CLASSNAME, C_YB_CLASSNAME)
        End If
        If Not colExistClassname.Contains(C_YBOPENING_CLASSNAME) Then
            colExistClassname.Add(C_YBOPENING_CLASSNAME, C_YBOPENING_CLASSNAME)
        End If
        If Not colExistClassname.Contains(C_KLcolClass) Then
            colExistClassname.Add(C_KLcolClass, C_KLcolClass)
        End If
        If Not colExistClassname.Contains(C_BqClass) Then
            colExistClassname.Add(C_BqClass, C_BqClass)
        End If
        If Not colExistClassname.Contains(C_ROOM_CLASSNAME) Then
            colExistClassname.Add(C_ROOM_CLASSNAME, C_ROOM_CLASSNAME)
        End If

        '生层需要建构造柱的楼层
        Dim listAddColLevel As Collection = Nothing
        ' Built from the shared m_doc and listProjectLevel, not from doc; the code below uses list
        ' positions, and its loops stop at Count - 2, so the last entry is never a lower bound.
        Dim listColLevels As List(Of Level) = Elevation.GetProjectFloorLevel(m_doc, listProjectLevel, listAddColLevel)   '未排序
        If listColLevels Is Nothing OrElse listColLevels.Count = 0 Then Exit Sub

        '获取需要创建构造几的楼层
        colLevelClassElem = New Collection
        Dim colClass As Collection = Nothing
        Dim colElems As Collection = Nothing

        For Each elem As Element In listElems
            ' An element with no class value is kept only when it is a stairs landing, slab edge
            ' or room, which get fixed class names; any other such element is skipped.
            Dim componentClass As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, elem.Document, g_StructColPart)
            If componentClass = "" Then
                If TypeOf elem Is Autodesk.Revit.DB.Architecture.StairsLanding Then
                    componentClass = C_KLcolClass
                ElseIf TypeOf elem Is Autodesk.Revit.DB.SlabEdge Then
                    componentClass = C_BqClass
                ElseIf TypeOf elem Is Autodesk.Revit.DB.Architecture.Room Then
                    componentClass = C_ROOM_CLASSNAME
                Else
                    Continue For
                End If
            End If
            Dim elemBox As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))

            If colExistClassname.Contains(componentClass) Then '存在该构件
                Dim curLevel As Element = Nothing '当前所在层
                ' For linked elements curLevel stays Nothing, so they go through the no-level
                ' search unless there is only one level.
                If isLink = False Then
                    curLevel = Elevation.GetElemLevel(doc, elem, listProjectLevel) '获取构件所在的层
                End If

                '进行判断-全部是无标高"构件"时，根据数量分层进行处理
                Dim curElemLevel As Element = Nothing
                ' With a single level every matched element goes there, whatever its own level.
                If listColLevels.Count = 1 Then
                    curElemLevel = listColLevels(0)
                ElseIf curLevel Is Nothing OrElse curLevel.Id.IntegerValue = -1 Then '无标高情况,标高为-1的情况
                    ' Walks consecutive pairs and takes the first level
                    ' GetWithoutLevelParameterElementLevel returns: with 4 levels L0 to L3 it
                    ' tries (L0,L1) with proFirst True, then (L1,L2), then (L2,L2) because index +
                    ' 1 = 3 exceeds Count - 2 = 2; L3 is never the lower level.
                    For index As Integer = 0 To listColLevels.Count - 2
                        Dim proFirst As Boolean = False
                        If index = 0 Then
                            proFirst = True
                        End If
                        Dim tmpLevelF As Element = listColLevels(index)
                        Dim tmpLevelS As Element = Nothing
                        If index + 1 <= listColLevels.Count - 2 Then
                            tmpLevelS = listColLevels(index + 1)
                        Else
                            tmpLevelS = listColLevels(index)
                        End If
                        curElemLevel = Elevation.GetWithoutLevelParameterElementLevel(doc, elem, proFirst, tmpLevelF, tmpLevelS)
                        If curElemLevel IsNot Nothing Then
                            Exit For
                        End If
                    Next
                Else
                    '有标高的"构件"
                    If (Elevation.IsFloorLevel(doc, curLevel)) Then
                        '一层偷板构造柱直接放在-300楼层上
                        curElemLevel = curLevel
                    Else
                        '取下一层所在的楼层板
                        For index As Integer = 0 To listColLevels.Count - 2
                            ' Same pairing as in the no-level search; the first pair whose range
                            ' contains the element's level gives the lower level of that pair.
                            Dim tmpLevelF As Level = listColLevels(index)
                            Dim tmpLevelS As Level = Nothing
                            If index + 1 <= listColLevels.Count - 2 Then
                                tmpLevelS = listColLevels(index + 1)
                            Else
                                tmpLevelS = listColLevels(index)
                            End If
                            ' Also matches when the element's level is below the first list level
                            ' and the pair starts at that first level, so anything under the
                            ' bottom is filed on listColLevels(0).
                            If Elevation.IsBetweenTwoLevels(curLevel, tmpLevelF, tmpLevelS) OrElse (CType(curLevel, Level).Elevation < listColLevels.Item(0).Elevation AndAlso tmpLevelF.Elevation = listColLevels.Item(0).Elevation) Then
                                curElemLevel = tmpLevelF
                                Exit For
                            End If
                        Next
                        If curElemLevel Is Nothing Then
                            ' Fallback when no pair matched: at or below the first level, within
                            ' 0.001 internal units, files on the first level; at or above the
                            ' second-to-last, on that level; otherwise curElemLevel stays Nothing
                            ' and the element is not grouped.
                            If CType(curLevel, Level).Elevation <= listColLevels.Item(0).Elevation OrElse Math.Abs(CType(curLevel, Level).Elevation - listColLevels.Item(0).Elevation) < 0.001 Then
                                curElemLevel = listColLevels.Item(0)
                            ElseIf CType(curLevel, Level).Elevation >= listColLevels.Item(listColLevels.Count - 2).Elevation OrElse Math.Abs(CType(curLevel, Level).Elevation - listColLevels.Item(listColLevels.Count - 2).Elevation) < 0.001 Then
                                curElemLevel = listColLevels.Item(listColLevels.Count - 2)
                            End If
                        End If
                    End If
                End If

                If curElemLevel IsNot Nothing Then      '存在分层，存在构件
                    ' The Integer id is converted to its decimal text because Collection keys are
                    ' strings.
                    Dim levelIdKey As String = curElemLevel.Id.IntegerValue

                    ' Nested groups are created on first use: first the level Collection under the
                    ' level key, then the element Collection under the class name.
                    If colLevelClassElem.Contains(levelIdKey) Then
                        colClass = colLevelClassElem.Item(levelIdKey)
                    Else
                        colClass = New Collection
                        colLevelClassElem.Add(colClass, levelIdKey)
                    End If

                    If colClass.Contains(componentClass) Then
                        colElems = colClass.Item(componentClass)
                    Else
                        colElems = New Collection
                        colClass.Add(colElems, componentClass)
                    End If
                    If Not colElems.Contains(elem.Id.IntegerValue) Then
                        colElems.Add(elem)
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds floors of the five named classes, then for each floor level from RevitFloorClass
    ''' and each class name from GetClassNameArray looks up the matching elements, stores them in
    ''' ColLevelTypeInstance, queues their ids, unjoins them all, and sets IsModelChecked True.
    ''' </summary>
    Public Shared Sub GetModelCheckProgress1(ByVal doc As Document)

        Dim listUnjoinElemIds As List(Of ElementId) = New List(Of ElementId)() '需要断开的关联的构件集合

        ' Cleared before filling, so the map holds only this run's levels.
        ColLevelTypeInstance = New Collection
        '生层获取class name 集合
        Dim listClassname As ArrayList = GetClassNameArray()

        '获取楼板实例进行处理
        Dim singleProgressForm As FrmSingleProgress = New FrmSingleProgress()
        singleProgressForm.Text = "获取楼板进度"
        singleProgressForm.Show()
        singleProgressForm.pSngBar.Maximum = 100000

        Dim listFloorLevels As List(Of Level)
        listFloorLevels = RevitFloorClass.GetFloorLevels(doc)
        ' With no floor levels the form is closed and nothing is rebuilt, collected or unjoined;
        ' IsModelChecked is left unchanged.
        If listFloorLevels Is Nothing OrElse listFloorLevels.Count = 0 Then
            singleProgressForm.Close()
            singleProgressForm.Dispose()
            Exit Sub
        End If
        singleProgressForm.Show()
        ' The floor pass uses a 1000-step scale: with 400 floors each floor adds 2.5, and the sum
        ' is clamped at 1000.
        singleProgressForm.pSngBar.Maximum = 1000

        ' Only Floor instances are rebuilt here, and their joins are not broken first, unlike in
        ' SplitFloor.
        Dim listFloor As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Floor)).WhereElementIsNotElementType().ToElements()
        Dim Classname As String = String.Empty
        Dim m_Class As New CreationClass
        Dim iBar As Double
        Dim iCount As Double
        iCount = listFloor.Count
        iBar = 1000 / iCount
        Dim board As New BoardClass
        For Each ele As Element In listFloor
            Classname = ElevationLib.MemoryProperDataClass.GetComponentClassName(ele, doc, g_StructColPart)
            '进度条部分
            If (singleProgressForm.pSngBar.Value + iBar) <= 1000 Then
                singleProgressForm.pSngBar.Value += iBar
                System.Windows.Forms.Application.DoEvents()
            Else
                singleProgressForm.pSngBar.Value = 1000
                System.Windows.Forms.Application.DoEvents()
            End If
            If Classname = CultureClassName1 OrElse Classname = CultureClassName2 OrElse Classname = WaterClass OrElse Classname = SlopeDome1 OrElse Classname = SlopeDome2 Then
                m_Class.CreateFloorByEdgeArray(doc, doc.Application, ele, Nothing)
            End If
        Next

        '获取楼层信息
        singleProgressForm.Hide()
        ' The same form is reused for the level scan on a 100000-step scale.
        singleProgressForm.Show()
        singleProgressForm.pSngBar.Maximum = 100000

        Dim boardNonFloor As List(Of Element) = Elevation.GetNonFloorNumLevels(doc, listProjectLevel) '未排序

        Try
            Dim numAll As Double
            ' One step per (level, class) pair whether or not elements are found: 4 levels and 25
            ' classes give 100 pairs of 1000 each.
            numAll = listFloorLevels.Count * listClassname.Count
            Dim intBar As Double
            intBar = 100000 / numAll
            Dim listElems As List(Of Element) = Nothing
            For idx As Integer = 0 To listFloorLevels.Count - 1
                Dim mFbaseDownLevel As Level = listFloorLevels.Item(idx)
                Dim mFbaseUpLevel As Level = Nothing
                ' The last level has no upper neighbour, so mFbaseUpLevel stays Nothing for it.
                If (idx + 1 <= listFloorLevels.Count - 1) Then
                    mFbaseUpLevel = listFloorLevels.Item(idx + 1)
                End If
                '获取标高
                Dim listClassType As Collection = New Collection
                For ii As Integer = 0 To listClassname.Count - 1
                    Dim classnameStr As String = CStr(listClassname.Item(ii))

                    listElems = Nothing
                    Try
                        ' A failed lookup leaves listElems Nothing, and that Nothing is still
                        ' stored under the class key, so readers of ColLevelTypeInstance must
                        ' check each entry.
                        listElems = GetRevitElementClass.GetElementByClassName(doc, classnameStr, mFbaseDownLevel)
                    Catch ex As Exception

                    End Try
                    '数据分录到集合
                    listClassType.Add(listElems, classnameStr)
                    If listElems IsNot Nothing AndAlso listElems.Count > 0 Then
                        ' Ids are queued across all levels and classes and unjoined together after
                        ' the loop.
                        listUnjoinElemIds.AddRange(listElems.Select(Function(x) x.Id))

                        If (singleProgressForm.pSngBar.Value + intBar) <= 100000 Then
                            singleProgressForm.pSngBar.Value += intBar
                            System.Windows.Forms.Application.DoEvents()
                        Else
                            singleProgressForm.pSngBar.Value = 100000
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    Else  '进度条部分
                        If (singleProgressForm.pSngBar.Value + intBar) <= 100000 Then
                            singleProgressForm.pSngBar.Value += intBar
                            System.Windows.Forms.Application.DoEvents()
                        Else
                            singleProgressForm.pSngBar.Value = 100000
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End If
                Next
                ' The Integer id is converted to its text as the key, which matches the CStr key
                ' used by the parameterless overload.
                ColLevelTypeInstance.Add(listClassType, mFbaseDownLevel.Id.IntegerValue)       '获取标高信息
            Next

            singleProgressForm.pSngBar.Dispose()
            singleProgressForm.Close()
            singleProgressForm.Dispose()
            GC.Collect()


        Catch ex As Exception
            ' On any exception the form is closed, but the method still unjoins the ids queued so
            ' far and sets IsModelChecked True.
            singleProgressForm.pSngBar.Dispose()
            singleProgressForm.Close()
            singleProgressForm.Dispose()
            GC.Collect()
        End Try
        '结合ZM中在进行计算时，屏蔽掉关联关系，解表面锁后再次强制关联。
        '554355 奇砖的拼接关系需要再解，不解的话生成的砖是缺少切除洞口的。
        Try
            UnjoinAllGeometry(doc, listUnjoinElemIds)
        Catch ex As Exception

        End Try

        ' Set True even when the level scan stopped early on an exception.
        IsModelChecked = True

    End Sub
    ''' <summary>
    ''' 获取映射到revit中的分类到数据库中属性
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetClassNameArray() As ArrayList
        ' Returns the distinct 分类 values from ElementProperty, minus the class names in
        ' s_rebarClass; a failed query returns an empty list.
        Dim arrClass As ArrayList = New ArrayList
        '获取构件分类
        Dim DS As DataSet = Nothing
        Dim sqlCMD As String = ""

        sqlCMD = "Select distinct 分类 from ElementProperty"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sqlCMD, DS, "ElementProperty") Then
            Return arrClass
        Else
            ' No rows gives the same empty result as a failed query.
            If DS Is Nothing OrElse DS.Tables(0).Rows.Count = 0 Then
                DS.Dispose()
                DS = Nothing
                Return arrClass
            Else
                For Each dr As DataRow In DS.Tables(0).Rows
                    arrClass.Add(dr.Item(0))
                Next
            End If
        End If
        ' ArrayList.Remove drops the first match, and the distinct query leaves at most one of
        ' each name.
        For Each sclass As String In s_rebarClass
            If arrClass.Contains(sclass) Then
                arrClass.Remove(sclass)
            End If
        Next
        Return arrClass
    End Function

    '撤销所有选中的元素的连接
    ''' <summary>
    ''' 撤销所有选中的元素的连接
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listElems"></param>
    ''' <remarks></remarks>
    Public Shared Sub UnjoinAllGeometry(ByVal doc As Document, ByVal listElems As List(Of ElementId))
        ' In one transaction it handles each element by class value, then applies the same
        ' handling to every element that was joined to it; elements whose id does not resolve are
        ' skipped and do not advance the bar.
        Dim singleProgressForm As FrmSingleProgress = New FrmSingleProgress()
        singleProgressForm.Text = "解构造柱关联关系"
        singleProgressForm.Show()
        ' With an empty list the Maximum keeps the form's default value, and the bar is simply
        ' filled below.
        If listElems IsNot Nothing AndAlso listElems.Count > 0 Then
            singleProgressForm.pSngBar.Maximum = listElems.Count
        End If

        ' The handlers called below change the model without a transaction of their own, so they
        ' rely on this one being open.
        Dim t2 As Transaction = New Transaction(doc, "解构造柱关联关系")
        t2.Start()

        ' Each element is handled in its own Try, so an exception skips the rest of that element
        ' and the loop goes on. t2 is committed with the changes made.
        Try
            If listElems Is Nothing OrElse listElems.Count = 0 Then
                singleProgressForm.pSngBar.Value = singleProgressForm.pSngBar.Maximum
                System.Windows.Forms.Application.DoEvents()
            Else
                For Each elemId As ElementId In listElems

                    Dim showElem As Element = doc.GetElement(elemId)
                    If showElem IsNot Nothing Then
                        Try

                        Dim elemIds As List(Of ElementId) = Nothing
                        Try
                            ' Read before the element's own handling, which may remove these
                            ' joins, so the partners are still reached afterwards.
                            elemIds = JoinGeometryUtils.GetJoinedElements(doc, showElem)
                        Catch ex As Exception
                        End Try
                        ' Culture classes only lose solid cuts; girder part classes go to
                        ' UnjoinGirder; the GBH class is unjoined with True; NC classes first lose
                        ' wall end joins next to line decorations and are then unjoined with
                        ' False; every other class is unjoined with False and loses void cuts from
                        ' classified cutters.
                        Dim classValue As String = RevitDBOClass.GetProperValue(showElem, doc, g_StructColPart)
                        If (classValue = CultureClassName1 OrElse classValue = CultureClassName2) Then
                            RemoveElementCutting(doc, showElem)
                        ElseIf (classValue = C_KLSingleLinePartClass OrElse classValue = C_KLTopBarClass OrElse classValue = C_KLMidBarClass OrElse
                            classValue = C_KLDownBarClass OrElse classValue = C_KLStirrupClass OrElse classValue = C_KLNaEditionClass) Then
                            UnjoinGirder(doc, showElem)
                        ElseIf (classValue = C_GBH_CLASSNAME) Then
                            RevitVersionClass.UnjoinGeometry(doc, showElem, True)
                        ElseIf (classValue = C_NC_CLASSNAME OrElse classValue = C_NCGg_CLASSNAME OrElse classValue = C_NCJSSub_CLASSNAME OrElse classValue = C_NCGgEdge_CLASSNAME) Then
                            '墙生成的内侧金属网饰面不取消与墙的关联关系，不切除金属网形状。
                            UnjoinWallSingleWithDecorate(doc, showElem) '支吊架关联方式优化（主要针对纸面石膏板与梁柱的删除墙面装饰）
                            RevitVersionClass.UnjoinGeometry(doc, showElem, False)
                        Else
                            RevitVersionClass.UnjoinGeometry(doc, showElem, False)
                            RemoveElementCutting1(doc, showElem)
                        End If

                        If elemIds IsNot Nothing AndAlso elemIds.Count <> 0 Then
                            Dim showJoinEle As Element = Nothing
                            Dim classValue1 As String = String.Empty
                            For Each elemId1 As ElementId In elemIds
                                showJoinEle = doc.GetElement(elemId1)
                                ' A partner gets the same class handling as the element, so a
                                ' joined element is handled even when it is not in listElems, and
                                ' one that is in both is handled more than once.
                                classValue1 = RevitDBOClass.GetProperValue(showJoinEle, doc, g_StructColPart)
                                If showJoinEle IsNot Nothing Then
                                    If (classValue1 = CultureClassName1 OrElse classValue1 = CultureClassName2) Then
                                        RemoveElementCutting(doc, showJoinEle)
                                    ElseIf (classValue1 = C_KLSingleLinePartClass OrElse classValue1 = C_KLTopBarClass OrElse classValue1 = C_KLMidBarClass OrElse classValue1 = C_KLDownBarClass OrElse classValue1 = C_KLStirrupClass OrElse classValue1 = C_KLNaEditionClass) Then
                                        UnjoinGirder(doc, showJoinEle)
                                    ElseIf (classValue1 = C_GBH_CLASSNAME) Then
                                        RevitVersionClass.UnjoinGeometry(doc, showJoinEle, True)
                                    ElseIf (classValue1 = C_NC_CLASSNAME OrElse classValue1 = C_NCGg_CLASSNAME OrElse classValue1 = C_NCJSSub_CLASSNAME OrElse classValue1 = C_NCGgEdge_CLASSNAME) Then

                                        UnjoinWallSingleWithDecorate(doc, showJoinEle) '支吊架关系优化（主要针对纸面石膏板与梁柱的删除墙面装饰）
                                        RevitVersionClass.UnjoinGeometry(doc, showJoinEle, False)
                                    Else
                                        RevitVersionClass.UnjoinGeometry(doc, doc.GetElement(elemId1), False)
                                        RemoveElementCutting1(doc, showJoinEle)
                                    End If
                                End If
                            Next
                        End If
                        Catch ex As Exception
                        End Try
                        ' One step for each id that resolves to an element, clamped at the
                        ' Maximum.
                        If singleProgressForm.pSngBar.Value < singleProgressForm.pSngBar.Maximum Then
                            singleProgressForm.pSngBar.Value += 1
                            System.Windows.Forms.Application.DoEvents()
                        Else
                            singleProgressForm.pSngBar.Value = singleProgressForm.pSngBar.Maximum
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        ' Committed even after an exception in the outer Try, so changes made up to that point are
        ' kept.
        t2.Commit()

        ' The caller's flow carries on after this with the model changes already committed.
        singleProgressForm.pSngBar.Dispose()
        singleProgressForm.Close()
        singleProgressForm.Dispose()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' 获取显示属性为“三维布尔值”的值，如果有，再处理构件的关联关系。
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listWall"></param>
    ''' <remarks></remarks>
    Public Shared Sub ShowUnjoinWallProgress(ByVal doc As Document, ByVal listWall As List(Of Element), frmProgress As FrmSingleProgress)
        ' Uses the caller's form without showing or closing it: the first pass disallows joins at
        ' both ends of each wall and moves the bar from 0 to 50000, and the second sets both join
        ' types and moves it to 100000.
        If listWall Is Nothing OrElse listWall.Count = 0 Then Exit Sub
        Dim bar As Double
        Dim pbarint As Double

        frmProgress.pSngBar.Value = 0
        bar = 100000 / listWall.Count
        ' Each wall adds this much per pass: 200 walls give 250 per wall, so each pass covers
        ' 50000.
        pbarint = 50000 / listWall.Count
        If listWall Is Nothing OrElse listWall.Count = 0 Then Exit Sub
        Dim t As Transaction = Nothing
        t = New Transaction(doc, "disallow wall join")

        t.Start()
        ' Non-wall elements change nothing but still advance the bar.
        For Each ele As Element In listWall
            If TypeOf ele Is Wall Then
                Try
                    ' Each wall has its own Try, so a wall whose ends cannot be changed is skipped
                    ' and the others go on.
                    WallUtils.DisallowWallJoinAtEnd(TryCast(ele, Wall), 0)
                    WallUtils.DisallowWallJoinAtEnd(TryCast(ele, Wall), 1)

                Catch ex As Exception
                End Try
            End If
            '进度条部分

            If (frmProgress.pSngBar.Value + pbarint) <= 50000 Then
                frmProgress.pSngBar.Value += pbarint
                System.Windows.Forms.Application.DoEvents()
            Else
                frmProgress.pSngBar.Value = 50000
                System.Windows.Forms.Application.DoEvents()
            End If
        Next
        ' The disallow pass is committed before any join type is set.
        t.Commit()

        '另起一个事务，防止作为一个事务时，框架报错时，为解掉连接关系墙
        t.Start()
        ' The same Transaction object is started again for the second pass after its commit.
        For Each wall As Element In listWall
            If TypeOf wall Is Wall Then
                Try
                    Dim wallLc As LocationCurve = TryCast(wall.Location, LocationCurve)
                    ' Sets the join type at both ends to the value -1 used throughout this class.
                    wallLc.JoinType(0) = CType(-1, JoinType)
                    wallLc.JoinType(1) = CType(-1, JoinType)

                Catch ex As Exception

                End Try
            End If
            If frmProgress.pSngBar.Value + pbarint <= 100000 Then
                frmProgress.pSngBar.Value += pbarint
                System.Windows.Forms.Application.DoEvents()
            Else
                frmProgress.pSngBar.Value = 100000
                System.Windows.Forms.Application.DoEvents()
            End If
        Next
        t.Commit()
    End Sub

    '解绑承重墙
    Public Shared Sub UnjoinWallSingle(ByVal doc As Document, ByVal elem As Element)
        ' For each end that has join partners, it opens a short transaction, disallows the join at
        ' that end, sets the join type there, and commits; ends without partners and non-wall
        ' elements are left alone, and no transaction may be open on doc when it is called.
        Dim t As Transaction = Nothing
        t = New Transaction(doc, "disallow wall join")
        If TypeOf elem Is Wall Then
            Dim lc As LocationCurve = TryCast(elem.Location, LocationCurve)

            ' Checked before Start, so no transaction is opened for an end that has nothing
            ' joined.
            If lc.ElementsAtJoin(0).Size > 0 Then
                t.Start()
                WallUtils.DisallowWallJoinAtEnd(TryCast(elem, Wall), 0)
                lc.JoinType(0) = CType(-1, JoinType)
                t.Commit()
            End If

            If lc.ElementsAtJoin(1).Size > 0 Then
                t.Start()
                WallUtils.DisallowWallJoinAtEnd(TryCast(elem, Wall), 1)
                lc.JoinType(1) = CType(-1, JoinType)
                t.Commit()
            End If
        End If

    End Sub
    ''' <summary>
    ''' 强制断开墙的连接关系-支吊架关系优化（主要针对纸面石膏板与梁柱的删除墙面装饰）
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <remarks></remarks>
    Public Shared Sub UnjoinWallSingleWithDecorate(doc As Document, elem As Element)
        '解绑承重墙
        Dim judge As New Judgement
        ' Changes only the ends where a joined element is a line decoration according to
        ' Judgement.IsLineDecorate; other ends keep their joins, and the caller must have a
        ' transaction open.
        If TypeOf elem Is Wall Then
            Dim lc As LocationCurve = TryCast(elem.Location, LocationCurve)
            '（三维线装饰）的需求，因为装饰是放到墙的两个端点的连接上，所以墙和柱子是有关联关系的，墙失去关联关系再次关联后，会将墙面装饰删除，所以加上这个判断
            If lc.ElementsAtJoin(0).Cast(Of Element).Any(Function(x) judge.IsLineDecorate(doc, x)) Then
                WallUtils.DisallowWallJoinAtEnd(TryCast(elem, Wall), 0)
                lc.JoinType(0) = CType(-1, JoinType)
            End If

            If lc.ElementsAtJoin(1).Cast(Of Element).Any(Function(x) judge.IsLineDecorate(doc, x)) Then
                WallUtils.DisallowWallJoinAtEnd(TryCast(elem, Wall), 1)
                lc.JoinType(1) = CType(-1, JoinType)
            End If
        End If
    End Sub

    '解绑承重墙-通过关联的墙递归将关联的数据解绑
    Public Shared Sub UnjoinWallChain(ByVal doc As Document, ByVal elem As Element)
        ' Walks outward through walls joined at either end: each end with partners is disallowed
        ' in its own committed transaction, and then the method calls itself on every partner.
        Dim t As Transaction = Nothing
        t = New Transaction(doc, "disallow wall join")
        If TypeOf elem Is Wall Then
            Dim lc As LocationCurve = TryCast(elem.Location, LocationCurve)

            ' The partners are read before the end is disallowed, so the recursion visits the
            ' walls that were joined at that end.
            Dim elemArray1 As ElementArray = lc.ElementsAtJoin(0)

            If elemArray1.Size > 0 Then
                t.Start()
                Try
                    WallUtils.DisallowWallJoinAtEnd(TryCast(elem, Wall), 0)
                    lc.JoinType(0) = CType(-1, JoinType)
                Catch ex As Exception

                End Try
                ' Committed before recursing because each nested call starts its own transaction,
                ' which cannot start while this one is open.
                t.Commit()

                For Each e As Element In elemArray1
                    UnjoinWallChain(doc, e)
                Next
            End If

            Dim elemArray2 As ElementArray = lc.ElementsAtJoin(1)
            If elemArray2.Size > 0 Then
                t.Start()
                Try
                    WallUtils.DisallowWallJoinAtEnd(TryCast(elem, Wall), 1)
                    lc.JoinType(1) = CType(-1, JoinType)
                Catch ex As Exception

                End Try
                t.Commit()

                For Each e As Element In elemArray2
                    UnjoinWallChain(doc, e)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' 解绑墙与其关联的墙
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="wall"></param>
    ''' <remarks></remarks>
    Public Shared Sub DisallowWallJoinSingle(ByVal doc As Document, ByVal wall As Element)
        ' Reads the partners at both ends, disallows joins at both ends of the wall and of each
        ' wall partner, then sets both join types on all of them; the two steps have separate Try
        ' blocks, so a failure in the first does not stop the second, and the caller must have a
        ' transaction open.
        If TypeOf wall Is Wall Then
            Dim lc As LocationCurve = TryCast(wall.Location, LocationCurve)
            Dim elemArr0 As ElementArray = lc.ElementsAtJoin(0)
            Dim elemArr1 As ElementArray = lc.ElementsAtJoin(1)
            ' The partners are read before any change, while the joins still exist.
            Dim jelemArr As ElementArray = JoinElementArray(elemArr0, elemArr1)
            Try
                DisallowWallJoinSingle(wall)
                DisallowWallJoinSingle(jelemArr)

            Catch ex As Exception

            End Try

            Try
                SetWallJoineType(wall, lc)
                SetWallJoineType(jelemArr)

            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Appends the end 0 partners and then the end 1 partners into a new array; Nothing or empty
    ''' inputs add nothing, and an element joined at both ends appears twice.
    ''' </summary>
    Public Shared Function JoinElementArray(ByVal elemArr0 As ElementArray, ByVal elemArr1 As ElementArray) As ElementArray
        Dim retElemArr As ElementArray = New ElementArray
        If elemArr0 IsNot Nothing AndAlso elemArr0.Size > 0 Then
            For Each re As Element In elemArr0
                retElemArr.Append(re)
            Next
        End If
        If elemArr1 IsNot Nothing AndAlso elemArr1.Size > 0 Then
            For Each re As Element In elemArr1
                retElemArr.Append(re)
            Next
        End If
        Return retElemArr
    End Function

    ''' <summary>
    ''' 解绑关联的墙
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <remarks></remarks>
    Public Shared Sub DisallowWallJoinSingle(ByVal elem As Element)
        ' Non-wall elements are ignored.
        If TypeOf elem Is Wall Then
            Dim wall1 As Wall = elem
            WallUtils.DisallowWallJoinAtEnd(wall1, 0)
            WallUtils.DisallowWallJoinAtEnd(wall1, 1)
        End If
    End Sub
    ''' <summary>
    ''' 解绑关联的墙
    ''' </summary>
    ''' <param name="elemArr"></param>
    ''' <remarks></remarks>
    Public Shared Sub DisallowWallJoinSingle(ByVal elemArr As ElementArray)

        ' Nothing or an empty array does nothing; non-wall entries are skipped.
        If elemArr IsNot Nothing AndAlso elemArr.Size <> 0 Then
            For Each relem As Element In elemArr
                If TypeOf relem Is Wall Then
                    Dim wall1 As Wall = relem
                    WallUtils.DisallowWallJoinAtEnd(wall1, 0)
                    WallUtils.DisallowWallJoinAtEnd(wall1, 1)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' 设置墙的拼接类型
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="lc"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetWallJoineType(ByVal elem As Element, ByVal lc As LocationCurve)
        ' lc is supplied by the caller and is changed only when elem is a Wall; the code does not
        ' check that lc belongs to elem.
        If TypeOf elem Is Wall Then
            lc.JoinType(0) = CType(-1, JoinType)
            lc.JoinType(1) = CType(-1, JoinType)
        End If
    End Sub
    ''' <summary>
    ''' 设置墙的拼接类型
    ''' </summary>
    ''' <param name="elemArr"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetWallJoineType(ByVal elemArr As ElementArray)
        ' Each wall's own location curve is used, so the array may mix walls with other elements.
        If elemArr IsNot Nothing AndAlso elemArr.Size <> 0 Then
            For Each elem As Element In elemArr
                If TypeOf elem Is Wall Then
                    Dim wallLc As LocationCurve = TryCast(elem.Location, LocationCurve)
                    wallLc.JoinType(0) = CType(-1, JoinType)
                    wallLc.JoinType(1) = CType(-1, JoinType)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds ColLevelTypeInstance from the level ids and class names already held in
    ''' CalcComponent, working on the shared m_doc, then unjoins every element found; an empty level
    ''' or class collection shows a notice and stops before any change.
    ''' </summary>
    Public Shared Sub GetModelCheckProgress1()
        Dim levelColl As Collection = CalcComponent.floorLevel
        Dim m_floorClassname As Collection = CalcComponent.floorClassname

        If levelColl.Count = 0 Then
            MessageBox.Show("没有找到参考工程中" & "楼层！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If m_floorClassname.Count = 0 Then
            MessageBox.Show("没有找到参考工程中" & "楼板分类！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim listUnjoinElemIds As List(Of ElementId) = New List(Of ElementId)() '需要断开的关联的构件集合

        ' Cleared before filling, as in the document overload.
        ColLevelTypeInstance = New Collection
        '获取需要分配构件的类型以及构件集合。
        Dim singleProgressForm As FrmSingleProgress = New FrmSingleProgress()
        singleProgressForm.Text = "划分标高"
        singleProgressForm.Show()
        singleProgressForm.pSngBar.Maximum = 100000

        Try
            Dim numAll As Double
            ' One bar step per (level, class) pair: 3 levels and 20 classes give 60 steps of about
            ' 1666.7 each.
            numAll = levelColl.Count * m_floorClassname.Count
            Dim intBar As Double
            intBar = 100000 / numAll
            For Each levelid As ElementId In levelColl
                Dim listClassType As Collection = New Collection
                For Each classStr2 As String In m_floorClassname
                    ' There is no Try around this lookup, so one failure ends the whole scan
                    ' through the outer Catch, and IsModelChecked keeps its previous value.
                    Dim listElems As List(Of Element) = GetRevitElementClass.GetElementByClassName(m_doc, classStr2, m_doc.GetElement(levelid))       '获取此楼板里面的所有砖头。

                    '数据分录到集合
                    listClassType.Add(listElems, classStr2)                       '将元素加入到值集合中
                    If listElems IsNot Nothing AndAlso listElems.Count > 0 Then

                        listUnjoinElemIds.AddRange(listElems.Select(Function(x) x.Id))
                        If (singleProgressForm.pSngBar.Value + intBar) <= 100000 Then
                            singleProgressForm.pSngBar.Value += intBar
                            System.Windows.Forms.Application.DoEvents()
                        Else
                            singleProgressForm.pSngBar.Value = 100000
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    Else  '进度条部分
                        If (singleProgressForm.pSngBar.Value + intBar) <= 100000 Then
                            singleProgressForm.pSngBar.Value += intBar
                            System.Windows.Forms.Application.DoEvents()
                        Else
                            singleProgressForm.pSngBar.Value = 100000
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End If

                Next
                ' Keyed by the level id as text, the same form the document overload uses.
                ColLevelTypeInstance.Add(listClassType, CStr(levelid.IntegerValue))       '获取标高信息
            Next

            ' Reached only when every level and class has been scanned without an exception.
            IsModelChecked = True

            singleProgressForm.pSngBar.Dispose()
            singleProgressForm.Close()
            singleProgressForm.Dispose()
            GC.Collect()

        Catch ex As Exception
            singleProgressForm.pSngBar.Dispose()
            singleProgressForm.Close()
            singleProgressForm.Dispose()
            GC.Collect()
        End Try
        '结合ZM中在进行计算时，屏蔽掉关联关系，解表面锁后再次强制关联。
        '554355 奇砖的拼接关系需要再解，不解的话生成的砖是缺少切除洞口的。
        Try
            ' Runs even after a failed scan, with the ids queued before the failure.
            UnjoinAllGeometry(m_doc, listUnjoinElemIds)
        Catch ex As Exception

        End Try

    End Sub

    '撤销所有选中的元素的连接
    ''' <summary>
    ''' 撤销所有选中的元素的连接
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listElems"></param>
    ''' <remarks></remarks>
    Public Shared Sub UnjoinAllGeometry1(ByVal doc As Document, ByVal listElems As List(Of Element))
        ' For each element, it unjoins each joined partner from all of that partner's joins
        ' through UnjoinGeometry, not only from this element, inside one transaction.
        Dim singleProgressForm As FrmSingleProgress = New FrmSingleProgress()
        singleProgressForm.Text = "解构造柱关联关系"
        singleProgressForm.Show()
        singleProgressForm.pSngBar.Maximum = 100000

        Dim t2 As Transaction = New Transaction(doc, "解砖头关联关系")
        t2.Start()

        Dim intBar As Double
        If listElems Is Nothing OrElse listElems.Count = 0 Then
            singleProgressForm.pSngBar.Value = 100000
            System.Windows.Forms.Application.DoEvents()
        Else
            ' Each element gets an equal share of 100000: with 4 elements each gets 25000, and an
            ' element with 5 partners adds 5000 per partner.
            intBar = 100000 / listElems.Count
            For Each elem As Element In listElems
                Dim allIds As List(Of ElementId) = Nothing
                Try
                    allIds = JoinGeometryUtils.GetJoinedElements(doc, elem)
                Catch ex As Exception
                End Try
                ' An element with no joins, or whose joins cannot be read, still gets its full
                ' share of progress.
                If allIds Is Nothing OrElse allIds.Count = 0 Then
                    If (singleProgressForm.pSngBar.Value + intBar) <= 100000 Then
                        singleProgressForm.pSngBar.Value += intBar
                        System.Windows.Forms.Application.DoEvents()
                    Else
                        singleProgressForm.pSngBar.Value = 100000
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Else
                    '单个进度
                    Dim singIntBar As Double = intBar / allIds.Count
                    For Each id0 As ElementId In allIds

                        Dim showJoinEle As Element = doc.GetElement(id0)
                        ' Can change elements outside listElems, because every join of the partner
                        ' is removed.
                        UnjoinGeometry(doc, showJoinEle)

                        If (singleProgressForm.pSngBar.Value + singIntBar) <= 100000 Then
                            singleProgressForm.pSngBar.Value += singIntBar
                            System.Windows.Forms.Application.DoEvents()
                        Else
                            singleProgressForm.pSngBar.Value = 100000
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    Next
                End If
            Next
        End If

        t2.Commit()
        singleProgressForm.pSngBar.Dispose()
        singleProgressForm.Close()
        singleProgressForm.Dispose()
        GC.Collect()

    End Sub

    '撤销选中元素的连接
    ''' <summary>
    ''' 撤销选中元素的连接
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <remarks></remarks>
    Public Shared Sub UnjoinGeometry(ByVal doc As Document, ByVal elem As Element)

        ' Framing instances, on the category id -2001320 that RemoveElementCutting marks as
        ' structural framing, have their end joins disallowed and not re-allowed, unlike in
        ' RemoveElementCutting and UnjoinGirder; each pair is unjoined in its own Try, so one
        ' failing pair does not stop the rest.
        Try
            If TypeOf elem Is FamilyInstance AndAlso elem.Category.Id.IntegerValue = -2001320 Then
                '结构构件的连接被定义为梁和柱之间的固定关联，不能被解除
                StructuralFramingUtils.DisallowJoinAtEnd(elem, 0)
                StructuralFramingUtils.DisallowJoinAtEnd(elem, 1)
            End If
            ' If this call fails, the outer Catch ends the method for this element with no pair
            ' unjoined.
            Dim allIds As ICollection(Of ElementId) = JoinGeometryUtils.GetJoinedElements(doc, elem)
            If allIds.Count <> 0 Then
                For Each id0 As ElementId In allIds
                    Dim showJoinEle As Element = doc.GetElement(id0)
                    If TypeOf showJoinEle Is FamilyInstance AndAlso showJoinEle.Category.Id.IntegerValue = -2001320 Then
                        '结构构件的连接被定义为梁和柱之间的固定关联，不能被解除
                        StructuralFramingUtils.DisallowJoinAtEnd(showJoinEle, 0)
                        StructuralFramingUtils.DisallowJoinAtEnd(showJoinEle, 1)
                    End If

                    Try
                        JoinGeometryUtils.UnjoinGeometry(doc, elem, showJoinEle)
                    Catch ex As Exception

                    End Try
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    '删除洞口
    ''' <summary>
    ''' 删除洞口
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <remarks></remarks>
    Public Shared Sub RemoveElementCutting(ByVal doc As Document, ByVal curElem As Element)

        ' Removes the solid cut between curElem and each element cutting it; framing end joins on
        ' curElem and on framing cutters are disallowed during the removal and allowed again
        ' afterwards.
        Try
            Dim cutElemIds As List(Of ElementId) = SolidSolidCutUtils.GetCuttingSolids(curElem)
            ' With no cutters, a framing curElem only has any disallowed ends allowed again, and
            ' then the method returns.
            If cutElemIds Is Nothing OrElse cutElemIds.Count = 0 Then
                If TypeOf curElem Is FamilyInstance AndAlso curElem.Category.Id.IntegerValue = -2001320 Then  '结构框架
                    If StructuralFramingUtils.IsJoinAllowedAtEnd(curElem, 0) = False Then
                        StructuralFramingUtils.AllowJoinAtEnd(curElem, 0)
                    End If
                    If StructuralFramingUtils.IsJoinAllowedAtEnd(curElem, 1) = False Then
                        StructuralFramingUtils.AllowJoinAtEnd(curElem, 1)
                    End If
                End If
                Exit Sub
            End If
            ' Disallowed only where they are allowed now; the re-allow step below then turns on
            ' every disallowed end, including ends that were off before this call.
            If TypeOf curElem Is FamilyInstance AndAlso curElem.Category.Id.IntegerValue = -2001320 Then
                '结构构件的连接被定义为梁和柱之间的固定关联，不能被解除
                If StructuralFramingUtils.IsJoinAllowedAtEnd(curElem, 0) Then
                    StructuralFramingUtils.DisallowJoinAtEnd(curElem, 0)
                End If
                If StructuralFramingUtils.IsJoinAllowedAtEnd(curElem, 1) Then
                    StructuralFramingUtils.DisallowJoinAtEnd(curElem, 1)
                End If
            End If

            Dim otherElems As ElementArray = New ElementArray
            Dim jElem As Element = Nothing
            For Each jid As ElementId In cutElemIds
                jElem = doc.GetElement(jid)

                ' Only framing cutters are recorded, so only their ends are restored below.
                If TypeOf jElem Is FamilyInstance AndAlso jElem.Category.Id.IntegerValue = -2001320 Then
                    otherElems.Append(jElem)
                    If StructuralFramingUtils.IsJoinAllowedAtEnd(jElem, 0) Then
                        StructuralFramingUtils.DisallowJoinAtEnd(jElem, 0)
                    End If
                    If StructuralFramingUtils.IsJoinAllowedAtEnd(jElem, 1) Then
                        StructuralFramingUtils.DisallowJoinAtEnd(jElem, 1)
                    End If
                End If
                ' Every cutter loses its cut, framing or not.
                SolidSolidCutUtils.RemoveCutBetweenSolids(doc, curElem, jElem)
            Next

            If TypeOf curElem Is FamilyInstance AndAlso curElem.Category.Id.IntegerValue = -2001320 Then
                If StructuralFramingUtils.IsJoinAllowedAtEnd(curElem, 0) = False Then
                    StructuralFramingUtils.AllowJoinAtEnd(curElem, 0)
                End If
                If StructuralFramingUtils.IsJoinAllowedAtEnd(curElem, 1) = False Then
                    StructuralFramingUtils.AllowJoinAtEnd(curElem, 1)
                End If
            End If

            ' The framing cutters have their ends allowed again after all cuts are removed.
            If otherElems.Size > 0 Then
                For Each otherElem As Element In otherElems
                    If StructuralFramingUtils.IsJoinAllowedAtEnd(otherElem, 0) = False Then
                        StructuralFramingUtils.AllowJoinAtEnd(otherElem, 0)
                    End If
                    If StructuralFramingUtils.IsJoinAllowedAtEnd(otherElem, 1) = False Then
                        StructuralFramingUtils.AllowJoinAtEnd(otherElem, 1)
                    End If

                Next

            End If

        Catch ex As Exception
        End Try

    End Sub

    '删除洞口
    ''' <summary>
    ''' 删除洞口(用于族文件，因族文件带碰撞属性无法分辨 是否需要剪切，目前墙 和结构柱是有碰撞的，和门窗、和风管一类的也可斜着放所以按子用户类型名筛选)
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <remarks></remarks>
    Public Shared Sub RemoveElementCutting1(ByVal doc As Document, ByVal curElem As Element)
        '删除墙的洞口
        Dim cutElemIds As List(Of ElementId) = InstanceVoidCutUtils.GetCuttingVoidInstances(curElem)
        ' Elements with no void instances cutting them are left unchanged.
        If cutElemIds Is Nothing OrElse cutElemIds.Count = 0 Then
            Exit Sub
        End If

        Dim classValue As String
        Dim jElem As Element = Nothing
        For Each jid As ElementId In cutElemIds
            jElem = doc.GetElement(jid)
            ' Only cutters with a non-blank component class lose their cut; unclassified void
            ' instances keep cutting curElem.
            classValue = ElevationLib.MemoryProperDataClass.GetComponentClassName(jElem, doc, g_StructColPart)
            If Not String.IsNullOrWhiteSpace(classValue) Then
                InstanceVoidCutUtils.RemoveInstanceVoidCut(doc, curElem, jElem)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Walls lose their end joins, elements on a curve are unjoined with True when sloped and False
    ''' when level, other elements are unjoined with False; then the solid cuts on curElem are
    ''' removed while its end joins are briefly disallowed.
    ''' </summary>
    Public Shared Sub UnjoinGirder(ByVal doc As Document, ByVal curElem As Element)
        Dim isStartDis As Boolean
        Dim isEndDis As Boolean


        If TypeOf curElem Is Autodesk.Revit.DB.Wall Then
            DisallowWallJoinSingle(doc, curElem)

        ElseIf (Not curElem.Location Is Nothing AndAlso TypeOf curElem.Location Is LocationCurve) Then
            Dim m_Line As Curve = CType(curElem.Location, LocationCurve).Curve
            Dim m_height As Double = 0
            ' Converts feet to millimetres: ends at Z 10.0 and 10.5 feet give 3048 and 3200.4 mm,
            ' which differ by more than 0.0001, so the element counts as sloped and is unjoined
            ' with True.
            Dim beginZ As Double = m_Line.GetEndPoint(0).Z * 304.8
            m_height = m_Line.GetEndPoint(1).Z * 304.8
            If Math.Abs(beginZ - m_height) < 0.0001 Then
                RevitVersionClass.UnjoinGeometry(doc, curElem, False)
            Else
                RevitVersionClass.UnjoinGeometry(doc, curElem, True)
            End If

        Else
            RevitVersionClass.UnjoinGeometry(doc, curElem, False)

        End If

        ' Without solid cutters the method ends after the unjoin step.
        Dim cutElemIds As List(Of ElementId) = SolidSolidCutUtils.GetCuttingSolids(curElem)
        If cutElemIds Is Nothing OrElse cutElemIds.Count = 0 Then
            Exit Sub
        End If


        isStartDis = False
        isEndDis = False

        ' The flags record which ends this method turned off, so only those are turned back on; an
        ' end that was already disallowed stays that way.
        If StructuralFramingUtils.IsJoinAllowedAtEnd(curElem, 0) Then
            StructuralFramingUtils.DisallowJoinAtEnd(curElem, 0)
            isStartDis = True
        End If
        If StructuralFramingUtils.IsJoinAllowedAtEnd(curElem, 1) Then
            StructuralFramingUtils.DisallowJoinAtEnd(curElem, 1)
            isEndDis = True
        End If

        ' Each cutter's solid cut is removed while the ends are disallowed.
        For Each cutid As ElementId In cutElemIds
            Dim cutElem As Element = doc.GetElement(cutid)
            SolidSolidCutUtils.RemoveCutBetweenSolids(doc, curElem, cutElem)
        Next

        If isStartDis Then
            StructuralFramingUtils.AllowJoinAtEnd(curElem, 0)
        End If

        If isEndDis Then
            StructuralFramingUtils.AllowJoinAtEnd(curElem, 1)
        End If

    End Sub


    ''' <summary>
    ''' 移除智模的碰撞，已经连接关系已经移除,然后解除墙的ZM状态。
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="curElem"></param>
    ''' <remarks></remarks>
    Public Shared Sub RemoveZMJoin(doc As Document, curElem As Element)
        ' The ZMJOIN value is a list of integer element ids separated by ";"; an empty value does
        ' nothing.
        Dim ids As String = RevitDBOClass.GetProperValue(curElem, doc, ZMJOIN)
        If ids Is Nothing OrElse ids.Length = 0 Then Exit Sub

        '解除关联关系
        Dim existJoinElem As Collection = New Collection
        ' Every piece must convert with CInt: "101;205;101" gives ids 101 and 205, and the
        ' repeated 101 is skipped.
        Dim arrIds() As String = ids.Split(";")

        If arrIds IsNot Nothing Then
            For Each idString As String In arrIds
                '去重
                If existJoinElem.Contains(idString) = False Then
                    ' The Collection is used only to skip repeated ids, keyed by the id text.
                    existJoinElem.Add(New ElementId(CInt(idString)), idString)
                    '解除
                    Dim jelem As Element = doc.GetElement(New ElementId(CInt(idString)))
                    If jelem IsNot Nothing Then
                        ' Runs with no transaction of its own, so the caller must have one open;
                        ' only wall elements are changed.
                        DisallowWallJoinSingle(doc, jelem)
                    End If
                End If
            Next
        End If

    End Sub


End Class
