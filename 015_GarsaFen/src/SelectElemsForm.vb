' Implements a Revit form where the user picks levels and a grouping mode, sees the matching
' elements as a checkable tree, and then selects or isolates the checked elements. Init must run
' first: it creates the external event handler, sorts the document's levels by elevation into
' ListLevel, and fills the level list so that its item indexes match ListLevel. Button3 records
' the chosen levels and the mode in m_selectIndex, then fills either cnts (class and type groups)
' or m_taes (filter or MEP system groups) and builds tree nodes that point back into those lists.
' GetAllSelectElems later walks the checked nodes back to those lists to collect element ids.
' Selecting, isolating and the annotation mode are handed to SelectElemsFormEx by setting FuncName
' and raising the ExternalEvent, which Revit runs later in its own API context.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports ComponentFunctionLib


Public Class SelectElemsForm

    ''' <summary>
    ''' One class group for modes 0 and 1: the class name shown on a tree node, plus its types and
    ''' their element ids for the chosen levels.
    ''' </summary>
    Public Class ClassNameAndType
        Public ClassName As String = ""
        Public TypeList As List(Of TypeAndELems) = New List(Of TypeAndELems)
    End Class

    ''' <summary>
    ''' A group of element ids under one key. TypeID holds a type id for modes 0, 1 and 4 and a
    ''' filter name for modes 2 and 3, so it is compared as text or converted back to a number
    ''' depending on the mode.
    ''' </summary>
    Public Class TypeAndELems
        Public TypeID As String
        Public ElemList As List(Of Integer) = New List(Of Integer)
    End Class


    Public doc As Document = Nothing
    Public m_app As Autodesk.Revit.ApplicationServices.Application = Nothing
    Public m_levels As List(Of Level) = New List(Of Level)
    Public m_selectLevels As List(Of Level) = New List(Of Level)
    ''' <summary>
    ''' Kept in step with m_selectLevels. Both lists are appended by Button3_Click and
    ''' GetCheckedLevels, and only Button3_Click clears them.
    ''' </summary>
    Public m_selectLevelIds As List(Of Integer) = New List(Of Integer)
    Public ListLevel As List(Of LevelInfo) = New List(Of LevelInfo)
    ''' <summary>
    ''' Filled by modes 0 and 1 and read by GetAllSelectElems to map checked class and type nodes
    ''' back to element ids.
    ''' </summary>
    Public cnts As List(Of ClassNameAndType) = New List(Of ClassNameAndType)
    ''' <summary>
    ''' Filled by modes 2, 3 and 4. Each entry backs one tree node, and SetTree and
    ''' GetAllSelectElems look entries up by TypeID.
    ''' </summary>
    Public m_taes As List(Of TypeAndELems) = New List(Of TypeAndELems)
    ''' <summary>
    ''' Starts outside the range 0 to 4, so GetAllSelectElems falls into Case Else and reports that
    ''' no filter was chosen until Button3 has run once.
    ''' </summary>
    Public m_selectIndex As Integer = 5
    Public Selrooms As List(Of Element) = New List(Of Element)
    ''' <summary>
    ''' Both are created in Init. Every button that raises the event depends on Init having run
    ''' first.
    ''' </summary>
    Public m_Handler As SelectElemsFormEx
    Public m_ExEvent As ExternalEvent
    ''' <summary>
    ''' While True, TreeView1_AfterCheck does not cascade a node's check state down to its children.
    ''' Button6 sets it while it recomputes parent states.
    ''' </summary>
    Public m_stop As Boolean = False


    Dim _filterBll As ElementsFilterBLL
    ''' <summary>
    ''' Staging list of system-type nodes. AddRvtSystemData fills it and SetTree consumes it and
    ''' then clears it, once for each system group.
    ''' </summary>
    Dim _listResult As New List(Of TreeNodeItem)

    Public TJElem As Integer() = {-2000180, -2000051, -2000151, -2000035, -2001393, -2001390, -2001391, -2003400, -2001340, -2009030, -2001336, -2001320, -2000011, -2000032, -2001392, -2000181, -2000038, -2000340, -2001354, -2000100, -2001330, -2003500, -2000126, -2000123, -2000120, -2000023, -2000014, -2001300, -2001350, -2000066, -2000997, -2001350, -2001350, -2001140, -2000080, -2001040, -2001160}


    ''' <summary>
    ''' Also builds ListLevel in ascending elevation order. GetRightLevel relies on that order, and
    ''' the level checklist relies on its item index k matching ListLevel(k).
    ''' </summary>
    Sub Init(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal levels As List(Of Level))

        m_Handler = New SelectElemsFormEx()
        m_ExEvent = ExternalEvent.Create(m_Handler)

        _filterBll = New ElementsFilterBLL(doc)

        Me.doc = doc
        m_app = app
        Me.m_levels = levels

        For Each item In levels
            Dim info As New LevelInfo
            info.Name = item.Name
            info.Hight = item.Elevation
            info.Level = item
            ' Insertion sort: each level goes before the first entry whose elevation is greater or
            ' equal. For example, inserting 3.0 then 0.0 gives [0.0, 3.0]. A second 3.0 is then
            ' placed in front of the existing 3.0.
            If ListLevel.Count = 0 Then
                ListLevel.Add(info)
            Else
                ' The loop runs one past the last index on purpose. At j = Count the level is
                ' higher than all the others and is appended.
                For j = 0 To ListLevel.Count
                    If j = ListLevel.Count Then
                        ListLevel.Add(info)
                        Exit For
                    End If

                    If ListLevel(j).Hight >= info.Hight Then
                        ListLevel.Insert(j, info)
                        Exit For
                    End If
                Next
            End If
        Next


        If ListLevel.Count <> 0 Then
            For k = 0 To ListLevel.Count - 1
                ' Elevation is in Revit's internal feet, so ×304.8/1000 turns it into metres. For
                ' example, 10 ft is shown as "(3.048)" followed by the level name. Every level
                ' starts checked.
                Me.CheckedListBox1.Items.Add("(" & Format(ListLevel(k).Hight * 304.8 / 1000, "#0.000") & ")" & ListLevel(k).Name, True)
            Next
        End If


        ' Only plan views are tied to a level through GenLevel, so other views switch to the
        ' level-list mode.
        If doc.ActiveView.ViewType.ToString.Contains("Plan") = False Then
            RadioButton2.Checked = True
        End If
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        For i = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(i, True)
        Next
    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        For i = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Collects the chosen levels, then builds the tree for the mode picked in ComboBox1. The mode
    ''' is stored in m_selectIndex so that GetAllSelectElems later reads the tree the same way.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        ' The level lists are cleared here because GetCheckedLevels only appends to them.
        m_selectLevels.Clear()
        m_selectLevelIds.Clear()
        If ComboBox1.SelectedItem Is Nothing Then
            MsgBox("请先选择过滤条件！", MsgBoxStyle.OkOnly, "提示")
        Else
            If Me.RadioButton1.Checked Then
                If Me.doc.ActiveView.ViewType.ToString.Contains("Plan") = False Then
                    MsgBox("当前视图非平面视图！", MsgBoxStyle.OkOnly, "提示")
                    RadioButton2.Checked = True
                    Exit Sub
                End If

                ' Current-view mode uses only the level the active plan view was generated from.
                m_selectLevels.Add(Me.doc.ActiveView.GenLevel)
                m_selectLevelIds.Add(Me.doc.ActiveView.GenLevel.Id.IntegerValue)
            Else
                If CheckedListBox1.CheckedItems.Count = 0 Then
                    MsgBox("请选择楼层！", MsgBoxStyle.OkOnly, "提示：")
                    Exit Sub
                End If

                ' Checklist index k maps straight to ListLevel(k) because Init added the items in
                ' ListLevel order.
                For k = 0 To CheckedListBox1.Items.Count - 1
                    If CheckedListBox1.GetItemChecked(k) Then
                        m_selectLevels.Add(ListLevel(k).Level)
                        m_selectLevelIds.Add(ListLevel(k).Level.Id.IntegerValue)
                    End If
                Next
            End If

            ' Modes 0, 2, 3 and 4 each build at least one root node, so Nodes(0) exists when
            ' TopNode is set. Mode 1 only prepares cnts and hands the work to the external event
            ' handler.
            Select Case ComboBox1.SelectedIndex
                Case 0
                    m_selectIndex = ComboBox1.SelectedIndex
                    cnts.Clear()
                    GetAllClassName()
                    Me.TreeView1.ExpandAll()
                    Me.TreeView1.TopNode = Me.TreeView1.Nodes(0)
                Case 1
                    m_selectIndex = ComboBox1.SelectedIndex
                    cnts.Clear()
                    ' The handler gets a reference to this form through sef so that it can work on
                    ' the form when Revit runs the event.
                    m_Handler.FuncName = "获取注释"
                    m_Handler.sef = Me
                    m_ExEvent.Raise()
                Case 2
                    m_selectIndex = ComboBox1.SelectedIndex
                    m_taes.Clear()
                    GetAllElemsByParamterFilter()
                    Me.TreeView1.ExpandAll()
                    Me.TreeView1.TopNode = Me.TreeView1.Nodes(0)
                Case 3
                    m_selectIndex = ComboBox1.SelectedIndex
                    m_taes.Clear()
                    GetAllElemsBySelectionFilter()
                    Me.TreeView1.ExpandAll()
                    Me.TreeView1.TopNode = Me.TreeView1.Nodes(0)
                Case 4
                    m_selectIndex = ComboBox1.SelectedIndex
                    m_taes.Clear()
                    TreeView1.Nodes.Clear()
                    FilterElementsByRvtSystem()
                    Me.TreeView1.ExpandAll()
                    Me.TreeView1.TopNode = Me.TreeView1.Nodes(0)
                Case Else

            End Select

            ' Checking each root cascades through TreeView1_AfterCheck, so every node in the tree
            ' starts checked.
            For Each item As TreeNode In Me.TreeView1.Nodes
                item.Checked = True
            Next

        End If

    End Sub

    ''' <summary>
    ''' 通过rvt系统节点过滤
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FilterElementsByRvtSystem()
        ' Gets electrical, piping and duct systems separately. Each group gets its own root node.
        ' Each AddRvtSystemData call must be followed by SetTree because the two share
        ' _listResult.
        Dim elecSystem = _filterBll.GetElecSystemElements()
        Dim pipingSystem = _filterBll.GetPipingSystemElements()
        Dim ductSystem = _filterBll.GetDuctSystemElements()

        Dim elecParent As New TreeNodeItem(-1, -10, "电气系统", 0)
        Dim pipingParent As New TreeNodeItem(-2, -10, "水暖系统", 0)
        Dim ductParent As New TreeNodeItem(-3, -10, "通风系统", 0)

        AddRvtSystemData(elecParent, elecSystem)
        SetTree(elecParent)

        AddRvtSystemData(pipingParent, pipingSystem)
        SetTree(pipingParent)


        AddRvtSystemData(ductParent, ductSystem)
        SetTree(ductParent)
    End Sub

    ''' <summary>
    ''' Adds one root node for the group and, under it, one child per staged item, sorted by text.
    ''' Each child's label shows how many elements its m_taes entry holds.
    ''' </summary>
    Private Sub SetTree(ByVal parentNode As TreeNodeItem)
        _listResult = _listResult.OrderBy(Function(x) x.Text).ToList

        Dim tempNode As TreeNode = Me.TreeView1.Nodes.Add(parentNode.Text)

        For Each item In _listResult
            ' The m_taes entry is found by converting its TypeID text to a number and comparing it
            ' with the item ID. First throws if no entry matches, so each staged item needs an
            ' m_taes entry, which AddRvtSystemData always creates alongside it.
            Dim childNodeFamilySymbol As TreeNode = tempNode.Nodes.Add(item.Text + "(" + m_taes.Where(Function(x) (CDbl(x.TypeID) = item.ID)).First.ElemList.Count.ToString + ")")
            childNodeFamilySymbol.Name = item.Text
            ' The Tag keeps the TreeNodeItem so that GetAllSelectElems case 4 can match the node
            ' by ID.
            childNodeFamilySymbol.Tag = item
        Next

        ' Clearing here keeps the next system group from reusing this group's nodes.
        _listResult.Clear()
    End Sub

    ''' <summary>
    ''' 处理系统数据
    ''' </summary>
    ''' <param name="parentNode"></param>
    ''' <param name="list"></param>
    ''' <remarks></remarks>
    Private Sub AddRvtSystemData(ByVal parentNode As TreeNodeItem, ByVal list As List(Of MEPSystem))
        ' Keeps only the elements of each system whose derived level is among the checked levels.
        ' Systems of the same type are merged into one staged node and one m_taes entry. Nothing
        ' is added when no level is chosen or the list is empty.
        Dim levels = GetCheckedLevels()
        If levels.Count <= 0 Then
            Return
        End If

        If list Is Nothing OrElse list.Count <= 0 Then
            Return
        End If

        For Each sy In list
            Dim es As ElementSet
            ' Piping and mechanical systems use their network element sets, and other systems use
            ' Elements.
            If TypeOf sy Is PipingSystem Then
                es = TryCast(sy, PipingSystem).PipingNetwork
            ElseIf TypeOf sy Is MechanicalSystem Then
                es = TryCast(sy, MechanicalSystem).DuctNetwork
            Else
                es = sy.Elements
            End If

            If es IsNot Nothing AndAlso es.Size > 0 Then
                Dim elemList As New List(Of Element)
                For Each elem As Element In es
                    Dim azelemLevel As Level = GetAzelemLevel(elem)

                    ' ?. keeps an element whose level came back as Nothing (no curve or point
                    ' location) from dereferencing Nothing here.
                    If levels.Exists(Function(l) l.Id = azelemLevel?.Id) Then
                        elemList.Add(elem)
                    End If
                Next

                If elemList.Count > 0 Then
                    Dim typeId As ElementId = sy.GetTypeId
                    Dim syTypeItem As TreeNodeItem = _listResult.FirstOrDefault(Function(l) l.ID = typeId.IntegerValue)

                    ' An IntegerValue of -1 is the invalid element id, meaning the system has no
                    ' type. A type node is created only the first time a valid type is seen within
                    ' this group.
                    If syTypeItem Is Nothing AndAlso Not typeId.IntegerValue = -1 Then
                        Dim typeElem As Element = doc.GetElement(typeId)
                        syTypeItem = New TreeNodeItem(typeId.IntegerValue, parentNode.ID, typeElem.Name, 0)
                        _listResult.Add(syTypeItem)
                    End If

                    If syTypeItem IsNot Nothing Then
                        ' If an entry for this type already exists, the new ids are added to it.
                        ' Duplicates are not removed.
                        Dim typeGroup As TypeAndELems = m_taes.FirstOrDefault(Function(l) CInt(l.TypeID) = syTypeItem.ID)

                        If typeGroup IsNot Nothing Then
                            typeGroup.ElemList.AddRange(elemList.Select(Function(x) x.Id.IntegerValue).ToList)
                        Else
                            Dim tag As New TypeAndELems
                            tag.TypeID = syTypeItem.ID
                            Dim eids As New List(Of Integer)
                            For Each item In elemList
                                eids.Add(item.Id.IntegerValue)
                            Next
                            tag.ElemList = eids
                            m_taes.Add(tag)
                        End If
                    Else
                        ' Systems without a type get their own node, keyed by the system's own id
                        ' and name. SetTree finds them because TypeID is set to that same id.
                        _listResult.Add(New TreeNodeItem(sy.Id.IntegerValue, 0, sy.Name, 0))
                        Dim tag As New TypeAndELems
                        tag.TypeID = sy.Id.IntegerValue
                        Dim eids As New List(Of Integer)
                        For Each item In elemList
                            eids.Add(item.Id.IntegerValue)
                        Next
                        tag.ElemList = eids
                        m_taes.Add(tag)
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Derives a level from the element's height: the midpoint of a location curve, or the location
    ''' point. Any other location returns Nothing.
    ''' </summary>
    Private Function GetAzelemLevel(ByVal elem As Element) As Level
        Dim pLevel As Level = Nothing
        If TypeOf (elem.Location) Is LocationCurve Then
            Dim lc As LocationCurve = elem.Location
            ' Evaluate with normalized = True takes 0.5 as the midpoint of the curve's parameter
            ' range.
            Dim z As Double = lc.Curve.Evaluate(0.5, True).Z

            GetRightLevel(pLevel, z)
        ElseIf TypeOf (elem.Location) Is LocationPoint Then
            Dim lp As LocationPoint = elem.Location
            Dim z As Double = lp.Point.Z
            GetRightLevel(pLevel, z)
        End If

        Return pLevel
    End Function

    ''' <summary>
    ''' Walks ListLevel in ascending order and picks the level whose band [its elevation, next
    ''' elevation) contains z. The highest level takes everything at or above it. For example, with
    ''' levels at 0, 10 and 20 ft, z = 15 gives the 10 ft level, z = 25 gives the 20 ft level, and z
    ''' = -3 matches none and falls back below.
    ''' </summary>
    Private Sub GetRightLevel(ByRef pLevel As Level, ByVal z As Double)
        For i = 0 To ListLevel.Count - 1
            Dim currentLevel As LevelInfo = ListLevel(i)
            Dim nextLevel As LevelInfo = Nothing
            If Not i + 1 > ListLevel.Count - 1 Then
                nextLevel = ListLevel(i + 1)
            End If

            If nextLevel IsNot Nothing Then
                If z >= currentLevel.Hight AndAlso z < nextLevel.Hight Then
                    pLevel = currentLevel.Level
                    Exit For
                End If
            Else
                If z >= currentLevel.Hight Then
                    pLevel = currentLevel.Level
                    Exit For
                End If
            End If
        Next
        ' Heights below the lowest level are assigned to the lowest level. First throws if the
        ' document has no levels.
        If pLevel Is Nothing Then
            pLevel = ListLevel.First.Level
        End If
    End Sub

    ''' <summary>
    ''' Appends the chosen levels to m_selectLevels and returns that shared list, not a new one.
    ''' Repeated calls without a clear add the same levels again.
    ''' </summary>
    Private Function GetCheckedLevels() As List(Of Level)
        If Me.RadioButton1.Checked Then
            m_selectLevels.Add(Me.doc.ActiveView.GenLevel)
            m_selectLevelIds.Add(Me.doc.ActiveView.GenLevel.Id.IntegerValue)
        Else
            For k = 0 To CheckedListBox1.Items.Count - 1
                If CheckedListBox1.GetItemChecked(k) Then
                    m_selectLevels.Add(ListLevel(k).Level)
                    m_selectLevelIds.Add(ListLevel(k).Level.Id.IntegerValue)
                End If
            Next
        End If

        Return m_selectLevels

    End Function

    ''' <summary>
    ''' Builds a three-level tree: a root, then class names, then type names. It records the same
    ''' grouping in cnts so that checked type nodes can later be traced back to element ids.
    ''' </summary>
    Public Sub GetAllClassName()
        Dim levels As List(Of Level) = GetCheckedLevels()

        ' Each entry is keyed by class name. Its value pairs an integer type id with the element
        ' ids of that type on the given levels.
        Dim nameAndTypeIds = ComponentFunctionLib.GetElementClass.GetListNameDicAndElemIDByLevel(levels)

        Me.TreeView1.Nodes.Clear()

        Dim node As TreeNode = Me.TreeView1.Nodes.Add("全部")

        For Each item In nameAndTypeIds
            Dim itemNode = node.Nodes.Add(item.Key)
            itemNode.Name = item.Key

            Dim cn As New ClassNameAndType
            cn.ClassName = itemNode.Name

            For Each item2 In item.Value
                Dim typeElem As Element = doc.GetElement(New ElementId(item2.Key))
                Dim typeNode = itemNode.Nodes.Add(typeElem.Name)
                ' The type node's text is the type element's name. Mode 0 selection later matches
                ' on that name, not on an id.
                cn.TypeList.Add(New TypeAndELems With {.TypeID = item2.Key, .ElemList = item2.Value.Select(Function(x) x.IntegerValue).ToList})
            Next
            cnts.Add(cn)

        Next
    End Sub

    ''' <summary>
    ''' Turns the checked tree nodes back into elements using the list that matches m_selectIndex.
    ''' Ids are not deduplicated, and ids whose element no longer exists are dropped. It returns
    ''' Nothing when no mode has been built yet.
    ''' </summary>
    Private Function GetAllSelectElems() As List(Of Element)
        Dim eids As New List(Of Integer)

        Select Case m_selectIndex
            Case 0
                For i = 0 To Me.TreeView1.Nodes.Count - 1
                    Dim pnode As TreeNode = Me.TreeView1.Nodes(i)
                    ' Mode 0: for each checked type node under a class, the first cnts type whose
                    ' element name equals the node text supplies its ids. Types with the same name
                    ' in one class therefore only ever give the first match.
                    For Each item As TreeNode In pnode.Nodes '类
                        For Each item2 As TreeNode In item.Nodes '类下面类型
                            If item2.Checked Then '类型已选中
                                For Each item3 In cnts '记录所有类和类型下每个楼层的构件
                                    If item3.ClassName = item.Text Then '找到对应类型所对应的所有构件
                                        For Each item4 In item3.TypeList
                                            If item2.Text = doc.GetElement(New ElementId(CInt(item4.TypeID))).Name Then
                                                eids.AddRange(item4.ElemList)
                                                Exit For
                                            End If
                                        Next
                                        Exit For
                                    End If
                                Next
                            End If

                        Next
                    Next

                Next
            Case 1
                For i = 0 To Me.TreeView1.Nodes.Count - 1
                    Dim pnode As TreeNode = Me.TreeView1.Nodes(i)
                    For Each item As TreeNode In pnode.Nodes '类
                        For Each item2 As TreeNode In item.Nodes '类下面类型
                            If item2.Checked Then '类型已选中
                                ' Mode 1 compares the node's Name with the type id text. Both root
                                ' nodes are searched the same way in cnts.
                                If i = 0 Then
                                    For Each item3 In cnts '记录所有类和类型下每个楼层的构件
                                        If item3.ClassName = item.Text Then '找到对应类型所对应的所有构件
                                            For Each item4 In item3.TypeList
                                                If item4.TypeID.ToString = item2.Name Then
                                                    eids.AddRange(item4.ElemList)
                                                    Exit For
                                                End If
                                            Next
                                            Exit For
                                        End If
                                    Next
                                ElseIf i = 1 Then '是注释构件
                                    For Each item3 In cnts '记录所有类和类型下每个楼层的构件
                                        If item3.ClassName = item.Text Then '找到对应类型所对应的所有构件
                                            For Each item4 In item3.TypeList
                                                If item4.TypeID.ToString = item2.Name Then
                                                    eids.AddRange(item4.ElemList)
                                                    Exit For
                                                End If
                                            Next
                                            Exit For
                                        End If
                                    Next
                                End If

                            End If

                        Next
                    Next

                Next
            ' The filter name is both the TypeID and the node Name, so a checked filter node adds
            ' every m_taes entry with that name.
            Case 2, 3 '基于规则过滤器
                For i = 0 To Me.TreeView1.Nodes.Count - 1
                    Dim pnode As TreeNode = Me.TreeView1.Nodes(i)
                    For Each item As TreeNode In pnode.Nodes '类
                        If item.Checked Then
                            For Each item3 In m_taes '记录所有类和类型下每个楼层的构件
                                If item.Name = item3.TypeID.ToString AndAlso item3.ElemList.Count > 0 Then '找到对应类型所对应的所有构件
                                    eids.AddRange(item3.ElemList)
                                End If
                            Next
                        End If
                    Next
                Next
            Case 4
                For i = 0 To Me.TreeView1.Nodes.Count - 1
                    Dim pnode As TreeNode = Me.TreeView1.Nodes(i)
                    For Each item As TreeNode In pnode.Nodes '类
                        If item.Checked Then
                            For Each item3 In m_taes '记录所有类和类型下每个楼层的构件
                                ' Matches the numeric ID kept in the node's Tag against TypeID
                                ' converted back to an integer.
                                If CType(item.Tag, TreeNodeItem).ID = CInt(item3.TypeID) AndAlso item3.ElemList.Count > 0 Then '找到对应类型所对应的所有构件
                                    eids.AddRange(item3.ElemList)
                                End If
                            Next
                        End If
                    Next
                Next
            ' Reached only while m_selectIndex still holds its initial 5. Callers treat the
            ' Nothing like an empty result.
            Case Else
                MsgBox("请先选择过滤条件！", MsgBoxStyle.OkOnly, "提示")
                Return Nothing
        End Select

        '提取elem
        Dim elems As New List(Of Element)
        ' doc.GetElement returns Nothing for ids that were deleted after the tree was built, so
        ' those are skipped.
        For Each item In eids
            Dim elem As Element = doc.GetElement(New ElementId(item))
            If elem IsNot Nothing Then
                elems.Add(elem)
            End If
        Next

        Return elems
    End Function

    ''' <summary>
    ''' Adds one m_taes entry per parameter filter, named after the filter, holding the instance ids
    ''' it matches. Filters that match nothing get no entry and no tree node. The chosen levels do
    ''' not narrow these results.
    ''' </summary>
    Public Sub GetAllElemsByParamterFilter()
        Dim paraFilters As List(Of Autodesk.Revit.DB.ParameterFilterElement) = GetParameterFilterElements()

        If Not paraFilters Is Nothing AndAlso paraFilters.Count > 0 Then
            For Each item In paraFilters
                Dim eids As List(Of ElementId) = GetElementsByParamterFilter(item)
                If Not eids Is Nothing AndAlso eids.Count > 0 Then
                    Dim filtername As String = item.Name
                    Dim ty As New TypeAndELems

                    ty.TypeID = filtername
                    For Each item2 In eids
                        ty.ElemList.Add(item2.IntegerValue)
                    Next
                    m_taes.Add(ty)
                End If
            Next
        End If
        Me.TreeView1.Nodes.Clear()
        Dim node As TreeNode = Me.TreeView1.Nodes.Add("全部")
        ' The label shows the name and count, for example "Walls(12)", while Name keeps only the
        ' filter name that GetAllSelectElems compares against.
        For Each item In m_taes
            Dim itemNode = node.Nodes.Add(item.TypeID + "(" + item.ElemList.Count.ToString + ")")
            itemNode.Name = item.TypeID
        Next
    End Sub

    ''' <summary>
    ''' Same as the parameter-filter mode, but each selection filter contributes the ids stored in
    ''' it.
    ''' </summary>
    Public Sub GetAllElemsBySelectionFilter()
        Dim selectFilters As List(Of SelectionFilterElement) = GetSelectionFilterElements()

        If Not selectFilters Is Nothing AndAlso selectFilters.Count > 0 Then
            For Each item In selectFilters
                Dim eids As List(Of ElementId) = GetElementsBySelectionFilter(item)
                If Not eids Is Nothing AndAlso eids.Count > 0 Then
                    Dim filtername As String = item.Name
                    Dim ty As New TypeAndELems

                    ty.TypeID = filtername
                    For Each item2 In eids
                        ty.ElemList.Add(item2.IntegerValue)
                    Next
                    m_taes.Add(ty)
                End If
            Next
        End If
        Me.TreeView1.Nodes.Clear()
        Dim node As TreeNode = Me.TreeView1.Nodes.Add("全部")
        For Each item In m_taes
            Dim itemNode = node.Nodes.Add(item.TypeID + "(" + item.ElemList.Count.ToString + ")")
            itemNode.Name = item.TypeID
        Next
    End Sub

    ''' <summary>
    ''' Returns every parameter filter element defined in the document.
    ''' </summary>
    Public Function GetParameterFilterElements() As List(Of Autodesk.Revit.DB.ParameterFilterElement)
        Dim fillter = New FilteredElementCollector(doc).OfClass(GetType(ParameterFilterElement))
        Dim lstoutFil As List(Of Autodesk.Revit.DB.ParameterFilterElement) = fillter.Select(Of Autodesk.Revit.DB.ParameterFilterElement)(Function(e) e).ToList
        Return lstoutFil
    End Function

    Public Function GetSelectionFilterElements() As List(Of SelectionFilterElement)
        Dim fillter = New FilteredElementCollector(doc).OfClass(GetType(SelectionFilterElement))
        Dim lstoutFil As List(Of SelectionFilterElement) = fillter.Select(Of SelectionFilterElement)(Function(e) e).ToList
        Return lstoutFil
    End Function

    ''' <summary>
    ''' Restricts the collector to the filter's categories (any of them, through the OR filter) and
    ''' then to its rule filter. An empty category set or a Nothing rule filter gives an empty list.
    ''' </summary>
    Public Function GetElementsByParamterFilter(ByVal parameterFilter As ParameterFilterElement) As List(Of ElementId)

        Dim categroies As ICollection(Of ElementId) = parameterFilter.GetCategories
        Dim filter As ElementFilter = RevitDevHelper.VesionHelper.GetElementFilterEx(parameterFilter)
        Dim targetElementIds As New List(Of ElementId)

        If Not categroies Is Nothing AndAlso Not filter Is Nothing Then
            If categroies.Count > 0 Then
                Dim catfilters As New List(Of ElementFilter)
                For Each item In categroies
                    Dim catFilter As New ElementCategoryFilter(item)
                    catfilters.Add(catFilter)
                Next
                Dim multifilter As New LogicalOrFilter(catfilters)
                ' WhereElementIsNotElementType keeps only instances, so type elements in those
                ' categories are left out.
                targetElementIds = New FilteredElementCollector(doc).WherePasses(multifilter).WherePasses(filter).WhereElementIsNotElementType().ToElementIds().ToList()
            End If
        End If

        Return targetElementIds

    End Function

    ''' <summary>
    ''' A selection filter stores explicit ids, so these are returned as they are, without any
    ''' category or level check.
    ''' </summary>
    Public Function GetElementsBySelectionFilter(ByVal selectionFilter As SelectionFilterElement) As List(Of ElementId)
        Dim targetElementIds = selectionFilter.GetElementIds().ToList()

        Return targetElementIds
    End Function

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        ' Hands the gathered elements to the handler with the select command. The handler acts on
        ' them only when Revit runs the raised event.
        Dim elems As List(Of Element) = GetAllSelectElems()
        If elems Is Nothing OrElse elems.Count = 0 Then
            MsgBox("请先勾选构件类型！", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        Else
            If elems.Count > 0 Then
                m_Handler.FuncName = "选中"
                m_Handler.elems = elems
                m_ExEvent.Raise()

            End If
        End If
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        Dim elems As List(Of Element) = GetAllSelectElems()
        If elems Is Nothing OrElse elems.Count = 0 Then
            MsgBox("请先勾选构件类型！", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        Else
            If elems.Count > 0 Then
                ' Same flow as Button7, but with the isolate command.
                m_Handler.FuncName = "隔离"
                m_Handler.elems = elems
                m_ExEvent.Raise()

            End If
        End If
    End Sub

    ''' <summary>
    ''' When m_stop is False, checking or unchecking a node pushes that state to its children. Each
    ''' child's change fires this handler again, so the whole subtree follows.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterCheck
        If m_stop Then
            Exit Sub
        End If
        CheckNode(e.Node)
    End Sub

    Private Sub CheckNode(ByVal node As TreeNode)
        For Each item As TreeNode In node.Nodes
            item.Checked = node.Checked
        Next
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Me.TreeView1.ExpandAll()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Me.TreeView1.CollapseAll()
    End Sub

    ''' <summary>
    ''' Inverts the leaf check states, then recomputes the parents with cascading turned off.
    ''' Otherwise setting a parent would overwrite the inverted leaves.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        For Each item As TreeNode In Me.TreeView1.Nodes
            fxNode(item)
        Next
        m_stop = True
        For Each item As TreeNode In Me.TreeView1.Nodes
            checkState(item)
        Next
        m_stop = False

    End Sub

    ''' <summary>
    ''' Only leaves are toggled. Inner nodes keep their state until checkState recomputes them.
    ''' </summary>
    Private Sub fxNode(ByVal node As TreeNode)
        If node.Nodes.Count > 0 Then
            For Each item As TreeNode In node.Nodes
                fxNode(item)
            Next
        Else
            If node.Checked Then
                node.Checked = False
            Else
                node.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A non-root node becomes checked if at least one direct child is checked. For example, a
    ''' class with 3 types where 1 was checked has 2 checked after inversion, so the class node
    ''' stays checked. Each child's state is read before that child is recomputed, which gives exact
    ''' results when the children are leaves.
    ''' </summary>
    Private Sub checkState(ByVal node As TreeNode)
        If node.Nodes.Count > 0 Then
            Dim count As Integer = 0
            For Each item As TreeNode In node.Nodes
                If item.Checked Then
                    count = count + 1
                End If
                checkState(item)
            Next
            ' Root nodes are left as they are.
            If node.Level = 0 Then

            Else
                If count = 0 Then
                    node.Checked = False
                Else
                    node.Checked = True
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' The level checklist is enabled only in the chosen-levels mode, and disabled while the active
    ''' view's level is used.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        Me.CheckedListBox1.Enabled = True
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        Me.CheckedListBox1.Enabled = False
    End Sub

    ''' <summary>
    ''' Opens the SelectElemsMsg dialog modally, blocking this form until it is closed.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim msgshow As New SelectElemsMsg
        msgshow.ShowDialog()

    End Sub
End Class
