' Runs Revit model actions for a dialog through an external event, so that they execute in a valid
' API context. The caller fills the public fields, chiefly `excute` as the action selector plus
' `GetView`, `typeName`, `Node`, `NodeList` and `ishide` as arguments, before the event is raised.
' `Execute` then does one of these: sets a view's display style; hides or unhides element groups;
' batch-creates views and sheets with a progress bar; sets a scale parameter; refreshes a preview;
' or deletes generated views with their sheets. `InsOfView` records give per-view element ids,
' which narrow the hide/unhide selection for doors, windows, openings and walls.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraTreeList.Nodes
Imports Autodesk.Revit.DB.Architecture
Imports System.Object
Imports System.Data.OleDb
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports RevitLibIxreVik

''' <summary>
''' Fields work as the arguments of the next `Execute` call, which only reads them, so they must be
''' assigned before the event is raised.
''' </summary>
Public Class LogoEventHandlerLM
    Implements IExternalEventHandler
    ''' <summary>
    ''' Shared across all handler instances; holds names of views that become sheets in batch
    ''' generation and is cleared when that run ends.
    ''' </summary>
    Public Shared SheetList As New List(Of String)
    Public Shared viewList As New List(Of String)
    Public dataClass As SelectLM = Nothing
    Public uidoc As UIDocument = Nothing
    Public doc As Document = Nothing
    Public GetView As String = Nothing
    Public whichView As String = Nothing
    ''' <summary>
    ''' Selects the branch in `Execute`; values 1 and 2 do nothing, and values outside the listed
    ''' cases run nothing.
    ''' </summary>
    Public excute As Integer = 0
    ''' <summary>
    ''' Current section view, normally resolved from a name by `SelectLM.getNeedview`; `GetStyle`
    ''' and `GetELeIdList` act on it, so it must be set first.
    ''' </summary>
    Public needview As Autodesk.Revit.DB.ViewSection = Nothing
    Public ishide As Boolean = True
    ''' <summary>
    ''' Carries a display-style name for action 0, an element group name for action 6, and a numeric
    ''' scale text for action 4.
    ''' </summary>
    Public typeName As String = ""
    Public Node As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
    Public NodeList As New List(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
    ''' <summary>
    ''' Per-view id lists consulted by `GetELeIdList`; an entry is matched by comparing `viewname`
    ''' with `needview.Name`.
    ''' </summary>
    Public InsAndView As New List(Of InsOfView)

    Public Sub Execute(ByVal app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        Dim doc As Autodesk.Revit.DB.Document = app.ActiveUIDocument.Document
        ' One transaction object per call, started only around steps that change the model.
        Dim t As New Transaction(doc, "eventhing")
        Select Case excute
            Case 0
                SelectLM.getNeedview(GetView, needview, doc)
                t.Start()
                Me.GetStyle(typeName)
                t.Commit()
            Case 6
                ' Hiding or unhiding applies only when the target view is the one on screen;
                ' otherwise the call returns without changes.
                If Not needview.Name = doc.ActiveView.Name Then Exit Sub
                Dim needList As New List(Of ElementId)
                Me.GetELeIdList(typeName, needList, doc)
                ' Returns before starting the transaction when there is nothing to hide, so no
                ' empty transaction is committed.
                If needList Is Nothing Or needList.Count = 0 Then Exit Sub
                t.Start()
                If ishide Then
                    needview.HideElements(needList)
                ElseIf Not ishide Then
                    needview.UnhideElements(needList)
                End If
                t.Commit()
            Case 1

            Case 2

            Case 3
                ' Batch generation: each checked node yields a view, and progress grows by 100
                ' divided by the node count, e.g. four nodes add 25 each.
                PublishModule.Pro = New ProgressClass
                PublishModule.Pro.frm.proClass = PublishModule.Pro
                PublishModule.Pro.StartProgress("开始生成，请稍等...")
                For Each node1 As TreeListNode In NodeList
                    dataClass.CreateView(doc, uidoc, GetView, node1)
                    dataClass.allValue += 1 / NodeList.Count * 100
                Next
                Dim NameProgress As String = "正在生成图纸"
                PublishModule.Pro.SetProgress(NameProgress, PublishModule.Pro.GetCurProgress + PublishModule.Val)
                ' Sheets are made only when the dialog requests creation, one per name in
                ' `SheetList`, with the dialog's cover option.
                If dataClass.isCreate = True Then
                    For Each str1 In SheetList
                        Dim View As ViewSection = Nothing
                        SelectLM.getNeedview(str1, View, doc)
                        dataClass.CreateViewSheet(View, dataClass.isCover)
                    Next
                End If
                ' Generated views not chosen for sheets are deleted, each in its own start/commit.
                For Each view As String In SelectLM.DrawingList
                    If Not SheetList.Contains(view) Then
                        SelectLM.getNeedview(view, needview, doc)
                        t.Start()
                        doc.Delete(needview.Id)
                        t.Commit()
                    End If
                Next
                SheetList.Clear()
                PublishModule.Pro.SetProgress("生成完成", 100)
                PublishModule.Pro.EndProgress()
                Me.dataClass.Close()
            Case 4
                SelectLM.getNeedview(GetView, needview, doc)
                t.Start()
                Try
                    ' The first parameter named 视图比例 receives `typeName` converted by `CInt`; a
                    ' non-numeric text or a missing parameter throws, and the catch rolls back and
                    ' rethrows.
                    Dim num As Parameter = needview.GetParameters("视图比例")(0)
                    num.Set(CInt(typeName))
                    t.Commit()
                Catch
                    If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
                    Throw
                Finally
                    t.Dispose()
                End Try
            Case 5
                PublishModule.Pro = New ProgressClass
                PublishModule.Pro.frm.proClass = PublishModule.Pro
                PublishModule.Pro.StartProgress("开始生成，请稍等...")
                ' With a non-empty creation list, only checked nodes whose first column value is
                ' in that list get views; otherwise the branch below handles a single preview.
                If dataClass.CreateList.Count > 0 Then
                    For Each node1 As TreeListNode In dataClass.DrawingS.GetAllCheckedNodes
                        If dataClass.CreateList.Contains(node1.GetValue(0)) Then
                            dataClass.CreateView(doc, uidoc, GetView, node1)
                        End If
                    Next
                    Me.dataClass.Close()
                Else
                    ' For an existing drawing the old preview control is disposed before a new one
                    ' is bound to the view id.
                    If SelectLM.DrawingList.Contains(GetView) Then
                        Call SelectLM.getNeedview(GetView, needview, doc)
                        If Not dataClass.ElementHost1.Child Is Nothing Then
                            Dim previewControl1 As PreviewControl = dataClass.ElementHost1.Child
                            previewControl1.Dispose()
                            dataClass.ElementHost1.Child = New PreviewControl(doc, needview.Id)
                        Else
                            dataClass.ElementHost1.Child = New PreviewControl(doc, needview.Id)
                        End If
                    Else
                        ' Otherwise the view is created from `Node` first, with progress forced to
                        ' 100, and the new view is previewed.
                        dataClass.allValue = 100
                        needview = dataClass.CreateView(doc, uidoc, GetView, Node)
                        dataClass.TypeChange()
                        If Not dataClass.ElementHost1.Child Is Nothing Then
                            Dim previewControl1 As PreviewControl = dataClass.ElementHost1.Child
                            previewControl1.Dispose()
                            dataClass.ElementHost1.Child = New PreviewControl(doc, needview.Id)
                        Else
                            dataClass.ElementHost1.Child = New PreviewControl(doc, needview.Id)
                        End If
                    End If
                End If
                PublishModule.Pro.EndProgress()
            Case 7
                Dim needpic As Autodesk.Revit.DB.ViewSheet = Nothing
                ' Another plan view is activated first, so the views being deleted are not the one
                ' on screen.
                If Not SelectLM.DrawingList.Count = 0 Then
                    uidoc.ActiveView = PlaneDrawLib.MethodPublicClass.GetViewPlane(doc, Nothing)
                End If

                For Each str As String In SelectLM.DrawingList
                    SelectLM.getNeedview(str, needview, doc)
                    ' Reset per name so that a sheet found for an earlier name is not deleted
                    ' again.
                    needpic = Nothing
                    Me.GetPic(str, needpic)
                    t.Start()
                    If Not needpic Is Nothing Then
                        doc.Delete(needpic.Id)
                    End If
                    doc.Delete(needview.Id)
                    t.Commit()
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Scans every sheet in the field `doc` and keeps the last one whose name equals `viewname`;
    ''' with no match `needpic` stays as passed in.
    ''' </summary>
    Private Sub GetPic(ByVal viewname As String, ByRef needpic As Autodesk.Revit.DB.ViewSheet)
        Dim elist As List(Of Autodesk.Revit.DB.Element) = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.ViewSheet)).ToList
        For Each e1 In elist
            If e1.Name = viewname Then
                needpic = e1
            End If
        Next
    End Sub

    '获取图元的list
    Private Sub GetELeIdList(ByVal typeName As String, ByRef needList As List(Of ElementId), ByVal doc As Document)
        ' Groups in this list are taken whole, with all ids of the class regardless of view; the
        ' later groups are filtered by the view's `InsOfView` lists.
        Dim elist As String() = {"框架柱", "墙柱", "梁侧装饰", "框架梁", "次梁", "独立梁", "连梁", "楼梯", "间壁墙", "栏板", "栏杆", "幕墙", "飘窗", "窗台", "空调板", "雨蓬", "坡道", "台阶", "散水", "腰线", "挑檐天沟"}
        ' Starts as an empty record, so if no entry matches the current view, the filtered
        ' branches add nothing.
        Dim ins As New InsOfView
        For Each in1 As InsOfView In InsAndView
            If in1.viewname = needview.Name Then
                ins = in1
            End If
        Next
        If elist.Contains(typeName) Then
            needList = GetRevitElementClass.GetElementIdByClassName(doc, typeName).ToList
        ElseIf typeName = "门" Then
            Dim aList As List(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(doc, typeName).ToList
            For Each door1 As ElementId In aList
                If ins.doorlist.Contains(door1) Then
                    needList.Add(door1)
                End If
            Next
        ElseIf typeName = "窗" Then
            Dim aList As List(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(doc, typeName).ToList
            For Each door1 As ElementId In aList
                If ins.winlist.Contains(door1) Then
                    needList.Add(door1)
                End If
            Next
        ElseIf typeName = "洞" Then
            Dim aList As List(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(doc, typeName).ToList
            For Each Op1 As ElementId In aList
                If ins.openlist.Contains(Op1) Then
                    needList.Add(Op1)
                End If
            Next
        ElseIf typeName = "砌体墙" Then
            ' Masonry and concrete walls each merge two class names before filtering against the
            ' view's wall list.
            Dim aList As List(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(doc, "砌体外墙").ToList
            aList.AddRange(GetRevitElementClass.GetElementIdByClassName(doc, "砌体内墙").ToList)
            For Each Wall1 As ElementId In aList
                If ins.walllist.Contains(Wall1) Then
                    needList.Add(Wall1)
                End If
            Next
        ElseIf typeName = "砼墙" Then
            Dim aList As List(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(doc, "砼内墙").ToList
            aList.AddRange(GetRevitElementClass.GetElementIdByClassName(doc, "砼外墙").ToList)
            For Each Wall1 As ElementId In aList
                If ins.walllist.Contains(Wall1) Then
                    needList.Add(Wall1)
                End If
            Next
        ElseIf typeName = "外墙面" Then
            Dim aList As List(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(doc, "外墙面").ToList
            For Each Wall1 As ElementId In aList
                If ins.owalllist.Contains(Wall1) Then
                    needList.Add(Wall1)
                End If
            Next
        End If
    End Sub

    '获取模型显示的样式
    Private Sub GetStyle(ByVal typeName As String)
        ' Maps a style name to a Revit display style; an unrecognised name leaves the style
        ' unchanged. The caller must already have a transaction started.
        Select Case typeName
            Case "线框"
                needview.DisplayStyle = DisplayStyle.Wireframe
            Case "隐藏线"
                needview.DisplayStyle = DisplayStyle.HLR
            Case "着色"
                needview.DisplayStyle = DisplayStyle.ShadingWithEdges
            Case "一致的颜色"
                needview.DisplayStyle = DisplayStyle.FlatColors
            Case "真实"
                needview.DisplayStyle = DisplayStyle.Realistic
        End Select
    End Sub

    ''' <summary>
    ''' Fixed name that Revit uses to identify this handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function
End Class

''' <summary>
''' Holds the element ids found in one view named `viewname`; all lists start empty, so a fresh
''' record filters everything out.
''' </summary>
Public Class InsOfView
    Public viewname As String
    Public doorlist As New List(Of ElementId)  '视图内门的id
    Public winlist As New List(Of ElementId)  '视图内窗的id
    Public openlist As New List(Of ElementId)  '视图内洞的id
    Public walllist As New List(Of ElementId)  '视图内墙的id
    Public owalllist As New List(Of ElementId)  '视图内外墙面的id

End Class
