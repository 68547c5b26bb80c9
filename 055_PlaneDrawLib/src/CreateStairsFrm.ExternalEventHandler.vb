' Carries out the Revit model edits that the stairs drawing form asks for. The form sets the
' branch number in excute and fills the other public fields, then raises the external event, and
' Execute runs on Revit's side. The branches change a view's display style, hide or unhide rooms
' or component groups, set the view scale, build section views and sheets one at a time or in a
' batch, and clear temporary views. Temporary views and sheets carry the 临时 suffix. The batch run
' deletes the old plain-named view and sheet, then strips the suffix so the new ones take their
' names. Component ids come from the matching staircase's ViewInf table, indexed by the view
' name's last digit.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraTreeList.Nodes

Public Class LogoEventHandlerStairsProlife
    Implements IExternalEventHandler
    ''' <summary>
    ''' The form that owns the lookup helpers, DrawingList, CreateList, the tree, the preview host
    ''' and the staircase list. It must be assigned before any branch that uses it runs.
    ''' </summary>
    Public dataClass As CreateStairsFrm = Nothing
    Public uidoc As UIDocument = Nothing
    Public GetView As String = Nothing
    Public whichView As String = Nothing
    ''' <summary>
    ''' Picks the branch in Execute, from 0 to 7. Branches 1 and 3 do nothing.
    ''' </summary>
    Public excute As Integer = 0
    ''' <summary>
    ''' Shared across calls. Branches 2, 4 and 5 store their looked-up view here, branch 6 reads
    ''' whatever was stored last, and GetRightSc matches staircase names against it.
    ''' </summary>
    Public needview As Autodesk.Revit.DB.ViewSection = Nothing '所需要的视图
    Public ishide As Boolean = True
    ''' <summary>
    ''' Its meaning depends on the branch: a display style name in SetViewStyle, the text "False" in
    ''' branch 2, the scale as numeric text in branch 4, and a component group name in branch 6.
    ''' </summary>
    Public typeName As String = ""
    Public Node As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing '隐藏用
    ''' <summary>
    ''' In branch 5, True runs the batch over the checked tree nodes and False builds or refreshes
    ''' the single view named by GetView.
    ''' </summary>
    Public OkClick As Boolean = False

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute

        Dim doc As Document = app.ActiveUIDocument.Document
        '获取视图
        Dim ts = New Transaction(doc, "eventhing")
        Select Case excute
            Case 0
                ' This local variable receives the lookup, so the needview field keeps its earlier
                ' value.
                Dim needview As Autodesk.Revit.DB.ViewSection = Nothing
                dataClass.getNeedview(GetView, needview, doc)
                SetViewStyle(ts, needview)
                Exit Select
            Case 1

                Exit Select
            Case 2
                '隐藏
                dataClass.getNeedview(GetView, needview, doc)

                '收集要隐藏的构件
                Try
                    Dim eleList As New List(Of ElementId)
                    ' Fills eleList with the room ids of the matching staircase for this view's
                    ' index. The ids are appended, so the list starts empty.
                    GetELeIdList("房间", eleList, doc, needview)

                    ts.Start()
                    ' The text "False" hides the rooms, and any other value unhides them.
                    If typeName = "False" Then
                        needview.HideElements(eleList)
                    Else
                        needview.UnhideElements(eleList) '取消隐藏构件
                    End If
                    ts.Commit()
                Catch ex As Exception
                    ' The exception may come from GetELeIdList before Start, so it rolls back only
                    ' a started transaction.
                    If ts.GetStatus() = TransactionStatus.Started Then ts.RollBack()
                End Try

                Exit Select
            Case 3

                Exit Select
            Case 4
                '视图比例修改
                dataClass.getNeedview(GetView, needview, doc)
                Try
                    ts.Start()
                    ' Sets the first parameter named 视图比例. Non-numeric typeName text makes the
                    ' conversion throw, and that edit is rolled back.
                    CType(needview, Element).GetParameters("视图比例")(0).Set(CType(typeName, Integer))
                    ts.Commit()
                Catch ex As Exception
                    ts.RollBack()
                End Try

                Exit Select
            Case 5
                ' The Finally block always ends the progress display, even when generation throws.
                Pro = New ProgressClass()
                Pro.frm.proClass = Pro
                Pro.StartProgress("开始生成，请稍等...")
                Try
                '批量生成图纸
                Dim activeViewId = uidoc.ActiveView.Id
                If OkClick Then
                    '勾选的节点
                    For Each checkedNode As TreeListNode In dataClass.DrawingS.GetAllCheckedNodes
                        '总图的名字root+sub
                        If checkedNode.Level <> 0 Then
                            Continue For
                        End If
                        ' For a node showing "楼梯1", the temporary name is "楼梯1临时". The lookup
                        ' below uses the plain name "楼梯1" to see whether a permanent view already
                        ' exists.
                        Dim viewNeedName = checkedNode.GetDisplayText(0) + "临时" '所需视图名字
                        Dim is_TemporyView As Autodesk.Revit.DB.ViewSection = Nothing '临时视图是否存在
                        dataClass.getNeedview(viewNeedName.Replace("临时", ""), is_TemporyView, doc)
                        If is_TemporyView IsNot Nothing Then '视图本身存在
                            needview = is_TemporyView
                        End If
                        ' Only nodes listed in CreateList are rebuilt. With no existing view, a
                        ' new view is created under the temporary name. Otherwise the existing
                        ' view is restored using the form's isCover flag.
                        If dataClass.CreateList IsNot Nothing AndAlso dataClass.CreateList.Contains(viewNeedName) Then
                            If is_TemporyView Is Nothing Then
                                '视图本身不存在，勾选上是否要修改，需全部重建
                                needview = dataClass.CreateView(doc, uidoc, viewNeedName, checkedNode) '创建视图
                            Else
                                '视图已存在，勾选上是否要修改，需全部更新
                                dataClass.RecoverView(doc, uidoc, checkedNode, needview, dataClass.isCover) '恢复视图
                            End If
                            ' If creation fails, the node is skipped, so it gets no sheet and its
                            ' DrawingList entry stays.
                            If needview Is Nothing Then
                                Continue For
                            End If
                            SetViewStyle(ts, needview)
                        End If
                        ' If a plain view existed, the sheet is built from it; otherwise from the
                        ' newly created temporary view.
                        If is_TemporyView IsNot Nothing Then
                            viewNeedName = checkedNode.GetDisplayText(0) '图集名称
                        End If
                        If dataClass.isCreate Then '是否创建视图图纸
                            '图纸用的视图
                            Dim needview_Pic As Autodesk.Revit.DB.ViewSection = Nothing '视图本身不存在，创建后视图
                            dataClass.getNeedview(viewNeedName, needview_Pic, doc)
                            CreateStairsFrm.CreateViewSheet(doc, needview_Pic)
                            Dim FrmPrompt As New PromptFrm
                            FrmPrompt.Show()
                            FrmPrompt.Close()
                        End If

                        '成功删除临时视图 与节点
                        If Not viewNeedName.Contains("临时") Then
                            If dataClass.DrawingList.Contains(viewNeedName & "临时") Then
                                dataClass.DrawingList.Remove(viewNeedName & "临时")
                            End If
                        Else
                            If dataClass.DrawingList.Contains(viewNeedName) Then
                                dataClass.DrawingList.Remove(viewNeedName)
                            End If
                        End If

                    Next
                    '处理先生成的图纸
                    Dim eleList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.ViewSection)).OfCategory(BuiltInCategory.OST_Views).Where(Function(x) x.Name.Contains("临时") AndAlso x.Name.Contains("楼梯")).ToList
                    For Each ele In eleList
                        Dim oldNeedview As Autodesk.Revit.DB.ViewSection = Nothing
                        Dim oldSheet As Autodesk.Revit.DB.ViewSheet = Nothing
                        Dim NewSheet As Autodesk.Revit.DB.ViewSheet = Nothing
                        ' Finds the old plain-named view and sheet and the new temporary sheet.
                        ' The old ones are deleted before the rename because Revit requires unique
                        ' view names.
                        dataClass.getNeedview(ele.Name.Replace("临时", ""), oldNeedview, doc)
                        CreateStairsFrm.GetPic(doc, ele.Name.Replace("临时", ""), oldSheet)
                        CreateStairsFrm.GetPic(doc, ele.Name, NewSheet)
                        '根据给的视图创建图纸
                        Try
                            ts.Start()
                            If oldSheet IsNot Nothing Then
                                doc.Delete(oldSheet.Id)
                            End If
                            If oldNeedview IsNot Nothing Then
                                doc.Delete(oldNeedview.Id)
                            End If
                            ele.Name = ele.Name.Replace("临时", "")
                            If NewSheet IsNot Nothing Then
                                NewSheet.Name = NewSheet.Name.Replace("临时", "")
                            End If
                            ts.Commit()
                        Catch ex As Exception
                            ts.RollBack()
                            ' A failure rolls back only this view's delete and rename and shows
                            ' the message. The loop then goes on to the next view.
                            MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
                        End Try
                    Next

                    '清楚数据
                    For Each name In dataClass.DrawingList
                        If Not name.Contains("临时") Then
                            Continue For
                        End If
                        ' Switches to the plan view first so that none of the views being deleted
                        ' is the active one.
                        uidoc.ActiveView = CreateStairsFrm.GetViewPlane(doc)
                        activeViewId = uidoc.ActiveView.Id
                        Dim oldSheet As Autodesk.Revit.DB.ViewSheet = Nothing
                        Dim is_TemporyView As Autodesk.Revit.DB.ViewSection = Nothing '临时视图是否存在
                        ' Looks up the entry's name without its suffix, then finds the sheet that
                        ' carries that view's name.
                        dataClass.getNeedview(name.Replace("临时", ""), is_TemporyView, doc)
                        If is_TemporyView IsNot Nothing Then
                            CreateStairsFrm.GetPic(doc, is_TemporyView.Name, oldSheet)
                        End If
                        Try
                            ts.Start()
                            If oldSheet IsNot Nothing Then
                                doc.Delete(oldSheet.Id)
                            End If
                            If is_TemporyView IsNot Nothing Then
                                doc.Delete(is_TemporyView.Id)
                            End If
                            ts.Commit()
                        Catch ex As Exception
                            ts.RollBack()
                        End Try
                    Next
                    '单一对象查询
                    Dim dicList = dataClass.DrawingEleDic
                    '缺失构件查询
                    Dim prompt As New PromptFrm
                    If PromptFrm.IsShow Then
                        For Each entry In dicList
                            Dim hasOrhasnot As Boolean = False
                            For Each checkedNode As TreeListNode In dataClass.DrawingS.GetAllCheckedNodes
                                If checkedNode.Level <> 1 Then
                                    Continue For
                                End If
                                ' Rebuilds a key from a checked child node as parent text, a space
                                ' and child text without 楼梯. For example, parent "P" and child
                                ' "楼梯2" give "P 2". Only keys matching a checked child are
                                ' reported.
                                Dim needname = checkedNode.ParentNode.GetDisplayText(0) & " " & checkedNode.GetDisplayText(0).Replace("楼梯", "")
                                If needname = entry.Key.Replace("临时", "") Then

                                    hasOrhasnot = True

                                    Exit For
                                End If
                            Next
                            If Not hasOrhasnot Then
                                Continue For

                            End If

                            ' The label's default text "Label1" serves as the empty marker. The
                            ' first message replaces it, later ones are added on new lines, and
                            ' spaces are removed.
                            If prompt.Label1.Text = "Label1" Then
                                prompt.Label1.Text = (entry.Key.Replace("临时", "") + "视图中缺少" + entry.Value + "构件。").Replace(" ", "")
                            Else
                                prompt.Label1.Text += vbCrLf + (entry.Key.Replace("临时", "") + "视图中缺少" + entry.Value + "构件。").Replace(" ", "")
                            End If
                        Next
                        ' The form is closed first. The dialog opens only if at least one message
                        ' was added.
                        dataClass.Close()
                        If prompt.Label1.Text <> "Label1" Then
                            prompt.ShowDialog()
                        End If
                    Else
                        dataClass.Close()
                    End If
                Else
                    '单一对象生成
                    If dataClass.DrawingList.Contains(GetView) Then

                        dataClass.getNeedview(GetView, needview, doc)
                        SetViewStyle(ts, needview)
                        ' The old preview control is disposed before a new one is hosted for this
                        ' view.
                        If dataClass.ElementHost1.Child IsNot Nothing Then
                            CType(dataClass.ElementHost1.Child, PreviewControl).Dispose()
                            dataClass.ElementHost1.Child = New PreviewControl(doc, needview.Id)
                        Else
                            dataClass.ElementHost1.Child = New PreviewControl(doc, needview.Id)
                        End If
                    Else
                        '单一新建
                        Dim is_TemporyView As Autodesk.Revit.DB.ViewSection = Nothing '临时视图是否存在

                        ' Checks for a view under the plain name, as in the batch path.
                        dataClass.getNeedview(GetView.Replace("临时", ""), is_TemporyView, doc)

                        ' No view exists, so it is created under GetView with the chosen Node. A
                        ' Nothing result skips styling and the preview.
                        If is_TemporyView Is Nothing Then
                            '视图本身不存在
                            needview = dataClass.CreateView(doc, uidoc, GetView, Node) '创建视图
                            If needview IsNot Nothing Then
                            SetViewStyle(ts, needview)
                            If dataClass.ElementHost1.Child IsNot Nothing Then
                                CType(dataClass.ElementHost1.Child, PreviewControl).Dispose()
                                dataClass.ElementHost1.Child = New PreviewControl(doc, needview.Id)
                            Else
                                dataClass.ElementHost1.Child = New PreviewControl(doc, needview.Id)
                            End If
                            End If
                        Else
                            needview = is_TemporyView
                            ' The view exists, but its plain name is not yet in DrawingList, so it
                            ' is restored without isCover before styling.
                            If Not dataClass.DrawingList.Contains(GetView.Replace("临时", "")) Then
                                '如果该视图未被创建 删去重建
                                dataClass.RecoverView(doc, uidoc, Node, needview, False) '恢复视图
                            End If
                            SetViewStyle(ts, needview)

                            If dataClass.ElementHost1.Child IsNot Nothing Then
                                CType(dataClass.ElementHost1.Child, PreviewControl).Dispose()
                                dataClass.ElementHost1.Child = New PreviewControl(doc, needview.Id)
                            Else
                                dataClass.ElementHost1.Child = New PreviewControl(doc, needview.Id)
                            End If

                        End If
                    End If
                End If

                '关闭临时视图
                Dim uiviewList = CType(uidoc.GetOpenUIViews, List(Of UIView))
                If uiviewList.Count > 1 Then
                    For Each uiview In uiviewList
                        If uiview.ViewId = activeViewId Then
                            uiview.Close()
                            Exit For
                        End If
                    Next
                End If
                Finally
                    Pro.EndProgress()
                End Try
                Exit Select
            Case 6
                'ishide为false不隐藏
                Dim modelId As New List(Of ElementId)
                ' Uses the needview field set by an earlier branch. The branch exits early when no
                ' ids are found.
                GetELeIdList(typeName, modelId, doc, needview)

                If modelId Is Nothing = True Or modelId.Count = 0 Then
                    '没有构件
                    Exit Select
                End If
                Pro = New ProgressClass()
                Pro.frm.proClass = Pro
                Pro.StartProgress("开始生成，请稍等...")

                Pro.SetProgress("开始生成", 0)
                Try
                    ts.Start()
                    ' True hides the group and False unhides it, both in one transaction.
                    If ishide Then
                        needview.HideElements(modelId)
                    ElseIf ishide = False Then
                        needview.UnhideElements(modelId)
                    End If

                    ts.Commit()
                    Pro.SetProgress("隐藏成功", 100)
                Catch ex As Exception
                    ts.RollBack()
                    MsgBox(ex.Message, MsgBoxStyle.Information, "提示")
                End Try
                Pro.EndProgress()
            Case 7
                '清除临时视图
                '已选中图纸相关
                uidoc.ActiveView = CreateStairsFrm.GetViewPlane(doc)
                ' The id is read after switching to the plan view, so the closing loop at the end
                ' closes the plan view's window.
                Dim activeViewId = uidoc.ActiveView.Id
                Dim uiviewList_ As List(Of UIView) = Nothing
                For Each name In dataClass.DrawingList
                    If Not name.Contains("临时") Then
                        Continue For
                    End If
                    Dim is_TemporyView As Autodesk.Revit.DB.ViewSection = Nothing '临时视图是否存在
                    Dim oldSheet As Autodesk.Revit.DB.ViewSheet = Nothing
                    ' Unlike the batch cleanup, this looks up the view and sheet by the full
                    ' temporary name.
                    dataClass.getNeedview(name, is_TemporyView, doc)
                    CreateStairsFrm.GetPic(doc, name, oldSheet)

                    Try
                        ts.Start()
                        If oldSheet IsNot Nothing Then
                            doc.Delete(oldSheet.Id)
                        End If
                        If is_TemporyView IsNot Nothing Then
                            doc.Delete(is_TemporyView.Id)
                        End If
                        ts.Commit()
                    Catch ex As Exception
                        ts.RollBack()
                    End Try

                Next

                uiviewList_ = CType(uidoc.GetOpenUIViews, List(Of UIView))
                If uiviewList_.Count > 1 Then
                    For Each uiview In uiviewList_
                        If uiview.ViewId = activeViewId Then
                            uiview.Close()
                            Exit For
                        End If
                    Next

                End If
                ' Closes the form after the temporary views are cleared.
                dataClass.Close()
                Exit Select

        End Select
    End Sub
    ''' <summary>
    ''' Finds the component ids for a group in the view. The index comes from the name's last
    ''' character: "楼梯2临时" becomes "楼梯2", then '2', then index 1. A name that doesn't end in a digit
    ''' throws. Single groups replace the caller's list with the stored list. Combined groups (砼墙,
    ''' 楼板, 房间, 砌体墙) append one or two stored lists. An unknown name leaves the list unchanged.
    ''' </summary>
    Private Sub GetELeIdList(ByVal typeName As String, ByRef needList As List(Of ElementId), ByVal doc As Document, ByVal needview As View)
        Dim typeNameSpLit As String() = {"框架柱", "框架梁", "次梁", "连梁", "独立梁", "楼梯梁", "楼梯", "栏板", "栏杆", "门", "窗", "洞", "腰线", "挑檐天沟", "空调板", "雨篷"}

        '判断是多少份
        Dim i = CInt(needview.Name.Replace("临时", "").Last().ToString()) - 1
        If typeNameSpLit.Contains(typeName) Then

            Dim needSc = GetRightSc(needview.Name)
            If needSc IsNot Nothing Then
                ' The caller gets the list stored in ViewInf itself, through the ByRef parameter.
                needList = needSc.ViewInf(i)(typeName)
            End If
        Else
            If typeName = "砼墙" Then
                Dim needSc = GetRightSc(needview.Name)
                If needSc IsNot Nothing Then
                    needList.AddRange(needSc.ViewInf(i)("砼内墙"))
                    needList.AddRange(needSc.ViewInf(i)("砼外墙"))
                End If


            ElseIf typeName = "楼板" Then
                Dim needSc = GetRightSc(needview.Name)
                If needSc IsNot Nothing Then
                    needList.AddRange(needSc.ViewInf(i)("现浇板"))
                End If


            ElseIf typeName = "房间" Then
                Dim needSc = GetRightSc(needview.Name)
                If needSc IsNot Nothing Then
                    needList.AddRange(needSc.ViewInf(i)("房间"))
                End If
            ElseIf typeName = "砌体墙" Then
                Dim needSc = GetRightSc(needview.Name)
                If needSc IsNot Nothing Then
                    needList.AddRange(needSc.ViewInf(i)("砌体外墙"))
                    needList.AddRange(needSc.ViewInf(i)("砌体内墙"))
                End If


            End If
        End If
    End Sub
    ''' <summary>
    ''' Only the suffix test uses ViewName; matching uses the needview field's name. A temporary
    ''' name matches the first staircase whose name it contains, and a plain name needs an exact
    ''' match. It returns Nothing if no staircase matches.
    ''' </summary>
    Private Function GetRightSc(ViewName As String) As CreateStairsFrm.Staircases
        If ViewName.Contains("临时") Then
            For Each sc In dataClass.StairCasesList
                If Me.needview.Name.Contains(sc.Name) Then
                    Return sc
                End If
            Next
        Else
            For Each sc In dataClass.StairCasesList
                If Me.needview.Name = sc.Name Then
                    Return sc
                End If
            Next
        End If
        Return Nothing


    End Function
    ''' <summary>
    ''' Maps typeName to a display style in its own transaction, so the caller must not have ts
    ''' started. Any unlisted value, including "", gives hidden line. A failure is rolled back
    ''' silently.
    ''' </summary>
    Private Sub SetViewStyle(ts As Transaction, needview As Autodesk.Revit.DB.ViewSection)
        '变换视图样式

        Try
            ts.Start()
            If typeName = "着色" Then '"着色", "线框", "隐藏线", "一致的颜色", "真实", "光线追踪"
                needview.DisplayStyle = DisplayStyle.ShadingWithEdges
            ElseIf typeName = "线框" Then
                needview.DisplayStyle = DisplayStyle.Wireframe
            ElseIf typeName = "真实" Then
                needview.DisplayStyle = DisplayStyle.Realistic
            ElseIf typeName = "一致的颜色" Then
                needview.DisplayStyle = DisplayStyle.FlatColors
            Else

                needview.DisplayStyle = DisplayStyle.HLR '默认隐藏线

            End If

            ts.Commit()

        Catch ex As Exception
            ts.RollBack()
        End Try
    End Sub


    ''' <summary>
    ''' The name Revit shows for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function

End Class
