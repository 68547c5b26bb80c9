' Builds, expands and collapses the result trees of a quantity-takeoff viewing form that runs
' inside Revit. Each tree loader shows a progress indicator, creates a view object (FbQdView,
' FbQdDeView, FbDeJJView, FjZsView or MCDViewClass), gives it a target tree and result collections
' through init, fills it with DataInsert, and then adds tree nodes. The tab loaders and
' selector-tree loaders run once per form, guarded by load flags. The room selector tree is built
' from the Revit document and the opening-category selector from a fixed list, and a click on one
' of their nodes passes the selected names to the matching loader. The expand and collapse buttons
' route by the selected tab to one tree, and two iterative walkers share the itemIdx cursor array
' to find and collapse the deepest expanded level of a TreeListView.
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports ReportCommonLib
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms.TreeListView
Imports System.Collections.Generic
Imports Autodesk.Revit.DB.Architecture

Partial Public Class ChaKanForm
    Inherits Form

    ''' <summary>
    ''' Loads the tree for the tab selected in TabDORLETOR, where indexes 0 to 5 each choose a
    ''' different view and target tree. Each index has its own IsLoad flag, so a tab's tree is built
    ''' the first time it is shown and later selections only refresh the group caption. Indexes 0
    ''' and 2 use FbQdView, indexes 1 and 3 use FbQdDeView with colQDDEDJ and paired collections,
    ''' and indexes 4 and 5 use FbDeJJView.
    ''' </summary>
    Private Sub LoadGCLQDDE()

        If TabDORLETOR.SelectedIndex = 0 Then

            ' The caption is set before the loaded check, so it follows the selected tab even when
            ' the tree is already built.
            GRBDorletor.Text = "分部清单工程量（不含定额）"
            If DORLETOR_FBQDIsLoad = True Then Exit Sub
            ' The flag is set before the data load starts, so entering this branch again returns
            ' at once instead of rebuilding the tree.
            DORLETOR_FBQDIsLoad = True
            Dim frm As New LoadingProgressClass
            Try
                ' StartProgress sits inside the Try, so EndProgress in Finally always closes the
                ' indicator, even if a view call throws.
                frm.StartProgress("正在取数据")
                Dim frmobj As New FbQdView

                frmobj.init(tlGclqd, autoQdkResultCol, autoSgqdkResultCol, autoUnionqdkResultCol)
                ' Only this branch passes False as the third DataInsert argument; the other five
                ' branches pass True.
                frmobj.DataInsert(s_isShowNegative, s_isShowZero, False, s_isUnionGirderFormula)
                ' s_isShowCharacter is a shared field, so setting it here also changes what tabs 2
                ' and 3 pass later, because they use its current value; LoadGCLSWL can leave that
                ' value False.
                s_isShowCharacter = True
                frmobj.AddDORLETORTree(frmobj.list, s_isShowCharacter, False, s_isAfterArrangement, s_isUnitTransform, False, "sys_qd_xmtz2_Az", False, False)
            Finally
                frm.EndProgress()
            End Try
            ' Expansion and the status update run after the Finally block, so they happen only
            ' when loading did not throw.
            ExpandNodesByLevel(1, tlGclqd)
            ShowInfoInStatus(tlGclqd, 1, 4, 5, tlStatusGclqd)

        ElseIf TabDORLETOR.SelectedIndex = 1 Then
            GRBDorletor.Text = "分部清单工程量（含定额）"
            If DORLETOR_FBQdDeIsLoad = True Then Exit Sub
            DORLETOR_FBQdDeIsLoad = True
            Dim frm As New LoadingProgressClass
            Try
                frm.StartProgress("正在取数据")
                Dim frmobj As New FbQdDeView
                frmobj.colQDDEDJ = colQDDEDJ
                ' Collections are passed as qdk/dek pairs for the auto, sg and union sets,
                ' followed by two Nothing arguments.
                frmobj.init(TreeQdDeResult, autoQdkResultCol, autoDekResultCol, autoSgqdkResultCol,
                            autoSgDekResultCol, autoUnionqdkResultCol, autoUnionDekResultCol, Nothing, Nothing)
                frmobj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)

                s_isShowCharacter = True
                ' FbQdDeView.AddDORLETORTree takes one flag fewer than the FbQdView call above
                ' (eight arguments against nine), so s_isAfterArrangement and s_isUnitTransform
                ' move one position earlier.
                frmobj.AddDORLETORTree(frmobj.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, False, "sys_qd_xmtz2_Az", False, False)

            Finally
                frm.EndProgress()
            End Try
            ExpandNodesByLevel(1, TreeQdDeResult)
            ShowInfoInStatus(TreeQdDeResult, 1, 4, 5, tlStatusGclqdde)
        End If
        ' These are separate If blocks rather than ElseIf, but SelectedIndex holds a single value,
        ' so at most one block runs per call.
        If TabDORLETOR.SelectedIndex = 2 Then

            GRBDorletor.Text = "措施清单工程量（不含定额）"
            If DORLETOR_CSQDIsload = True Then Exit Sub
            DORLETOR_CSQDIsload = True
            Dim frm As New LoadingProgressClass
            Try
                frm.StartProgress("正在取数据")
                Dim frmobj As New FbQdView
                frmobj.init(TreeCSQdResult, CsqdResultcol, sgCsqdResultcol, unionCsqdResultcol)
                frmobj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                ' The measure-list tabs pass True in the sixth position and "sys_qd_xmtz2", where
                ' tabs 0 and 1 pass False and "sys_qd_xmtz2_Az".
                frmobj.AddDORLETORTree(frmobj.list, s_isShowCharacter, False, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2", False, False)
            Finally
                frm.EndProgress()
            End Try

            ExpandNodesByLevel(1, TreeCSQdResult)
            ShowInfoInStatus(TreeCSQdResult, 1, 4, 5, tlStatusGclcsqd)

        End If
        If TabDORLETOR.SelectedIndex = 3 Then
            GRBDorletor.Text = "措施清单工程量（含定额）"
            If DORLETOR_CSQdDeIsload = True Then Exit Sub
            DORLETOR_CSQdDeIsload = True
            Dim frm As New LoadingProgressClass
            Try
                frm.StartProgress("正在取数据")
                Dim frmobj As New FbQdDeView
                frmobj.colQDDEDJ = colQDDEDJ
                frmobj.init(TreeCSQdDeResults, CsqdResultcol, CsdeResultCol, sgCsqdResultcol,
                            sgCsdeResultCol, unionCsqdResultcol, unionCsdeResultCol, Nothing, Nothing)
                frmobj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                frmobj.AddDORLETORTree(frmobj.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2", False, False)

            Finally
                frm.EndProgress()
            End Try
            ExpandNodesByLevel(1, TreeCSQdDeResults)
            ShowInfoInStatus(TreeCSQdDeResults, 1, 4, 5, tlStatusGclcsqdde)

        End If

        If TabDORLETOR.SelectedIndex = 4 Then
            GRBDorletor.Text = "分部工程量定额"
            If DORLETOR_FBDeIsload = True Then Exit Sub
            DORLETOR_FBDeIsload = True
            Dim frm As New LoadingProgressClass
            Try
                frm.StartProgress("正在取数据")
                Dim frmobj As New FbDeJJView
                frmobj.init(TreeFBde, DekResultCol, sgDekResultCol, unionDekResultCol)
                frmobj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                ' FbDeJJView.AddDorletorTree takes only the list and s_isShowNegative.
                frmobj.AddDorletorTree(frmobj.list, s_isShowNegative)

            Finally
                frm.EndProgress()
            End Try
            ExpandNodesByLevel(1, TreeFBde)
            ShowInfoInStatus(TreeFBde, 1, 4, 5, tlStatusGclfbde)
        End If
        If TabDORLETOR.SelectedIndex = 5 Then
            GRBDorletor.Text = "措施工程量定额"
            If DORLETOR_CSDeIsload = True Then Exit Sub
            DORLETOR_CSDeIsload = True
            Dim frm As New LoadingProgressClass
            Try
                frm.StartProgress("正在取数据")
                Dim frmobj As New FbDeJJView
                frmobj.init(TreeCSDe, CsdeResultCol, sgCsdeResultCol, unionCsdeResultCol)
                frmobj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                frmobj.AddDorletorTree(frmobj.list, s_isShowNegative)

            Finally
                frm.EndProgress()
            End Try
            ExpandNodesByLevel(1, TreeCSDe)
            ShowInfoInStatus(TreeCSDe, 1, 4, 5, tlStatusGclcsde)

        End If


    End Sub

    ''' <summary>
    ''' Loads a list tree into the caller's tlSwl through FbQdView. isQDRule selects which result
    ''' collection is filtered by FiltrateSwlData and which union collection goes with it;
    ''' sgqdkResultCol is passed in both cases.
    ''' </summary>
    Private Sub LoadGCLSWL(isQDRule As Boolean, ByRef tlSwl As TreeList)
        ' One flag guards every call, so after the first load any later call returns without
        ' touching the tree, whatever tlSwl or isQDRule it receives.
        If SWLGCL_FBQDIsLoad = True Then Exit Sub
        SWLGCL_FBQDIsLoad = True
        Dim frm As New LoadingProgressClass
        Try
            frm.StartProgress("正在取数据")
            Dim frmobj As New FbQdView
            If isQDRule Then
                Dim qdCol = FiltrateSwlData(swlQDResultCol)
                frmobj.init(tlSwl, qdCol, sgqdkResultCol, zdyQDUnionqdkResultCol)
            Else
                Dim qdCol = FiltrateSwlData(swlResultCol)
                frmobj.init(tlSwl, qdCol, sgqdkResultCol, zdyUnionqdkResultCol)
            End If
            frmobj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
            ' This leaves s_isShowCharacter False for later loads of tabs 2 and 3 in LoadGCLQDDE,
            ' unless tab 0 or 1 sets it back to True first.
            s_isShowCharacter = False
            ' Fixed values are passed here in place of s_isAfterArrangement and s_isUnitTransform,
            ' so those settings do not affect this tree.
            frmobj.AddDORLETORTree(frmobj.list, s_isShowCharacter, True, False, False, True, "sys_qd_xmtz2", False, False)
        Finally
            frm.EndProgress()
        End Try
        ExpandNodesByLevel(1, tlSwl)
    End Sub
    ''' <summary>
    ''' Builds the room selector tree once. zs_load is set even when ZsTree_load found no rooms and
    ''' returned early, so the tree is not rebuilt on later calls.
    ''' </summary>
    Private Sub LoadFJZS(ByRef tvZs As TreeView)

        If zs_load = False Then
            ZsTree_load(tvZs)
            zs_load = True
        End If
    End Sub
    ''' <summary>
    ''' Fills two collections from the rooms with nonzero area: fjNameCol maps each room id (as key)
    ''' to its name, and nameCol holds each distinct name once, keyed by itself, in first-seen
    ''' order. For rooms A (id 101), B (id 102) and A (id 103), fjNameCol gets three entries and
    ''' nameCol gets A and B. With no such rooms, a dialog is shown and both ByRef arguments keep
    ''' the values passed in, which ZsTree_load passes as Nothing.
    ''' </summary>
    Private Sub GetRoomNames(doc As Autodesk.Revit.DB.Document, ByRef nameCol As Microsoft.VisualBasic.Collection, ByRef fjNameCol As Microsoft.VisualBasic.Collection)
        '获取所有非面积为零的房间
        Dim rooms As New List(Of Autodesk.Revit.DB.Architecture.Room)
        GetRooms(doc, rooms)
        If rooms Is Nothing OrElse rooms.Count = 0 Then
            Autodesk.Revit.UI.TaskDialog.Show("提示", "工程中没有任何房间数据")
            Exit Sub
        End If
        fjNameCol = New Microsoft.VisualBasic.Collection
        nameCol = New Microsoft.VisualBasic.Collection
        Dim existname As New List(Of String)
        For Each room In rooms
            Dim name = room.Name
            Dim roomid = room.Id.IntegerValue
            ' Room ids are unique within a document, so this key does not repeat; the Integer id
            ' is used as the Collection's string key.
            fjNameCol.Add(name, roomid)
            ' Contains checks keys, and each name is stored under itself as key, so this skips
            ' duplicate names before Add could throw on a repeated key.
            If nameCol.Contains(name) = True Then Continue For
            nameCol.Add(name, name)
        Next

    End Sub
    '获取所有面积不为零的房间
    Private Function GetRooms(doc As Autodesk.Revit.DB.Document, ByRef rooms As List(Of Autodesk.Revit.DB.Architecture.Room)) As Boolean
        ' Collects rooms through RoomFilter into the caller's list, which must already exist; the
        ' method appends to it and does not clear it.
        Dim filter As New Architecture.RoomFilter()
        Dim roomcollector = New FilteredElementCollector(doc).WherePasses(filter)
        Dim roomiterator = roomcollector.GetElementIterator()
        roomiterator.Reset()
        While (roomiterator.MoveNext())
            Dim element = roomiterator.Current()
            Dim roon = TryCast(element, Room)
            If roon Is Nothing = True Then Continue While
            ' Rooms whose Area is at most 0.0001 in Revit internal units are skipped, which drops
            ' rooms that report zero area.
            If roon.Area <= 0.0001 Then Continue While
            rooms.Add(roon)
        End While

        Return True
    End Function
    ''' <summary>
    ''' Rebuilds the room tree as one root with a child for each distinct room name. The id-to-name
    ''' collection is stored in the tree's Tag so LoadZSHZData can pass it to FjZsView later.
    ''' </summary>
    Private Sub ZsTree_load(ByRef tvZs As TreeView)
        tvZs.Nodes.Clear()
        Dim nameCol As Microsoft.VisualBasic.Collection = Nothing
        Dim fjNameCol As Microsoft.VisualBasic.Collection = Nothing
        GetRoomNames(m_doc, nameCol, fjNameCol)
        ' nameCol stays Nothing when GetRoomNames found no rooms, which leaves the tree empty with
        ' no root.
        If nameCol Is Nothing Then Exit Sub
        Dim root = tvZs.Nodes.Add("所有房间")
        tvZs.Tag = fjNameCol
        Dim tvNode As TreeNode
        ' VB Collection indexes start at 1.
        For i = 1 To nameCol.Count
            tvNode = root.Nodes.Add(CStr(nameCol(i)))
        Next
        root.Expand()

    End Sub
    ''' <summary>
    ''' Clears highlighting on every top-level node, and through SetColor on nodes that have
    ''' children, then builds the list of room names for the clicked node. A leaf gives its own name
    ''' and is highlighted; a parent gives the names of its direct children, so clicking the root
    ''' selects every distinct room name.
    ''' </summary>
    Private Sub TreeViewZS_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvZshz.NodeMouseClick

        Dim selnode As TreeNode
        Dim i As Integer
        For i = 0 To tvZshz.Nodes.Count - 1
            selnode = tvZshz.Nodes(i)
            selnode.BackColor = System.Drawing.Color.White
            If selnode.Nodes.Count <> 0 Then

                SetColor(selnode)

            End If

        Next
        Dim fjname As String() = Nothing
        selnode = e.Node

        If selnode.Nodes.Count = 0 Then
            ReDim fjname(0)
            fjname(0) = e.Node.Text
            e.Node.BackColor = System.Drawing.Color.SkyBlue
        Else
            ' A parent has at least one child in this branch, so the array is never empty.
            ReDim fjname(selnode.Nodes.Count - 1)
            For i = 0 To selnode.Nodes.Count - 1
                fjname(i) = selnode.Nodes(i).Text
            Next


        End If

        LoadZSHZData(fjname, tvZshz, tlZshz)


    End Sub
    ''' <summary>
    ''' Fills tlZs with summary data for the given room names through a new FjZsView on each call,
    ''' using tvZs.Tag (set by ZsTree_load) and the zscol and zsfjidCol collections.
    ''' </summary>
    Private Sub LoadZSHZData(ByVal fjname As String(),
                              ByVal tvZs As TreeView,
                              ByRef tlZs As TreeList)
        ' Empty input returns before the progress indicator is started.
        If fjname Is Nothing OrElse fjname.Length = 0 Then Exit Sub
        Dim objprogress As New LoadingProgressClass
        ' StartProgress is outside the Try, so a throw there skips EndProgress; once it succeeds,
        ' Finally always closes the indicator.
        objprogress.StartProgress("正在取数据")
        Dim fjZs As FjZsView
        Try
            fjZs = New FjZsView
            fjZs.fjidnameCol = tvZs.Tag
            fjZs.col = zscol
            fjZs.fjnameidCol = zsfjidCol
            fjZs.init(tlZs, False)
            ' isZsFirst makes DataInsert run only on the first call of the form; later calls go
            ' straight to TreeAdd.
            If isZsFirst Then
                fjZs.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula, False, False, False, False)
                isZsFirst = False
            End If
            fjZs.TreeAdd(fjname, False, False)
        Finally
            objprogress.EndProgress()
        End Try

        ExpandNodesByLevel(2, tlZs)
        ShowInfoInStatus(tlZs, 2, 3, 4, tlStatusZshz)
    End Sub

    ''' <summary>
    ''' Builds the opening-category tree once per form, guarded by Mcd_load.
    ''' </summary>
    Private Sub LoadMCD(ByRef tv As TreeView)
        If Mcd_load = False Then
            MCDTree_load(tv)
            Mcd_load = True
        End If
    End Sub
    ''' <summary>
    ''' The six child labels are fixed here and are passed unchanged to MCDViewClass.TreeAdd when
    ''' clicked, so renaming one also changes what is requested.
    ''' </summary>
    Private Sub MCDTree_load(ByRef tv As TreeView)

        tv.Nodes.Clear()
        Dim root = tv.Nodes.Add("所有构件")
        root.Nodes.Add("门")
        root.Nodes.Add("窗")
        root.Nodes.Add("洞")
        root.Nodes.Add("门联窗")
        root.Nodes.Add("飘窗")
        root.Nodes.Add("转角飘窗")
        tv.ExpandAll()

    End Sub
    ''' <summary>
    ''' Uses the same highlighting and name gathering as the room tree: a leaf sends its own label,
    ''' and the root sends all six category labels.
    ''' </summary>
    Private Sub TreeMCD_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvMcdhz.NodeMouseClick
        Dim selnode As TreeNode
        Dim i As Integer

        For i = 0 To tvMcdhz.Nodes.Count - 1
            selnode = tvMcdhz.Nodes(i)
            selnode.BackColor = System.Drawing.Color.White
            If selnode.Nodes.Count <> 0 Then

                SetColor(selnode)

            End If

        Next
        Dim fjname As String() = Nothing
        selnode = e.Node

        If selnode.Nodes.Count = 0 Then
            ReDim fjname(0)
            fjname(0) = e.Node.Text
            e.Node.BackColor = System.Drawing.Color.SkyBlue
        Else
            ReDim fjname(selnode.Nodes.Count - 1)
            For i = 0 To selnode.Nodes.Count - 1
                fjname(i) = selnode.Nodes(i).Text
            Next


        End If

        LoadMCDHZData(fjname, tlMcdhz)

    End Sub
    ''' <summary>
    ''' Unlike LoadZSHZData, DataInsert runs on every call with a fresh MCDViewClass, so each click
    ''' reloads the data before TreeAdd adds the requested categories.
    ''' </summary>
    Private Sub LoadMCDHZData(ByVal fjname As String(),
                              ByRef tlMcd As TreeList)
        If fjname Is Nothing OrElse fjname.Length = 0 Then Exit Sub
        Dim objprogress As New LoadingProgressClass
        objprogress.StartProgress("正在取数据")
        Dim mcdobj As MCDViewClass
        Try
            mcdobj = New MCDViewClass
            mcdobj.init(tlMcd)
            mcdobj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
            mcdobj.TreeAdd(fjname)
        Finally
            objprogress.EndProgress()
        End Try

        ExpandNodesByLevel(1, tlMcd)
        ShowInfoInStatus(tlMcd, 1, 3, 4, tlStatusMcdhz)
    End Sub
    ''' <summary>
    ''' Collapses the tree on the current tab. The outer tab is matched by its Name and the inner
    ''' tab controls by SelectedIndex; a tab name not listed here leaves every tree unchanged.
    ''' </summary>
    Private Sub BtnColse_Click(sender As Object, e As EventArgs) Handles BtnColse.Click
        If TabZong.SelectedTab.Name = "qddegj" Then
            tlQddemx.CollapseAll()
        End If
        If TabZong.SelectedTab.Name = "qddefbfx" Then
            If TabFbFormula.SelectedIndex = 0 Then '分部清单分析
                tlFbfxqd.CollapseAll()

            ElseIf TabFbFormula.SelectedIndex = 1 Then '分部清单分析（定额）
                TreeFbDeFormual.CollapseAll()
            ElseIf TabFbFormula.SelectedIndex = 2 Then '分部定额分析
                TreeDEJJ.CollapseAll()

            ElseIf TabFbFormula.SelectedIndex = 3 Then '措施清单分析
                tlCsqd.CollapseAll()
            ElseIf TabFbFormula.SelectedIndex = 4 Then    '措施清单分析（定额）
                TreeCSqdde.CollapseAll()
            ElseIf TabFbFormula.SelectedIndex = 5 Then   '措施定额分析
                TreeCSJJ.CollapseAll()

            End If
        End If

        If TabZong.SelectedTab.Name = "qddecsqd" Then
            If TabControCuos.SelectedIndex = 0 Then
                tlCsqd1.CollapseAll()
            ElseIf TabControCuos.SelectedIndex = 1 Then
                TreeCSqdde1.CollapseAll()
            ElseIf TabControCuos.SelectedIndex = 2 Then
                TreeCSJJ1.CollapseAll()

            End If
        End If

        If TabZong.SelectedTab.Name = "qddegcl" Then
            If TabDORLETOR.SelectedIndex = 0 Then
                tlGclqd.CollapseAll()
            ElseIf TabDORLETOR.SelectedIndex = 1 Then
                TreeQdDeResult.CollapseAll()

            ElseIf TabDORLETOR.SelectedIndex = 2 Then
                TreeCSQdResult.CollapseAll()
            Else
                TreeCSQdDeResults.CollapseAll()
            End If
        End If

        If TabZong.SelectedTab.Name = "qddezshz" Then
            tlZshz.CollapseAll()

        End If
        If TabZong.SelectedTab.Name = "qddemcdhz" Then
            tlMcdhz.CollapseAll()

        End If

        If TabZong.SelectedTab.Name = "swlgj" Then
            tlSwlmx.CollapseAll()
        End If
        If TabZong.SelectedTab.Name = "swlgcl" Then
            tlSwlhz.CollapseAll()
        End If
        If TabZong.SelectedTab.Name = "zbhz" Then
            tlZbhz.CollapseAll()
        End If
    End Sub
    ''' <summary>
    ''' Mirrors BtnColse_Click with ExpandAll, so a change to the tab-to-tree mapping must be made
    ''' in both methods.
    ''' </summary>
    Private Sub BtnExpand_Click(sender As Object, e As EventArgs) Handles BtnExpand.Click
        '全部展开
        If TabZong.SelectedTab.Name = "qddegj" Then

            tlQddemx.ExpandAll()
        End If
        If TabZong.SelectedTab.Name = "qddefbfx" Then
            If TabFbFormula.SelectedIndex = 0 Then '分部清单分析
                tlFbfxqd.ExpandAll()
            ElseIf TabFbFormula.SelectedIndex = 1 Then '分部清单分析（定额）
                TreeFbDeFormual.ExpandAll()

            ElseIf TabFbFormula.SelectedIndex = 2 Then '分部定额分析

                TreeDEJJ.ExpandAll()
            ElseIf TabFbFormula.SelectedIndex = 3 Then '措施清单分析

                tlCsqd.ExpandAll()
            ElseIf TabFbFormula.SelectedIndex = 4 Then    '措施清单分析（定额）
                TreeCSqdde.ExpandAll()
            ElseIf TabFbFormula.SelectedIndex = 5 Then   '措施定额分析
                TreeCSJJ.ExpandAll()
            End If
        End If

        If TabZong.SelectedTab.Name = "qddecsqd" Then
            If TabControCuos.SelectedIndex = 0 Then
                tlCsqd1.ExpandAll()
            ElseIf TabControCuos.SelectedIndex = 1 Then
                TreeCSqdde1.ExpandAll()
            ElseIf TabControCuos.SelectedIndex = 2 Then
                TreeCSJJ1.ExpandAll()

            End If
        End If
        If TabZong.SelectedTab.Name = "qddegcl" Then
            If TabDORLETOR.SelectedIndex = 0 Then
                tlGclqd.ExpandAll()

            ElseIf TabDORLETOR.SelectedIndex = 1 Then
                TreeQdDeResult.ExpandAll()
            ElseIf TabDORLETOR.SelectedIndex = 2 Then
                TreeCSQdResult.ExpandAll()
            Else
                TreeCSQdDeResults.ExpandAll()
            End If
        End If
        If TabZong.SelectedTab.Name = "qddezshz" Then

            tlZshz.ExpandAll()

        End If

        If TabZong.SelectedTab.Name = "qddemcdhz" Then
            tlMcdhz.ExpandAll()
        End If
        If TabZong.SelectedTab.Name = "swlgj" Then
            tlSwlmx.ExpandAll()
        End If
        If TabZong.SelectedTab.Name = "swlgcl" Then
            tlSwlhz.ExpandAll()
        End If
        If TabZong.SelectedTab.Name = "zbhz" Then
            tlZbhz.ExpandAll()
        End If

    End Sub
    ''' <summary>
    ''' Routes by TabZong.SelectedIndex instead of tab Name, so it depends on the order of the tabs.
    ''' Only the first three TabFbFormula pages are handled here.
    ''' </summary>
    Private Sub BtnItemExpand_Click(sender As Object, e As EventArgs)
        '展开所选内容的全部内容
        If TabZong.SelectedIndex = 0 Then
            ' BeginUpdate and EndUpdate suspend redraw, so the recursive expansion repaints only
            ' once.
            tlQddemx.BeginUpdate()
            TreeListExpand(tlQddemx)
            tlQddemx.EndUpdate()
        ElseIf TabZong.SelectedIndex = 1 Then
            If TabFbFormula.SelectedIndex = 0 Then '分部清单分析
                tlFbfxqd.BeginUpdate()

                TreeListExpand(tlFbfxqd)

                tlFbfxqd.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 1 Then '分部清单分析（定额）
                TreeFbDeFormual.BeginUpdate()

                TreeListExpand(TreeFbDeFormual)


                TreeFbDeFormual.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 2 Then '分部定额分析
                TreeDEJJ.BeginUpdate()

                TreeListExpand(TreeDEJJ)


                TreeDEJJ.EndUpdate()
            End If
        ElseIf TabZong.SelectedIndex = 2 Then
            If TabControCuos.SelectedIndex = 0 Then
                tlCsqd1.BeginUpdate()

                TreeListExpand(tlCsqd1)


                tlCsqd1.EndUpdate()


            ElseIf TabControCuos.SelectedIndex = 1 Then
                TreeCSqdde1.BeginUpdate()

                TreeListExpand(TreeCSqdde1)


                TreeCSqdde1.EndUpdate()
            ElseIf TabControCuos.SelectedIndex = 2 Then
                TreeCSJJ1.BeginUpdate()

                TreeListExpand(TreeCSJJ1)


                TreeCSJJ1.EndUpdate()

            End If
        ElseIf TabZong.SelectedIndex = 3 Then

            If TabDORLETOR.SelectedIndex = 0 Then
                tlGclqd.BeginUpdate()

                TreeListExpand(tlGclqd)

                tlGclqd.EndUpdate()

            ElseIf TabDORLETOR.SelectedIndex = 1 Then
                TreeQdDeResult.BeginUpdate()

                TreeListExpand(TreeQdDeResult)


                TreeQdDeResult.EndUpdate()
            ElseIf TabDORLETOR.SelectedIndex = 2 Then
                TreeCSQdResult.BeginUpdate()

                TreeListExpand(TreeCSQdResult)


                TreeCSQdResult.EndUpdate()
            Else
                TreeCSQdDeResults.BeginUpdate()

                TreeListExpand(TreeCSQdDeResults)


                TreeCSQdDeResults.EndUpdate()
            End If

        ElseIf TabZong.SelectedIndex = 4 Then

            tlZshz.BeginUpdate()

            TreeListExpand(tlZshz)


            tlZshz.EndUpdate()
        End If
        If TabZong.SelectedIndex = 5 Then
            tlMcdhz.BeginUpdate()

            TreeListExpand(tlMcdhz)


            tlMcdhz.EndUpdate()
        End If
    End Sub
    ''' <summary>
    ''' Recursive helper for TreeListExpand: a collapsed child is expanded with ExpandAll, and an
    ''' already expanded child is descended into so its own collapsed children get expanded.
    ''' </summary>
    Private Sub TreeIsExpand(item As TreeListNode)
        If item.Nodes.Count = 0 Then Exit Sub

        For j = 0 To item.Nodes.Count - 1
            If item.Nodes(j).Expanded = False Then
                item.Nodes(j).ExpandAll()
            Else
                TreeIsExpand(item.Nodes(j))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Expands every root with ExpandAll, then walks the expanded roots through TreeIsExpand to
    ''' catch children that ExpandAll left collapsed.
    ''' </summary>
    Private Sub TreeListExpand(treeListItem As TreeList)
        If treeListItem.Nodes.Count = 0 Then Exit Sub
        For i = 0 To treeListItem.Nodes.Count - 1
            treeListItem.Nodes(i).ExpandAll()
            If treeListItem.Nodes(i).Expanded = False Then
                Dim aa As Object = treeListItem.Nodes(i)
            Else
                TreeIsExpand(treeListItem.Nodes(i))
            End If
        Next


    End Sub

    Private Sub BtnItemClose_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Collapses every item that has children at the deepest level where an expanded parent exists,
    ''' so each call folds the tree up by one level. With root A expanded, holding B expanded,
    ''' holding leaf C, GetMasLevel returns 1 and only B is collapsed; a second call returns 0 and
    ''' collapses A. The walk is an iterative depth-first preorder in which itemIdx(level) is the
    ''' current item's index among its siblings.
    ''' </summary>
    Private Sub TreeisCollApse(data As TreeListView, index As Integer)

        If data.ItemsCount = 0 Then Exit Sub
        Dim curItem As TreeListViewItem = data.Items(0)
        Dim maxLevel As Integer = 0
        ' GetMasLevel overwrites the shared itemIdx array, so the cursor for the first item's
        ' level is reset again below.
        maxLevel = GetMasLevel(data)


        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        data.BeginUpdate()
        Do While True
            If curItem.Items.Count <> 0 And curItem.Level = maxLevel Then
                If curItem.IsExpanded = True Then
                    curItem.Collapse()

                End If

            End If

            ' Descends into the first child whether or not the item is expanded, so collapsed
            ' subtrees are still visited.
            If curItem.ChildrenCount > 0 Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                ' With no children, the walk climbs until it finds an item that has a next
                ' sibling, or stops at the last root.
                Dim parNode As TreeListViewItem = curItem.Parent
                Do While True
                    If curItem.Level = 0 Then
                        ' At the last root EndUpdate is called here, because this is the only exit
                        ' from the loop.
                        If itemIdx(0) = data.Items.Count - 1 Then
                            data.EndUpdate()
                            Exit Sub
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit Do
                        End If

                    Else
                        ' When the current item is the last child of parNode, move up one level
                        ' and keep looking for a next sibling.
                        If itemIdx(curItem.Level) = parNode.Items.Count - 1 Then
                            curItem = parNode
                            parNode = curItem.Parent
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parNode.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    End If

                Loop
            End If
        Loop



    End Sub
    ''' <summary>
    ''' Returns the deepest Level of any item that has children and is expanded, or 0 when none is
    ''' expanded or the list is empty. It uses the same sibling-cursor walk as TreeisCollApse and
    ''' leaves itemIdx in its final walk state.
    ''' </summary>
    Private Function GetMasLevel(data As TreeListView) As Integer
        If data.ItemsCount = 0 Then Return 0
        Dim curItem As TreeListViewItem = data.Items(0)
        Dim maxLevel As Integer = 0
        itemIdx(curItem.Level) = 0
        Do While True
            If curItem.Items.Count <> 0 Then
                If curItem.IsExpanded = True Then

                    If maxLevel < curItem.Level Then
                        maxLevel = curItem.Level
                    End If
                End If

            End If
            ' Uses the same descent rule as TreeisCollApse, so children are visited even under
            ' collapsed items.
            If curItem.ChildrenCount > 0 Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parNode As TreeListViewItem = curItem.Parent
                Do While True
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            Return maxLevel
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit Do
                        End If

                    Else
                        If itemIdx(curItem.Level) = parNode.Items.Count - 1 Then
                            curItem = parNode
                            parNode = curItem.Parent
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parNode.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If
        Loop
    End Function

End Class
