' Controls what the active Revit view shows. ShowRebarGroup hides the members of the component
' model groups visible in the view, then unhides the members of rebar groups whose ids are stored
' as semicolon-separated strings on slab, raft and beam elements; ShowRebarGroup2 does a reduced
' form of the same work. Both rely on GetElemIds to turn those stored strings into ids that still
' exist. The two SetViewRange overloads set a plan view's four view-range planes from millimetre
' offsets. The first overload takes its offsets from per-view stored strings, writing built-in
' defaults on first use. GetMemberList and addIds walk nested groups recursively to collect member
' ids.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports RevitLibIxreVik
''' <summary>
''' Holds only Shared members, so it is used without an instance, and every method works on the
''' Document passed in.
''' </summary>
Public Class ViewClass
    ''' <summary>
    ''' 显示/隐藏钢筋组
    ''' </summary>
    Public Shared Sub ShowRebarGroup(ByVal doc As Document, Optional ClassName As String = "全部")
        '获取所有板梁基础，加入隐藏组集合
        Dim bs As New List(Of Element)
        ' Slab and raft elements in the active view; most rebar kinds below are read from these.
        bs.AddRange(GetRevitElementClass.GetElementByClassName(doc, "现浇板", doc.ActiveView))
        bs.AddRange(GetRevitElementClass.GetElementByClassName(doc, "筏板基础", doc.ActiveView))
        Dim lst As New List(Of Element)
        ' Beam elements of every class name in m_BeamClassNames, plus 基础梁; for these only the 板负筋
        ' property is read.
        For Each item In RevitDBOClass.m_BeamClassNames
            lst.AddRange(GetRevitElementClass.GetElementByClassName(doc, item, doc.ActiveView))
        Next
        lst.AddRange(GetRevitElementClass.GetElementByClassName(doc, "基础梁", doc.ActiveView))
        ' Despite its name, this list collects the ids that are made visible at the end: rebar
        ' group ids, and in the 全部 case also Rebar ids.
        Dim hideRebarGroup As New List(Of ElementId)
        Select Case ClassName
            Case "板负筋"
                For Each ele In bs
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板分布筋", doc)))
                    Dim bfjList As List(Of ElementId) = GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板负筋", doc))
                    hideRebarGroup.AddRange(bfjList)
                    ' Each 板负筋 id is opened and its own 对应分布筋 property adds its paired groups, so
                    ' one 板负筋 group with two paired ids contributes three ids. GetElemIds has
                    ' already dropped ids with no element, so bfj is never Nothing.
                    For i = 0 To bfjList.Count - 1
                        Dim bfj As Element = doc.GetElement(bfjList(i))
                        hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(bfj, "对应分布筋", doc)))
                    Next
                Next
                For Each ele In lst
                    Dim bfjList As List(Of ElementId) = GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板负筋", doc))
                    hideRebarGroup.AddRange(bfjList)
                    For i = 0 To bfjList.Count - 1
                        Dim bfj As Element = doc.GetElement(bfjList(i))
                        hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(bfj, "对应分布筋", doc)))
                    Next
                Next
            Case "全部"
                For Each ele In bs
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板面筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板底筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板温度筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板分布筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板马凳筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "放射筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "跨板面筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "柱上板带", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "柱下板带", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "跨中板带", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "跨板分布筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "中间层筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "跨板受力筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "U型封边筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "拉筋", doc)))
                    Dim bfjList As List(Of ElementId) = GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板负筋", doc))
                    hideRebarGroup.AddRange(bfjList)
                    For i = 0 To bfjList.Count - 1
                        Dim bfj As Element = doc.GetElement(bfjList(i))
                        hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(bfj, "对应分布筋", doc)))
                    Next
                Next
                For Each ele In lst
                    Dim bfjList As List(Of ElementId) = GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板负筋", doc))
                    hideRebarGroup.AddRange(bfjList)
                    For i = 0 To bfjList.Count - 1
                        Dim bfj As Element = doc.GetElement(bfjList(i))
                        hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(bfj, "对应分布筋", doc)))
                    Next
                Next
                ' Adds every Rebar in the whole document, not just the active view; these are not
                ' groups, so the loop below passes them straight to the unhide list.
                hideRebarGroup.AddRange(New FilteredElementCollector(doc).OfClass(GetType(Rebar)).ToElementIds.ToList)
            Case "跨板面筋"
                ' Only slabs and rafts contribute to this case; the beam list is not read.
                For Each ele In bs
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "跨板分布筋", doc)))
                Next
                For Each ele In bs
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "跨板面筋", doc)))
                Next
            Case Else
                ' ClassName itself is used as the property name, so any rebar kind stored on the
                ' slabs can be chosen by name.
                For Each ele In bs
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, ClassName, doc)))
                Next
        End Select
        ' Created before the Try but started only after all ids are collected, so reading the
        ' model needs no transaction and a failure while collecting leaves nothing to roll back.
        Dim t As New Transaction(doc, "Everything")

        ' Model groups visible in the active view; these are the candidates for hiding.
        Dim CurView_VisibleGroup = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_IOSModelGroups).ToElementIds.ToList
        Dim hidelmts As New List(Of ElementId)
        Try
            Dim hideGs As New List(Of ElementId)
            For Each g In CurView_VisibleGroup
                Dim grp = TryCast(doc.GetElement(g), Group)
                Dim componentType = RevitDBOClass.GetPropertyValue(grp, "构件类型", doc)
                ' Groups without a 构件类型 value are skipped, so only component groups are hidden.
                If componentType Is Nothing Or componentType = "" Then
                    Continue For
                End If
                If grp Is Nothing Then
                    Continue For
                End If
                ' Expands one level of nesting: a nested group adds its own member ids as they
                ' are, without further recursion.
                Dim memberList As List(Of ElementId) = grp.GetMemberIds.ToList
                For Each memberId In memberList
                    Dim element = doc.GetElement(memberId)
                    If TypeOf element Is Group = False Then
                        hideGs.Add(memberId)
                    Else '如果element是组
                        '获取组内的构件
                        hideGs.AddRange(CType(element, Group).GetMemberIds())
                    End If
                Next
            Next
            Dim showGs As New List(Of ElementId)
            For Each i In hideRebarGroup
                ' Same one-level expansion for the groups to show; an id that is not a group, such
                ' as a Rebar in the 全部 case, is added directly.
                If TypeOf doc.GetElement(i) Is Group = False Then
                    showGs.Add(i)
                Else
                    Dim t_g As Group = TryCast(doc.GetElement(i), Group)
                    If t_g Is Nothing Then
                        Continue For
                    End If
                    Dim memberList As List(Of ElementId) = t_g.GetMemberIds.ToList
                    For Each memberId In memberList
                        Dim element = doc.GetElement(memberId)
                        If TypeOf element Is Group = False Then
                            showGs.Add(memberId)
                        Else '如果element是组 ,获取组内的构件
                            showGs.AddRange(CType(element, Group).GetMemberIds())
                        End If
                    Next
                End If
            Next
            ' A member shared by several groups would otherwise appear more than once.
            hideGs = hideGs.Distinct.ToList
            t.Start()
            ' Hiding runs before unhiding, so an element in both lists ends visible; swapping
            ' these two steps would leave the chosen rebar hidden.
            If hideGs.Count > 0 Then
                doc.ActiveView.HideElements(hideGs)
            End If
            If showGs.Count > 0 Then
                doc.ActiveView.UnhideElements(showGs)
            End If
            t.Commit()
        Catch ex As Exception
            ' Any failure, including one from HideElements or UnhideElements, is shown in a
            ' message box, and the Finally block then rolls back the started transaction.
            MsgBox(ex.Message)
        Finally
            ' After a successful Commit the transaction has ended, so the rollback happens only
            ' when an exception interrupts it between Start and Commit.
            If t.HasStarted AndAlso Not t.HasEnded Then
                t.RollBack()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Appends to the caller's list the ids of all members of g at any depth, depth first. A nested
    ''' group's own id is added before its members, so a group holding element A and a group G2
    ''' containing B yields A, G2, B in the order GetMemberIds returns.
    ''' </summary>
    Public Shared Sub GetMemberList(g As Group, ByRef eleidList As List(Of ElementId), doc As Document)

        For Each eId As ElementId In g.GetMemberIds
            eleidList.Add(eId)
            Dim e As Element = doc.GetElement(eId)
            If TypeOf e Is Group Then
                Dim g1 As Group = TryCast(e, Group)
                GetMemberList(g1, eleidList, doc)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Collects the non-group members of g at every depth into hideIds. Nested groups are recursed
    ''' into and their own ids are not added, so the A, G2(B) example yields A, B.
    ''' </summary>
    Public Shared Sub addIds(g As Group, ByRef hideIds As List(Of ElementId), doc As Document)
        If g.GetMemberIds.Count > 0 Then
            For i = 0 To g.GetMemberIds.Count - 1
                If TypeOf (doc.GetElement(g.GetMemberIds.Item(i))) Is Group = False Then
                    hideIds.Add(g.GetMemberIds.Item(i))
                    Continue For
                End If
                addIds(doc.GetElement(g.GetMemberIds.Item(i)), hideIds, doc)
            Next
        Else
            hideIds.AddRange(g.GetMemberIds)
        End If
    End Sub
    ''' <summary>
    ''' A reduced form of ShowRebarGroup. Its 板负筋 case reads 板分布筋 from slabs and 板负筋 from beams
    ''' without following 对应分布筋. Its 全部 case reads fewer slab properties and adds no loose Rebar,
    ''' and it has no 跨板面筋 case.
    ''' </summary>
    Private Shared Sub ShowRebarGroup2(ByVal doc As Document, Optional ClassName As String = "全部")
        '获取所有板梁基础，加入隐藏组集合
        Dim bs As New List(Of Element)
        bs.AddRange(GetRevitElementClass.GetElementByClassName(doc, "现浇板", doc.ActiveView))
        bs.AddRange(GetRevitElementClass.GetElementByClassName(doc, "筏板基础", doc.ActiveView))
        Dim lst As New List(Of Element)
        For Each item In RevitDBOClass.m_BeamClassNames
            lst.AddRange(GetRevitElementClass.GetElementByClassName(doc, item, doc.ActiveView))
        Next
        lst.AddRange(GetRevitElementClass.GetElementByClassName(doc, "基础梁", doc.ActiveView))
        Dim hideRebarGroup As New List(Of ElementId)
        Select Case ClassName
            Case "板负筋"
                For Each ele In bs
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板分布筋", doc)))
                Next
                For Each ele In lst
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板负筋", doc)))
                Next
            Case "全部"
                For Each ele In bs
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板面筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板底筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板温度筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板分布筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板马凳筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "放射筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "跨板面筋", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "柱上板带", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "柱下板带", doc)))
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "跨中板带", doc)))
                Next
                For Each ele In lst
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, "板负筋", doc)))
                Next
            Case Else
                For Each ele In bs
                    hideRebarGroup.AddRange(GetElemIds(doc, RevitDBOClass.GetPropertyValue(ele, ClassName, doc)))
                Next
        End Select
        Dim t As New Transaction(doc, "Everything")

        Dim CurView_VisibleGroup = New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_IOSModelGroups).ToElementIds.ToList
        Try
            Dim hideGs As New List(Of ElementId)
            ' Every model group in the view is taken here with no 构件类型 check, and only its direct
            ' members are added; a nested group contributes its own id, not its members.
            For Each g In CurView_VisibleGroup
                Dim grp = TryCast(doc.GetElement(g), Group)
                If grp Is Nothing Then
                    Continue For
                End If
                hideGs.AddRange(grp.GetMemberIds)
            Next
            Dim showGs As New List(Of ElementId)
            For Each g In hideRebarGroup
                ' Ids that do not resolve to a Group are skipped, so only direct members of groups
                ' are unhidden.
                Dim grp = TryCast(doc.GetElement(g), Group)
                If grp Is Nothing Then
                    Continue For
                End If
                showGs.AddRange(grp.GetMemberIds)
            Next
            t.Start()
            If hideGs.Count > 0 Then
                doc.ActiveView.HideElements(hideGs)
            End If
            If showGs.Count > 0 Then
                doc.ActiveView.UnhideElements(showGs)
            End If
            t.Commit()
        Catch ex As Exception
        Finally
            ' No message is shown on failure; the transaction is only rolled back if it was
            ' started and not finished.
            If t.HasStarted AndAlso Not t.HasEnded Then t.RollBack()
        End Try
    End Sub
    ''' <summary>
    ''' Parses a semicolon-separated id string such as "101;;205;" into ElementIds. Empty tokens are
    ''' skipped, each other token goes through CInt, and ids whose element no longer exists are
    ''' dropped. If 205 was deleted, the result is just 101. Empty input returns an empty list; a
    ''' non-numeric token makes CInt throw.
    ''' </summary>
    Private Shared Function GetElemIds(ByVal doc As Document, ByVal ids As String) As List(Of ElementId)
        Dim ElemIds As New List(Of ElementId)
        If ids = "" Then
            Return ElemIds
        End If
        Dim strs As String() = ids.Split(";")
        For Each s As String In strs
            If s = "" Then
                Continue For
            End If
            Dim ElemId As New ElementId(CInt(s))
            Dim Elem As Element = doc.GetElement(ElemId)
            ' Only ids that still resolve in this document are kept, so stale ids left in stored
            ' strings are ignored.
            If Elem IsNot Nothing Then
                ElemIds.Add(Elem.Id)
            End If
        Next
        Return ElemIds
    End Function
    ''' <summary>
    ''' 设置视图范围
    ''' </summary>
    Public Shared Function SetViewRange(ByVal doc As Document, ByVal view As View, ByVal viewType As Integer) As Boolean
        ' Only plan views have a view range; any other view returns False before anything is read
        ' or written.
        Dim ViewPlan As ViewPlan = TryCast(view, ViewPlan)
        If ViewPlan Is Nothing Then
            Return False
        End If
        Dim BottomLevel As Level = ViewPlan.GenLevel
        ' Floor height in feet is the gap to the next level. With no level above, 3000 mm is used:
        ' 3000/304.8 ≈ 9.843 ft, 304.8 being millimetres per foot.
        Dim TopLevel As Level = RevitFloorClass.GetNextFloorLevel(doc, BottomLevel)
        Dim txtFloorHeight As Double
        If TopLevel Is Nothing Then
            txtFloorHeight = 3000 / 304.8
        Else
            txtFloorHeight = (TopLevel.Elevation - BottomLevel.Elevation)
        End If
        Dim FloorLevels As List(Of Level) = RevitFloorClass.GetFloorLevels(doc)
        ' The foundation range (type 3) applies only to the view of the first floor level; for any
        ' other level, or when there are no floor levels, the method returns False without
        ' changes.
        If (viewType = 3) Then
            If (FloorLevels.Count = 0 OrElse BottomLevel.Id <> FloorLevels(0).Id) Then
                Return False
            End If
        End If
        ' Defaults are whole millimetres. For levels at 0 and 3600 mm, the height is 3600/304.8 ≈
        ' 11.811 ft, and CInt(11.811 × 304.8) gives back 3600.
        Dim 门窗_TOP As Integer = CInt(txtFloorHeight * 304.8)
        ' Door and window range: top at the floor height, cut at 2100 mm, bottom and view depth at
        ' the level.
        Dim 门窗_Cut As Integer = 2100
        Dim 门窗_Btm As Integer = 0
        Dim 门窗_Det As Integer = 0

        ' Beam and slab range: top and cut both at the floor height, bottom and depth at the
        ' level.
        Dim 梁板_TOP As Integer = CInt(txtFloorHeight * 304.8)
        Dim 梁板_Cut As Integer = CInt(txtFloorHeight * 304.8)
        Dim 梁板_Btm As Integer = 0
        Dim 梁板_Det As Integer = 0

        Dim 基础_TOP As Integer = CInt(txtFloorHeight * 304.8)
        Dim 基础_Cut As Integer = 2100
        Dim 基础_Btm As Integer = 0
        ' Foundation range: view depth 3000 mm below the level, so elements below the floor fall
        ' within the range.
        Dim 基础_Det As Integer = -3000
        ' When the view has the stored-property entity, its three range strings take precedence.
        ' Each empty one is first written with the defaults in its own transaction, so later calls
        ' read the saved values.
        If RevitDBOClass.GetPropertyEntity(ViewPlan) IsNot Nothing Then
            Dim m_导入门窗范围 = RevitDBOClass.GetPropertyValue(ViewPlan, "门窗范围", doc)
            Dim m_导入梁板范围 = RevitDBOClass.GetPropertyValue(ViewPlan, "梁板范围", doc)
            Dim m_导入基础范围 = RevitDBOClass.GetPropertyValue(ViewPlan, "基础范围", doc)
            Dim t As New Transaction(doc, "Everything")
            If m_导入门窗范围 = "" Then
                t.Start()
                ' Stored as top;cut;bottom;depth in millimetres, e.g. "3600;2100;0; 0" for a 3600
                ' mm storey; the four fields are split back out by position below.
                m_导入门窗范围 = 门窗_TOP.ToString + ";" + 门窗_Cut.ToString + ";" + 门窗_Btm.ToString + "; " + 门窗_Det.ToString
                RevitDBOClass.SetPropertyValue(ViewPlan, "门窗范围", m_导入门窗范围, doc)
                t.Commit()
            End If
            If m_导入梁板范围 = "" Then
                t.Start()
                m_导入梁板范围 = 梁板_TOP.ToString + ";" + 梁板_Cut.ToString + ";" + 梁板_Btm.ToString + "; " + 梁板_Det.ToString
                RevitDBOClass.SetPropertyValue(ViewPlan, "梁板范围", m_导入梁板范围, doc)
                t.Commit()
            End If
            If m_导入基础范围 = "" Then
                t.Start()
                m_导入基础范围 = 基础_TOP.ToString + ";" + 基础_Cut.ToString + ";" + 基础_Btm.ToString + "; " + 基础_Det.ToString
                RevitDBOClass.SetPropertyValue(ViewPlan, "基础范围", m_导入基础范围, doc)
                t.Commit()
            End If

            门窗_TOP = m_导入门窗范围.Split(";")(0)
            门窗_Cut = m_导入门窗范围.Split(";")(1)
            门窗_Btm = m_导入门窗范围.Split(";")(2)
            门窗_Det = m_导入门窗范围.Split(";")(3)

            梁板_TOP = m_导入梁板范围.Split(";")(0)
            梁板_Cut = m_导入梁板范围.Split(";")(1)
            梁板_Btm = m_导入梁板范围.Split(";")(2)
            梁板_Det = m_导入梁板范围.Split(";")(3)

            基础_TOP = m_导入基础范围.Split(";")(0)
            基础_Cut = m_导入基础范围.Split(";")(1)
            基础_Btm = m_导入基础范围.Split(";")(2)
            基础_Det = m_导入基础范围.Split(";")(3)
        End If
        ' Each offset is converted from millimetres to feet, and all four planes are tied to the
        ' view's own level. For example, a 2100 mm cut becomes about 6.890 ft. A viewType other
        ' than 1, 2 or 3 changes nothing but still returns True.
        Select Case viewType
            Case 1
                ' The range is read, edited and written back with SetViewRange; editing vr1 alone
                ' does not change the view.
                Dim vr1 As PlanViewRange = ViewPlan.GetViewRange()
                vr1.SetLevelId(PlanViewPlane.TopClipPlane, ViewPlan.GenLevel.Id)
                vr1.SetOffset(PlanViewPlane.TopClipPlane, 门窗_TOP / 304.8)
                vr1.SetLevelId(PlanViewPlane.CutPlane, ViewPlan.GenLevel.Id)
                vr1.SetOffset(PlanViewPlane.CutPlane, 门窗_Cut / 304.8)
                vr1.SetLevelId(PlanViewPlane.BottomClipPlane, ViewPlan.GenLevel.Id)
                vr1.SetOffset(PlanViewPlane.BottomClipPlane, 门窗_Btm / 304.8)
                vr1.SetLevelId(PlanViewPlane.ViewDepthPlane, ViewPlan.GenLevel.Id)
                vr1.SetOffset(PlanViewPlane.ViewDepthPlane, 门窗_Det / 304.8)
                ViewPlan.SetViewRange(vr1)
            Case 2
                Dim vr2 As PlanViewRange = ViewPlan.GetViewRange()
                vr2.SetLevelId(PlanViewPlane.TopClipPlane, ViewPlan.GenLevel.Id)
                vr2.SetOffset(PlanViewPlane.TopClipPlane, 梁板_TOP / 304.8)
                vr2.SetLevelId(PlanViewPlane.CutPlane, ViewPlan.GenLevel.Id)
                vr2.SetOffset(PlanViewPlane.CutPlane, 梁板_Cut / 304.8)
                vr2.SetLevelId(PlanViewPlane.BottomClipPlane, ViewPlan.GenLevel.Id)
                vr2.SetOffset(PlanViewPlane.BottomClipPlane, 梁板_Btm / 304.8)
                vr2.SetLevelId(PlanViewPlane.ViewDepthPlane, ViewPlan.GenLevel.Id)
                vr2.SetOffset(PlanViewPlane.ViewDepthPlane, 梁板_Det / 304.8)
                ViewPlan.SetViewRange(vr2)
            Case 3
                Dim vr3 As PlanViewRange = ViewPlan.GetViewRange()
                vr3.SetLevelId(PlanViewPlane.TopClipPlane, ViewPlan.GenLevel.Id)
                vr3.SetOffset(PlanViewPlane.TopClipPlane, 基础_TOP / 304.8)
                vr3.SetLevelId(PlanViewPlane.CutPlane, ViewPlan.GenLevel.Id)
                vr3.SetOffset(PlanViewPlane.CutPlane, 基础_Cut / 304.8)
                vr3.SetLevelId(PlanViewPlane.BottomClipPlane, ViewPlan.GenLevel.Id)
                vr3.SetOffset(PlanViewPlane.BottomClipPlane, 基础_Btm / 304.8)
                vr3.SetLevelId(PlanViewPlane.ViewDepthPlane, ViewPlan.GenLevel.Id)
                vr3.SetOffset(PlanViewPlane.ViewDepthPlane, 基础_Det / 304.8)
                ViewPlan.SetViewRange(vr3)
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Applies caller-given millimetre offsets, all relative to the view's level, with no stored
    ''' values or defaults. For example, det = -3000 puts the view depth about 9.843 ft below the
    ''' level. Non-plan views return False.
    ''' </summary>
    Public Shared Function SetViewRange(ByVal doc As Document, view As View, top As Integer, cut As Integer, btm As Integer, det As Integer) As Boolean
        Dim ViewPlan As ViewPlan = TryCast(view, ViewPlan)
        If ViewPlan Is Nothing Then
            Return False
        End If
        Dim vr3 As PlanViewRange = ViewPlan.GetViewRange()
        vr3.SetLevelId(PlanViewPlane.TopClipPlane, ViewPlan.GenLevel.Id)
        vr3.SetOffset(PlanViewPlane.TopClipPlane, top / 304.8)
        vr3.SetLevelId(PlanViewPlane.CutPlane, ViewPlan.GenLevel.Id)
        vr3.SetOffset(PlanViewPlane.CutPlane, cut / 304.8)
        vr3.SetLevelId(PlanViewPlane.BottomClipPlane, ViewPlan.GenLevel.Id)
        vr3.SetOffset(PlanViewPlane.BottomClipPlane, btm / 304.8)
        vr3.SetLevelId(PlanViewPlane.ViewDepthPlane, ViewPlan.GenLevel.Id)
        vr3.SetOffset(PlanViewPlane.ViewDepthPlane, det / 304.8)
        ' Like any Revit document change, this needs an open transaction; this method starts none,
        ' so the caller must provide it.
        ViewPlan.SetViewRange(vr3)
        Return True
    End Function
    Public Shared Sub CreateTagByCategory(doc As Document, elems As List(Of Element), view As View)

    End Sub

End Class
