' Dialog for choosing which rule entries a ChaKanForm result view shows, by category (CPTType), by
' unit, or rule by rule under a spec-to-type tree. On Load every control is built from RuleData:
' InitNode builds the tree, the combos get one item per row, and two lookup collections map each
' CPTType or Unit to its "Spec|Type" groups of rule names. The selection lives in two dictionaries
' keyed by "Spec|Type" followed directly by a rule name; they are seeded from
' ChaKanForm.gjNameCol, changed by the combo and rule-list handlers, and on OK their intersection
' (or the category dictionary alone when the unit one is empty) is written back to gjNameCol
' before the result form is refreshed. The m_isLoad and m_isAuto flags stop handlers from writing
' back while controls are filled or synced in code. The class also holds floor-range helpers that
' group layers into labels such as "1~3" from floor heights or layer ranges read through
' SqlDbOperating.PaperClass.
Imports ReportCommonLib
Imports NPOI.SS.Formula.Functions
Imports System.Windows.Forms
Imports DevExpress.XtraEditors.Controls

''' <summary>
''' Callers get the instance through InitForm and fill RuleData, and optionally colFloorData and
''' s_resultFrm, before showing it, since Load reads them.
''' </summary>
Public Class SetGuiZeForm
    ''' <summary>
    ''' When set, OK_Button_Click calls its InitData and RepaintData after closing, so the view
    ''' picks up the new gjNameCol, s_colCategory and s_colUnit.
    ''' </summary>
    Public Shared s_resultFrm As ChaKanForm
    ''' <summary>
    ''' Single shared instance handed out by InitForm; FormClosed clears it, so the next InitForm
    ''' builds a fresh form with empty selection dictionaries.
    ''' </summary>
    Public Shared s_frm As SetGuiZeForm
    ''' <summary>
    ''' True until Load has filled the combos; both EditValueChanged handlers return at once while
    ''' it is set, so filling items does not touch the selection dictionaries.
    ''' </summary>
    Private m_isLoad As Boolean = True
    ''' <summary>
    ''' Filled once by InitCategoryData during Load and read only by
    ''' chkCboxCategory_EditValueChanged to find every rule key a CPTType covers.
    ''' </summary>
    Private m_colCategoryItem As New Collection '存储检视条件
    ''' <summary>
    ''' Filled once by InitCountItemData during Load and read only by
    ''' chkCboxCountItem_EditValueChanged to find every rule key a Unit covers.
    ''' </summary>
    Private m_colUnitItem As New Collection '存储检视类型
    ''' <summary>
    ''' Category-side selection: the key is "Spec|Type" followed by the rule name with no separator
    ''' (spec A, type B, rule r1 gives "A|Br1"), the value is the rule name. Seeded from gjNameCol,
    ''' edited by the category combo and the rule list, read by OK.
    ''' </summary>
    Private m_dicAllCategoryItem As New Dictionary(Of String, String)
    ''' <summary>
    ''' Unit-side counterpart with the same keys. When it is empty, OK and the sync loops in
    ''' SetSelectionNode, the node click and the category handler treat category membership alone as
    ''' selected.
    ''' </summary>
    Private m_dicAllUnitItem As New Dictionary(Of String, String)
    ''' <summary>
    ''' Raised around code that sets Checked on tvCountItem nodes so tvCountItem_AfterCheck ignores
    ''' those changes instead of writing them into both dictionaries.
    ''' </summary>
    Private m_isAuto As Boolean = False
    ''' <summary>
    ''' RuleModelData rows that drive the tree, combos and rule list; they must be in place before
    ''' the form loads, since Load reads them once. With no rows the tree stays empty and OK leaves
    ''' gjNameCol empty.
    ''' </summary>
    Friend RuleData As New Collection


    ''' <summary>
    ''' Floor ranges keyed by the text of layerfrom; passed to FloorFilterFrm and read by InitFloor.
    ''' </summary>
    Private colFloorData As New Collection
    ''' <summary>
    ''' Replaces the stored ranges with new floorFromTo objects holding the same from/to values. Two
    ''' entries with the same layerfrom give the same key, and Collection.Add then throws
    ''' ArgumentException, leaving only the earlier entries stored.
    ''' </summary>
    Friend Sub SetColFloorData(floorDataColl As Collection)
        colFloorData.Clear()
        For Each floordata In floorDataColl
            Dim tempdata = CType(floordata, floorFromTo)
            Dim tmpfloor As New floorFromTo
            tmpfloor.layerfrom = tempdata.layerfrom
            tmpfloor.layerto = tempdata.layerto
            colFloorData.Add(tmpfloor, CStr(tempdata.layerfrom))
        Next
    End Sub


    ''' <summary>
    ''' Returns the open instance if there is one, otherwise creates it; because FormClosed clears
    ''' s_frm, a closed form is not handed out again.
    ''' </summary>
    Shared Function InitForm() As SetGuiZeForm
        If s_frm Is Nothing Then
            s_frm = New SetGuiZeForm()
        End If
        Return s_frm
    End Function

    ''' <summary>
    ''' Writes the selection back: gjNameCol is rebuilt from the two key dictionaries, the checked
    ''' combo values go into s_colCategory and s_colUnit, and the result form is refreshed after the
    ''' dialog closes.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Cleared first; the dictionaries read below were seeded from it in SetCptClssCheck and
        ' edited since, so they hold the whole new selection.
        ChaKanForm.gjNameCol.Clear()
        Dim tmpRule As New Collection
        ' An empty category dictionary leaves gjNameCol empty whatever the unit dictionary holds.
        ' Example: category {A|Br1, A|Br2} and unit {A|Br2, X|Yr3} give {A|Br2}; with an empty
        ' unit dictionary both A|B keys are kept.
        If m_dicAllCategoryItem.Count > 0 Then
            If m_dicAllUnitItem.Count > 0 Then
                For Each de In m_dicAllCategoryItem
                    If m_dicAllUnitItem.ContainsKey(de.Key) Then '先求交集
                        ChaKanForm.gjNameCol.Add(de.Key, de.Value)
                    End If
                Next
            Else
                For Each de In m_dicAllCategoryItem
                    ChaKanForm.gjNameCol.Add(de.Key, de.Value)
                Next
            End If
        End If

        ' Saved so the next Load can restore the combo checks through SetCheckedBoxEditState.
        AddCheckedListBoxItem(chkCboxCategory, ChaKanForm.s_colCategory)
        AddCheckedListBoxItem(chkCboxCountItem, ChaKanForm.s_colUnit)
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
        ' Runs after Close, so the result form redraws from the shared collections just written.
        If s_resultFrm IsNot Nothing Then
            s_resultFrm.InitData()
            s_resultFrm.RepaintData()
        End If
    End Sub
    ''' <summary>
    ''' The target is emptied first and refilled keyed by value text; a checked value that repeats
    ''' is added only once.
    ''' </summary>
    Private Sub AddCheckedListBoxItem(chkBox As DevExpress.XtraEditors.CheckedComboBoxEdit, ByRef col As Collection)
        col.Clear()
        For Each item As CheckedListBoxItem In chkBox.Properties.Items
            If item.CheckState = CheckState.Checked AndAlso Not col.Contains(CStr(item.Value)) Then
                col.Add(item.Value, CStr(item.Value))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Nothing is written to gjNameCol, s_colCategory or s_colUnit, so edits made in this instance
    ''' are dropped once FormClosed clears s_frm.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Order matters: InitNode seeds the selection dictionaries from gjNameCol before the combos
    ''' are built, m_isLoad is cleared only after all four builders run, and then the combo checks
    ''' are restored from s_colCategory and s_colUnit.
    ''' </summary>
    Private Sub CalcComponent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        InitNode()
        ' InitFloor fills a temporary CheckedListBox with every item checked, so SetFloorCheck
        ' rebuilds ChaKanForm.floorCol with every range in colFloorData.
        If FloorFilterFrm.s_indexFlag = 1 Then
            Dim tmp As New CheckedListBox
            InitFloor(tmp)
        End If
        InitCategory(chkCboxCategory)
        InitCategoryData(m_colCategoryItem)
        InitCountItem(chkCboxCountItem)
        InitCountItemData(m_colUnitItem)
        m_isLoad = False

        SetCheckedBoxEditState(ChaKanForm.s_colCategory, chkCboxCategory)
        SetCheckedBoxEditState(ChaKanForm.s_colUnit, chkCboxCountItem)

    End Sub
    ''' <summary>
    ''' Checks each combo item whose value text is a key of col; other items keep their state, and
    ''' with repeated values every matching item is checked.
    ''' </summary>
    Private Sub SetCheckedBoxEditState(col As Collection, chkBox As DevExpress.XtraEditors.CheckedComboBoxEdit)
        For Each item As CheckedListBoxItem In chkBox.Properties.Items
            If col.Contains(CStr(item.Value)) Then
                item.CheckState = CheckState.Checked
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a two-level tree in RuleData order, SpecName roots with one child per distinct
    ''' CPTType, then sets checks and selects the first type.
    ''' </summary>
    Private Sub InitNode()
        tvClassname.Nodes.Clear()

        ' Returning here also skips SetCptClssCheck, so the selection dictionaries are not seeded
        ' from gjNameCol.
        If RuleData.Count = 0 Then
            Return
        End If
        '先组装带做法的
        Dim specCol As New Collection
        Dim tmpSpec As TreeNode
        For Each row As ReportCommonLib.RuleModelData In RuleData
            ' specCol maps a SpecName to its root so rows of one spec share a node even when they
            ' are not adjacent.
            If specCol.Contains(row.SpecName) Then
                tmpSpec = CType(specCol(row.SpecName), TreeNode)
            Else
                tmpSpec = tvClassname.Nodes.Add(row.SpecName)
                specCol.Add(tmpSpec, row.SpecName)
            End If
            ' Children are keyed by CPTType, so a type already under this spec is skipped; the
            ' same type under another spec gets its own node.
            If tmpSpec.Nodes.IndexOfKey(row.CPTType) = -1 Then
                tmpSpec.Nodes.Add(row.CPTType, row.CPTType)
            End If
        Next
        tvClassname.CollapseAll()
        SetCptClssCheck()
        '默认选择节点
        SetSelectionNode(tvClassname)
    End Sub
    ''' <summary>
    ''' Puts items in the order of names in ComponentType.xml; names absent from the XML are
    ''' dropped, and the new collection holds items without keys, so it can only be read by
    ''' position. An empty or unreadable XML leaves colTreeNode as it was.
    ''' </summary>
    Private Sub OrderTreeNode(ByRef colTreeNode As Collection)
        ''改变顺序与xml中的顺序一致
        Dim listTmp = GetXmlTypeData()
        If listTmp Is Nothing OrElse listTmp.Count = 0 Then Return
        Dim colTmp As New Collection
        For Each item In listTmp
            Dim str As String = CType(item, String)
            If colTreeNode.Contains(str) Then
                colTmp.Add(colTreeNode(str))
            End If
        Next
        colTreeNode = colTmp
    End Sub
    ''' <summary>
    ''' Returns the Name attribute of each child of the root element in
    ''' PropertyConfig\ComponentType.xml beside the executing assembly. Any exception, such as a
    ''' missing file or a child that is not an element, is swallowed and the names gathered so far
    ''' are returned.
    ''' </summary>
    Private Function GetXmlTypeData() As ArrayList
        Dim alresult As New ArrayList
        Dim doc As New Xml.XmlDocument
        Dim strPath As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) + "\PropertyConfig\ComponentType.xml"
        Try
            Dim xmlLib As New ProjectXmlAndImge.docConfigLib
            doc = xmlLib.loadXml(strPath)
            Dim root As Xml.XmlNode
            root = doc.SelectSingleNode("//root")
            Dim node As Xml.XmlElement
            For Each node In root.ChildNodes
                alresult.Add(node.GetAttribute("Name"))
            Next
        Catch ex As Exception

        End Try
        Return alresult
    End Function
    ''' <summary>
    ''' Seeds both dictionaries with every gjNameCol entry, so a reopened dialog starts from the
    ''' last accepted selection, then sets the tree checks.
    ''' </summary>
    Private Sub SetCptClssCheck()
        For Each de In ChaKanForm.gjNameCol
            If m_dicAllCategoryItem.ContainsKey(de.Key) = False Then
                m_dicAllCategoryItem.Add(de.Key, de.Value)
            End If
            If m_dicAllUnitItem.ContainsKey(de.Key) = False Then
                m_dicAllUnitItem.Add(de.Key, de.Value)
            End If
        Next
        Dim checkedFlag As Boolean = True
        For Each pNode As TreeNode In tvClassname.Nodes
            For i As Integer = 0 To pNode.Nodes.Count - 1
                Dim curNode As TreeNode = pNode.Nodes(i)
                checkedFlag = True
                ' With the two-level tree InitNode builds, type nodes have no children, so this
                ' loop does not run, checkedFlag stays True and each type node is checked. Keys
                ' tested here are node text plus child text, without the spec prefix.
                For j As Integer = 0 To curNode.Nodes.Count - 1
                    If ChaKanForm.gjNameCol.ContainsKey(curNode.Text + curNode.Nodes(j).Text) Then '有相同的则代表选中
                        curNode.Nodes(j).Checked = True
                    Else
                        checkedFlag = False
                    End If
                Next
                If checkedFlag = True Then '此项的所有二级节点都选中了，就勾选上此项
                    curNode.Checked = True
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Opens the first spec, highlights and selects its first type, and lists that type's rules
    ''' with checks taken from the dictionaries, as a click on that node does.
    ''' </summary>
    Private Sub SetSelectionNode(ByRef tv As TreeView)
        If tv IsNot Nothing AndAlso tv.Nodes.Count > 0 Then
            Dim pNode = tv.Nodes(0)
            pNode.Expand()
            If pNode.Nodes.Count > 0 Then
                pNode.Nodes(0).BackColor = Color.SkyBlue
                tv.SelectedNode = pNode.Nodes(0)
                ' InitNode sets no Tag on type nodes, so CType gives 0; this overload ignores pid
                ' and lists rules from RuleData.
                AddCountItemNode(pNode.Nodes(0), CType(pNode.Nodes(0).Tag, Integer), tvCountItem)
                Dim tmp = String.Format("{0}|{1}", pNode.Nodes(0).Parent.Text, pNode.Nodes(0).Text)
                For Each cptNode As TreeNode In tvCountItem.Nodes
                    ' A rule shows checked when its key is in the category dictionary and the unit
                    ' dictionary is either empty or also holds it.
                    If m_dicAllCategoryItem.ContainsKey(tmp + cptNode.Text) Then
                        If m_dicAllUnitItem.Count = 0 Then
                            cptNode.Checked = True
                        Else
                            If m_dicAllUnitItem.ContainsKey(tmp + cptNode.Text) Then
                                cptNode.Checked = True
                            Else
                                cptNode.Checked = False
                            End If
                        End If
                    Else
                        cptNode.Checked = False
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds one child per pub_cpt_class row with a matching pid, storing the row id in Tag. Under a
    ''' node whose text is "板" only "现浇板" is kept; elsewhere IsNeedCalc filters names. A failed
    ''' query leaves PNode unchanged.
    ''' </summary>
    Private Sub AddSubNode(ByRef PNode As TreeNode, pid As Integer)
        Dim ds As DataSet = Nothing
        Dim bErr As Boolean
        bErr = True
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara("select id,typename from pub_cpt_class where pid=?", ds, "查询图层信息出错！") = False Then Exit Sub
        '先遍历所有的下层
        Dim tempName As String
        Dim tempNode As TreeNode
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            tempName = CType(ds.Tables(0).Rows(i)("typename"), String)
            If PNode.Text = "板" Then
                If tempName <> "现浇板" Then
                    Continue For
                End If
            Else
                If Not IsNeedCalc(tempName) Then
                    Continue For
                End If
            End If

            tempNode = PNode.Nodes.Add(tempName)
            tempNode.Tag = CType(ds.Tables(0).Rows(i)("id"), Integer)
            tempNode.Text = tempName
        Next
    End Sub
    ''' <summary>
    ''' False for names in the fixed hide list, True otherwise; matching is exact and
    ''' case-sensitive.
    ''' </summary>
    Private Function IsNeedCalc(curType As String) As Boolean
        Dim strHideType As String() = {"垫层", "砖模", "土方", "桩基", "暗梁", "房间" _
            , "梯段", "砌体加筋", "楼梯梁", "虚墙", "暗梁" _
                                          , "跨中板带", "柱上板带"}
        Dim alHideType As New ArrayList(strHideType)
        If alHideType.Contains(curType) Then
            Return False
        End If
        Return True
    End Function
    '添加计算项目节点
    Private Sub AddCountItemNode(ByRef PNode As TreeNode, pid As Integer)
        ' Adds every pub_cpt_count name for pid as a child of PNode without clearing existing
        ' children, so repeated calls add duplicates. A failed query adds nothing.
        Dim ds As DataSet = Nothing
        Dim bErr As Boolean
        bErr = True
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara("select name from pub_cpt_count where pid=?", ds, "查询图层信息出错！") = False Then Exit Sub
        '先遍历所有的下层
        Dim tempNode As TreeNode
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            tempNode = PNode.Nodes.Add(CType(ds.Tables(0).Rows(i)("name"), String))
        Next
    End Sub

    ''' <summary>
    ''' Clears tv and lists the RuleName of each row whose SpecName is PNode's parent text and
    ''' CPTType is PNode's text; PNode must be a type node with a parent. Rows sharing a rule name
    ''' appear as separate nodes.
    ''' </summary>
    Private Sub AddCountItemNode(PNode As TreeNode, pid As Integer, tv As TreeView)
        tv.Nodes.Clear()
        For Each row As ReportCommonLib.RuleModelData In RuleData
            If row.SpecName = PNode.Parent.Text AndAlso row.CPTType = PNode.Text Then
                tv.Nodes.Add(row.RuleName)
            End If
        Next
    End Sub
    ''' <summary>
    ''' One item per RuleData row, so a CPTType shared by several rows appears several times;
    ''' AddCheckedListBoxItem drops those repeats when saving.
    ''' </summary>
    Private Sub InitCategory(ByRef chkCbItem As DevExpress.XtraEditors.CheckedComboBoxEdit)

        chkCbItem.Properties.Items.Clear()
        For Each row As ReportCommonLib.RuleModelData In RuleData
            chkCbItem.Properties.Items.Add(row.CPTType)
        Next

    End Sub
    ''' <summary>
    ''' Builds CPTType to ("Spec|Type" to one RuleName entry per row). Rows (A,B,r1), (A,B,r2),
    ''' (X,B,r3) give "B" to {"A|B": r1, r2; "X|B": r3}.
    ''' </summary>
    Private Sub InitCategoryData(ByRef colCategoryItem As Collection)
        Dim dic As Dictionary(Of String, Collection) = Nothing
        Dim col As Collection = Nothing
        For Each row As ReportCommonLib.RuleModelData In RuleData
            ' tmp is the prefix of the selection keys; a rule's full key is tmp followed by its
            ' RuleName.
            Dim tmp = String.Format("{0}|{1}", row.SpecName, row.CPTType)

            If colCategoryItem.Contains(row.CPTType) Then
                dic = CType(colCategoryItem(row.CPTType), Dictionary(Of String, Collection))
            Else
                dic = New Dictionary(Of String, Collection)
                colCategoryItem.Add(dic, row.CPTType)
            End If

            If dic.ContainsKey(tmp) Then
                col = dic(tmp)
            Else
                col = New Collection
                dic.Add(tmp, col)
            End If
            col.Add(row.RuleName)
        Next
    End Sub
    ''' <summary>
    ''' Same as InitCategory but with Unit values, repeats included.
    ''' </summary>
    Private Sub InitCountItem(ByRef chkCbItem As DevExpress.XtraEditors.CheckedComboBoxEdit)

        chkCbItem.Properties.Items.Clear()

        For Each row As ReportCommonLib.RuleModelData In RuleData
            chkCbItem.Properties.Items.Add(row.Unit)
        Next

    End Sub
    ''' <summary>
    ''' Keyed by Unit. Each entry maps "Spec|Type" to the RuleName of every row with that unit.
    ''' Spec A, type B, rule C with unit U gives "U" to {"A|B": [C]}.
    ''' </summary>
    Private Sub InitCountItemData(ByRef colUnitItem As Collection)
        Dim dic As Dictionary(Of String, Collection) = Nothing
        Dim col As Collection = Nothing
        For Each row As ReportCommonLib.RuleModelData In RuleData
            Dim tmp = String.Format("{0}|{1}", row.SpecName, row.CPTType)

            If colUnitItem.Contains(row.Unit) Then
                dic = CType(colUnitItem(row.Unit), Dictionary(Of String, Collection))
            Else
                dic = New Dictionary(Of String, Collection)
                colUnitItem.Add(dic, row.Unit)
            End If

            If dic.ContainsKey(tmp) Then
                col = dic(tmp)
            Else
                col = New Collection
                dic.Add(tmp, col)
            End If
            col.Add(row.RuleName)
        Next
    End Sub

    ''' <summary>
    ''' Checking or unchecking a tree node pushes the same state down to all its descendants.
    ''' </summary>
    Private Sub TreeViewCom_Aftercheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvClassname.AfterCheck

        Call CheckNode(e.Node, e.Node.Checked)
    End Sub

    ''' <summary>
    ''' Depth first: each child takes state and then passes its own new state on to its children.
    ''' </summary>
    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        If Node.Nodes.Count > 0 Then
            For i As Integer = 0 To Node.Nodes.Count - 1
                Node.Nodes(i).Checked = state
                Dim cNode = Node.Nodes(i)
                If cNode.Nodes.Count > 0 Then
                    CheckNode(cNode, cNode.Checked)
                End If
            Next

        End If
    End Sub
    ''' <summary>
    ''' Bottom-up: node ends checked only if every direct child is checked. Subtrees under each
    ''' child are recomputed first, but the child's own state is used as it stands. Children a
    ''' checked, b unchecked give node unchecked and stop at b. A node with no children is left as
    ''' is.
    ''' </summary>
    Private Sub CheckNode(ByVal node As TreeNode)
        If node.Nodes.Count > 0 Then
            Dim flag As Boolean = True
            For Each subNode As TreeNode In node.Nodes
                If subNode.Nodes.Count > 0 Then
                    For Each item As TreeNode In subNode.Nodes
                        CheckNode(item)
                    Next
                End If
                If Not subNode.Checked Then
                    flag = False
                    Exit For
                End If
            Next
            If flag Then '此项的所有二级节点都选中了，就勾选上此项
                node.Checked = True
            Else
                node.Checked = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds each colFloorData range as a checked "from~to" item, then copies the checked ones into
    ''' ChaKanForm.floorCol.
    ''' </summary>
    Private Sub InitFloor(chkListBoxFloor As CheckedListBox)

        For Each item In colFloorData
            Dim tempdata = CType(item, ReportCommonLib.floorFromTo)
            chkListBoxFloor.Items.Add(String.Format("{0}~{1}", tempdata.layerfrom, tempdata.layerto), True)
        Next
        ''更新勾选状态
        SetFloorCheck(chkListBoxFloor)
    End Sub

    ''' <summary>
    ''' Sets every item to state; an empty list returns at once.
    ''' </summary>
    Private Sub SetCheckState(chkListBox As CheckedListBox, state As Boolean)
        If chkListBox.Items.Count = 0 Then Exit Sub
        For i As Integer = 0 To chkListBox.Items.Count - 1
            chkListBox.SetItemChecked(i, state)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds ChaKanForm.floorCol from checked items. Each item text must be two integers joined
    ''' by "~": a text such as "基础层", or one without "~", makes the conversion or the index fail.
    ''' </summary>
    Private Sub SetFloorCheck(ByRef chkListBoxFloor As CheckedListBox)
        ChaKanForm.floorCol.Clear()
        For i As Integer = 0 To chkListBoxFloor.Items.Count - 1
            If chkListBoxFloor.GetItemChecked(i) Then
                Dim lables = chkListBoxFloor.GetItemText(chkListBoxFloor.Items(i)).Split("~"c)
                Dim form = CType(lables(0), Integer)
                Dim [to] = CType(lables(1), Integer)
                Dim tmp As New floorFromTo
                tmp.layerfrom = form
                tmp.layerto = [to]

                ChaKanForm.floorCol.Add(tmp)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds labels for layerform..layerto grouped into runs of equal floor height from
    ''' GetFloorHeight; -100 is the foundation layer, shown as "基础层".
    ''' </summary>
    Private Sub ResolveFloorByFloorHeight(layerform As Integer, layerto As Integer, ByRef chkListBoxFloor As CheckedListBox)
        If layerform = layerto Then
            ' A single layer gives "基础层" for -100 and "n~n" otherwise.
            If layerform = -100 Then '基础层
                chkListBoxFloor.Items.Add("基础层")
            Else
                chkListBoxFloor.Items.Add(layerform & "~" & layerto)
            End If
        Else
            Dim index As Integer = 0
            '先找开始楼层的index
            If layerform = -100 Then '基础层
                ' If the foundation height equals that of the lowest model layer, the foundation
                ' joins that run as "基础层~k"; otherwise it gets its own item and grouping starts at
                ' the lowest layer.
                Dim oldfrom As Integer = RevitLib.RevitFloorClass.GetMinLay(PubModule.m_doc)
                Dim tmpfh1 = SqlDbOperating.PaperClass.GetFloorHeight(-100)
                Dim tmpfh2 = SqlDbOperating.PaperClass.GetFloorHeight(oldfrom)
                If tmpfh1 = tmpfh2 Then
                    layerform = oldfrom
                    ' Extends the foundation run to the first layer of a different height; if none
                    ' differs up to layerto, the whole range is one item and the method returns.
                    For i As Integer = layerform To layerto
                        If tmpfh1 <> SqlDbOperating.PaperClass.GetFloorHeight(i) Then
                            chkListBoxFloor.Items.Add("基础层~" & i - 1)
                            layerform = i
                            Exit For
                        Else
                            If i = layerto Then
                                chkListBoxFloor.Items.Add("基础层~" & layerto)
                                Exit Sub
                            End If
                        End If
                    Next
                    ' Run grouping: from start i, j scans up to the first height change, adds
                    ' "i~j-1" and sets i to j-1 so the next pass starts at j. Heights 1:3000,
                    ' 2:3000, 3:3600 over 1..3 give "1~2", then "3~3".
                    For i As Integer = layerform To layerto
                        tmpfh1 = SqlDbOperating.PaperClass.GetFloorHeight(i)
                        Dim j As Integer = 0
                        For j = i + 1 To layerto
                            If tmpfh1 <> SqlDbOperating.PaperClass.GetFloorHeight(j) Then
                                chkListBoxFloor.Items.Add(i & "~" & j - 1)
                                i = j - 1
                                Exit For
                            End If
                        Next
                        ' j passes layerto only when the scan found no change, so the last run
                        ' closes at layerto and grouping stops.
                        If j > layerto Then
                            chkListBoxFloor.Items.Add(i & "~" & layerto)
                            Exit For
                        End If
                    Next
                Else
                    chkListBoxFloor.Items.Add("基础层")
                    layerform = oldfrom
                    For i As Integer = layerform To layerto
                        ' Layer 0 is skipped as a run start.
                        If i = 0 Then Continue For
                        tmpfh1 = SqlDbOperating.PaperClass.GetFloorHeight(i)
                        Dim j As Integer = 0
                        For j = i + 1 To layerto
                            If tmpfh1 <> SqlDbOperating.PaperClass.GetFloorHeight(j) Then
                                chkListBoxFloor.Items.Add(i & "~" & j - 1)
                                i = j - 1
                                Exit For
                            End If
                        Next
                        If j > layerto Then
                            chkListBoxFloor.Items.Add(i & "~" & layerto)
                            Exit For
                        End If
                    Next

                End If
            Else
                ' Same run grouping for a range that does not start at the foundation.
                Dim tmpfh1 As Integer = 0
                For i As Integer = layerform To layerto
                    If i = 0 Then Continue For '暂不考虑0标高
                    tmpfh1 = SqlDbOperating.PaperClass.GetFloorHeight(i)
                    Dim j As Integer = 0
                    For j = i + 1 To layerto
                        If tmpfh1 <> SqlDbOperating.PaperClass.GetFloorHeight(j) Then
                            chkListBoxFloor.Items.Add(i & "~" & j - 1)
                            i = j - 1
                            Exit For
                        End If
                    Next
                    If j > layerto Then
                        chkListBoxFloor.Items.Add(i & "~" & layerto)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks model layers from lowest to highest, skipping 0, and groups them into labels.
    ''' currLayer is the first layer of the open group, -100 meaning the foundation. Layer i opens a
    ''' new group when currLayer lies outside the layer range of the record GetPaperId returns for
    ''' first argument 1, 2 or 3, tested in that order; it joins only when all three ranges hold
    ''' currLayer.
    ''' </summary>
    Private Sub ResolveFloor(ByRef floors As ArrayList)
        floors.Clear()
        '将模型中的楼层转化为层顺序。第一列标示层序号（组成x轴坐标上的一个点）第二列标示层高（组成y轴坐标上的一个点）
        Dim oldfrom As Integer = RevitLib.RevitFloorClass.GetMinLay(PubModule.m_doc)
        Dim oldend As Integer = RevitLib.RevitFloorClass.GetMaxLay(PubModule.m_doc)
        Dim currLayer As Integer = -100
        Dim currid As Integer = 0
        Dim tmpfrom As Integer = 0
        Dim tmpend As Integer = 0
        ' Example over layers 1..3: layer 1's first range excludes -100, so "基础层" is added; layer
        ' 2's ranges all hold 1, so it joins; layer 3's first range starts at 3, so "1~2" and then
        ' "3" are added.
        For i As Integer = oldfrom To oldend
            If i = 0 Then Continue For '暂不考虑0标高
            currid = SqlDbOperating.PaperClass.GetPaperId(1, i)
            tmpfrom = SqlDbOperating.PaperClass.Getlayerfrom(currid)
            tmpend = SqlDbOperating.PaperClass.Getlayerto(currid)
            ' Closing the open group: from the foundation it is "基础层" when i is the first layer,
            ' else "基础层~i-1"; otherwise "currLayer~i-1", or just currLayer for a one-layer group.
            ' Then i opens the next group and, if it is the last layer, is added alone.
            If tmpfrom > currLayer Or tmpend < currLayer Then
                If currLayer = -100 Then
                    If i = oldfrom Then '第一层
                        floors.Add("基础层")
                    Else
                        floors.Add("基础层~" & i - 1)
                    End If
                Else
                    If i - 1 > currLayer Then
                        ' When the previous layer is the skipped layer 0, the group ends at -1: a
                        ' group from -3 closed at i=1 gives "-3~-1", one from -1 gives "-1".
                        If i - 1 = 0 Then
                            If currLayer < -1 Then floors.Add(currLayer & "~" & i - 2) Else floors.Add(CStr(currLayer))
                        Else
                            floors.Add(currLayer & "~" & i - 1)
                        End If
                    Else
                        floors.Add(CStr(currLayer))
                    End If
                End If
                currLayer = i
                If i = oldend Then
                    floors.Add(CStr(currLayer))
                End If
            Else
                currid = SqlDbOperating.PaperClass.GetPaperId(2, i)
                tmpfrom = SqlDbOperating.PaperClass.Getlayerfrom(currid)
                tmpend = SqlDbOperating.PaperClass.Getlayerto(currid)
                If tmpfrom > currLayer Or tmpend < currLayer Then
                    If currLayer = -100 Then
                        If i = oldfrom Then '第一层
                            floors.Add("基础层")
                        Else
                            floors.Add("基础层~" & i - 1)
                        End If
                    Else
                        If i - 1 > currLayer Then
                            floors.Add(currLayer & "~" & i - 1)
                        Else
                            floors.Add(CStr(currLayer))
                        End If
                    End If
                    currLayer = i
                    If i = oldend Then
                        floors.Add(CStr(currLayer))
                    End If
                Else
                    currid = SqlDbOperating.PaperClass.GetPaperId(3, i)
                    tmpfrom = SqlDbOperating.PaperClass.Getlayerfrom(currid)
                    tmpend = SqlDbOperating.PaperClass.Getlayerto(currid)
                    If tmpfrom > currLayer Or tmpend < currLayer Then
                        If currLayer = -100 Then
                            If i = oldfrom Then '第一层
                                floors.Add("基础层")
                            Else
                                floors.Add("基础层~" & i - 1)
                            End If
                        Else
                            If i - 1 > currLayer Then
                                floors.Add(currLayer & "~" & i - 1)
                            Else
                                floors.Add(CStr(currLayer))
                            End If
                        End If
                        currLayer = i
                        If i = oldend Then
                            floors.Add(CStr(currLayer))
                        End If
                    Else
                        ' All three ranges hold currLayer, so i joins the group, which is closed
                        ' here only at the last layer.
                        If i = oldend Then '最后一层
                            If currLayer = -100 Then
                                floors.Add("基础层~" & i)
                            Else
                                floors.Add(currLayer & "~" & i)
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same grouping as ResolveFloor, but per entry of oldfloors, with start and end looked up from
    ''' the entry text and ranges read back from GetTQDByFloorNum for "框架柱", "砼墙" and "梁板" in that
    ''' order. One-layer groups are added as Integer values and ranges as strings, so floors holds
    ''' both types.
    ''' </summary>
    Private Sub ResolveFloor1(oldfloors As ArrayList, ByRef floors As ArrayList)
        floors.Clear()
        Dim oldfrom As Integer = 0
        Dim oldend As Integer = 0
        Dim currLayer As Integer = -100
        Dim currid As Integer = 0
        Dim tmpfrom As Integer = 0
        Dim tmpend As Integer = 0
        ''改为柱的楼层起止层进行拆分
        For i As Integer = 0 To oldfloors.Count - 1
            oldfrom = SqlDbOperating.PaperClass.Getlayerfrom(CType(oldfloors(i), String))
            oldend = SqlDbOperating.PaperClass.Getlayerto(CType(oldfloors(i), String))
            ' currLayer starts at the entry's own start, or -100 for a foundation entry, whose
            ' loop start is then moved to the lowest model layer.
            currLayer = oldfrom
            If oldfrom = -100 Then
                oldfrom = RevitLib.RevitFloorClass.GetMinLay(PubModule.m_doc)
            End If
            ' An entry whose start, after that move, lies above its end yields only "基础层".
            If oldfrom > oldend Then
                floors.Add("基础层")
                Continue For
            End If
            ' An end of 0 is lowered to -1 so the loop stops before the skipped layer 0.
            If oldend = 0 Then
                oldend = -1
            End If
            For j As Integer = oldfrom To oldend
                If j = 0 Then Continue For '暂不考虑0标高
                ''获取柱构件的标高
                SqlDbOperating.PaperClass.GetTQDByFloorNum("框架柱", j, tmpfrom, tmpend)
                ' A returned start of 0 is replaced by the entry's own start and end, so that
                ' component kind does not split the group.
                If tmpfrom = 0 Then
                    tmpfrom = oldfrom
                    tmpend = oldend
                End If
                If tmpfrom > currLayer Or tmpend < currLayer Then
                    If currLayer = -100 Then
                        If j = oldfrom Then '第一层
                            floors.Add("基础层")
                        Else
                            floors.Add("基础层~" & j - 1)
                        End If
                    Else
                        If j - 1 > currLayer Then
                            floors.Add(currLayer & "~" & j - 1)
                        Else
                            floors.Add(currLayer)
                        End If
                    End If
                    currLayer = j
                    If j = oldend Then
                        floors.Add(currLayer)
                    End If
                Else
                    SqlDbOperating.PaperClass.GetTQDByFloorNum("砼墙", j, tmpfrom, tmpend)
                    If tmpfrom = 0 Then
                        tmpfrom = oldfrom
                        tmpend = oldend
                    End If
                    If tmpfrom > currLayer Or tmpend < currLayer Then
                        If currLayer = -100 Then
                            If j = oldfrom Then '第一层
                                floors.Add("基础层")
                            Else
                                floors.Add("基础层~" & j - 1)
                            End If
                        Else
                            If j - 1 > currLayer Then
                                floors.Add(currLayer & "~" & j - 1)
                            Else
                                floors.Add(currLayer)
                            End If
                        End If
                        currLayer = j
                        If j = oldend Then
                            floors.Add(currLayer)
                        End If
                    Else
                        SqlDbOperating.PaperClass.GetTQDByFloorNum("梁板", j, tmpfrom, tmpend)
                        If tmpfrom = 0 Then
                            tmpfrom = oldfrom
                            tmpend = oldend
                        End If
                        If tmpfrom > currLayer Or tmpend < currLayer Then
                            If currLayer = -100 Then
                                If j = oldfrom Then '第一层
                                    floors.Add("基础层")
                                Else
                                    floors.Add("基础层~" & j - 1)
                                End If
                            Else
                                If j - 1 > currLayer Then
                                    floors.Add(currLayer & "~" & j - 1)
                                Else
                                    floors.Add(currLayer)
                                End If
                            End If
                            currLayer = j
                            If j = oldend Then
                                floors.Add(currLayer)
                            End If
                        Else
                            If j = oldend Then '最后一层
                                If currLayer = -100 Then
                                    floors.Add("基础层~" & j)
                                Else
                                    floors.Add(currLayer & "~" & j)
                                End If
                            End If
                        End If
                    End If
                End If

            Next
        Next
    End Sub
    ''' <summary>
    ''' Each Checked assignment raises tvCountItem_AfterCheck with m_isAuto False, so this also adds
    ''' or removes every listed rule's key in both dictionaries for the selected type.
    ''' </summary>
    Private Sub btnCountItemAll_Click(sender As Object, e As EventArgs) Handles btnCountItemAll.Click
        ''计算项目
        SetTreeViewCheckState(tvCountItem, True)
    End Sub

    Private Sub btnCountItemNotAll_Click(sender As Object, e As EventArgs) Handles btnCountItemNotAll.Click
        ''计算项目
        SetTreeViewCheckState(tvCountItem, False)
    End Sub
    ''' <summary>
    ''' Sets every top-level node and, through SetTreeNodeCheckState, all their descendants to
    ''' checkState.
    ''' </summary>
    Private Sub SetTreeViewCheckState(tv As TreeView, checkState As Boolean)
        For Each subNode As TreeNode In tv.Nodes
            subNode.Checked = checkState
            If tv.Nodes.Count > 0 Then
                For Each item As TreeNode In subNode.Nodes
                    SetTreeNodeCheckState(item, checkState)
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sets tvNode and, recursively, every descendant to checkState.
    ''' </summary>
    Private Sub SetTreeNodeCheckState(tvNode As TreeNode, checkState As Boolean)
        tvNode.Checked = checkState
        If tvNode.Nodes.Count > 0 Then
            For Each item As TreeNode In tvNode.Nodes
                SetTreeNodeCheckState(item, checkState)
            Next
        End If
    End Sub

    ''' <summary>
    ''' For each combo item with rule data, adds or removes each of its "Spec|Type"+rule keys in the
    ''' category dictionary by the item's check state, then re-syncs the rule list of the selected
    ''' type.
    ''' </summary>
    Private Sub chkCboxCategory_EditValueChanged(sender As Object, e As EventArgs) Handles chkCboxCategory.EditValueChanged
        ''检视条件checkedListBox的勾选状态在改变时，进行全部勾选状态的维护
        If m_isLoad Then Exit Sub
        If m_colCategoryItem.Count = 0 Then Exit Sub

        ' A CPTType listed as several items is handled once per item in list order, so the last
        ' such item's state decides whether its keys remain. Unchecking also removes keys checked
        ' by hand in the rule list.
        For Each item As CheckedListBoxItem In chkCboxCategory.Properties.Items
            If m_colCategoryItem.Contains(item.Value.ToString) Then
                Dim dic As Dictionary(Of String, Collection) = CType(m_colCategoryItem(item.Value.ToString), Dictionary(Of String, Collection))
                For Each de In dic
                    For Each str As String In de.Value
                        If item.CheckState = CheckState.Checked Then
                            If Not m_dicAllCategoryItem.ContainsKey(de.Key + str) Then
                                m_dicAllCategoryItem.Add(de.Key + str, str)
                            End If
                        Else
                            If m_dicAllCategoryItem.ContainsKey(de.Key + str) Then
                                m_dicAllCategoryItem.Remove(de.Key + str)
                            End If
                        End If
                    Next
                Next
            End If
        Next
        ' Keeps tvCountItem_AfterCheck from writing these programmatic checks back into the
        ' dictionaries.
        m_isAuto = True
        ''更新右侧下级树中选择项
        If tvClassname.SelectedNode IsNot Nothing AndAlso tvClassname.SelectedNode.Level = 1 Then
            Dim pText = String.Format("{0}|{1}", tvClassname.SelectedNode.Parent.Text, tvClassname.SelectedNode.Text)
            For Each cptNode As TreeNode In tvCountItem.Nodes
                If m_dicAllCategoryItem.ContainsKey(pText + cptNode.Text) Then
                    If m_dicAllUnitItem.Count = 0 Then
                        cptNode.Checked = True
                    Else
                        If m_dicAllUnitItem.ContainsKey(pText + cptNode.Text) Then
                            cptNode.Checked = True
                        Else
                            cptNode.Checked = False
                        End If
                    End If
                Else
                    cptNode.Checked = False
                End If
            Next
        End If
        m_isAuto = False


    End Sub
    ''' <summary>
    ''' A level 0 node recurses into its children. A level 1 node whose text is a key of dic is
    ''' checked, and its children whose text is in that entry's collection are checked while the
    ''' rest keep their state; without the key the node and its children are unchecked. Deeper
    ''' levels are ignored.
    ''' </summary>
    Private Sub SetNodeState(ByRef tvNode As TreeNode, dic As Dictionary(Of String, Collection))
        Select Case tvNode.Level
            Case 0
                If tvNode.Nodes.Count > 0 Then
                    For Each cNode As TreeNode In tvNode.Nodes
                        SetNodeState(cNode, dic)
                    Next
                End If
            Case 1
                If dic.ContainsKey(tvNode.Text) Then
                    tvNode.Checked = True
                    Dim col = dic(tvNode.Text)
                    If tvNode.Nodes.Count > 0 Then
                        For Each cptNode As TreeNode In tvNode.Nodes
                            For Each str As String In col
                                If cptNode.Text = str Then
                                    cptNode.Checked = True
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                Else
                    tvNode.Checked = False
                    If tvNode.Nodes.Count > 0 Then
                        For Each cptNode As TreeNode In tvNode.Nodes
                            cptNode.Checked = False
                        Next
                    End If
                End If

        End Select
    End Sub

    Private Sub btnExpand_Click(sender As Object, e As EventArgs) Handles btnExpand.Click
        tvClassname.ExpandAll()
    End Sub

    Private Sub btnCollapse_Click(sender As Object, e As EventArgs) Handles btnCollapse.Click
        tvClassname.CollapseAll()
    End Sub

    ''' <summary>
    ''' Opens FloorFilterFrm modally with the stored ranges; nothing here reads a result back.
    ''' </summary>
    Private Sub btnFloorSetting_Click(sender As Object, e As EventArgs) Handles btnFloorSetting.Click
        ''楼层选择
        Dim frm As New FloorFilterFrm
        frm.SetColFloorData(colFloorData)
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Clears highlights across the whole tree, highlights the clicked node, and for a type node
    ''' refills the rule list and sets its checks from the dictionaries under m_isAuto.
    ''' </summary>
    Private Sub tvClassname_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvClassname.NodeMouseClick
        ''当选名称节点时，在相应的兄弟显示对应的计算工程量（暂不考虑多选的情况 2018年11月20日）
        '将所有的颜色都设置为白色
        Dim tmptd As TreeNode
        For i As Integer = 0 To tvClassname.Nodes.Count - 1
            tmptd = tvClassname.Nodes(i)
            tmptd.BackColor = Color.White
            If tmptd.Nodes.Count = 0 Then
                Continue For
            Else
                SetColor(tmptd)
            End If
        Next
        Dim jssclass() As String = Nothing
        Dim tnode As TreeNode = e.Node
        tnode.BackColor = Color.SkyBlue
        ' Only type nodes (level 1) have a rule list; clicking a spec node empties it.
        If e.Node Is Nothing OrElse e.Node.Level <> 1 Then
            tvCountItem.Nodes.Clear()
            Exit Sub
        End If
        ' The sgCptClass and unionCptClass types list one item named after the class itself, so
        ' their key is "Spec|Type" followed by that class name.
        If e.Node.Text = PubJssClass.sgCptClass Then '土方
            tvCountItem.Nodes.Clear()
            tvCountItem.Nodes.Add(PubJssClass.sgCptClass)
        ElseIf e.Node.Text = PubJssClass.unionCptClass Then '合并
            tvCountItem.Nodes.Clear()
            tvCountItem.Nodes.Add(PubJssClass.unionCptClass)
        Else
            '添加可进行计算的工程量到tvCountItem
            AddCountItemNode(e.Node, CType(e.Node.Tag, Integer), tvCountItem)
        End If
        m_isAuto = True
        Dim tmp = String.Format("{0}|{1}", e.Node.Parent.Text, e.Node.Text)
        For Each cptNode As TreeNode In tvCountItem.Nodes
            If m_dicAllCategoryItem.ContainsKey(tmp + cptNode.Text) Then
                If m_dicAllUnitItem.Count = 0 Then
                    cptNode.Checked = True
                Else
                    If m_dicAllUnitItem.ContainsKey(tmp + cptNode.Text) Then
                        cptNode.Checked = True
                    Else
                        cptNode.Checked = False
                    End If
                End If
            Else
                cptNode.Checked = False
            End If
        Next
        m_isAuto = False
    End Sub
    ''' <summary>
    ''' Adds countItem under key classname+countItem unless the key already exists; a duplicate is
    ''' ignored.
    ''' </summary>
    Private Sub AddData(ByRef colAllItem As Collection, classname As String, countItem As String)
        If Not colAllItem.Contains(classname + countItem) Then
            colAllItem.Add(countItem, classname + countItem)
        End If
    End Sub

    ''' <summary>
    ''' Removes key classname+countItem if present; an absent key is ignored.
    ''' </summary>
    Private Sub RemoveData(ByRef colAllItem As Collection, classname As String, countItem As String)
        If colAllItem.Contains(classname + countItem) Then
            colAllItem.Remove(classname + countItem)
        End If
    End Sub

    ''' <summary>
    ''' Resets the background of every descendant to white; the node itself is reset by the caller.
    ''' </summary>
    Private Sub SetColor(node As TreeNode)
        If node.Nodes.Count = 0 Then Exit Sub
        For i As Integer = 0 To node.Nodes.Count - 1
            Dim tnode = node.Nodes(i)
            tnode.BackColor = Color.White
            If tnode.Nodes.Count = 0 Then
                Continue For
            Else
                SetColor(tnode)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unit counterpart of chkCboxCategory_EditValueChanged, updating the unit dictionary from
    ''' m_colUnitItem.
    ''' </summary>
    Private Sub chkCboxCountItem_EditValueChanged(sender As Object, e As EventArgs) Handles chkCboxCountItem.EditValueChanged
        If m_isLoad Then Exit Sub
        If m_colUnitItem.Count = 0 Then Exit Sub

        For Each item As CheckedListBoxItem In chkCboxCountItem.Properties.Items
            If m_colUnitItem.Contains(item.Value.ToString) Then
                Dim dic As Dictionary(Of String, Collection) = CType(m_colUnitItem(item.Value.ToString), Dictionary(Of String, Collection))
                For Each de In dic
                    For Each str As String In de.Value
                        If item.CheckState = CheckState.Checked Then
                            If Not m_dicAllUnitItem.ContainsKey(de.Key + str) Then
                                m_dicAllUnitItem.Add(de.Key + str, str)
                            End If
                        Else
                            If m_dicAllUnitItem.ContainsKey(de.Key + str) Then
                                m_dicAllUnitItem.Remove(de.Key + str)
                            End If
                        End If
                    Next
                Next
            End If
        Next
        m_isAuto = True
        ''更新右侧下级树中选择项
        If tvClassname.SelectedNode IsNot Nothing AndAlso tvClassname.SelectedNode.Level = 1 Then
            Dim pText = String.Format("{0}|{1}", tvClassname.SelectedNode.Parent.Text, tvClassname.SelectedNode.Text)
            ' Unlike the category handler, a rule shows checked here only when its key is in both
            ' dictionaries, even if the unit dictionary is empty.
            For Each cptNode As TreeNode In tvCountItem.Nodes
                If m_dicAllCategoryItem.ContainsKey(pText + cptNode.Text) Then
                    If m_dicAllUnitItem.ContainsKey(pText + cptNode.Text) Then
                        cptNode.Checked = True
                    Else
                        cptNode.Checked = False
                    End If
                Else
                    cptNode.Checked = False
                End If
            Next
        End If
        m_isAuto = False

    End Sub

    ''' <summary>
    ''' Mirrors a user check on the rule list into both dictionaries, so a hand-checked rule
    ''' survives OK's intersection whatever the unit combo holds.
    ''' </summary>
    Private Sub tvCountItem_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvCountItem.AfterCheck
        ''当计算项目选择发生改变时
        If tvClassname.SelectedNode Is Nothing OrElse tvClassname.SelectedNode.Level <> 1 Then Exit Sub
        If m_isAuto Then Exit Sub
        ' Spec A, type B and rule r1 give "A|Br1", the same form as the keys built from the
        ' combos.
        Dim key = String.Format("{0}|{1}{2}", tvClassname.SelectedNode.Parent.Text, tvClassname.SelectedNode.Text, e.Node.Text)
        If e.Node.Checked Then
            If Not m_dicAllCategoryItem.ContainsKey(key) Then
                m_dicAllCategoryItem.Add(key, e.Node.Text)
            End If
            If Not m_dicAllUnitItem.ContainsKey(key) Then
                m_dicAllUnitItem.Add(key, e.Node.Text)
            End If
        Else
            If m_dicAllCategoryItem.ContainsKey(key) Then
                m_dicAllCategoryItem.Remove(key)
            End If
            If m_dicAllUnitItem.ContainsKey(key) Then
                m_dicAllUnitItem.Remove(key)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dropping the shared reference makes the next InitForm create a new form that reseeds from
    ''' gjNameCol.
    ''' </summary>
    Private Sub SetGuiZeForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        s_frm = Nothing
    End Sub

    Private Sub btnAllType_Click(sender As Object, e As EventArgs) Handles btnAllType.Click
        '在计算项目中加入所有计算项目
        ChangeAllState(chkCboxCategory)
        ChangeAllState(chkCboxCountItem)
    End Sub
    ''' <summary>
    ''' Only items not yet checked are changed; checked ones are left as they are.
    ''' </summary>
    Private Sub ChangeAllState(ckhComboBoxEdit As DevExpress.XtraEditors.CheckedComboBoxEdit)
        For Each item As CheckedListBoxItem In ckhComboBoxEdit.Properties.Items
            If item.CheckState <> CheckState.Checked Then
                item.CheckState = CheckState.Checked
            End If
        Next
    End Sub
End Class
