' Sets up the active Revit view for the selected node when raised as an external event, or, when
' close is True, unpins every element the box query returns. The caller fills the public fields
' first: the node name, the element lists keyed by node name, and the show and pin lists. Execute
' then commits view settings, category visibility and plan view range in one transaction. A second
' transaction applies slab and wall transparency, hides or shows each node's elements, and sets
' pinning.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik

''' <summary>
''' 选择构件类型，设置构件可视性
''' </summary>
Public Class SetTheView
    Implements IExternalEventHandler

    ''' <summary>
    ''' m_SelNode picks the view range and transparency branches; m_Pinned and m_ShowElem hold node
    ''' names whose elements are left unpinned or shown.
    ''' </summary>
    Public m_SelNode As String = "", m_Pinned As New List(Of String), m_ShowElem As New List(Of String)
    ''' <summary>
    ''' m_AllElem maps each node name to a List(Of Element); every name in m_AllNodeStr, plus the
    ''' slab and wall keys read below, must be a key, since a missing key throws.
    ''' </summary>
    Public m_AllElem As New Collection, m_AllNodeStr As New List(Of String)
    ''' <summary>
    ''' close is read on each Execute: True skips all view setup and only unpins elements.
    ''' </summary>
    Public doc As Document, close As Boolean = False
    '主程序
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        doc = app.ActiveUIDocument.Document
        Dim view As View = app.ActiveUIDocument.ActiveView
        If close = False Then
            Dim f As New Transaction(doc, "SetView")
            f.Start()
            ' Resets a fixed set of view parameters, addressed by numeric built-in ids, before the
            ' node-specific changes.
            view.Parameter(CType(-1005199, BuiltInParameter)).Set(New ElementId(-1))
            view.Parameter(CType(-1005090, BuiltInParameter)).Set(0)
            view.Parameter(CType(-1012103, BuiltInParameter)).Set(New ElementId(-1))
            view.Parameter(CType(-1005163, BuiltInParameter)).Set(4095)
            ' One parameter gets 2 for this node name and 3 for every other node.
            If m_SelNode = "砌体拉结筋" Then
                view.Parameter(CType(-1011002, BuiltInParameter)).Set(2)
            Else
                view.Parameter(CType(-1011002, BuiltInParameter)).Set(3)
            End If
            ' Category hiding is turned off and every view filter made visible, so earlier hiding
            ' does not mask the elements shown below.
            view.AreModelCategoriesHidden = False
            For Each id As ElementId In view.GetFilters()
                view.SetFilterVisibility(id, True)
            Next
            view.DisplayStyle = DisplayStyle.ShadingWithEdges
            Dim viewpan As ViewPlan = TryCast(view, ViewPlan)
            ' Only plan views have a view range; other view types skip to category visibility.
            If viewpan IsNot Nothing Then
                Dim lev As Level = doc.GetElement(viewpan.GenLevel.Id)
                Dim zzz As Double = RevitFloorClass.GetFloorLevelHeight(doc, lev)
                Dim vr As PlanViewRange = viewpan.GetViewRange()
                ' The nodes listed here get a fixed top and cut offset. Every other node offsets
                ' from the floor height, e.g. zzz = 3.0 gives 12.84251968503937 above the
                ' generating level.
                Select Case m_SelNode
                    Case "房间", "楼地面", "内墙面", "外墙面", "墙裙", "门", "窗", "洞", "飘窗", "转角飘窗", "门联窗", "壁龛"
                        vr.SetLevelId(PlanViewPlane.TopClipPlane, viewpan.GenLevel.Id)
                        vr.SetOffset(PlanViewPlane.TopClipPlane, 6.889763779527558)
                        vr.SetLevelId(PlanViewPlane.CutPlane, viewpan.GenLevel.Id)
                        vr.SetOffset(PlanViewPlane.CutPlane, 6.889763779527558)
                    Case Else
                        vr.SetLevelId(PlanViewPlane.TopClipPlane, viewpan.GenLevel.Id)
                        vr.SetOffset(PlanViewPlane.TopClipPlane, zzz + 9.84251968503937)
                        vr.SetLevelId(PlanViewPlane.CutPlane, viewpan.GenLevel.Id)
                        vr.SetOffset(PlanViewPlane.CutPlane, zzz + 9.84251968503937)
                End Select
                ' Bottom and view depth always sit at the same offset below the generating level,
                ' whichever branch ran.
                vr.SetLevelId(PlanViewPlane.BottomClipPlane, viewpan.GenLevel.Id)
                vr.SetOffset(PlanViewPlane.BottomClipPlane, -9.84251968503937)
                vr.SetLevelId(PlanViewPlane.ViewDepthPlane, viewpan.GenLevel.Id)
                vr.SetOffset(PlanViewPlane.ViewDepthPlane, -9.84251968503937)
                ' Changes to vr only reach the view through this call.
                viewpan.SetViewRange(vr)
            End If
            SetVisibility()
            f.Commit()
            ' The same transaction object runs a second time, so the overrides below commit
            ' separately from the view settings above.
            f.Start()
            SetFloorTM()
            SetWallTM()
            ShowElem()
            Pinned()
            ' With pinned selection off, elements pinned by Pinned() cannot be picked in the UI,
            ' so only nodes listed in m_Pinned stay selectable.
            Dim g As SelectionUIOptions = SelectionUIOptions.GetSelectionUIOptions()
            g.SelectPinned = False
            f.Commit()
        Else
            Dim e As New Transaction(doc, "SetView")
            e.Start()
            ' The box spans the full Int32 range on each axis, so the query is meant to cover the
            ' whole model.
            Dim L As XYZ = New XYZ(-2147483648, -2147483648, -2147483648)
            Dim H As XYZ = New XYZ(2147483647, 2147483647, 2147483647)
            Dim outline As BoundingBoxXYZ = New BoundingBoxXYZ
            outline.Min = L
            outline.Max = H
            Dim allElemId As List(Of Element) = RevitIntersectClass.GetElementByBox(doc, outline).ToList()
            For Each ele As Element In allElemId
                If ele.IsValidObject = False Then Continue For
                ' An element whose pin cannot be changed is skipped silently, and the loop goes
                ' on.
                Try
                    ele.Pinned = False
                Catch ex As Exception
                End Try
            Next
            e.Commit()
        End If
    End Sub
    ''' <summary>
    ''' 修改楼板板透明度
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFloorTM()
        Dim tmElemList As New List(Of Element)
        ' The slab elements come from a fixed key and are indexed as a list.
        tmElemList.AddRange(m_AllElem("现浇板"))
        ' Transparency stays 0 (opaque) for unlisted nodes, which also clears any earlier
        ' override: 60 for the first group and 1 for the beam group.
        Dim tm As Integer = 0
        Select Case m_SelNode
            Case "天棚", "板加腋", "柱帽"
                tm = 60
            Case "框架梁", "次梁", "独立梁", "连梁", "暗梁", "楼梯梁", "梁加腋"
                tm = 1
        End Select
        For Each M As Element In tmElemList
            If M.IsValidObject = False Then Continue For
            ' Reading the current overrides first keeps the element's other override settings and
            ' changes only surface transparency.
            Dim view As OverrideGraphicSettings = doc.ActiveView.GetElementOverrides(M.Id)
            view.SetSurfaceTransparency(tm)
            doc.ActiveView.SetElementOverrides(M.Id, view)
        Next
    End Sub
    ''' <summary>
    ''' 修改墙体透明度
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetWallTM()
        Dim tmElemList As New List(Of Element)
        tmElemList.AddRange(m_AllElem("砌体外墙"))
        tmElemList.AddRange(m_AllElem("砌体内墙"))

        ' Walls default to 0. Openings such as doors and windows get 50, and the lintel and sill
        ' group gets 75.
        Dim tm As Integer = 0
        Select Case m_SelNode
            Case "门", "窗", "洞", "飘窗", "转角飘窗", "门联窗", "壁龛"
                tm = 50
            Case "过梁", "反梁", "圈梁", "窗台"
                tm = 75
        End Select
        For Each M As Element In tmElemList
            If M.IsValidObject = False Then Continue For
            Dim view As OverrideGraphicSettings = doc.ActiveView.GetElementOverrides(M.Id)
            view.SetSurfaceTransparency(tm)
            doc.ActiveView.SetElementOverrides(M.Id, view)
        Next
    End Sub
    ''' <summary>
    ''' 控制模型类别可视性
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetVisibility()
        ' Category ids to make visible in the active view; a failure for any one category is
        ' ignored so the rest still get set.
        Dim ss() As Integer = {-2000011, -2000151, -2000100, -2000126, -2000032, -2000120, -2000014, -2001300,
            -2001330, -2001320, -2000023, -2000035, -2000038, -2000180, -2000181, -2009030, -2001350,
            -2000480, -2000160, -2000161, -2000162, -2000066, -2000220, -2000260, -2000530}
        For Each i As Integer In ss
            Dim Elcat As Category = Category.GetCategory(doc, New ElementId(i))
            Try
                RevitVersionClass.SetVisibility(doc.ActiveView, Elcat, True)
            Catch ex As Exception
            End Try
        Next
    End Sub
    ''' <summary>
    ''' 控制虚拟构件可视性
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowElem()
        Dim cwHide As New List(Of ElementId), cwUnHide As New List(Of ElementId)
        ' Each node's elements go to the unhide list if its name is in m_ShowElem, otherwise to
        ' the hide list; deleted (invalid) elements are dropped.
        For Each S As String In m_AllNodeStr
            Dim c As List(Of Element) = m_AllElem(S)
            If m_ShowElem.Contains(S) Then
                For Each M As Element In c
                    If M.IsValidObject = False Then Continue For
                    cwUnHide.Add(M.Id)
                Next
            Else
                For Each M As Element In c
                    If M.IsValidObject = False Then Continue For
                    cwHide.Add(M.Id)
                Next
            End If
        Next
        ' Unhide is called before hide with the collected ids.
        RevitClass.UnhideElements(doc, doc.ActiveView, cwUnHide)
        RevitClass.HideElements(doc, doc.ActiveView, cwHide)
    End Sub
    ''' <summary>
    ''' 控制虚拟构件是否锁定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Pinned()
        For Each S As String In m_AllNodeStr
            Dim elemList As List(Of Element) = m_AllElem(S)
            ' Names in m_Pinned are unpinned and all other nodes are pinned, so this list acts as
            ' an allow-list for editing.
            If m_Pinned.Contains(S) Then
                For Each m As Element In elemList
                    If m.IsValidObject = False Then Continue For
                    Try
                        m.Pinned = False
                    Catch ex As Exception
                    End Try
                Next
            Else
                For Each m As Element In elemList
                    If m.IsValidObject = False Then Continue For
                    Try
                        m.Pinned = True
                    Catch ex As Exception
                    End Try
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' 定义外部时间需要
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        ' Fixed name reported to Revit for this event handler.
        Return "Dialog Event"
    End Function
End Class
