' Fills a stage tree from the selected elements and the type names stored on their element types,
' and turns a clicked tree node into the stage/type filter handed to the report views that fill
' the DevExpress tree lists. The views are created on first use and kept in form fields, and their
' data is inserted only once, guarded by first-time flags. The closing handler clears the shared
' result collections. Separate button handlers expand or collapse the tree list on the selected
' tab one level at a time.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports RevitLib.RevitDBOClass
Imports DevExpress.XtraTreeList.Nodes
Imports ReportCommonLib
Imports TJReportData

Partial Public Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form

#Region "带Rule标志版型 begin"

    '钢筋的钢筋零时存储数组
    '初步处理的数据存储
    'gjqddeviewList和gjdeviewList用于存储后续处理之前的梁钢筋数据（目的：因对象分类不同，便于数据的添加和获取）

    ''欲增加过桥钢筋，所用全局变量

    '最终要显示的主梁荷载图钢筋，以荷载工况名和钢筋属性作为key存入（可用于比较）

    '自主梁荷载图钢筋，以标段名和钢筋属性作为key存入（可用于比较）

#End Region

#Region "不带Rule标志版型 begin"
    ''' <summary>
    ''' Searches only the direct children of sourceNode for exact text equality. On a match it sets
    ''' retriveNode and returns True. Otherwise it returns False and leaves retriveNode as it was.
    ''' </summary>
    Private Function IsExistNode(ByVal sourceNode As TreeNode, ByVal typeOrClassname As String, ByRef retriveNode As TreeNode) As Boolean
        If sourceNode.Nodes.Count = 0 Then
            Return False
        Else
            For Each node As TreeNode In sourceNode.Nodes
                If node.Text = typeOrClassname Then
                    retriveNode = node
                    Return True
                End If
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a three-level tree. The root is "全部", the second level holds each distinct element
    ''' name, and the third level holds the type names read from the type of every element in
    ''' m_listStage that carries that name.
    ''' </summary>
    Private Sub BindStageName(tvStage As TreeView, listSelectedRoom As Generic.List(Of Autodesk.Revit.DB.Element))
        tvStage.Nodes.Clear()
        Dim colRoomNameKeyIsName As Collection = Nothing
        Dim colRoomNameKeyIsId As Collection = Nothing
        ' The two collections come back only when listSelectedRoom has items; otherwise they stay
        ' Nothing and the tree is left empty.
        GetRoomNames(PubModule.m_doc, listSelectedRoom, colRoomNameKeyIsName, colRoomNameKeyIsId)

        If colRoomNameKeyIsName Is Nothing Then
            Return
        End If

        Dim rootNode As TreeNode = tvStage.Nodes.Add("全部")
        ' The Id-keyed name collection is kept on the TreeView's Tag so that handlers holding only
        ' the control can map an element Id back to its name.
        tvStage.Tag = colRoomNameKeyIsId
        Dim retriveNode As TreeNode
        Dim numberOfStageName As Integer = colRoomNameKeyIsName.Count
        ' VB Collection indexes start at 1, so the names are walked in the order they were first
        ' seen.
        For i As Integer = 1 To numberOfStageName
            retriveNode = rootNode.Nodes.Add(colRoomNameKeyIsName(i))

            Dim colClassName As Collection
            colClassName = New Collection
            For Each ele As Autodesk.Revit.DB.Element In m_listStage
                If (ele.Name = colRoomNameKeyIsName(i)) Then
                    Dim stageTypeArray As String() = GetStageTypeArray(ele)
                    If Not stageTypeArray Is Nothing AndAlso stageTypeArray.Length <> 0 Then
                        For Each itemclassName As String In stageTypeArray
                            ' The key joins the name and the type name, and colClassName is
                            ' rebuilt for each name, so repeats are removed only within one name.
                            ' Example: two elements named "A" whose types give "KL1,L2" and "L2"
                            ' produce just the children KL1 and L2 under "A".
                            If Not colClassName.Contains(colRoomNameKeyIsName(i) + itemclassName) Then
                                colClassName.Add(colRoomNameKeyIsName(i) + itemclassName, colRoomNameKeyIsName(i) + itemclassName)
                                retriveNode.Nodes.Add(itemclassName)
                            End If
                        Next
                    End If
                End If
            Next
        Next
        rootNode.Expand()
    End Sub

    Private Function GetStageTypeArray(stage As Autodesk.Revit.DB.Element) As String()
        ' The value is read from the element's type, not the element itself, so every instance of
        ' one type returns the same list.
        Dim typeNames As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(stage.GetTypeId()), GlobalModifyParams.sTypeNameSchemaProperty, PubModule.m_doc)
        If String.IsNullOrWhiteSpace(typeNames) = True Then
            Return Nothing
        Else
            ' Example: "KL1-梁,L2-梁" becomes "KL1,L2", and the split then gives {"KL1", "L2"}. The
            ' parts are not trimmed, and empty parts between consecutive commas are kept.
            typeNames = typeNames.Replace("-梁", "")
            Dim array As String() = typeNames.Split(",")
            Return array
        End If
    End Function

    ''' <summary>
    ''' Returns False without touching either ByRef collection when the list is Nothing or empty.
    ''' Callers therefore start both collections as Nothing and test for that.
    ''' </summary>
    Private Function GetRoomNames(ByVal doc As Document, ByVal listSelectedRoom As Generic.List(Of Autodesk.Revit.DB.Element), ByRef colRoomNameKeyIsName As Collection, ByRef colRoomNameKeyIsId As Collection) As Boolean
        If listSelectedRoom Is Nothing OrElse listSelectedRoom.Count = 0 Then
            Return False
        Else
            colRoomNameKeyIsId = New Collection
            colRoomNameKeyIsName = New Collection
            For Each elem As Autodesk.Revit.DB.Element In listSelectedRoom
                Dim roomName As String = elem.Name
                Dim id As Integer = elem.Id.IntegerValue
                ' The Id-keyed collection gets one entry per element, and its Integer key is
                ' converted to a string key by Collection.Add.
                colRoomNameKeyIsId.Add(roomName, id)
                ' Name keys must be unique in a Collection, so repeated names are added only once
                ' and colRoomNameKeyIsName ends up holding each distinct name.
                If colRoomNameKeyIsName.Contains(roomName) = False Then
                    colRoomNameKeyIsName.Add(roomName, roomName)
                End If
            Next
            Return True
        End If
    End Function

    ''' <summary>
    ''' Appends to a list the caller must already have created, and always returns True. Rooms whose
    ''' area is zero or below the small tolerance, such as unplaced or unbounded rooms, are left
    ''' out.
    ''' </summary>
    Private Function GetRooms(ByVal doc As Document, ByRef rooms As Generic.List(Of Architecture.Room)) As Boolean
        Dim roomFilter As New Architecture.RoomFilter()
        Dim eleIter As FilteredElementIterator = New FilteredElementCollector(doc).WherePasses(roomFilter).GetElementIterator()
        eleIter.Reset()
        While eleIter.MoveNext
            Dim room As Architecture.Room = TryCast(eleIter.Current, Architecture.Room)
            ' TryCast guards against the iterator yielding an element that is not a Room.
            If room IsNot Nothing AndAlso room.Area > 0.0001 Then
                rooms.Add(room)
            End If
        End While
        Return True
    End Function

    ''' <summary>
    ''' Keeps a single error report window in PubModule. The first click creates and shows it, later
    ''' clicks only focus it, and in both cases this form is minimized.
    ''' </summary>
    Private Sub btnError_Click(sender As Object, e As EventArgs) Handles btnError.Click
        If PubModule.FrmSomeCalcError Is Nothing Then
            PubModule.FrmSomeCalcError = New SomeCalcErrorReport()
            PubModule.FrmSomeCalcError.Show()
            Me.WindowState = FormWindowState.Minimized
        Else
            PubModule.FrmSomeCalcError.Focus()
            Me.WindowState = FormWindowState.Minimized
        End If
    End Sub

    ''' <summary>
    ''' Declared without a return type, so it returns a boxed Boolean. On success it sets mode from
    ''' column jsfs of the first row in Tat_ComputeMode; on a failed query or an empty table, mode
    ''' is left unchanged.
    ''' </summary>
    Shared Function GetMode(ByRef mode As Integer)
        Dim listSql As String = "select * From [Tat_ComputeMode]"
        Dim ds As DataSet = Nothing
        ' g_db and its parameter list are shared, so leftover parameters from an earlier query
        ' must be cleared before this parameterless query.
        Call SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear() '清空参数列表
        Dim bRet As Boolean = SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(listSql, ds, "")
        If Not bRet Then  '数据库操作失败
            Return (False)
        End If
        If ds.Tables(0).Rows.Count() = 0 Then  '不存在 
            ds.Dispose()
            ds = Nothing
            Return (False)
        Else
            ' Only the first row is read; any further rows in the table are ignored.
            mode = ds.Tables(0).Rows(0).Item("jsfs")
            ds.Dispose()
            ds = Nothing
            Return (True)
        End If
    End Function

    ''' <summary>
    ''' Resets isShow, clears every shared list and result collection filled while the form was
    ''' used, and turns IsStudyVersion off, so the next opening of the form starts from empty data.
    ''' </summary>
    Private Sub RoomComputeResultForm_FormClosing(sender As Object, e As FormClosingEventArgs)
        isShow = True
        gjNameCol.Clear()
        floorCol.Clear()
        gjQdDeList.Clear()
        gjqddeCol.Clear()
        gjDeList.Clear()
        gjdeCol.Clear()
        fbQdList.Clear()
        fbQdDeList.Clear()
        fbDeList.Clear()
        csQdList.Clear()
        csQdDelist.Clear()
        csDeList.Clear()
        zslist.Clear()
        zscol.Clear()
        zdyZscol.Clear()
        mcdList.Clear()
        qdkResultCol.Clear()
        DekResultCol.Clear()
        CsqdResultcol.Clear()
        CsdeResultCol.Clear()
        sgqdkResultCol.Clear()
        sgDekResultCol.Clear()
        sgCsqdResultcol.Clear()
        sgCsdeResultCol.Clear()
        PubModule.IsStudyVersion = False

    End Sub

    Private Sub TreeGouJian_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvQDDE.NodeMouseClick


    End Sub
    ''' <summary>
    ''' Highlights the clicked node of tv, builds a parent-text to leaf-texts map from it, and asks
    ''' either the custom view (isZdy) or the main view to rebuild its tree list for that selection.
    ''' </summary>
    Private Sub LoadZSData(node As TreeNode, tv As TreeView, isZdy As Boolean)
        '遍历treeview的所有node，使符合条件的node的backcolor设置为SkyBlue
        Dim selectedNode As TreeNode
        ' Whitens every node first, top-level ones here and descendants through SetColor, so that
        ' only the clicked node stays highlighted.
        For i = 0 To tv.Nodes.Count - 1
            selectedNode = tv.Nodes.Item(i)
            selectedNode.BackColor = Color.White
            If selectedNode.Nodes.Count <> 0 Then
                SetColor(selectedNode)
            End If
        Next

        selectedNode = node
        selectedNode.BackColor = Color.SkyBlue

        '-----------增加钢筋计算应分房间处理，将要提取的标段保存到二维数组------------
        Dim dicStageName As New Dictionary(Of String, Collection)

        ' A clicked leaf yields one entry keyed by its parent's text. For example, clicking KL1
        ' under "A" gives {"A": [KL1]}.
        If selectedNode.Nodes.Count = 0 Then
            Dim col As New Collection
            col.Add(selectedNode.Text)
            dicStageName.Add(selectedNode.Parent.Text, col)
        Else
            ' For a branch, every leaf below it is grouped by its direct parent. For example,
            ' clicking 全部 over A{KL1,L2} and B{KL1} gives {"A": [KL1, L2], "B": [KL1]}.
            AddClassName(selectedNode, dicStageName)
        End If

        BaseControlLib.Progress.MarqueeProgress.Start()
        BaseControlLib.Progress.MarqueeProgress.SetTipInfo("正在形成配筋形式,请稍等...")

        ' The marquee is closed in Finally, so it also disappears if building or querying the view
        ' throws.
        If isZdy = True Then
            Try
                ' The view is built once and reused. Later clicks only call GetGoujianResult
                ' against data already inserted.
                If zdyviewObj Is Nothing Then
                    zdyviewObj = New TJReportData.StageView()
                    zdyviewObj.allCol = gjswlCol
                    zdyviewObj.m_colStagenameKeyIsId = m_colStagenameKeyIsId
                    zdyviewObj.m_colSectionNameKeyIsClassname = m_colSectionNameKeyIsClassname
                    tlSwlMx.Nodes.Clear()
                    ' With m_isQDRule the custom view is fed swlQDResultCol, otherwise
                    ' swlResultCol. The three result collections in between are passed as Nothing
                    ' in both cases.
                    If m_isQDRule Then
                        zdyviewObj.init(tlSwlMx, gjQdDeList, swlQDResultCol, Nothing, Nothing, Nothing, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                    Else
                        zdyviewObj.init(tlSwlMx, gjQdDeList, swlResultCol, Nothing, Nothing, Nothing, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                    End If

                    ' DataInsert reads the girder-combine and filter checkboxes only at this first
                    ' insertion. Changing them later does not re-insert data into the existing
                    ' view.
                    If isswlGJFirst = True Then
                        zdyviewObj.DataInsert(False, False, False, chkGirderCombine.Checked, chkFilter.Checked)
                        isswlGJFirst = False
                    End If
                End If

                zdyviewObj.GetGoujianResult(dicStageName, True, False, False, True)
            Finally
                BaseControlLib.Progress.MarqueeProgress.Close()
            End Try
        Else
            Try
                ' Same lazy creation as the custom view, but bound to tlQddeMx and given the full
                ' set of result collections.
                If gjviewObj Is Nothing Then
                    gjviewObj = New TJReportData.StageView()
                    gjviewObj.allCol = gjqddeCol
                    gjviewObj.m_colStagenameKeyIsId = m_colStagenameKeyIsId
                    gjviewObj.m_colSectionNameKeyIsClassname = m_colSectionNameKeyIsClassname
                    tlQddeMx.Nodes.Clear()

                    gjviewObj.init(tlQddeMx, gjQdDeList, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)

                    ' isGjFirst is shared with SelectGj, so whichever path inserts first clears
                    ' the flag for both.
                    If isGjFirst = True Then
                        gjviewObj.DataInsert(False, False, False, chkGirderCombine.Checked, chkFilter.Checked)
                        isGjFirst = False
                    End If

                End If
                ' Unlike the custom branch, the third argument here follows the rbtnBmcph radio
                ' button.
                gjviewObj.GetGoujianResult(dicStageName, True, rbtnBmcph.Checked, False, True)
            Finally
                BaseControlLib.Progress.MarqueeProgress.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Highlights the clicked node of tvQDDE and passes the selection on as a flat string array.
    ''' When mode is 0 it uses the shared StageView; otherwise it uses a GjdeView created on every
    ''' call.
    ''' </summary>
    Private Sub SelectGj(node As TreeNode)
        '遍历treeview的所有node，使符合条件的node的backcolor设置为SkyBlue
        Dim selectedNode As TreeNode
        Dim classname() As String
        For i = 0 To tvQDDE.Nodes.Count - 1
            selectedNode = tvQDDE.Nodes.Item(i)
            selectedNode.BackColor = Color.White
            If selectedNode.Nodes.Count <> 0 Then
                SetColor(selectedNode)
            End If
        Next

        classname = Nothing
        selectedNode = node
        selectedNode.BackColor = Color.SkyBlue

        ' A clicked leaf contributes only its own text, while the leaves found under a clicked
        ' branch are stored as parent text plus leaf text.
        If selectedNode.Nodes.Count = 0 Then
            ReDim classname(0)
            classname(0) = selectedNode.Text
        Else
            AddClassName(selectedNode, classname)
        End If

        BaseControlLib.Progress.MarqueeProgress.Start()
        BaseControlLib.Progress.MarqueeProgress.SetTipInfo("正在形成配筋形式,请稍等...")
        Try
            ' This lazily created StageView is the same gjviewObj field used by LoadZSData, so
            ' whichever method creates it first decides how it is initialised.
            If mode = 0 Then
                If gjviewObj Is Nothing Then
                    gjviewObj = New TJReportData.StageView()
                    gjviewObj.allCol = gjqddeCol
                    gjviewObj.init(tlQddeMx, gjQdDeList, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                    If isGjFirst = True Then
                        gjviewObj.DataInsert(False, False, False, chkGirderCombine.Checked, chkFilter.Checked)
                        isGjFirst = False
                    End If
                End If
                gjviewObj.GetGoujianResult(classname, True, rbtnBmcph.Checked, False, True)
            Else
                ' A fresh GjdeView is built on each call, and it inserts data only while isGjFirst
                ' is still True.
                Dim viewObj As New GjdeView()
                viewObj.allCol = gjdeCol
                viewObj.init(tlQddeMx, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                If isGjFirst = True Then
                    viewObj.DataInsert(False, False, False, chkGirderCombine.Checked)
                    isGjFirst = False
                End If

                viewObj.AddGjdeTree(classname)
            End If
        Finally
            BaseControlLib.Progress.MarqueeProgress.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Recursively sets every descendant of node to white; a leaf needs no work.
    ''' </summary>
    Private Sub SetColor(node As TreeNode)
        If node.Nodes.Count = 0 Then

        Else
            For i = 0 To node.Nodes.Count - 1
                Dim selectedNode As TreeNode = node.Nodes.Item(i)
                selectedNode.BackColor = Color.White
                If selectedNode.Nodes.Count <> 0 Then
                    SetColor(selectedNode)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Walks the subtree recursively and appends each leaf's text to the collection keyed by its
    ''' direct parent's text, creating that collection on first use. Items are added without keys,
    ''' so duplicate leaf texts are kept.
    ''' </summary>
    Private Sub AddClassName(pnode As TreeNode, ByRef dicStageName As Dictionary(Of String, Collection))
        Dim col As Collection = Nothing
        For i = 0 To pnode.Nodes.Count - 1
            If pnode.Nodes.Item(i).Nodes.Count = 0 Then
                If dicStageName.ContainsKey(pnode.Nodes.Item(i).Parent.Text) Then
                    col = dicStageName.Item(pnode.Nodes.Item(i).Parent.Text)
                Else
                    col = New Collection
                    dicStageName.Add(pnode.Nodes.Item(i).Parent.Text, col)
                End If
                col.Add(pnode.Nodes.Item(i).Text)
            Else
                AddClassName(pnode.Nodes.Item(i), dicStageName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Collects the distinct values checked in chkComBoxStage. With no items or nothing checked, it
    ''' returns and leaves dicStageName unchanged.
    ''' </summary>
    Private Sub AddClassName(pnode As TreeNode, ByRef dicStageName As Dictionary(Of String, Dictionary(Of String, Collection)))
        If chkComBoxStage.Properties.Items.Count = 0 Then
            Return
        End If

        Dim colStageName As New Collection
        For Each item As DevExpress.XtraEditors.Controls.CheckedListBoxItem In chkComBoxStage.Properties.Items
            If item.CheckState = CheckState.Checked Then
                If colStageName.Contains(item.Value) = False Then
                    colStageName.Add(item.Value, item.Value)
                End If
            End If
        Next
        If colStageName.Count = 0 Then
            Return
        End If
        ' Every leaf is then filed under each of the checked stage names.
        AddClassName(pnode, colStageName, dicStageName)
    End Sub

    ''' <summary>
    ''' Only leaves at the class-name level count, and each is filed as stage, then grandparent
    ''' text, then class name. For example, checked stages S1 and S2 with leaf KL1 under grandparent
    ''' F1 give S1→F1→[KL1] and S2→F1→[KL1]. Leaves at other levels are skipped.
    ''' </summary>
    Private Sub AddClassName(pnode As TreeNode, colStageName As Collection, ByRef dicStageName As Dictionary(Of String, Dictionary(Of String, Collection)))
        Dim colClassName As Collection = Nothing
        Dim dic As Dictionary(Of String, Collection)

        If pnode.Nodes.Count = 0 Then
            If pnode.Level = StageView.level.classNameLevel Then ' 节点在类型级
                For Each strStageName As String In colStageName
                    If dicStageName.ContainsKey(strStageName) Then
                        dic = dicStageName.Item(strStageName)
                    Else
                        dic = New Dictionary(Of String, Collection)
                        dicStageName.Add(strStageName, dic)
                    End If

                    ' The grandparent is used because a node level sits between the floor node and
                    ' the class-name leaf.
                    Dim strFloor As String = pnode.Parent.Parent.Text 'cpt2021增加了一个构件类型节点
                    If dic.ContainsKey(strFloor) Then
                        colClassName = dic.Item(strFloor)
                    Else
                        colClassName = New Collection
                        dic.Add(strFloor, colClassName)
                    End If
                    colClassName.Add(pnode.Text)
                Next
            End If
        Else
            For i As Integer = 0 To pnode.Nodes.Count - 1
                AddClassName(pnode.Nodes.Item(i), colStageName, dicStageName)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Appends one entry per leaf, joining parent text and leaf text with no separator. For
    ''' example, leaf KL1 under "A" gives "AKL1". The array grows by one slot on each add, starting
    ''' from a single slot when it is Nothing.
    ''' </summary>
    Private Sub AddClassName(pnode As TreeNode, ByRef classname() As String)
        For i = 0 To pnode.Nodes.Count - 1
            If pnode.Nodes.Item(i).Nodes.Count = 0 Then
                If classname Is Nothing Then
                    ReDim classname(0)
                Else
                    ReDim Preserve classname(classname.Length)
                End If
                classname(classname.Length - 1) = pnode.Nodes.Item(i).Parent.Text + pnode.Nodes.Item(i).Text
            Else
                AddClassName(pnode.Nodes.Item(i), classname)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Tab indexes 0 to 3 map to the four tree lists; any other index does nothing. The collapse
    ''' handler uses the same mapping.
    ''' </summary>
    Private Sub btnExpendAll_Click(sender As Object, e As EventArgs) Handles btnExpendAll.Click
        If TabQDItem.SelectedIndex = 0 Then
            tlSwlMx.ExpandAll()
        ElseIf TabQDItem.SelectedIndex = 1 Then
            tlSwlHz.ExpandAll()
        ElseIf TabQDItem.SelectedIndex = 2 Then
            tlQddeMx.ExpandAll()
        ElseIf TabQDItem.SelectedIndex = 3 Then
            tlQddeHz.ExpandAll()
        End If
    End Sub

    Private Sub btnCollapseAll_Click(sender As Object, e As EventArgs) Handles btnCollapseAll.Click
        If TabQDItem.SelectedIndex = 0 Then
            tlSwlMx.CollapseAll()
        ElseIf TabQDItem.SelectedIndex = 1 Then
            tlSwlHz.CollapseAll()
        ElseIf TabQDItem.SelectedIndex = 2 Then
            tlQddeMx.CollapseAll()
        ElseIf TabQDItem.SelectedIndex = 3 Then
            tlQddeHz.CollapseAll()
        End If
    End Sub

    Private Sub btnNodeExpend_Click(sender As Object, e As EventArgs) Handles btnNodeExpend.Click
        If TabQDItem.SelectedIndex = 0 Then
            ' BeginUpdate/EndUpdate suppress repainting while many nodes change state, and each
            ' click opens only one more level.
            tlSwlMx.BeginUpdate()
            TreeListExpand(tlSwlMx)
            tlSwlMx.EndUpdate()
        ElseIf TabQDItem.SelectedIndex = 1 Then
            tlSwlHz.BeginUpdate()
            TreeListExpand(tlSwlHz)
            tlSwlHz.EndUpdate()
        ElseIf TabQDItem.SelectedIndex = 2 Then
            tlQddeMx.BeginUpdate()
            TreeListExpand(tlQddeMx)
            tlQddeMx.EndUpdate()
        ElseIf TabQDItem.SelectedIndex = 3 Then
            tlQddeHz.BeginUpdate()
            TreeListExpand(tlQddeHz)
            tlQddeHz.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' In each subtree, a collapsed child is expanded and an expanded child is searched deeper, so
    ''' only the first collapsed level along every branch opens.
    ''' </summary>
    Private Sub TreeIsExpand(item As TreeListNode)
        If item.Nodes.Count <> 0 Then
            For i As Integer = 0 To item.Nodes.Count - 1
                If Not item.Nodes(i).Expanded Then
                    item.Nodes(i).Expanded = True
                Else
                    TreeIsExpand(item.Nodes.Item(i))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' For example, on the first click the collapsed roots open. On the second click the roots are
    ''' already open, so their children open through TreeIsExpand.
    ''' </summary>
    Private Sub TreeListExpand(treeListItem As DevExpress.XtraTreeList.TreeList)
        If treeListItem.Nodes.Count <> 0 Then
            Dim temp As DevExpress.XtraTreeList.Nodes.TreeListNode
            For i As Integer = 0 To treeListItem.Nodes.Count - 1
                If Not treeListItem.Nodes(i).Expanded Then
                    temp = treeListItem.Nodes(i)
                    temp.Expanded = True
                Else
                    TreeIsExpand(treeListItem.Nodes(i))
                End If
            Next
        End If
    End Sub

    Private Sub btnNodeCollapse_Click(sender As Object, e As EventArgs) Handles btnNodeCollapse.Click
        If TabQDItem.SelectedIndex = 0 Then
            tlSwlMx.BeginUpdate()

            TreeisCollApse(tlSwlMx)

            tlSwlMx.EndUpdate()
        ElseIf TabQDItem.SelectedIndex = 1 Then
            tlSwlHz.BeginUpdate()
            TreeisCollApse(tlSwlHz)
            tlSwlHz.EndUpdate()
        ElseIf TabQDItem.SelectedIndex = 2 Then
            tlQddeMx.BeginUpdate()
            TreeisCollApse(tlQddeMx)
            tlQddeMx.EndUpdate()
        ElseIf TabQDItem.SelectedIndex = 3 Then
            tlQddeHz.BeginUpdate()
            TreeisCollApse(tlQddeHz)
            tlQddeHz.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Collapses the expanded nodes that sit one level above the level GetLevel reports. For
    ''' example, a reported level of 3 collapses expanded level-2 nodes, which hides level 3.
    ''' </summary>
    Private Sub TreeisCollApse(data As DevExpress.XtraTreeList.TreeList)
        If data.Nodes.Count = 0 Then
            Return
        End If
        Dim deepestlevel As Integer = 0
        deepestlevel = GetLevel(data)

        ' A reported level of 0 has no parent level to collapse, and a negative level is stopped
        ' by the next check.
        If deepestlevel = 0 Then
            Return
        End If

        Dim deploylevel = deepestlevel - 1
        If deploylevel < 0 Then
            Return
        End If

        ' Roots at the target level are collapsed directly, and every other root is searched
        ' through IsCollapse.
        For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In data.Nodes

            If node.Level = deploylevel Then
                If node.Nodes.Count > 0 AndAlso node.Expanded Then
                    node.Expanded = False
                End If
            Else
                IsCollapse(node, deploylevel)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Recursion stops at nodes on the target level, so nodes below a collapsed level are never
    ''' visited.
    ''' </summary>
    Private Sub IsCollapse(node As DevExpress.XtraTreeList.Nodes.TreeListNode, level As Integer)


        If node.Nodes.Count <> 0 Then
            For Each itemnode As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes

                If itemnode.Level = level Then
                    If itemnode.Nodes.Count > 0 AndAlso itemnode.Expanded Then
                        itemnode.Expanded = False
                    End If
                Else
                    IsCollapse(itemnode, level)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first without recursion, keeping the current child index for each level
    ''' in itemIdx, which must be large enough for the deepest level. It collapses nodes with
    ''' children at the level GetLevel reports and expands each next sibling it moves to.
    ''' </summary>
    Private Sub TreeisCollApse(data As DevExpress.XtraTreeList.TreeList, index As Integer)
        If data.Nodes.Count = 0 Then
            Return
        End If
        Dim itemnode As DevExpress.XtraTreeList.Nodes.TreeListNode
        itemnode = data.Nodes(0)
        Dim deepestlevel As Integer = 0
        deepestlevel = GetLevel(data)

        itemnode = data.Nodes(0)
        ' itemIdx(level) holds the position of the current node among its siblings, which tells
        ' the climb-back loop when a level is finished.
        itemIdx(itemnode.Level) = 0
        With data
            .BeginUpdate()
            Do While True
                ' And evaluates both sides here, which is harmless because neither side has side
                ' effects.
                If itemnode.Nodes.Count <> 0 And itemnode.Level = deepestlevel Then
                    If itemnode.Expanded Then itemnode.Expanded = False
                End If
                ' The walk descends into the first child whether or not the node is expanded.
                If itemnode.HasChildren Then
                    itemnode = itemnode.Nodes(0)
                    itemIdx(itemnode.Level) = 0
                Else
                    Dim parentNode As DevExpress.XtraTreeList.Nodes.TreeListNode = itemnode.ParentNode
                    Do While True
                        ' The root check runs first because a root has no ParentNode. After the
                        ' last root, EndUpdate is called and the method leaves, which is the
                        ' loop's only exit.
                        If itemnode.Level = 0 Then
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                .EndUpdate()
                                Exit Sub
                            Else
                                itemIdx(0) += 1
                                itemnode = data.Nodes(itemIdx(0))
                                itemnode.Expanded = True
                                Exit Do
                            End If
                        End If
                        ' When the node is the last child, the walk climbs to the parent and
                        ' checks the parent's siblings on the next pass.
                        If itemIdx(itemnode.Level) = parentNode.Nodes.Count - 1 Then
                            itemnode = parentNode
                            parentNode = itemnode.ParentNode
                        Else
                            ' Otherwise it moves to the next sibling, expands it, and resumes the
                            ' depth-first descent from there.
                            itemIdx(itemnode.Level) += 1
                            itemnode = parentNode.Nodes(itemIdx(itemnode.Level))
                            itemnode.Expanded = True
                            Exit Do
                        End If
                    Loop
                End If
            Loop
        End With
    End Sub
#End Region
End Class
