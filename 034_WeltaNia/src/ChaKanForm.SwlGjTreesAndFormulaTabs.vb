' Builds the data behind ChaKanForm's tabs: a dictionary of count items keyed by class and item,
' component trees filled from database queries, and filtered lists of manual-quantity results. A
' tab switch routes by the selected tab's Name. Each branch sets the toolbar buttons, selects a
' starting tree node and calls that tab's loader. The trees group component classes under their
' type by matching pub_cpt_class.pid to pub_cpt_type.id, and extra nodes are added when the
' formula or union tables hold rows. Filtering reads floorCol and m_UnSpecShowReusltModelList, and
' closing the form empties the shared collections these members fill.
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Windows.Forms
Imports ReportCommonLib
Imports System.Linq
Imports System.Collections.Generic

Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form

#Region "从接口文件获取坐标系单多轴"
    ''' <summary>
    ''' Rebuilds gjNameCol from the class/count-item join and then publishes it as
    ''' ViewClass.dicGjName. Clearing first means a repeat call replaces the entries instead of
    ''' appending to them. If the query fails or returns nothing, the dictionary still ends up with
    ''' the two fixed entries added at the end.
    ''' </summary>
    Private Sub InitNeedCalcCountitem()
        gjNameCol.Clear()
        Dim sql As String = "select a.typename as classname,b.name as countitem from pub_cpt_class as a,pub_cpt_count as b where a.id=b.pid order by a.id"
        Dim ds As DataSet = Nothing
        ' Cleared so parameters left on the shared g_db by an earlier query are not applied to
        ' this parameterless one.
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds, "") = True Then
            If Not ds Is Nothing Then
                If ds.Tables.Count > 0 Then
                    Dim classname As String
                    Dim count As String

                    For Each r As DataRow In ds.Tables(0).Rows
                        classname = Convert.ToString(r.Item("classname"))
                        count = Convert.ToString(r.Item("countitem"))

                        ' Rows with a blank class or item are skipped, as are classes that
                        ' IsNeedCalcType rejects.
                        If String.IsNullOrWhiteSpace(classname) = True OrElse String.IsNullOrWhiteSpace(count) = True Then
                            Continue For
                        End If

                        If IsNeedCalcType(classname) = False Then
                            Continue For
                        End If

                        ' The key is class name followed directly by item name, and the value is
                        ' the item name alone. For example, class "梁" with item "体积" gives key
                        ' "梁体积" and value "体积". The ContainsKey check keeps a repeated pair from
                        ' making Add throw.
                        If gjNameCol.ContainsKey(classname & count) = False Then
                            gjNameCol.Add(classname & count, count)
                        End If
                    Next
                End If
            End If
        End If

        ' These two fixed entries use the class name as both halves of the key and as the value,
        ' so they exist whatever the query returned.
        If gjNameCol.ContainsKey(PubJssClass.sgCptClass & PubJssClass.sgCptClass) = False Then
            gjNameCol.Add(PubJssClass.sgCptClass & PubJssClass.sgCptClass, PubJssClass.sgCptClass)
        End If

        If gjNameCol.ContainsKey(PubJssClass.unionCptClass & PubJssClass.unionCptClass) = False Then
            gjNameCol.Add(PubJssClass.unionCptClass & PubJssClass.unionCptClass, PubJssClass.unionCptClass)
        End If
        ViewClass.dicGjName = gjNameCol
    End Sub
    ''' <summary>
    ''' Returns False for an exact match against the fixed list and True for any other name, so
    ''' InitNeedCalcCountitem keeps only classes outside the list. ArrayList.Contains compares with
    ''' string equality, so a name with different case or extra spaces is treated as not listed.
    ''' </summary>
    Private Function IsNeedCalcType(ByVal curType As String) As Boolean
        Dim calcone() As String = New String() {"土方", "桩基", "暗梁", "房间", "梯段", "砌体加筋", "楼梯梁", "虚墙", "板面筋", "板底筋", "跨板面筋", "板负筋", "温度筋", "马凳筋", "放射筋", "暗梁", "跨中板带", "柱上板带"}
        Dim arry As ArrayList = New ArrayList(calcone)
        If arry.Contains(curType) = True Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region
#Region "窗体、页面加载、切换"
    ''' <summary>
    ''' Sets isShow, removes this form's caption from showFrmNameList, and empties every shared
    ''' result collection. The list entry is matched by Me.Text, so it must equal the caption that
    ''' was added to the list.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        isShow = True
        If showFrmNameList.Contains(Me.Text) Then
            showFrmNameList.Remove(Me.Text)
        End If
        gjNameCol.Clear()
        floorCol.Clear()
        gjQdDeList.Clear()
        gjqddeCol.Clear()
        gjDeList.Clear()
        gjdeCol.Clear()


        fbQdList.Clear()
        fbQdDeList.Clear()
        fbDeList.Clear()

        '抽筋、梯段
        csQdList.Clear()
        csQdDelist.Clear()
        csDeList.Clear()
        zslist.Clear()
        zscol.Clear()
        mcdList.Clear()

        qdkResultCol.Clear()
        DekResultCol.Clear()
        CsqdResultcol.Clear()
        CsdeResultCol.Clear()
        sgqdkResultCol.Clear()
        sgDekResultCol.Clear()
        sgCsqdResultcol.Clear()
        sgCsdeResultCol.Clear()
        unionqdkResultCol.Clear()
        unionDekResultCol.Clear()
        unionCsqdResultcol.Clear()
        unionCsdeResultCol.Clear()
        zdyUnionqdkResultCol.Clear()
        zdyUnionDekResultCol.Clear()
        zdyUnionCsqdResultcol.Clear()
        zdyUnionCsdeResultCol.Clear()
        swlResultCol.Clear()

        zdyQDUnionqdkResultCol.Clear()
        zdyQDUnionDekResultCol.Clear()
        zdyQDUnionCsqdResultcol.Clear()
        zdyQDUnionCsdeResultCol.Clear()
        swlQDResultCol.Clear()

        If Not m_Zdy_De_DtData Is Nothing Then
            m_Zdy_De_DtData.Rows.Clear()
            m_Zdy_Qd_DtData.Rows.Clear()
        End If

        If Not m_Zdy_Qd_DtData Is Nothing Then
            m_Zdy_De_DtData.Dispose()
            m_Zdy_Qd_DtData.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Both buttons start disabled so that only the qddegj, qddegcl, swlgj and swlgcl branches turn
    ''' them back on. btnUserdefineSetting is enabled only on zdyhzb. The ElseIf chain and the later
    ''' separate If blocks test different tab names, so only one branch runs per switch.
    ''' </summary>
    Private Sub TabZong_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabZong.SelectedIndexChanged
        BtnSetFloor.Enabled = False


        btnReportExamine.Enabled = False

        If TabZong.SelectedTab.Name = "zdyhzb" Then
            btnUserdefineSetting.Enabled = True
        Else
            btnUserdefineSetting.Enabled = False
        End If
        '清单定额工程量界面，选择树的第一个节点
        If TabZong.SelectedTab.Name = "qddegj" Then
            btnReportExamine.Enabled = True
            ' Expects tvQddemx to have at least one node, because Nodes(0) throws
            ' ArgumentOutOfRangeException on an empty tree.
            tvQddemx.SelectedNode = tvQddemx.Nodes(0)
            SelectGj(tvQddemx.Nodes(0), tvQddemx, tlQddemx)
            ShowInfoInStatus(tlQddemx, 0, 2, 3, tlStatusQddemx)
        ElseIf TabZong.SelectedTab.Name = "qddefbfx" Then
            '清单定额分部分析
            If mode = 0 Then
                TabFbFormula.SelectedIndex = 0
            Else
                TabFbFormula.SelectedIndex = 2
            End If

            LoadFBFXQDDE()
        ElseIf TabZong.SelectedTab.Name = "zdyhzb" Then
            If tvZdyhzb IsNot Nothing AndAlso tvZdyhzb.Nodes.Count > 0 Then
                ' Selects the first child of the first root rather than the root itself. Only the
                ' tree's node count is checked, so the root must have at least one child. The node
                ' is highlighted, bound to tlZdyhzb, and then the status strip is refreshed.
                tvZdyhzb.SelectedNode = tvZdyhzb.Nodes(0).Nodes(0)
                tvZdyhzb.Nodes(0).Nodes(0).BackColor = Color.SkyBlue
                zdyhzbView.BindZdyhzbData(tvZdyhzb.SelectedNode, m_isQDUserdefinedRule, tvZdyhzb, False, "", m_dicCharacter, m_dicCountItem, CalculationMode.AllTypes, True, GetZdyDataTable, tlZdyhzb)
                ShowInfoInUserdefineStatus(tlZdyhzb, tlStatusZdyhzb)
                zdyhzbView.UpdateZdyhzbStatusData(tvZdyhzb, m_dicCharacter, m_dicCountItem, tlZdyhzb, tlStatusZdyhzb)
            End If
        ElseIf TabZong.SelectedTab.Name = "qddecsqd" Then
            '清单定额抽筋、梯段
            If mode = 0 Then
                TabControCuos.SelectedIndex = 0
            Else
                TabControCuos.SelectedIndex = 2
            End If

            LoadCSQDDE()
        ElseIf TabZong.SelectedTab.Name = "qddegcl" Then
            '清单定额工程量查看
            btnReportExamine.Enabled = True
            ' On this tab a non-zero mode selects sub-tab 4 instead of 2.
            If mode = 0 Then
                TabDORLETOR.SelectedIndex = 0
            Else
                TabDORLETOR.SelectedIndex = 4
            End If

            LoadGCLQDDE()
        End If
        If TabZong.SelectedTab.Name = "qddezshz" Then
            LoadFJZS(tvZshz)
            If tvZshz.Nodes.Count > 0 Then
                '择树汇总表
                tvZshz.SelectedNode = tvZshz.Nodes(0)
                ' nodenames holds the text of each direct child of the first root, for example
                ' {"A","B"} for a root with two children. A root without children yields a
                ' one-element array holding its own text. ReDim x(n-1) gives n slots.
                Dim curnode As TreeNode = tvZshz.Nodes(0)
                Dim nodenames() As String = Nothing
                If curnode.Nodes.Count = 0 Then
                    ReDim nodenames(0)
                    nodenames(0) = curnode.Text
                Else
                    ReDim nodenames(curnode.Nodes.Count - 1)
                    For i As Integer = 0 To curnode.Nodes.Count - 1
                        nodenames(i) = curnode.Nodes(i).Text
                    Next
                End If

                curnode.BackColor = Color.SkyBlue
                LoadZSHZData(nodenames, tvZshz, tlZshz)
            End If

            ShowInfoInStatus(tlZshz, 2, 3, 4, tlStatusZshz)
        End If

        If TabZong.SelectedTab.Name = "qddemcdhz" Then
            '明细单汇总表

            LoadMCD(tvMcdhz)
            ' Same node-name rule as the tvZshz branch. The result here is bound to tlMcdhz only.
            If tvMcdhz.Nodes.Count > 0 Then
                tvMcdhz.SelectedNode = tvMcdhz.Nodes(0)
                Dim nodenames() As String = Nothing
                Dim curnode As TreeNode = tvMcdhz.Nodes(0)
                If curnode.Nodes.Count = 0 Then
                    ReDim nodenames(0)
                    nodenames(0) = curnode.Text
                Else
                    ReDim nodenames(curnode.Nodes.Count - 1)
                    For i As Integer = 0 To curnode.Nodes.Count - 1
                        nodenames(i) = curnode.Nodes(i).Text
                    Next
                End If

                curnode.BackColor = Color.SkyBlue
                LoadMCDHZData(nodenames, tlMcdhz)
            End If

            ShowInfoInStatus(tlMcdhz, 1, 3, 4, tlStatusMcdhz)
        End If
        If TabZong.SelectedTab.Name = "swlgj" Then
            '手工量构件
            BtnSetFloor.Enabled = True
            ' Nothing is loaded while m_firstLoad is True. An existing selection is reused.
            ' Otherwise the tree is rebuilt from m_dicNotShowResultClassname, and each key of that
            ' dictionary becomes a visible node in AZSWLGjTree_load.
            If m_firstLoad = False Then
                If tvSwlmx.SelectedNode IsNot Nothing Then

                    Selectzdy(tvSwlmx.SelectedNode, m_isQDMxRule, tvSwlmx, tlSwlmx)
                    ShowInfoInStatus(tlSwlmx, 0, 2, 3, tlStatusSwlmx)
                Else
                    AZSWLGjTree_load(m_dicNotShowResultClassname, tvSwlmx)
                    ' Nodes(0) exists after AZSWLGjTree_load because that method adds the root.
                    ' The first type node is selected only when the dictionary produced at least
                    ' one child under the root.
                    If tvSwlmx.Nodes(0).Nodes.Count > 0 Then
                        Selectzdy(tvSwlmx.Nodes(0).Nodes(0), m_isQDMxRule, tvSwlmx, tlSwlmx)
                        tvSwlmx.SelectedNode = tvSwlmx.Nodes(0).Nodes(0)
                        ShowInfoInStatus(tlSwlmx, 0, 2, 3, tlStatusSwlmx)
                    End If
                End If

            End If
        End If
        If TabZong.SelectedTab.Name = "swlgcl" Then
            '手工量工程量
            BtnSetFloor.Enabled = True
            ' Reloads the summary grid under the current rule flag on every switch to this tab. It
            ' does not check m_firstLoad.
            LoadGCLSWL(m_isQDHzRule, tlSwlhz)
            ShowInfoInStatus(tlSwlhz, 1, 4, 5, tlStatusSwlhz)
        End If
        If (TabZong.SelectedTab.Name = "zbhz") Then
            Load_ComboBoxType()
            Load_TextBoxJZMJ()
            ShowInfoInStatus(tlZbhz, 1, 2, 3, tlStatusZbhz)
        End If

    End Sub
#End Region

#Region "手工量数据"
    ''' <summary>
    ''' Returns one AzSpecShowReusltModel for each distinct spec, type and component-name triple.
    ''' IsChecked is False when the triple is in m_UnSpecShowReusltModelList and True otherwise. For
    ''' example, two items with cptclass "S|T" and Gj_name "P1" produce a single model. Each lookup
    ''' scans modelList, so the cost grows with the square of the input size.
    ''' </summary>
    Private Function SwlListToAzSpecShowReusltModelList(ByVal swlColl As Collection) As List(Of AzSpecShowReusltModel)
        Dim modelList As List(Of AzSpecShowReusltModel) = New List(Of AzSpecShowReusltModel)
        Dim specName As String = ""
        Dim cptType As String = ""
        Dim model As AzSpecShowReusltModel

        For Each item As DataResluts In swlColl
            ' Splitting on "|" gives, for example, "S|T" → {"S","T"}. For "S|T|U" only the first
            ' two parts are used. A value with no "|", including an empty string, gives one part
            ' and is skipped.
            Dim arr() As String = item.cptclass.Split(New Char() {"|"c})
            If arr.Length = 1 Then
                Continue For
            End If

            specName = arr(0)
            cptType = arr(1)
            If modelList.Any(Function(m) m.SpecName = specName AndAlso m.CptType = cptType AndAlso m.CptName = item.Gj_name) Then
                Continue For
            End If

            model = New AzSpecShowReusltModel()
            ' The unchecked list holds triples previously excluded. A match starts the model
            ' unchecked, so the earlier exclusion is carried into the new list.
            If m_UnSpecShowReusltModelList.Count > 0 AndAlso m_UnSpecShowReusltModelList.Any(Function(m) m.SpecName = specName AndAlso m.CptType = cptType AndAlso m.CptName = item.Gj_name) Then
                model.IsChecked = False
            Else
                model.IsChecked = True
            End If
            model.SpecName = specName
            model.CptType = cptType
            model.CptName = item.Gj_name
            modelList.Add(model)
        Next

        Return modelList
    End Function

    ''' <summary>
    ''' Returns a new Collection holding the same item objects, and leaves swlColl unchanged. It
    ''' applies the same split rule as SwlListToAzSpecShowReusltModelList, so its output matches the
    ''' checked models built there. An item must pass both the floor check and the exclusion check
    ''' to be kept.
    ''' </summary>
    Private Function FiltrateSwlData(ByVal swlColl As Collection) As Collection
        Dim resultColl As Collection = New Collection()
        Dim specName As String = ""
        Dim cptType As String = ""

        For Each item As DataResluts In swlColl
            Dim arr() As String = item.cptclass.Split(New Char() {"|"c})
            If arr.Length = 1 Then
                Continue For
            End If

            specName = arr(0)
            cptType = arr(1)
            If IsExistFloor(item) = False Then
                Continue For
            End If

            If m_UnSpecShowReusltModelList.Any(Function(m) m.SpecName = specName AndAlso m.CptType = cptType AndAlso m.CptName = item.Gj_name) Then
                Continue For
            End If

            resultColl.Add(item)
        Next

        Return resultColl
    End Function

    ''' <summary>
    ''' Scans floorCol for a range whose both bounds equal the item's after CDbl conversion. For
    ''' example, floorfrom "1" and floorto "3" match only layerfrom 1 with layerto 3, not a range of
    ''' 1 to 5. An empty floorCol returns False, so FiltrateSwlData then keeps nothing. CDbl throws
    ''' on a value it cannot convert.
    ''' </summary>
    Private Function IsExistFloor(ByVal item As DataResluts) As Boolean
        Dim isExist As Boolean = False
        For Each floorItem As floorFromTo In floorCol
            If floorItem.layerfrom = CDbl(item.floorfrom) AndAlso floorItem.layerto = CDbl(item.floorto) Then
                isExist = True
                Exit For
            End If
        Next
        Return isExist
    End Function
#End Region

#Region "构件树"
    ''' <summary>
    ''' Clears tv and adds the root "所有构件". It then adds one node per component type that has
    ''' classes in ins_compute_result, with those classes under it. The sgCptClass node is appended
    ''' when pub_cpt_formula has rows, and "自定义" when pub_cpt_qdde_union has rows. A failed query
    ''' exits at once, leaving whatever nodes were already added.
    ''' </summary>
    Private Sub GjTree_load(ByVal dicNotShowReusltType As Dictionary(Of String, String), ByRef tv As TreeView)
        tv.Nodes.Clear()
        Dim rootNode As TreeNode = tv.Nodes.Add("所有构件")
        Dim dsType As DataSet = Nothing
        Dim sql As String = "select id,cpttype from pub_cpt_type order by id "
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, dsType, "查询图层信息") = False Then
            Exit Sub
        End If

        If dsType.Tables(0).Rows.Count = 0 Then
            dsType.Dispose()
            dsType = Nothing
        Else
            Dim dsClass As DataSet = Nothing
            sql = "select distinct a.cptclass ,b.pid from ins_compute_result a , pub_cpt_class b where(a.cptclass = b.typename)order by b.pid"
            g_db.SqlParameters.Clear()
            If g_db.QueryInterfacePara(sql, dsClass, "查询图层信息") = False Then
                Exit Sub
            End If

            If dsClass.Tables(0).Rows.Count > 0 Then
                Dim pidCol As Collection = New Collection()
                Dim classCol As Collection = New Collection()
                ' pidCol maps each pid to a Collection of class names. The grouping relies on
                ' ORDER BY b.pid: a new pid starts a new classCol, and later rows append to the
                ' current one. For example, rows (c1,1), (c2,1), (c3,2) give "1"→{c1,c2} and
                ' "2"→{c3}.
                Dim pid As String = CStr(dsClass.Tables(0).Rows(0)(1))
                Dim className As String = CStr(dsClass.Tables(0).Rows(0)(0))
                classCol.Add(className)
                pidCol.Add(classCol, pid)
                For i As Integer = 1 To dsClass.Tables(0).Rows.Count - 1
                    If pidCol.Contains(CStr(dsClass.Tables(0).Rows(i)(1))) Then
                        classCol.Add(CStr(dsClass.Tables(0).Rows(i)(0)))
                    Else
                        classCol = New Collection()
                        pidCol.Add(classCol, CStr(dsClass.Tables(0).Rows(i)(1)))
                        classCol.Add(CStr(dsClass.Tables(0).Rows(i)(0)))
                    End If
                Next

                ' Types are filtered by cpttype name against the dictionary keys but matched to
                ' pidCol by id in column 0. The label comes from column 1. A type with no classes
                ' in the results gets no node.
                For i As Integer = 0 To dsType.Tables(0).Rows.Count - 1
                    If dicNotShowReusltType.ContainsKey(CStr(dsType.Tables(0).Rows(i)("cpttype"))) Then
                        Continue For
                    End If

                    If pidCol.Contains(CStr(dsType.Tables(0).Rows(i)(0))) Then
                        Dim typeNode As TreeNode = rootNode.Nodes.Add(CStr(dsType.Tables(0).Rows(i)(1)))
                        For Each name As String In CType(pidCol(CStr(dsType.Tables(0).Rows(i)(0))), Collection)
                            typeNode.Nodes.Add(name)
                        Next
                    End If
                Next

                rootNode.Expand()
                dsType.Dispose()
                dsType = Nothing
                dsClass.Dispose()
                dsClass = Nothing
            End If

            Dim dsFormula As DataSet = Nothing
            sql = "select * from pub_cpt_formula"
            g_db.SqlParameters.Clear()
            If g_db.QueryInterfacePara(sql, dsFormula, "查询手工表出错") = False Then
                Exit Sub
            End If

            ' Added after the type nodes, and also when dsClass returned no rows.
            If dsFormula.Tables(0).Rows.Count > 0 Then
                rootNode.Nodes.Add(PubJssClass.sgCptClass)
            End If

            ' dsFormula is reused for the second query, so "自定义" ends up as the last root child.
            sql = "select *from pub_cpt_qdde_union"
            g_db.SqlParameters.Clear()
            If g_db.QueryInterfacePara(sql, dsFormula, "查询手工表出错") = False Then
                Exit Sub
            End If

            If dsFormula.Tables(0).Rows.Count = 0 Then
                dsFormula.Dispose()
                dsFormula = Nothing
            Else
                rootNode.Nodes.Add("自定义")
                dsFormula.Dispose()
                dsFormula = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the tree from dictionary keys alone, with no query, and the values are ignored. Each
    ''' key "S|T" produces a spec node "S", created once, tagged "S" and cached in specCol by name,
    ''' with a child "T" tagged with the full key. For example, keys "A|x", "A|y", "B|z" give A{x,y}
    ''' and B{z}. A key without "|" makes arr(1) throw IndexOutOfRangeException.
    ''' </summary>
    Private Sub AZSWLGjTree_load(ByVal dicShowReusltType As Dictionary(Of String, String), ByRef tv As TreeView)
        tv.Nodes.Clear()
        Dim rootNode As TreeNode = tv.Nodes.Add("所有构件")
        Dim specCol As Collection = New Collection()
        Dim specNode As TreeNode
        Dim typeNode As TreeNode

        For Each kv As KeyValuePair(Of String, String) In dicShowReusltType
            Dim arr() As String = kv.Key.Split(New Char() {"|"c})
            If specCol.Contains(arr(0)) Then
                specNode = CType(specCol(arr(0)), TreeNode)
            Else
                specNode = rootNode.Nodes.Add(arr(0))
                specNode.Tag = arr(0)
                specCol.Add(specNode, arr(0))
            End If
            typeNode = specNode.Nodes.Add(arr(1))
            typeNode.Tag = kv.Key
        Next

        rootNode.Expand()
    End Sub

    ''' <summary>
    ''' Follows the same steps as GjTree_load, including the pid grouping, type filtering and
    ''' appended nodes. The difference is that isQDRule picks the _qd result table for classes and
    ''' the _qd union table for the "自定义" check. A change to the grouping has to be made in both
    ''' methods.
    ''' </summary>
    Private Sub SWLGjTree_load(ByVal isQDRule As Boolean, ByVal dicNotShowReusltType As Dictionary(Of String, String), ByRef tv As TreeView)
        tv.Nodes.Clear()
        Dim rootNode As TreeNode = tv.Nodes.Add("所有构件")
        Dim dsType As DataSet = Nothing
        Dim sql As String = "select id,cpttype from pub_cpt_type order by id "
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, dsType, "查询图层信息") = False Then
            Exit Sub
        End If

        If dsType.Tables(0).Rows.Count = 0 Then
            dsType.Dispose()
            dsType = Nothing
        Else
            Dim dsClass As DataSet = Nothing
            If isQDRule Then
                sql = "select distinct a.cptclass ,b.pid from ins_compute_zdy_qd_result a , pub_cpt_class b where(a.cptclass = b.typename)order by b.pid"
            Else
                sql = "select distinct a.cptclass ,b.pid from ins_compute_zdy_result a , pub_cpt_class b where(a.cptclass = b.typename)order by b.pid"
            End If
            g_db.SqlParameters.Clear()
            If g_db.QueryInterfacePara(sql, dsClass, "查询图层信息") = False Then
                Exit Sub
            End If

            ' Same contiguous-pid grouping as GjTree_load, and it depends on the ORDER BY b.pid in
            ' the query above.
            If dsClass.Tables(0).Rows.Count > 0 Then
                Dim pidCol As Collection = New Collection()
                Dim classCol As Collection = New Collection()
                Dim pid As String = CStr(dsClass.Tables(0).Rows(0)(1))
                Dim className As String = CStr(dsClass.Tables(0).Rows(0)(0))
                classCol.Add(className)
                pidCol.Add(classCol, pid)
                For i As Integer = 1 To dsClass.Tables(0).Rows.Count - 1
                    If pidCol.Contains(CStr(dsClass.Tables(0).Rows(i)(1))) Then
                        classCol.Add(CStr(dsClass.Tables(0).Rows(i)(0)))
                    Else
                        classCol = New Collection()
                        pidCol.Add(classCol, CStr(dsClass.Tables(0).Rows(i)(1)))
                        classCol.Add(CStr(dsClass.Tables(0).Rows(i)(0)))
                    End If
                Next

                For i As Integer = 0 To dsType.Tables(0).Rows.Count - 1
                    If dicNotShowReusltType.ContainsKey(CStr(dsType.Tables(0).Rows(i)("cpttype"))) Then
                        Continue For
                    End If

                    If pidCol.Contains(CStr(dsType.Tables(0).Rows(i)(0))) Then
                        Dim typeNode As TreeNode = rootNode.Nodes.Add(CStr(dsType.Tables(0).Rows(i)(1)))
                        For Each name As String In CType(pidCol(CStr(dsType.Tables(0).Rows(i)(0))), Collection)
                            typeNode.Nodes.Add(name)
                        Next
                    End If
                Next

                rootNode.Expand()
                dsType.Dispose()
                dsType = Nothing
                dsClass.Dispose()
                dsClass = Nothing
            End If

            Dim dsFormula As DataSet = Nothing
            sql = "select * from pub_cpt_formula"
            g_db.SqlParameters.Clear()
            If g_db.QueryInterfacePara(sql, dsFormula, "查询手工表出错") = False Then
                Exit Sub
            End If

            If dsFormula.Tables(0).Rows.Count > 0 Then
                rootNode.Nodes.Add(PubJssClass.sgCptClass)
            End If

            ' The union table that decides whether "自定义" is added follows the same isQDRule switch
            ' as the class query.
            If isQDRule Then
                sql = "select * from pub_cpt_zdy_union_qd"
            Else
                sql = "select * from pub_cpt_zdy_union"
            End If
            g_db.SqlParameters.Clear()
            If g_db.QueryInterfacePara(sql, dsFormula, "查询手工表出错") = False Then
                Exit Sub
            End If

            If dsFormula.Tables(0).Rows.Count = 0 Then
                dsFormula.Dispose()
                dsFormula = Nothing
            Else
                rootNode.Nodes.Add("自定义")
                dsFormula.Dispose()
                dsFormula = Nothing
            End If
        End If
    End Sub
#End Region

End Class
