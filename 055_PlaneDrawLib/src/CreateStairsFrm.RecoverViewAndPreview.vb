' Rebuilds a staircase drawing view and wires the preview form to a Revit external event.
' RecoverView first unhides project-wide structural, opening and annotation elements in the target
' view. It then groups that view's stairs into one Staircases unit, works out which elements to
' keep, and permanently isolates them with the view's scale, detail and crop settings reapplied.
' The form's event handlers do no Revit work themselves: each one fills m_Handler with a command
' code in excute, a view name built from the focused tree node plus the "临时" suffix, and sometimes
' a typeName, then calls m_ExEvent.Raise.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Imports System.Data.OleDb
Imports CADIntoLibIxreVik
Imports CadLib
Imports CXSolidClass
Imports DataStructureLib
Imports FuncIxreVik
Imports GraphicsMathLib
Imports RevitCXConversionLib

Imports RevitLibIxreVik
Partial Public Class CreateStairsFrm
    Inherits System.Windows.Forms.Form

    Public Sub RecoverView(doc As Document, uidoc As UIDocument, node As TreeListNode, ByRef Viewpm As View, Optional IsCover As Boolean = False)
    valuePerTime = 100
    CurrentValue = 0
    If CreateList.Count > 0 Then
    ' Val is the share of the overall progress bar per entry in CreateList, so four entries give
    ' 25 per call; when CreateList is empty, Val keeps whatever value it last had.
    Val = 100 / CreateList.Count
    End If
    Dim nameV As String = "正在重置" & node.GetDisplayText(0)
    Pro.SetProgress(nameV, Pro.GetCurProgress + Val)
    uidoc.ActiveView = GetViewPlane(doc)
    Dim hideList As New List(Of ElementId)
    Dim ngList As List(Of String) = New List(Of String) From {"框架柱", "框架梁", "次梁", "连梁", "独立梁", "楼梯梁", "现浇板", "楼梯", "栏板", "栏杆", "门", "窗", "洞", "腰线", "挑檐天沟", "空调板", "雨篷"}
    Try

    ' Any failure while collecting ids abandons the rest of the collection, so the unhide step
    ' below may see only part of the list.
    For Each validname As String In ngList
    hideList.AddRange((From e In GetRevitElementClass.GetElementByClassName(doc, validname) Select e.Id).ToList())
    Next
    hideList.AddRange((From e In New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Grids) Select e.Id).ToList())
    hideList.AddRange((From e In New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Levels) Select e.Id).ToList())
    hideList.AddRange((From e In New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Dimensions) Select e.Id).ToList())
    Catch ex As Exception
    End Try


    Dim trans As New Transaction(doc, "eventhing")
    Try
    trans.Start()
    ' Each id is unhidden in its own call so one element that cannot be unhidden in this view does
    ' not stop the others.
    For Each id As ElementId In hideList
    Try
    Viewpm.UnhideElements(({id}).ToList())
    Catch ex As Exception
    End Try
    Next

    trans.Commit()
    Catch ex As Exception
    trans.RollBack()
    End Try
    Dim st As List(Of Element) = GetRevitElementClass.GetElementByClassName(doc, "楼梯", Viewpm)
    ' The message is informational only; execution continues and the stair unit is built from an
    ' empty list.
    If st.Count = 0 Then
    MsgBox("此视图未找到楼梯!", MsgBoxStyle.Information, "提示")
    End If
    Dim stunit As Staircases = GroupingAllStairsToOneBox(doc, st)
    stunit.Name = Viewpm.Name
    Me.StairCasesList.Add(stunit)
    DrawingList.Add(stunit.Name)
    Dim validNameList As List(Of String) = EleShow(node)
    Try
    ' Progress steps are 10, 20, 20 and 20 points of valuePerTime, reaching 70 before the final
    ' update jumps straight to 100.
    CurrentValue += valuePerTime / 10
    Pro.SetProgressCPT("正在修改剖面视图", CurrentValue)
    Dim BoundingBox_0 As BoundingBoxXYZ = stunit.GetCropedBox(doc, 0, 0.9842519685039369)
    Dim box As BoundingBoxXYZ = TransformBox(BoundingBox_0, 0, stunit)

    CurrentValue += valuePerTime / 10 * 2
    Pro.SetProgressCPT("正在隐藏构件", CurrentValue)
    ' Viewpm must be the active view from here on, because later collectors and GetViewSet work
    ' against it.
    uidoc.ActiveView = Viewpm
    Dim ElementIdList As New List(Of ElementId)
    ElementIdList.AddRange((From e In GetRevitElementClass.GetElementByClassName(doc, "窗", Viewpm) Select e.Id).ToList())
    ElementIdList.AddRange((From e In GetRevitElementClass.GetElementByClassName(doc, "门", Viewpm) Select e.Id).ToList())
    Dim wallGrid As List(Of Grid) = (From x In New FilteredElementCollector(doc, Viewpm.Id).OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid)) Select CType(x, Grid)).ToList
    Dim wallList As New List(Of ElementId)
    Try
    ' The same Transaction object is restarted with a new name; this needs the earlier transaction
    ' to have finished by commit or rollback.
    trans.Start("获取构件")
    wallList = GetViewSet(stunit, 0, validNameList, Viewpm)
    trans.Commit()
    Catch ex As Exception
    trans.RollBack()
    MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
    End Try


    FilterWall(doc, Viewpm, wallList, 0, validNameList, box, stunit)
    CurrentValue += valuePerTime / 10 * 2
    Pro.SetProgressCPT("正在重置视图标注", CurrentValue)
    CurrentValue += valuePerTime / 10 * 2
    Pro.SetProgressCPT("正在绘制填充区域和配置颜色", CurrentValue)
    Try
    trans.Start("设置构件")
    ' Levels are always kept visible. Dimensions are either deleted when IsCover is True, or kept
    ' alongside the isolated elements.
    wallList.AddRange((From e In New FilteredElementCollector(doc, Viewpm.Id).OfCategory(BuiltInCategory.OST_Levels) Select e.Id).ToList())
    Dim detaillist As List(Of ElementId) = (From e In New FilteredElementCollector(doc, Viewpm.Id).OfCategory(BuiltInCategory.OST_Dimensions) Select e.Id).ToList()
    If IsCover Then
    Try
    doc.Delete(detaillist)
    Catch ex As Exception
    End Try
    Else
    wallList.AddRange(detaillist)
    End If

    ' Isolating and then converting to permanent hides every element in the view that is not in
    ' wallList.
    Viewpm.IsolateElementsTemporary(wallList)
    Viewpm.ConvertTemporaryHideIsolateToPermanent()
    ' Parameters are looked up by display name and the first match is set. A non-integer scale
    ' text makes CType throw, which rolls back all view changes in this transaction.
    Viewpm.GetParameters("视图比例")(0).Set(CType(ScaleV.Text, Integer))
    Viewpm.GetParameters("详细程度")(0).Set(2)
    Viewpm.GetParameters("裁剪视图")(0).Set(1)
    Viewpm.GetParameters("裁剪区域可见")(0).Set(1)
    ViewTag(doc, stunit, Viewpm, True, 0)
    Dim cbsf As New CreateBuildFrm()
    cbsf.SetColorStyle(Viewpm)
    trans.Commit()
    Catch ex As Exception
    trans.RollBack()
    MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
    End Try

    Dim nameV2 As String = "正在更新" & node.GetDisplayText(0) & ")的生成结果"
    Pro.SetProgressCPT(nameV2, 100)
    CurrentValue = 100
    ShowMsgbox(stunit.ViewInf(0), Viewpm)
    Catch ex As Exception
    MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
    End Try
    End Sub
    ''' <summary>
    ''' Each room gets a tag created at the origin of drawingViewPlan and then moved by the vector
    ''' to the centre of the room's bounding box in the active view, which places the tag at that
    ''' centre. New tag ids are appended to tagList.
    ''' </summary>
    Public Shared Sub TagRoom(roomList As List(Of ElementId), ptransform As Transform, drawingViewPlan As View, doc As Document, ByRef tagList As List(Of ElementId))
    For Each rm As ElementId In roomList
    Dim room As Element = doc.GetElement(rm)
    Dim roomTag As RoomTag = doc.Create.NewRoomTag(New LinkElementId(rm), New UV(0, 0), drawingViewPlan.Id)
    ' get_BoundingBox returns Nothing for a room with no extent in the active view, and the next
    ' lines would then fail.
    Dim bo As BoundingBoxXYZ = doc.GetElement(rm).get_BoundingBox(doc.ActiveView)
    Dim newpoint As XYZ = ptransform.Inverse.OfPoint((bo.Min + bo.Max) / 2)
    ElementTransformUtils.MoveElement(doc, roomTag.Id, New XYZ((bo.Min.X + bo.Max.X) / 2, (bo.Min.Y + bo.Max.Y) / 2, (bo.Min.Z + bo.Max.Z) / 2))
    tagList.Add(roomTag.Id)

    Next
    End Sub
    ''' <summary>
    ''' Sets needview to the first section view whose name matches getStr exactly; when none
    ''' matches, needview keeps its incoming value.
    ''' </summary>
    Public Sub getNeedview(getStr As String, ByRef needview As ViewSection, doc As Document)
    Dim sections As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewSection)).ToElements()
    Dim sectionsV As IEnumerator(Of Element) = sections.GetEnumerator()
    Do While sectionsV.MoveNext()
    Dim section As Element = TryCast(sectionsV.Current, Element)
    If section.Name = getStr Then
    needview = CType(section, ViewSection)

    Exit Do
    End If
    Loop
    End Sub

    Private Sub PreviewBtn_Click(sender As System.Object, e As System.EventArgs) Handles PreviewBtn.Click
    ' Tag toggles between "in" and "out". Expanding shows the preview panel at width 1161 and asks
    ' the handler to run command 5; collapsing hides the panel and shrinks the form back to 282.
    If PreviewBtn.Tag = "in" Then
    PreviewBtn.Text = "预览>>"
    PreviewBtn.Tag = "out"
    SplitContainer2.Panel1Collapsed = False
    Me.Width = 1161
    Dim node As TreeListNode = DrawingS.FocusedNode
    ' Only a top-level node or its direct parent is used, so the view name always comes from a
    ' level-0 style node.
    If node.Level = 0 Then
    m_Handler.GetView = node.GetDisplayText(0) & "临时"
    m_Handler.Node = node
    Else
    m_Handler.GetView = node.ParentNode.GetDisplayText(0) & "临时"
    m_Handler.Node = node.ParentNode
    End If
    Try
    ' The Revit main window is activated before raising the event so the queued external command
    ' can be processed.
    Dim ptr = Autodesk.Windows.ComponentManager.ApplicationWindow
    SetActiveWindow(ptr)
    Catch ex As Exception
    MsgBox(ex.Message)
    End Try
    m_Handler.excute = 5
    m_ExEvent.Raise()
    Else
    PreviewBtn.Text = "<<预览"
    PreviewBtn.Tag = "in"
    SplitContainer2.Panel1Collapsed = True
    Me.Width = 282
    End If
    End Sub

    ''' <summary>
    ''' Sends command 0 with the chosen style text in typeName for the focused drawing's temporary
    ''' view; any exception from Raise is ignored.
    ''' </summary>
    Private Sub PicStyle_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles PicStyle.SelectedIndexChanged
    Dim TypeName As String = PicStyle.Text
    Dim pt = Autodesk.Windows.ComponentManager.ApplicationWindow
    SetActiveWindow(pt)
    If m_Handler IsNot Nothing Then
    m_Handler.excute = 0
    Dim Node As TreeListNode = DrawingS.FocusedNode
    If Node.Level = 0 Then
    m_Handler.GetView = Node.GetDisplayText(0) & "临时"
    Else
    m_Handler.GetView = Node.ParentNode.GetDisplayText(0) & "临时"
    End If
    m_Handler.typeName = TypeName
    Try
    m_ExEvent.Raise()
    Catch ex As Exception
    End Try
    End If
    End Sub

    ''' <summary>
    ''' On closing, command 7 is raised so the handler can act on the temporary views after the form
    ''' goes away.
    ''' </summary>
    Private Sub CreateStairPlanfrm_Closing(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    Dim pt = Autodesk.Windows.ComponentManager.ApplicationWindow
    SetActiveWindow(pt)

    If m_Handler IsNot Nothing Then

    m_Handler.excute = 7
    m_ExEvent.Raise()
    End If
    End Sub

    Private Sub RoomName_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RoomName.CheckedChanged
    ' typeName carries the checkbox state as the text "True" or "False", and command 2 is raised
    ' with it.
    Dim TypeName As String = RoomName.Checked.ToString
    Dim m_applicationWindow = Autodesk.Windows.ComponentManager.ApplicationWindow
    SetActiveWindow(m_applicationWindow)

    If m_Handler IsNot Nothing Then
    m_Handler.excute = 2
    Dim Node As TreeListNode = DrawingS.FocusedNode
    If Node.Level = 0 Then
    m_Handler.GetView = Node.GetDisplayText(0) & "临时"
    Else
    m_Handler.GetView = Node.ParentNode.GetDisplayText(0) & "临时"
    End If
    m_Handler.typeName = TypeName
    m_ExEvent.Raise()
    End If
    End Sub
    ''' <summary>
    ''' Returns the section view type named "楼梯剖图" if one exists. Otherwise it duplicates the first
    ''' section type under that name, which must happen inside an open transaction. If duplication
    ''' fails, it shows the error and returns Nothing.
    ''' </summary>
    Private Function GetRightView(doc As Document) As ViewFamilyType
    Dim vftusable As ViewFamilyType = Nothing

    Dim vftl As List(Of Element) = (From e As Element In New FilteredElementCollector(doc).OfClass(GetType(ViewFamilyType)).ToElements).ToList

    For Each vft As Element In vftl
    If CType(vft, ViewFamilyType).ViewFamily = ViewFamily.Section Then
    If CType(CType(vft, ViewFamilyType), Autodesk.Revit.DB.Element).Name = "楼梯剖图" Then
    vftusable = vft
    Exit For
    End If
    End If
    Next
    If vftusable Is Nothing Then
    For Each vft As Element In vftl
    Dim vftsf As ViewFamilyType = TryCast(CType(vft, Object), ViewFamilyType)
    If vftsf Is Nothing Then
    Continue For
    End If

    If vftsf.ViewFamily = ViewFamily.Section Then
    Try
    vftusable = CType(vftsf, ElementType).Duplicate("楼梯剖图")
    Catch ex As Exception
    MsgBox(ex.Message & ex.StackTrace)
    End Try

    Exit For
    End If

    Next

    End If
    Return vftusable
    End Function

    Private Sub DelFil(doc As Document, name As String)

    ' The collector is copied to a list before deleting so the enumeration is not disturbed. Every
    ' selection filter whose name contains the given text is removed.
    For Each ele As Element In (From e As Element In New FilteredElementCollector(doc).OfClass(GetType(SelectionFilterElement)).ToElements).ToList
    If ele.Name.Contains(name) Then
    doc.Delete(ele.Id)

    End If
    Next

    End Sub

    ''' <summary>
    ''' For each section whose name equals name exactly, any sheet that GetPic finds for that name
    ''' is deleted before the section view itself.
    ''' </summary>
    Private Sub DelSec(doc As Document, sections As List(Of Element), name As String)
    For Each ele As Element In (From e In sections Where e.Name = name).ToList
    Dim sheet1 As ViewSheet = Nothing
    GetPic(doc, ele.Name, sheet1)
    If sheet1 IsNot Nothing Then
    doc.Delete(sheet1.Id)
    End If
    doc.Delete(ele.Id)
    Next


    End Sub

End Class
