' Splits the selected columns (family instances in the column or structural column category) and
' walls at the levels the user checks. On load the form keeps the matching part of the current
' Revit selection and lists every level, with all of them checked. A re-pick runs through Raise,
' whose callback picks elements and then calls SplitExecute straight away. SplitExecute cuts each
' element at every checked level lying strictly inside its height, counting failures in the shared
' failedCount field, and resets nearby foundation offsets afterwards through GetJCOffset and
' ResetJCOffset.
Imports FuncIxreVik

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitDevHelper.ExterEventHandler
Imports RevitDevHelper.FailureProcessor
Imports ComponentFunctionLib

Public Class PolesSplitForm


    Private doc As Document = App.RvtData.Doc
    Private uiDoc As UIDocument = App.RvtData.UIDoc
    Private Const unitRate As Double = 304.8  ''单位系数，英尺到毫米
    ''构件类型组合ID列表
    Private categoryList As New List(Of Category)
    ''所选的构件ID组合
    Private selectedPoleIds As New List(Of ElementId)
    ''拆分失败的次数
    Private failedCount As Integer = 0

    ''' <summary>
    ''' PubModule.doc must be set before GetJCOffset runs; categoryList is the single category
    ''' filter used by Load, SelectObjects and SplitExecute.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' the foundation look-ups below (056 GetElementClass) read the document from 024's PubModule
        PubModule.doc = doc
        ''柱和结构柱类型
        categoryList.Add(Category.GetCategory(doc, BuiltInCategory.OST_Columns))
        categoryList.Add(Category.GetCategory(doc, BuiltInCategory.OST_StructuralColumns))
    End Sub

    Private Sub PolesSplitForm_Load(sender As Object, e As EventArgs) _
            Handles MyBase.Load
        ''获取所选构件
        Dim selectedIds = uiDoc.Selection.GetElementIds()
        Dim poleCount As Integer = 0
        For Each id In selectedIds
            Dim ele = doc.GetElement(id)
            ' Walls in the initial selection are dropped here, so walls can only enter
            ' selectedPoleIds through a re-pick.
            If TypeOf ele Is FamilyInstance AndAlso categoryList.Exists(Function(c) c.Id = ele.Category.Id) Then
                poleCount += 1
                selectedPoleIds.Add(id)
            End If
        Next

        ''获取所有标高值升序排列
        Dim levels = New FilteredElementCollector(doc).OfClass(GetType(Level)) _
                                                   .OrderBy(Function(l) CType(l, Level).Elevation) _
                                                   .ToList
        ''生成标高管理树
        CreateLevelTree(levels)

    End Sub
    ''' <summary>
    ''' 创建所属部位目录树
    ''' </summary>
    ''' <param name="levels"></param>
    ''' <remarks></remarks>
    Private Sub CreateLevelTree(ByVal levels As IList(Of Element))
        ' Nodes are added in list order, which the caller sorts by ascending elevation;
        ' SplitExecute walks the checked nodes in this order and relies on each cut level being
        ' higher than the previous one.
        For Each l As Level In levels
            ''插入节点到第一个根节点的结尾
            Dim eleHeight As Double = (l.Elevation * unitRate) / 1000
            Dim eleNode As New TreeNode()
            ' SplitExecute reads the Level back from Tag for each checked node.
            eleNode.Tag = l
            eleNode.Text = l.Name + "(" + eleHeight.ToString("#0.0") + ")"
            treeLevel.Nodes.Add(eleNode)
            ' 设置勾选状态
            eleNode.Checked = True
        Next
    End Sub
    ''' <summary>
    ''' 全选
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles btnSelectAll.Click
        For Each node As TreeNode In treeLevel.Nodes
            node.Checked = True
        Next
    End Sub
    ''' <summary>
    ''' 全不选
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnUnSelect_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles btnUnSelect.Click
        For Each node As TreeNode In treeLevel.Nodes
            node.Checked = False
        Next
    End Sub
    ''' <summary>
    ''' 重新选择
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnReSelect_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles btnReSelect.Click
        ''重新框选构件进行操作
        SelectObjects()
    End Sub
    ''' <summary>
    ''' 框选构件
    ''' </summary>
    ''' <remarks></remarks>
    Sub SelectObjects()

        ' The callback receives a UIApplication from Raise, and picking, splitting and re-showing
        ' all happen inside it.
        Raise(
        Function(uiapp As UIApplication)

            ''隐藏窗体
            If Me.Visible Then Me.Hide()

            ' PickObjects throws when the user cancels with Esc. Any exception rethrown by
            ' SplitExecute also lands in this Catch, which shows the form again without splitting.
            Try
                Dim filter = New SelectFilter
                ' The checkbox handlers keep at least one box checked, so the filter always
                ' accepts at least one type.
                If chbPole.Checked = True Then filter.AddType(GetType(FamilyInstance), categoryList)
                If chbWall.Checked = True Then filter.AddType(GetType(Wall), Nothing)
                Dim refs = uiDoc.Selection.PickObjects(ObjectType.Element, filter, "框选需要拆分的构件")

                ' The new pick replaces the previous selection, because SplitExecute reads
                ' selectedPoleIds.
                selectedPoleIds.Clear()
                Dim pickedCount As Integer = 0
                Dim selectedIds As New List(Of ElementId)
                For Each r In refs
                    selectedIds.Add(r.ElementId)
                    selectedPoleIds.Add(r.ElementId)
                    pickedCount += 1
                Next
                ' The split starts as soon as picking ends.
                SplitExecute(uiapp)
            Catch ex As Exception
                ''设置窗体显示
                Me.Show()
                Return Nothing
            End Try

            '显示窗体
            If Not Me.Visible Then Me.Show()
            Return Nothing
        End Function)
    End Sub
    ''' <summary>
    ''' 关闭窗体
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles btnOK.Click
        ' Closing triggers PolesSplitForm_Closing, which calls RestoreData.
        Me.Close()
    End Sub
    ''' <summary>
    ''' 拆分执行
    ''' </summary>
    ''' <param name="uiapp"></param>
    ''' <remarks></remarks>
    Private Sub SplitExecute(ByVal uiapp As UIApplication)
        ''隐藏窗体
        If Me.Visible Then Me.Hide()
        Dim waitForm = New WaitingForm
        waitForm.Show(Me)
        ' Reset so the final message reflects only this run, because CopyPole and the wall branch
        ' both increment it.
        failedCount = 0

        Try
            Dim eleIds = selectedPoleIds
            If eleIds Is Nothing OrElse eleIds.Count <= 0 Then
                waitForm.Close()
                TaskDialog.Show("提示", "尚未选中需要拆分的构件")
                ' Exit Try skips to the end of the Sub, where the form is shown and activated
                ' again.
                Exit Try
            End If

            ' 构件大于100时
            Dim divisor As Double'初始化除数
            ' Progress runs on a 0–100 scale. With 250 elements the divisor is 2.5, so after 5
            ' elements the bar is set to Ceiling(5 / 2.5) = 2. The Count check above rules out a
            ' divisor of zero.
            divisor = eleIds.Count / 100

            ''初始化计数变量
            Dim doneCount As Integer = 0
            ''获取选中的标高
            Dim selectedLevels = New List(Of Level)
            For Each node As TreeNode In treeLevel.Nodes
                If node.Checked Then selectedLevels.Add(node.Tag)
            Next
            ' Exit Sub below bypasses the Show and Activate at the end of the Sub, so they are
            ' done here instead.
            If selectedLevels.Count = 0 Then
                waitForm.Close()
                TaskDialog.Show("提示", "请先勾选需要拆分的楼层")
                ''显示窗体
                Me.Show()
                Me.Activate()
                Exit Sub
            End If

            Dim JcDic As New Dictionary(Of Integer, Double)
            JcDic = GetJCOffset(eleIds)
            ''循环实现构件拆分
            For Each id In eleIds
                Dim ts As New Transaction(doc)
                Dim ele As Element = doc.GetElement(id)
                If TypeOf ele Is FamilyInstance AndAlso categoryList.Exists(Function(c) c.Id = ele.Category.Id) Then
                    Dim bLP = ele.LookupParameter("底部标高")
                    Dim bL = CType(doc.GetElement(bLP.AsElementId()), Level)

                    Dim bOP = ele.LookupParameter("底部偏移")
                    Dim tLP = ele.LookupParameter("顶部标高")
                    Dim tL = CType(doc.GetElement(tLP.AsElementId()), Level)
                    Dim tOP = ele.LookupParameter("顶部偏移")
                    Dim bottomLevel As Level = bL
                    Dim cutCount As Integer = 0
                    For Each lvl As Level In selectedLevels
                        ' A level counts only if it lies strictly between the column's real bottom
                        ' (level plus offset) and real top. For example, with a column from L1 (0
                        ' m) to L4 (12 m) and L2 (4 m) and L3 (8 m) checked, copies cover L1–L2
                        ' and L2–L3, and the original is reset to L3–L4.
                        If lvl.Elevation > (bL.Elevation + bOP.AsDouble) AndAlso lvl.Elevation < (tL.Elevation + tOP.AsDouble) Then
                            ' CopyPole reports failure only through failedCount. A failed segment
                            ' leaves bottomLevel unchanged, so the next segment starts from the
                            ' last successful cut and covers the gap.
                            Dim failedBefore As Integer = failedCount
                            If cutCount = 0 Then
                                ' The first segment keeps the original bottom offset and ends
                                ' exactly at the cut level (top offset 0).
                                CopyPole(ts, ele, bL, lvl, bOP.AsDouble, 0, True)
                            Else
                                If lvl.Elevation > bottomLevel.Elevation AndAlso lvl.Elevation < (tL.Elevation + tOP.AsDouble) Then
                                    CopyPole(ts, ele, bottomLevel, lvl, 0, 0, True)
                                End If
                            End If
                            If failedCount = failedBefore Then
                                cutCount += 1
                                bottomLevel = lvl
                            End If
                        End If
                    Next
                    If cutCount <> 0 Then
                        ' isCopy False turns the original element into the top segment, keeping
                        ' its top level and offset. Columns with no checked level inside their
                        ' height are left untouched.
                        CopyPole(ts, ele, bottomLevel, tL, 0, tOP.AsDouble, False)
                    End If
                ElseIf TypeOf ele Is Wall Then
                    Try
                        ' All segments of one wall are created in a single transaction, so any
                        ' exception rolls back every segment and counts as one failure.
                        ts.Start("split columns")
                        ''用来存放工具拆分后生成的墙
                        Dim elements As List(Of Element) = New List(Of Element)() '' 操作
                        Dim bottomLP As Parameter = ele.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
                        Dim bottomL As Level = doc.GetElement(bottomLP.AsElementId)
                        Dim bottomOffsetP As Parameter = ele.LookupParameter("底部偏移")

                        Dim unconnectP As Parameter = ele.LookupParameter("无连接高度")
                        Dim topLP = ele.LookupParameter("顶部约束")
                        Dim topL As Level = CType(doc.GetElement(topLP.AsElementId), Level)
                        Dim topOffsetP As Parameter = ele.LookupParameter("顶部偏移")
                        Dim top As Double = 0
                        ' A read-only unconnected height means the top is bound to a level.
                        ' Otherwise the top is taken as the base level elevation plus the base
                        ' offset plus the unconnected height.
                        If unconnectP.IsReadOnly Then
                            top = topL.Elevation + topOffsetP.AsDouble
                        Else
                            top = bottomL.Elevation + bottomOffsetP.AsDouble + unconnectP.AsDouble
                        End If

                        Dim bottomLevel As Level = bottomL
                        Dim cutCount As Integer = 0
                        For Each lvl As Level In selectedLevels
                            ' Uses the same strict test as for columns, but against the top
                            ' computed above.
                            If lvl.Elevation > (bottomL.Elevation + bottomOffsetP.AsDouble) AndAlso lvl.Elevation < top Then
                                If cutCount = 0 Then
                                    Dim w1 As Element = CopyWall(ele, bottomL, lvl, bottomOffsetP.AsDouble, 0, True)
                                    elements.Add(w1)
                                Else
                                    If lvl.Elevation > bottomLevel.Elevation AndAlso lvl.Elevation < top Then
                                        Dim w2 As Element = CopyWall(ele, bottomLevel, lvl, 0, 0, True)
                                        elements.Add(w2)
                                    End If
                                End If
                                ' Unlike columns, every cut is counted, because a CopyWall failure
                                ' throws and aborts the whole wall.
                                cutCount += 1
                                bottomLevel = lvl
                            End If
                        Next
                        If cutCount <> 0 Then
                            ' A level-bound wall whose last cut is below its top level is rebound
                            ' to that level with the original offset. Otherwise the segment is
                            ' based on and topped at bottomLevel, carrying the remaining height as
                            ' its top offset. For example, an unconnected wall 12 ft tall cut last
                            ' at 8 ft gets a top offset of 4, which CopyWall turns into an
                            ' unconnected height of 4 ft.
                            If unconnectP.IsReadOnly AndAlso bottomLevel.Elevation < topL.Elevation Then
                                Dim w10 = CopyWall(ele, bottomLevel, topL, 0, topOffsetP.AsDouble, False)
                                elements.Add(w10)
                            Else
                                Dim w11 = CopyWall(ele, bottomLevel, bottomLevel, 0, (top - bottomLevel.Elevation), False)
                                elements.Add(w11)
                            End If
                        End If

                        ''连接墙
                        If elements.Count > 1 Then
                            ' Segments are added bottom-up, so each one is joined to the one
                            ' directly above it.
                            For i = 0 To elements.Count - 2
                                JoinGeometryUtils.JoinGeometry(doc, elements(i), elements(i + 1))
                            Next
                        End If
                        ts.Commit()
                    Catch ex As Exception
                        ts.RollBack()
                        failedCount += 1
                    End Try
                End If
                ''设置进度条
                If ((waitForm.CurrentValue * divisor) < doneCount) Then
                    waitForm.SetProgress(Math.Ceiling(doneCount / divisor))
                End If
                doneCount += 1
            Next
            ResetJCOffset(JcDic)
            waitForm.Close()
            If failedCount > 0 Then
                TaskDialog.Show("提示", "部分构件拆分失败")
            Else
                TaskDialog.Show("提示", "拆分成功")
            End If

        Catch ex As Exception
            waitForm.Close()
            MsgBox(ex.Message + ex.StackTrace)
            ' The exception is rethrown to the Catch in SelectObjects, which shows the form again.
            Throw ex
        End Try
        If Not Me.Visible Then Me.Show()
        Me.Activate()
    End Sub
    ''' <summary>
    ''' For each element, all foundation kinds found by GetElementClass inside its active-view
    ''' bounding box are collected. Their current offsets are then stored by integer id.
    ''' </summary>
    Public Function GetJCOffset(ByVal eleIds As List(Of ElementId)) As Dictionary(Of Integer, Double)
        Dim JcIds As New List(Of ElementId)
        For Each eleid In eleIds
            Dim ele As Element = doc.GetElement(eleid)
            Dim box As BoundingBoxXYZ = ele.BoundingBox(doc.ActiveView)
            ' the foundations (struct_Foundation in another version of 056's kinds): rafts, isolated and strip footings
            For Each kind In {GetElementClass.ElementType.筏板, GetElementClass.ElementType.独立基础, GetElementClass.ElementType.条形基础}
                JcIds.AddRange(GetElementClass.GetElementIdListByBox(kind, box))
            Next
        Next

        Dim JcDic As New Dictionary(Of Integer, Double)
        For Each id In JcIds
            Dim idvalue As Integer = id.IntegerValue
            ' Foundations found through several elements' boxes are stored once, with the first
            ' value read. Foundations without the named offset parameter are not stored.
            If Not JcDic.ContainsKey(idvalue) Then
                Dim ele As Element = doc.GetElement(id)
                Dim offset As Parameter = ele.LookupParameter("自标高的高度偏移")
                If offset IsNot Nothing Then JcDic.Add(idvalue, offset.AsDouble)
            End If
        Next
        Return JcDic
    End Function
    ''' <summary>
    ''' 基础的高度偏移有可能会被拆分改变，故需要重置
    ''' </summary>
    ''' <param name="JcDic"></param>
    ''' <remarks></remarks>
    Public Sub ResetJCOffset(ByVal JcDic As Dictionary(Of Integer, Double))
        ' Each foundation gets its own start and commit on the same Transaction object, so one
        ' failure does not undo the others.
        Dim ts1 As New Transaction(doc)
        For Each kv In JcDic
            Dim ele As Element = doc.GetElement(New ElementId(kv.Key))
            Try
                ts1.Start("Reset Offset")
                Dim offsetp = ele.LookupParameter("自标高的高度偏移")
                offsetp.Set(kv.Value)
                ts1.Commit()
            Catch ex As Exception
                ts1.RollBack()
            End Try

            ' If the first write did not take effect, the foundation is joined with every element
            ' in its box and the offset is written again. Any exception from a join or from the
            ' write rolls back this whole second attempt.
            If ele.LookupParameter("自标高的高度偏移").AsDouble <> kv.Value Then
                Dim box As BoundingBoxXYZ = ele.BoundingBox(doc.ActiveView)
                ' every kind of 056's GetElementClass (allCategoryId in another version of its kinds)
                Dim eleids As IList(Of ElementId) = GetElementClass.GetAllElementIdDicByBox(box).Values.SelectMany(Function(ids) ids).Distinct().ToList()
                Try
                    ts1.Start("Reset Offset")
                    For Each id As ElementId In eleids
                        JoinGeometryUtils.JoinGeometry(doc, ele, doc.GetElement(id))
                    Next
                    Dim offsetp = ele.LookupParameter("自标高的高度偏移")
                    offsetp.Set(kv.Value)
                    ts1.Commit()
                Catch ex As Exception
                    ts1.RollBack()
                End Try
            End If

        Next

    End Sub
    ''' <summary>
    ''' 拆分柱方法
    ''' </summary>
    ''' <param name="ele">原始构件</param>
    ''' <param name="bottomLevel">底部标高</param>
    ''' <param name="topLevel">顶部标高</param>
    ''' <param name="bottomOffset">底部偏移值</param>
    ''' <param name="topOffset">顶部偏移</param>
    ''' <param name="isCopy">是否复制原构件</param>
    ''' <remarks></remarks>
    Private Sub CopyPole(ByVal ts As Transaction, ByVal elem As Element,
                         ByVal bottomLevel As Level, ByVal topLevel As Level,
                         Optional ByVal bottomOffset As Double = 0, Optional ByVal topOffset As Double = 0,
                         Optional ByVal isCopy As Boolean = True)
        ' CopyPole opens and commits its own transaction on the passed ts, and a failure is
        ' recorded only by incrementing failedCount. NoShowErrorOrWarning is called with ts before
        ' Start.
        Try
            NoShowErrorOrWarning(ts, doc)
            ts.Start("splitePole")
            If isCopy Then
                ' New XYZ is a zero translation, so the copy lands exactly on the original; the
                ' first returned id is taken as the copy.
                Dim cIds = ElementTransformUtils.CopyElement(doc, elem.Id, New XYZ)
                elem = doc.GetElement(cIds(0))
            End If
            Dim bLParameter = elem.LookupParameter("底部标高")
            bLParameter.Set(bottomLevel.Id)
            Dim tLParameter = elem.LookupParameter("顶部标高")
            tLParameter.Set(topLevel.Id)
            Dim bOffsetParameter = elem.LookupParameter("底部偏移")
            bOffsetParameter.Set(bottomOffset)
            Dim tOffsetParameter = elem.LookupParameter("顶部偏移")
            tOffsetParameter.Set(topOffset)
            ts.Commit()
        Catch ex As Exception
            ts.RollBack()
            failedCount += 1
        End Try

    End Sub
    ''' <summary>
    ''' CopyWall runs inside the caller's open transaction and does not catch anything, so any
    ''' exception aborts the whole wall in SplitExecute. It returns the copy, or the original when
    ''' isCopy is False.
    ''' </summary>
    Private Function CopyWall(ByVal elem As Element, ByVal bottomLevel As Level, ByVal topLevel As Level, Optional ByVal bottomOffset As Double = 0, Optional ByVal topOffset As Double = 0, Optional ByVal isCopy As Boolean = True) As Element
        If isCopy Then
            Dim cIds = ElementTransformUtils.CopyElement(doc, elem.Id, New XYZ)
            elem = doc.GetElement(cIds(0))
        End If

        ''1.删除墙上的洞口
        ''洞口
        Dim eleIds As IList(Of ElementId) = CType(elem, Wall).FindInserts(True, True, True, True)
        If eleIds IsNot Nothing AndAlso eleIds.Count > 0 Then
            For Each id As ElementId In eleIds
                Dim ele As Element = doc.GetElement(id)
                ''对象宿主检查
                If (TypeOf ele Is FamilyInstance AndAlso Not CType(ele, FamilyInstance).Host?.Id = elem.Id) OrElse (TypeOf ele Is Opening AndAlso Not CType(ele, Opening).Host?.Id = elem.Id) Then
                    Continue For
                End If
                Dim box = ele.BoundingBox(doc.ActiveView)
                ' Each insert is assigned to a segment by the height of its bounding-box center in
                ' the active view.
                Dim center As XYZ = 0.5 * (box.Min + box.Max)
                If TypeOf ele Is Opening Then
                    ' An opening whose center is at or beyond either end of the segment is
                    ' deleted. For a 0–4 m segment, an opening centered at 5 m goes, while one at
                    ' 2 m stays and is rebased.
                    If center.Z <= bottomLevel.Elevation + bottomOffset OrElse center.Z >= topLevel.Elevation + topOffset Then
                        doc.Delete(id)
                    Else
                        ''需要修改基准标高为新标高
                        Dim openBaseLevelP As Parameter = ele.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
                        Dim origBaseLevel As Level = doc.GetElement(openBaseLevelP.AsElementId)
                        openBaseLevelP.Set(bottomLevel.Id)
                        ''相对于新标高的底部偏移
                        Dim openBOffsetP = ele.LookupParameter("底部偏移")
                        ' The offset is shifted by the change in level elevation so the absolute
                        ' height stays the same. For example, an offset of 5 ft on L1 (0) becomes
                        ' 1 ft on L2 (4 ft).
                        openBOffsetP.Set(openBOffsetP.AsDouble - (bottomLevel.Elevation - origBaseLevel.Elevation))
                        ''顶部约束
                        Dim openTopLP = ele.LookupParameter("顶部约束")
                        Dim origTopLevel As Level = doc.GetElement(openTopLP.AsElementId)
                        openTopLP.Set(topLevel.Id)
                        ''相对于新标高的顶部偏移
                        Dim openTOffsetP = ele.LookupParameter("顶部偏移")
                        ' The same compensation is applied to the top, relative to the old top
                        ' level.
                        openTOffsetP.Set(openTOffsetP.AsDouble - (topLevel.Elevation - origTopLevel.Elevation))
                    End If
                Else '' 洞口和守护
                    ' Other inserts, such as doors and windows, are only removed when outside the
                    ' segment; their constraints are not changed.
                    If center.Z <= bottomLevel.Elevation + bottomOffset OrElse center.Z >= topLevel.Elevation + topOffset Then
                        doc.Delete(id)
                    End If
                End If
            Next

        End If
        ''wallsweep
        Dim wSweeps = New FilteredElementCollector(doc).OfClass(GetType(WallSweep)) _
            .Where(Function(e) CType(e, WallSweep).GetHostIds().Contains(elem.Id)) _
            .ToList
        If wSweeps IsNot Nothing AndAlso wSweeps.Count > 0 Then
            For Each wSweep As Element In wSweeps
                Dim box As BoundingBoxXYZ = wSweep.BoundingBox(doc.ActiveView)

                Dim center As XYZ = 0.5 * (box.Min + box.Max)
                ' A sweep hosted by this wall is deleted by the same center-height rule; sweeps
                ' inside the segment are kept unchanged.
                If center.Z <= bottomLevel.Elevation + bottomOffset OrElse center.Z >= topLevel.Elevation + topOffset Then
                    doc.Delete(wSweep.Id)
                Else
                Continue For
                End If
            Next
        End If
        ''3.修改基准标高，底部偏移，顶部偏移，无连接高度(需要计算）
        Dim baseLevelP As Parameter = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
        ' The null-conditional skips the write when the wall has no base constraint parameter.
        baseLevelP?.Set(bottomLevel.Id)
        ''相对于新标高的底部偏移
        Dim bOffsetP = elem.LookupParameter("底部偏移")
        bOffsetP.Set(bottomOffset)
        Dim unconnectP As Parameter = elem.LookupParameter("无连接高度")
        ' A read-only unconnected height means the top is bound to a level, so the top constraint
        ' and offset are set instead. Otherwise the height is computed: for example, bottom L2 at
        ' 4 ft with offset 0 and top L3 at 8 ft with offset 0 gives 4 ft.
        If unconnectP.IsReadOnly Then ''如果无法获得该参数
            Dim topLP = elem.LookupParameter("顶部约束")
            topLP.Set(topLevel.Id)
            Dim tOffsetP = elem.LookupParameter("顶部偏移")
            tOffsetP.Set(topOffset)
        Else
            Dim unconnect As Double = (topLevel.Elevation + topOffset) - bottomLevel.Elevation - bottomOffset
            unconnectP.Set(unconnect)
        End If
        Return elem
    End Function

    Private Sub PolesSplitForm_Activated(sender As Object, e As EventArgs) _
            Handles MyBase.Activated

    End Sub

    Private Sub chbPole_CheckedChanged(sender As Object, e As EventArgs) _
            Handles chbPole.CheckedChanged
        ' Together with chbWall_CheckedChanged, this stops both boxes from being cleared: clearing
        ' one while the other is clear re-checks the other.
        If chbPole.Checked = False AndAlso chbWall.Checked = False Then
            chbWall.Checked = True
        End If
    End Sub

    Private Sub chbWall_CheckedChanged(sender As Object, e As EventArgs) _
            Handles chbWall.CheckedChanged
        If chbPole.Checked = False AndAlso chbWall.Checked = False Then
            chbPole.Checked = True
        End If
    End Sub

    Private Sub PolesSplitForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' RestoreData runs on every close, including through btnOK.
        PubModule.m_Handler.RestoreData()
    End Sub
End Class
