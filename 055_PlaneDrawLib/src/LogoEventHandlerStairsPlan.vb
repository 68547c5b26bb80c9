' Runs, inside Revit's API context, the action a stairs-plan dialog has asked for. The dialog
' fills the public fields and raises the external event, and Revit then calls Execute. Execute
' first applies the queued view renames, then branches on excute: set a display style, hide or
' show element groups, retag rooms, set the scale, build or promote temporary stair drawings, or
' delete drawings. Element ids come from dataClass.ViewInfDic, looked up by view name and then by
' category label. One Transaction object is restarted for every step, so each rename, edit or
' deletion commits or rolls back on its own.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitBeamLib
Imports RevitBuildComponetLib
Imports RevitStairCase.Frm
''' <summary>
''' Holds what the dialog chose for one run. The fields must be set before the event is raised,
''' because Execute only reads them.
''' </summary>
Public Class LogoEventHandlerStairsPlan
    Implements IExternalEventHandler
    ''' <summary>
    ''' Dialog that supplies ViewInfDic, DrawingList, CreateList and the checked tree nodes. Cases
    ''' 2, 5, 6, 7 and 10 read it without a null check, so it must be set before those actions run.
    ''' </summary>
    Public dataClass As CreateStairPlanfrm = Nothing
    Public uidoc As UIDocument = Nothing
    ''' <summary>
    ''' Name of the view that getNeedview looks up in cases 0, 2, 4 and 10, and in the preview
    ''' branch of case 5.
    ''' </summary>
    Public GetView As String = Nothing
    Public whichView As String = Nothing
    ''' <summary>
    ''' Selects the action: 0 style, 2 room tags, 4 scale, 5 build or preview, 6 hide or unhide, 7
    ''' delete drawings, 10 stair name labels. Any other value only applies the renames.
    ''' </summary>
    Public excute As Integer = 0
    Public needview As ViewPlan = Nothing
    ''' <summary>
    ''' Read only by case 6: True hides the elements and False unhides them.
    ''' </summary>
    Public ishide As Boolean = True
    ''' <summary>
    ''' Means something different in each action. It is a display style label for SetViewStyle, a
    ''' category label in case 6, a "False" flag in case 10, a room tag mode in case 2 and integer
    ''' text in case 4.
    ''' </summary>
    Public typeName As String = ""
    ''' <summary>
    ''' Tree node that case 5 passes to CreateView when it builds a new preview view.
    ''' </summary>
    Public Node As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
    ''' <summary>
    ''' In case 5, True promotes every checked drawing, and False builds or refreshes only the
    ''' preview view named by GetView.
    ''' </summary>
    Public OkClick As Boolean = False
    ''' <summary>
    ''' Views renamed in the dialog's tree, old name and new, in the order of the edits. A view is
    ''' renamed only here, in Revit's API context, before the action.
    ''' </summary>
    Public RenameViews As New List(Of KeyValuePair(Of String, String))

    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        Dim document As Document = app.ActiveUIDocument.Document
        Dim ts As New Transaction(document, "eventhing")
        For Each rename In RenameViews
            Try
                ' The transaction starts inside Try. A view that is not found or a name Revit
                ' refuses then rolls back only this rename, and the loop moves on to the next one.
                ts.Start()
                Dim renamed As ViewPlan = Nothing
                CreateBuildFrm.getNeedview(rename.Key, renamed, document)
                renamed.Name = rename.Value
                ts.Commit()
            Catch ex As Exception
                ts.RollBack()
                MsgBox(ex.Message, vbInformation, "提示")
            End Try
        Next
        ' Cleared so a later event does not apply the same renames again.
        RenameViews.Clear()
        Select Case excute
            Case 0
                Dim newview As ViewPlan = Nothing
                CreateBuildFrm.getNeedview(GetView, newview, document)
                SetViewStyle(ts, newview)
            Case 6
                Dim elist As New List(Of ElementId)
                ' An unknown label leaves elist empty, so the action ends before the progress
                ' window opens.
                GetELeIdList(typeName, elist, document, needview)
                If elist Is Nothing Or elist.Count = 0 Then
                    Exit Sub
                Else
                    Pro = New ProgressClass
                    Pro.frm.proClass = Pro
                    Pro.StartProgress("开始生成，请稍等...")
                    Pro.SetProgress("开始生成", 0)
                    Try
                        ts.Start()
                        ' Both branches use the same element list. Only the flag decides whether
                        ' it is hidden or shown.
                        If ishide = True Then
                            needview.HideElements(elist)
                        ElseIf ishide = False Then
                            needview.UnhideElements(elist)
                        End If
                        ts.Commit()
                        Pro.SetProgress("显隐成功", 100)
                    Catch ex As Exception
                        ts.RollBack()
                        MsgBox(ex.Message, vbInformation, "提示")
                    End Try
                    ' The progress window is closed whether or not the change was committed.
                    Pro.EndProgress()
                End If

            Case 10
                ' Case 10 looks the view up again and stores it in needview, so later actions see
                ' this view. typeName "False" hides the stair name elements and any other text
                ' unhides them. Errors are rolled back without a message.
                CreateBuildFrm.getNeedview(GetView, Me.needview, document)
                Try
                    Dim newList As New List(Of ElementId)
                    GetELeIdList("楼梯名称", newList, document, Me.needview)
                    ts.Start()
                    If typeName = "False" Then
                        Me.needview.HideElements(newList)
                    Else
                        Me.needview.UnhideElements(newList)
                    End If
                    ts.Commit()
                Catch ex As Exception
                    ts.RollBack()
                End Try
            Case 2
                CreateBuildFrm.getNeedview(GetView, Me.needview, document)
                Try
                ts.Start()
                ' Any failure is rolled back. Any typeName other than the three handled values commits
                ' an empty transaction.
                If typeName = "不显示房间名称" Then
                    needview.HideElements(New FilteredElementCollector(document, needview.Id).OfCategory(BuiltInCategory.OST_RoomTags).Select(Function(x) x.Id).ToList)
                ElseIf typeName = "显示房间名称-带面积" Then
                    If needview Is Nothing Then
                        ts.RollBack()
                        Exit Sub
                    End If
                    ' Needs both a ViewInfDic entry for this view name and a "房间" key. A missing
                    ' key throws, and the catch below rolls back.
                    Dim listRooms As List(Of ElementId) = dataClass.ViewInfDic(needview.Name)("房间")
                    ' The view's existing room tags are deleted first, so tagging again does not
                    ' leave two tags on a room.
                    Dim delRooms = New FilteredElementCollector(document, needview.Id).OfCategory(BuiltInCategory.OST_RoomTags).Select(Function(x) x.Id).ToList
                    If delRooms.Count > 0 Then
                        document.Delete(delRooms)
                    End If
                    PlanDrawPublicClass.TagRoom(listRooms, needview, document, dataClass.ViewInfDic(needview.Name)("房间名称"), "显示房间名称-带面积")
                ElseIf typeName = "显示房间名称-不带面积" Then
                    If needview Is Nothing Then
                        ts.RollBack()
                        Exit Sub
                    End If
                    Dim listRooms As List(Of ElementId) = dataClass.ViewInfDic(needview.Name)("房间")
                    Dim delRooms = New FilteredElementCollector(document, needview.Id).OfCategory(BuiltInCategory.OST_RoomTags).Select(Function(x) x.Id).ToList
                    If delRooms.Count > 0 Then
                        document.Delete(delRooms)
                    End If
                    PlanDrawPublicClass.TagRoom(listRooms, needview, document, dataClass.ViewInfDic(needview.Name)("房间名称"), "显示房间名称-不带面积")
                End If
                ts.Commit()
                Catch ex As Exception
                    ts.RollBack()
                End Try
            Case 4
                CreateBuildFrm.getNeedview(GetView, Me.needview, document)
                Try
                    ts.Start()
                    ' Sets the first parameter named "视图比例" from the text; for example, "100"
                    ' stores 100. Text that is not a number makes CInt throw, and the change is
                    ' rolled back.
                    Me.needview.GetParameters("视图比例")(0).Set(CInt(typeName))
                    ts.Commit()
                Catch ex As Exception
                    ts.RollBack()
                End Try
            Case 5
                Pro = New ProgressClass
                Pro.frm.proClass = Pro
                Pro.StartProgress("开始生成，请稍等...")
                ' Saved before any view is activated, so the view that was active at the start can
                ' be found again at the end.
                Dim viewID As ElementId = uidoc.ActiveView.Id
                If OkClick Then
                    For Each item In dataClass.DrawingS.GetAllCheckedNodes
                        If item.Level = 1 Then
                            ' Level-1 nodes are stairs under a parent node. For example, parent
                            ' text "A" and node text "楼梯1" give "A 1临时".
                            Dim ViewName As String = item.ParentNode.GetDisplayText(0) + " " + item.GetDisplayText(0).Replace("楼梯", "") & "临时"
                            ' Only names listed in CreateList are built again and restyled. A view
                            ' that fails to build is skipped, with no sheet and no removal from
                            ' DrawingList.
                            If dataClass.CreateList IsNot Nothing AndAlso dataClass.CreateList.Contains(ViewName) Then
                                Me.needview = Me.dataClass.CreateView(document, uidoc, ViewName, item)
                                If needview Is Nothing Then
                                    Continue For
                                End If
                                SetViewStyle(ts, Me.needview)

                            End If
                            ' When isCreate is set, a sheet is made for the temporary view. A
                            ' failure is shown in a message, and the loop goes on.
                            If dataClass.isCreate Then
                                Try
                                    Dim cps As ViewPlan = Nothing
                                    CreateBuildFrm.getNeedview(ViewName, cps, document)
                                    CreateStairsFrm.CreateViewSheet(document, cps)
                                    Dim sheetPrompt As New PromptFrm
                                    sheetPrompt.Show()
                                    sheetPrompt.Close()
                                Catch ex As Exception
                                    MsgBox(ex.Message + ex.StackTrace, vbInformation, "提示")
                                End Try
                            End If
                            ' Taking the name out of DrawingList lets the next loop promote this
                            ' view. The names still in the list are the unchecked drawings, which
                            ' are deleted further down.
                            dataClass.DrawingList.Remove(ViewName)
                        End If
                    Next
                    ' Gathers every plan view whose name contains both "临时" and "楼梯".
                    Dim piclist = New FilteredElementCollector(document).OfClass(GetType(ViewPlan)).OfCategory(BuiltInCategory.OST_Views).Where(Function(x) x.Name.Contains("临时") AndAlso x.Name.Contains("楼梯")).ToList
                    For Each item In piclist
                        If dataClass.DrawingList.Contains(item.Name) Then Continue For
                        Dim view As ViewPlan = Nothing
                        Dim olepihure As ViewSheet = Nothing
                        Dim ObjStair As ViewSheet = Nothing
                        ' Finds the drawing that has the name without "临时". For example, "A 1临时"
                        ' gives "A 1".
                        CreateBuildFrm.getNeedview(item.Name.Replace("临时", ""), view, document)
                        CreateStairsFrm.GetPic(document, item.Name.Replace("临时", ""), olepihure)
                        CreateStairsFrm.GetPic(document, item.Name, ObjStair)
                        Try
                            ts.Start()

                            ' The old view and sheet are deleted, then the temporary ones are
                            ' renamed to the freed names. All of this happens in one transaction,
                            ' so a failure leaves the old pair unchanged.
                            If olepihure IsNot Nothing Then
                                document.Delete(olepihure.Id)
                            End If
                            If view IsNot Nothing Then
                                document.Delete(view.Id)
                            End If
                            item.Name = item.Name.Replace("临时", "")
                            If ObjStair IsNot Nothing Then
                                ObjStair.Name = ObjStair.Name.Replace("临时", "")
                            End If
                            ts.Commit()
                        Catch ex As Exception
                            ts.RollBack()
                            MsgBox(ex.Message + ex.StackTrace, vbInformation, "提示")
                        End Try
                    Next
                    ' Deletes the view and sheet of each drawing left in DrawingList. Before each
                    ' deletion, the active view is switched to the plan from GetViewPlane, so the
                    ' view being deleted is not the one open.
                    For Each stairName In dataClass.DrawingList
                        uidoc.ActiveView = CreateStairsFrm.GetViewPlane(document)
                        Dim olepihure As ViewSheet = Nothing
                        Dim view As ViewPlan = Nothing
                        CreateBuildFrm.getNeedview(stairName, view, document)
                        CreateStairsFrm.GetPic(document, stairName, olepihure)
                        Try
                            ts.Start()

                            If olepihure IsNot Nothing Then
                                document.Delete(olepihure.Id)
                            End If
                            If view IsNot Nothing Then
                                document.Delete(view.Id)
                            End If
                            ts.Commit()
                        Catch ex As Exception
                            ts.RollBack()
                        End Try
                    Next
                    Dim prmt As New PromptFrm
                    If PromptFrm.IsShow Then
                        ' For each component gap recorded in DrawingEleDic, a line is added only
                        ' when the key without "临时" matches a checked stair. The name built below
                        ' has no "临时", so the two can be compared.
                        For Each item In dataClass.DrawingEleDic
                            Dim isshow As Boolean = False
                            For Each item1 In dataClass.DrawingS.GetAllCheckedNodes
                                If item1.Level = 1 Then
                                    Dim ViewName As String = item1.ParentNode.GetDisplayText(0) + " " + item1.GetDisplayText(0).Replace("楼梯", "")
                                    If ViewName = item.Key.Replace("临时", "") Then
                                        isshow = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If Not isshow Then Continue For
                            ' "Label1", the label's default text, marks that no line has been
                            ' added yet. The first message replaces it and later ones are appended
                            ' on new lines, with all spaces removed.
                            If prmt.Label1.Text = "Label1" Then
                                prmt.Label1.Text = (item.Key.Replace("临时", "") + "视图中缺少" + item.Value + "构件。").Replace(" ", "")
                            Else
                                prmt.Label1.Text = prmt.Label1.Text + ControlChars.NewLine + (item.Key.Replace("临时", "") + "视图中缺少" + item.Value + "构件。").Replace(" ", "")
                            End If
                        Next
                        dataClass.Close()
                        ' The dialog closes first, and the prompt appears only if at least one
                        ' line was added.
                        If prmt.Label1.Text <> "Label1" Then
                            prmt.ShowDialog()
                        End If
                    Else
                        dataClass.Close()
                    End If
                Else
                    ' An existing drawing is only restyled. Otherwise a new view is built from
                    ' Node, and the old PreviewControl is disposed before a new one is put in its
                    ' place.
                    If dataClass.DrawingList.Contains(GetView) Then
                        CreateBuildFrm.getNeedview(GetView, needview, document)
                        SetViewStyle(ts, needview)
                        If dataClass.ElementHost1.Child IsNot Nothing Then
                            DirectCast(dataClass.ElementHost1.Child, PreviewControl).Dispose()
                            dataClass.ElementHost1.Child = New PreviewControl(document, needview.Id)
                        Else
                            dataClass.ElementHost1.Child = New PreviewControl(document, needview.Id)
                        End If
                    Else
                        needview = dataClass.CreateView(document, uidoc, GetView, Node)
                        ' If the view cannot be built, the progress window is closed and the
                        ' method returns before the open-view step.
                        If needview Is Nothing Then
                            Pro.EndProgress()
                            Exit Sub
                        End If
                        SetViewStyle(ts, needview)
                        If dataClass.ElementHost1.Child IsNot Nothing Then
                            DirectCast(dataClass.ElementHost1.Child, PreviewControl).Dispose()
                            dataClass.ElementHost1.Child = New PreviewControl(document, needview.Id)
                        Else
                            dataClass.ElementHost1.Child = New PreviewControl(document, needview.Id)
                        End If
                    End If
                End If
                Dim views = DirectCast(uidoc.GetOpenUIViews, List(Of UIView))
                If views.Count > 1 Then
                    For Each item In views
                        If item.ViewId = viewID Then
                            views.Remove(item)
                            Exit For
                        End If
                    Next
                End If
                Pro.EndProgress()
            Case 7
                ' The active view is switched away before deleting. Then every drawing in
                ' DrawingList loses its view and sheet, and the dialog is closed.
                uidoc.ActiveView = CreateStairsFrm.GetViewPlane(document)
                For Each stairName In dataClass.DrawingList
                    Dim view As ViewPlan = Nothing
                    Dim olepihure As ViewSheet = Nothing
                    CreateBuildFrm.getNeedview(stairName, view, document)
                    CreateStairsFrm.GetPic(document, stairName, olepihure)
                    Try
                        ts.Start()

                        If olepihure IsNot Nothing Then
                            document.Delete(olepihure.Id)
                        End If
                        If view IsNot Nothing Then
                            document.Delete(view.Id)
                        End If
                        ts.Commit()
                    Catch ex As Exception
                        ts.RollBack()
                    End Try
                Next
                dataClass.Close()
        End Select
    End Sub
    ''' <summary>
    ''' Fills needList from ViewInfDic for the given view. A label in elementNames replaces needList
    ''' with the stored list itself. The composite labels append one or two stored lists, and any
    ''' other label leaves the list as it was. A missing view name or key throws.
    ''' </summary>
    Private Sub GetELeIdList(ByVal typeName As String, ByRef needList As List(Of ElementId), ByVal doc As Document, ByVal needview As View)
        Dim elementNames() As String = {"框架柱", "构造柱", "砌体柱", "框架梁", "次梁", "独立梁", "连梁", "楼梯梁", "楼梯", "栏板", "栏杆", "幕墙", "间壁墙", "门", "窗", "洞", "飘窗", "空调板", "雨篷", "台阶", "挑檐天沟"}

        If elementNames.Contains(typeName) Then
            needList = dataClass.ViewInfDic(needview.Name)(typeName)
        ElseIf typeName = "砼墙" Then
            needList.AddRange(dataClass.ViewInfDic(needview.Name)("砼内墙"))
            needList.AddRange(dataClass.ViewInfDic(needview.Name)("砼外墙"))
        ElseIf typeName = "楼板" Then
            needList.AddRange(dataClass.ViewInfDic(needview.Name)("现浇板"))
        ElseIf typeName = "房间" Then
            needList.AddRange(dataClass.ViewInfDic(needview.Name)("房间"))
        ElseIf typeName = "砌体墙" Then
            needList.AddRange(dataClass.ViewInfDic(needview.Name)("砌体外墙"))
            needList.AddRange(dataClass.ViewInfDic(needview.Name)("砌体内墙"))
        ElseIf typeName = "楼梯名称" Then
            needList.AddRange(dataClass.ViewInfDic(needview.Name)("楼梯名称"))
        End If
    End Sub
    ''' <summary>
    ''' 视图样式
    ''' </summary>
    Private Sub SetViewStyle(ts As Transaction, needview As ViewPlan)
        ' Starts its own transaction, so the caller must not have ts open. Any typeName outside
        ' the four labels, including an empty one, gives DisplayStyle.HLR.
        Try
            ts.Start()
            If typeName = "着色" Then
                needview.DisplayStyle = DisplayStyle.ShadingWithEdges
            ElseIf typeName = "线框" Then
                needview.DisplayStyle = DisplayStyle.Wireframe
            ElseIf typeName = "真实" Then
                needview.DisplayStyle = DisplayStyle.Realistic
            ElseIf typeName = "一致的颜色" Then
                needview.DisplayStyle = DisplayStyle.FlatColors
            Else
                needview.DisplayStyle = DisplayStyle.HLR
            End If
            ts.Commit()
        Catch ex As Exception
            ts.RollBack()
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first entry in StairCasesList whose Name equals needview's name, or Nothing when
    ''' none matches.
    ''' </summary>
    Private Function GetRightSc(ByVal ViewName As String) As CreateStairsFrm.Staircases
        For Each item In dataClass.StairCasesList
            If item.Name = needview.Name Then
                Return item
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the fixed label Revit uses for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function
End Class
