' Resets load flags and cached StageView objects whenever an option changes, then reloads the
' detail tree list for the selected stage node or tab. LoadStageData either reuses the cached
' zdy/gj views or builds a fresh view into a caller's tree list, and passes the selection gathered
' by AddClassName to GetGoujianResult. The catalog tree fills dgvRation, and double-clicking a
' ration builds material rows into tlRation. BindDEName then saves one StageRationData per row and
' reloads the matching stage ration dictionary. IsNeedSum matches a ration entry against
' class/item rows of a tree list. The reset methods must run before the repaint methods; otherwise
' the cached views keep data built with the old options.
Imports System.Data.SQLite
Imports TJReportData
Imports ReportCommonLib
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraPrinting

Partial Public Class StageComputeResultFrm
    Inherits Form

#Region "工程量数据源"
#Region "是否需要汇总"
    ''' <summary>
    ''' 判断每个工程量是否需要汇总
    ''' </summary>
    ''' <param name="srd"></param>
    ''' <param name="tlSource"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsNeedSum(ByVal srd As StageRationData, ByVal tlSource As TreeList) As Boolean
        If srd Is Nothing Then Return False
        If tlSource Is Nothing Then Return False
        ' Entries whose category (CLLB, looked up by ration ID) is in m_abandonedCLLB are never
        ' summed, even if they match a row; IDs not in the dictionary skip this check and go on to
        ' the row match.
        If m_dicCLBKeyIsID.ContainsKey(srd.rationID) Then
            Dim clb As String = m_dicCLBKeyIsID(srd.rationID).CLLB
            If m_abandonedCLLB.Contains(clb) Then
                Return False
            End If
        End If
        ' Only top-level nodes of tlSource are scanned, not their children. A match needs column 6
        ' equal to srd.classname and column 1 equal to srd.itemName. For example, classname "A"
        ' and itemName "B" match a root row holding "A" in column 6 and "B" in column 1.
        For Each node As TreeListNode In tlSource.Nodes
            Dim strClassName As String = CStr(node.Item(6))
            Dim strItemName As String = CStr(node.Item(1))
            ' Rows with a blank class or item name are skipped, so they can never match an entry.
            If String.IsNullOrWhiteSpace(strClassName) Then Continue For
            If String.IsNullOrWhiteSpace(strItemName) Then Continue For
            If srd.classname = strClassName AndAlso srd.itemName = strItemName Then
                Return True
            End If
        Next
        Return False
    End Function
#End Region

#End Region

    ''' <summary>
    ''' 重新加载数据
    ''' </summary>
    ''' <remarks>用于切换是否合并后重新加载数据</remarks>
    Private Sub InitData()
        ' The Is*load flags mark the tabs as not loaded and the *First flags go back to True.
        ' LoadStageData uses isGjFirst and isswlGJFirst to gate the one-time DataInsert, so
        ' resetting them along with the views makes DataInsert run again with the current check
        ' box states.
        FbQdIsLoad = False
        FbQdDeIsload = False
        fbDeJJIsload = False
        CsQdIsload = False
        CsQdDeIsload = False
        CsDeJJIsload = False
        DORLETOR_FBQDIsLoad = False
        DORLETOR_FBQdDeIsLoad = False
        DORLETOR_CSQDIsload = False
        DORLETOR_CSQdDeIsload = False
        DORLETOR_FBDeIsload = False
        DORLETOR_CSDeIsload = False
        SWLGCL_FBQDIsLoad = False
        isGjFirst = True
        isFbQdFirst = True
        isFbQdDEFirst = True
        isFbDeFirst = True
        isCSQdFirst = True
        isCSQdDEFirst = True
        isCSDeFirst = True
        IsswlDORLETORFirst = True
        isswlGJFirst = True
        ' Both cached views are dropped, so each is built again with the new options when its tab
        ' next loads.
        zdyviewObj = Nothing
        gjviewObj = Nothing
    End Sub

    ''' <summary>
    ''' Lighter reset for a rule switch: only the swl-side flags and zdyviewObj are cleared, while
    ''' gjviewObj stays cached. Only the zdy view reads m_isQDRule when choosing its result
    ''' collection.
    ''' </summary>
    Public Sub InitSwlData()
        SWLGCL_FBQDIsLoad = False
        IsswlDORLETORFirst = True
        isswlGJFirst = True
        zdyviewObj = Nothing
    End Sub

    Public Sub RepaintSwlData()
        ' Tab 0 needs at least one stage checked in chkComBoxStage; with none checked, the grids
        ' cleared above stay empty and the method returns.
        If TabQDItem.SelectedIndex = 0 Then
            dgvDEMatName.Rows.Clear()
            tlRation.Nodes.Clear()
            Dim countStage As Integer = 0
            For Each item As DevExpress.XtraEditors.Controls.CheckedListBoxItem In chkComBoxStage.Properties.Items
                If item.CheckState = System.Windows.Forms.CheckState.Checked Then
                    countStage += 1
                End If
            Next
            If Not countStage = 0 Then
                ' A still-selected node is reloaded in zdy mode. Otherwise the first third-level
                ' node is loaded and selected, provided the first root of tvSwl has children.
                BindStageName(tvSwl, m_listStage) '加载阶段数据（阶段+单元）
                If tvStageTypeName.SelectedNode IsNot Nothing Then
                    LoadStageData(tvStageTypeName.SelectedNode, tvStageTypeName, True)
                Else
                    If tvSwl IsNot Nothing Then
                        If tvSwl.Nodes(0).Nodes.Count > 0 Then
                            LoadStageData(tvStageTypeName.Nodes(0).Nodes(0).Nodes(0), tvStageTypeName, True)
                            tvSwl.SelectedNode = tvStageTypeName.Nodes(0).Nodes(0).Nodes(0)
                        End If
                    End If
                End If
            Else
                Exit Sub
            End If
        ElseIf TabQDItem.SelectedIndex = 1 Then
            LoadGCLSWL()
        ElseIf TabQDItem.SelectedIndex = 4 Then  '过滤
            dgvDEMatName.Rows.Clear()
            tlRation.Nodes.Clear()
            LoadRationFilteredData()
        ElseIf TabQDItem.SelectedIndex = 5 Then
            dgvDEMatName.Rows.Clear()
            tlRation.Nodes.Clear()
            LoadRationFilteredData()
        End If

    End Sub
    ''' <summary>
    ''' 重复构件页面
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RepaintData()
        ' Tab 2 reloads through the gj view and tab 3 through LoadGCLQDDE; tab 0 uses the zdy view
        ' and tab 1 LoadGCLSWL. The two If blocks test different indexes, so at most one load runs
        ' per call, and any other tab reloads nothing.
        If TabQDItem.SelectedIndex = 2 Then
            If tvStageTypeName.SelectedNode IsNot Nothing Then
                LoadStageData(tvStageTypeName.SelectedNode, tvStageTypeName, False)
            End If
            '上部构件
        ElseIf TabQDItem.SelectedIndex = 3 Then
            LoadGCLQDDE()
            '构件清单
        End If
        If TabQDItem.SelectedIndex = 0 Then '上部结构列清单
            If tvStageTypeName.SelectedNode IsNot Nothing Then
                LoadStageData(tvStageTypeName.SelectedNode, tvStageTypeName, True)
            End If
            '上部构件
        ElseIf TabQDItem.SelectedIndex = 1 Then
            LoadGCLSWL()
            '上部构件工程量按清单
        End If
    End Sub

    ''' <summary>
    ''' 上部构件是否合并
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub chkGirderCombine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGirderCombine.CheckedChanged
        ' chkGirderCombine.Checked is passed to DataInsert, so the caches must be reset first;
        ' calling RepaintData alone would reuse views built with the old merge setting.
        InitData()
        RepaintData()
    End Sub

    Private Sub rbtnBmcpq_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnBmcpq.Click
        ' Both buttons are handled on Click and uncheck each other by hand, keeping the pair
        ' exclusive; rbtnBmcph.Checked is later passed to the gj view's GetGoujianResult.
        rbtnBmcph.Checked = False
        rbtnBmcpq.Checked = True
        InitData()
        RepaintData()
    End Sub

    Private Sub rbtnBmcph_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnBmcph.Click
        rbtnBmcpq.Checked = False
        rbtnBmcph.Checked = True
        InitData()
        RepaintData()
    End Sub

    Private Sub rbtnQDRule_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnQDRule.Click
        ' m_isQDRule must be set before the reset and repaint, because LoadStageData reads it when
        ' rebuilding zdyviewObj to choose between swlQDResultCol and swlResultCol.
        m_isQDRule = True
        rbtnDERule.Checked = False
        rbtnQDRule.Checked = True
        InitSwlData()
        RepaintSwlData()
    End Sub

    Private Sub rbtnDERule_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnDERule.Click
        m_isQDRule = False
        rbtnQDRule.Checked = False
        rbtnDERule.Checked = True
        InitSwlData()
        RepaintSwlData()
    End Sub

    ''' <summary>
    ''' 调用过滤窗口
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnResultFilter_Click(sender As Object, e As EventArgs) Handles btnResultFilter.Click
        Dim filterFrm As New StageFilterFrm
        ' Tree lists and stage/floor lists are set on this form instance, while the name
        ' dictionaries and floor collection are assigned to shared members of StageFilterFrm.
        filterFrm.tlZdyHzData = tlSwlHz
        filterFrm.tlQddeHzData = tlQddeHz
        filterFrm.m_listStage = m_listStage
        filterFrm.m_listFloor = m_listFloor
        StageFilterFrm.s_dicStageName = s_dicStageName
        StageFilterFrm.s_colFloorNum = s_colFloorNum
        StageFilterFrm.s_dicFloorElemenetName = s_dicFloorElemenetName
        filterFrm.ShowDialog()

        ' Data is reloaded only when the dialog returns Yes and filtering is on; with chkFilter
        ' off, nothing is reloaded here.
        If filterFrm.DialogResult = DialogResult.Yes Then
            If chkFilter.Checked Then
                InitData()
                RepaintData()
            End If
        End If
    End Sub
    ''' <summary>
    ''' 结构结果过滤
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFilter.CheckedChanged
        ' chkFilter.Checked is another DataInsert argument, so toggling it needs the same
        ' reset-then-repaint sequence.
        InitData()
        RepaintData()
    End Sub

    Private Sub tvStageTypeName_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvStageTypeName.NodeMouseClick
        ' Tab 0 loads through the zdy view; tab 2 and every other tab leave isZdy False and use
        ' the gj view.
        Dim isZdy As Boolean = False
        tvStageTypeName.SelectedNode = e.Node
        If TabQDItem.SelectedIndex = 2 Then
            isZdy = False
        ElseIf TabQDItem.SelectedIndex = 0 Then
            isZdy = True
        End If
        LoadStageData(e.Node, tvStageTypeName, isZdy)
        LoadRationFilteredData()
        tlSwlMx_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' 加载选中节点的构件数据
    ''' </summary>
    ''' <param name="node"></param>
    ''' <param name="tv"></param>
    ''' <param name="isZdy"></param>
    ''' <remarks></remarks>
    Private Sub LoadStageData(ByVal node As TreeNode, ByVal tv As TreeView, ByVal isZdy As Boolean)
        Dim tvNode As TreeNode
        Dim dicClassName As Dictionary(Of String, Dictionary(Of String, Collection))
        ' Each root node is reset to white and roots with children go through SetColor; only then
        ' is the clicked node set SkyBlue, so exactly this pass decides the highlight.
        For i As Integer = 0 To tv.Nodes.Count - 1
            tvNode = tv.Nodes(i)
            tvNode.BackColor = Color.White
            If tvNode.Nodes.Count <> 0 Then
                SetColor(tvNode)
            End If
        Next
        tvNode = node
        tvNode.BackColor = Color.SkyBlue
        ' AddClassName fills dicClassName from the clicked node; that dictionary is the only
        ' per-click input GetGoujianResult receives.
        dicClassName = New Dictionary(Of String, Dictionary(Of String, Collection))
        AddClassName(tvNode, dicClassName)
        ' The marquee is started here and closed in each Finally block, so it closes even when
        ' building or querying a view throws.
        BaseControlLib.Progress.MarqueeProgress.Start()
        BaseControlLib.Progress.MarqueeProgress.SetTipInfo("")
        If isZdy Then
            Try
                ' zdyviewObj is built once and reused across clicks until InitData or InitSwlData
                ' sets it to Nothing. tlSwlMx is cleared only when the view is rebuilt.
                If zdyviewObj Is Nothing Then
                    zdyviewObj = New StageView
                    zdyviewObj.allCol = gjswlCol
                    zdyviewObj.m_colStagenameKeyIsId = m_colStagenameKeyIsId
                    zdyviewObj.m_colSectionNameKeyIsClassname = m_colSectionNameKeyIsClassname
                    tlSwlMx.Nodes.Clear()
                    ' The QD rule uses swlQDResultCol, otherwise swlResultCol; the zdy view passes
                    ' Nothing for the next three collections, which the gj view fills.
                    If m_isQDRule Then
                        zdyviewObj.init(tlSwlMx, gjQdDeList, swlQDResultCol, Nothing, Nothing, Nothing, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                    Else
                        zdyviewObj.init(tlSwlMx, gjQdDeList, swlResultCol, Nothing, Nothing, Nothing, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                    End If
                    ' isswlGJFirst and zdyviewObj are reset together in both reset methods, so
                    ' DataInsert runs once per rebuilt view.
                    If isswlGJFirst Then
                        zdyviewObj.DataInsert(False, False, False, chkGirderCombine.Checked, chkFilter.Checked)
                        isswlGJFirst = False
                    End If
                End If
                zdyviewObj.GetGoujianResult(dicClassName, True, False, False, True)
            Finally
                BaseControlLib.Progress.MarqueeProgress.close()
            End Try
        Else
            Try
                ' The gj view differs from the zdy view in using gjqddeCol and all four non-sg
                ' result collections, and in passing rbtnBmcph.Checked to GetGoujianResult.
                If gjviewObj Is Nothing Then
                    gjviewObj = New StageView
                    gjviewObj.allCol = gjqddeCol
                    gjviewObj.m_colStagenameKeyIsId = m_colStagenameKeyIsId
                    gjviewObj.m_colSectionNameKeyIsClassname = m_colSectionNameKeyIsClassname
                    tlQddeMx.Nodes.Clear()
                    gjviewObj.init(tlQddeMx, gjQdDeList, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                    If isGjFirst Then
                        gjviewObj.DataInsert(False, False, False, chkGirderCombine.Checked, chkFilter.Checked)
                        isGjFirst = False
                    End If
                End If
                gjviewObj.GetGoujianResult(dicClassName, True, rbtnBmcph.Checked, False, True)
            Finally
                BaseControlLib.Progress.MarqueeProgress.close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 加载选中节点的构件数据到指定的树列表
    ''' </summary>
    ''' <param name="node"></param>
    ''' <param name="isZdy"></param>
    ''' <param name="tlData"></param>
    ''' <remarks></remarks>
    Private Sub LoadStageData(ByVal node As TreeNode, ByVal isZdy As Boolean, ByRef tlData As TreeList)
        ' This overload leaves the cached views and the tree highlight alone. It builds a fresh
        ' StageView on every call and always runs DataInsert, writing into the caller's tlData,
        ' which is cleared first.
        Dim dicClassName As New Dictionary(Of String, Dictionary(Of String, Collection))
        AddClassName(node, dicClassName)
        BaseControlLib.Progress.MarqueeProgress.Start()
        BaseControlLib.Progress.MarqueeProgress.SetTipInfo("")
        If isZdy Then
            Try
                Dim zdyView As New StageView
                zdyView.allCol = gjswlCol
                zdyView.m_colStagenameKeyIsId = m_colStagenameKeyIsId
                zdyView.m_colSectionNameKeyIsClassname = m_colSectionNameKeyIsClassname
                tlData.Nodes.Clear()
                If m_isQDRule Then
                    zdyView.init(tlData, gjQdDeList, swlQDResultCol, Nothing, Nothing, Nothing, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                Else
                    zdyView.init(tlData, gjQdDeList, swlResultCol, Nothing, Nothing, Nothing, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                End If
                zdyView.DataInsert(False, False, False, chkGirderCombine.Checked, chkFilter.Checked)
                zdyView.GetGoujianResult(dicClassName, True, False, False, True, tlData)
            Finally
                BaseControlLib.Progress.MarqueeProgress.close()
            End Try
        Else
            Try
                ' Configured like gjviewObj, with the same column collection and name
                ' dictionaries.
                Dim gjView As New StageView With {.allCol = gjqddeCol, .m_colStagenameKeyIsId = m_colStagenameKeyIsId, .m_colSectionNameKeyIsClassname = m_colSectionNameKeyIsClassname}
                tlData.Nodes.Clear()
                gjView.init(tlData, gjQdDeList, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                gjView.DataInsert(False, False, False, chkGirderCombine.Checked, chkFilter.Checked)
                gjView.GetGoujianResult(dicClassName, True, rbtnBmcph.Checked, False, True, tlData)
            Finally
                BaseControlLib.Progress.MarqueeProgress.close()
            End Try
        End If
    End Sub

    Private Sub chkComBoxStage_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkComBoxStage.EditValueChanged
        ' While m_isLoad is True, changes to the stage selection are ignored and the grids are not
        ' cleared.
        If Not m_isLoad Then
            tlRation.Nodes.Clear()
            dgvDEMatName.Rows.Clear()
            Dim isZdy As Boolean = False
            Dim isFirstTab As Boolean = (TabQDItem.SelectedIndex = 0)
            If Not isFirstTab OrElse isFirstTab Then
                isZdy = True
            End If
            AddTreenodeBySelectedStage(isZdy, rbtnQDRule.Checked, chkComBoxStage, m_listStage, tvStageTypeName)
        End If
    End Sub

    Private Sub tlRation_CustomDrawNodeCell(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles tlRation.CustomDrawNodeCell
        ' Selected nodes are grey first, then nodes with children are sky blue, then remaining
        ' level-1 nodes are pale; all other nodes keep the default appearance.
        If e.Node.Selected Then
            e.Appearance.BackColor = Color.FromArgb(169, 169, 169)
        ElseIf e.Node.Nodes.Count > 0 Then
            e.Appearance.BackColor = Color.FromArgb(135, 206, 235)
        ElseIf e.Node.Level = 1 Then
            e.Appearance.BackColor = Color.FromArgb(240, 255, 255)
        End If
    End Sub

    Private Sub tvCatalog_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvCatalog.NodeMouseClick
        If e.Node IsNot Nothing Then
            Dim tvNode As TreeNode
            ' Same highlight reset as LoadStageData, applied to the catalog tree.
            For i As Integer = 0 To tvCatalog.Nodes.Count - 1
                tvNode = tvCatalog.Nodes(i)
                tvNode.BackColor = Color.White
                If tvNode.Nodes.Count <> 0 Then
                    SetColor(tvNode)
                End If
            Next
            tvNode = e.Node
            tvNode.BackColor = Color.SkyBlue
            BindRationData(e.Node, dgvRation)
        End If
    End Sub

    ''' <summary>
    ''' 绑定目录节点下的定额数据
    ''' </summary>
    ''' <param name="tvNode"></param>
    ''' <param name="dgvData"></param>
    ''' <remarks></remarks>
    Private Sub BindRationData(ByVal tvNode As TreeNode, ByRef dgvData As DataGridView)
        ' The grid is cleared even when tvNode is Nothing. The index runs across all leaves: 2
        ' rations under the first leaf and 3 under the second are numbered 1 to 5. Cells 0, 1, 3
        ' and 5 are read back by dgvRation_CellDoubleClick and BindDEName.
        dgvData.Rows.Clear()
        If tvNode IsNot Nothing Then
            Dim colChildNode As Collection = Nothing
            GetChildNode(tvNode, colChildNode)
            If colChildNode IsNot Nothing AndAlso colChildNode.Count > 0 Then
                Dim index As Integer = 0
                For Each childNode As TreeNode In colChildNode
                    ' Each leaf's Tag must hold a catalog ID that CInt can convert; it is the key
                    ' into m_dicRation.
                    Dim catalogId As Integer = CInt(childNode.Tag)
                    If m_dicRation.ContainsKey(catalogId) Then
                        Dim colRation As Collection = m_dicRation(catalogId)
                        If colRation IsNot Nothing AndAlso colRation.Count > 0 Then
                            For Each rationItem As Ration In colRation
                                index += 1
                                dgvData.Rows.Add(rationItem.id, rationItem.rationCatalogId, index, rationItem.rationName, rationItem.unit, rationItem.bh)
                            Next
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' 获取节点下所有叶子节点
    ''' </summary>
    ''' <param name="tvNode"></param>
    ''' <param name="colChildNode"></param>
    ''' <remarks></remarks>
    Private Sub GetChildNode(ByVal tvNode As TreeNode, ByRef colChildNode As Collection)
        ' The collection is created on the first call, so callers may pass Nothing. A node without
        ' children is itself the leaf, so selecting a leaf yields just that node.
        If tvNode IsNot Nothing Then
            If colChildNode Is Nothing Then
                colChildNode = New Collection
            End If
            If tvNode.Nodes.Count > 0 Then
                For Each childNode As TreeNode In tvNode.Nodes
                    GetChildNode(childNode, colChildNode)
                Next
            Else
                colChildNode.Add(tvNode)
            End If
        End If
    End Sub

    Private Sub dgvRation_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRation.CellDoubleClick
        tlRation.Nodes.Clear()
        ' Needs a selected row: cell 0 holds the ration ID and cell 5 the number checked against
        ' dgvDEMatName.
        Dim rationId As Integer = CInt(dgvRation.SelectedRows(0).Cells(0).Value)
        If m_dicRationContent.ContainsKey(rationId) Then
            ' If that number is already listed, nothing is added and the final tab switch is
            ' skipped along with the rest.
            If CBool(IsExistDENumber(CStr(dgvRation.SelectedRows(0).Cells(5).Value), dgvDEMatName)) Then
                Exit Sub
            End If
            ' The twelve unnamed columns give BindRationByCLB room to fill rows before they are
            ' copied into tlRation.
            Dim tlTemp As New TreeList
            tlTemp.Columns.Add()
            tlTemp.Columns.Add()
            tlTemp.Columns.Add()
            tlTemp.Columns.Add()
            tlTemp.Columns.Add()
            tlTemp.Columns.Add()
            tlTemp.Columns.Add()
            tlTemp.Columns.Add()
            tlTemp.Columns.Add()
            tlTemp.Columns.Add()
            tlTemp.Columns.Add()
            tlTemp.Columns.Add()
            Dim quantity As Double = 0
            Dim index As Integer
            ' Quantity is column 3 of the first selected row of tlSwlMx on tab 0, or tlQddeMx on
            ' tab 2; on other tabs or with no selection, 0 is passed.
            Select Case TabQDItem.SelectedIndex
                Case 0
                    If tlSwlMx.Selection IsNot Nothing AndAlso tlSwlMx.Selection(0) IsNot Nothing Then
                        quantity = CDbl(tlSwlMx.Selection(0).Item(3))
                    End If
                Case 2
                    If tlQddeMx.Selection IsNot Nothing AndAlso tlQddeMx.Selection(0) IsNot Nothing Then
                        quantity = CDbl(tlQddeMx.Selection(0).Item(3))
                    End If
            End Select
            index = 0
            Dim content As RationContent
            Dim clbItem As CLB
            ' Only contents whose matBH maps to a CLB with a non-blank category outside
            ' m_abandonedCLLB become rows. index counts only kept rows, so if 3 of 5 contents
            ' qualify they are numbered 1 to 3.
            For Each content In m_dicRationContent(rationId)
                If m_dicCLBKeyIsBh.ContainsKey(content.matBH) Then
                    clbItem = m_dicCLBKeyIsBh(content.matBH)
                    If Not String.IsNullOrWhiteSpace(clbItem.CLLB) AndAlso Not m_abandonedCLLB.Contains(clbItem.CLLB) Then
                        index += 1
                        BindRationByCLB(clbItem, content.matTransformUnit, index, quantity, tlTemp)
                    End If
                End If
            Next
            ' Rows go into tlRation (cleared at the start) and are renumbered; only then does
            ' BindDEName add the name row and save, since it reads tlRation's nodes.
            If tlTemp.Nodes.Count > 0 Then
                AddTreelistNodeFromTreelist(tlTemp, False, tlRation)
            End If
            ReOrderNumber(tlRation)
            BindDEName(dgvRation, dgvDEMatName)
        End If
        tbCatalog.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' 绑定定额名称并保存定额数据
    ''' </summary>
    ''' <param name="dgvDERation"></param>
    ''' <param name="dgvDEName"></param>
    ''' <remarks></remarks>
    Private Sub BindDEName(ByVal dgvDERation As DataGridView, ByRef dgvDEName As DataGridView)
        ' Reads the same selected dgvRation row as the caller. rowNumber is the current row count
        ' plus one, so with 2 rows the new row gets 3.
        Dim materialId As Integer = CInt(dgvDERation.SelectedRows(0).Cells(0).Value)
        Dim materialNo As String = CStr(dgvDERation.SelectedRows(0).Cells(5).Value)
        Dim rowNumber As Integer = dgvDEName.Rows.Count + 1
        Dim materialName As String = CStr(dgvDERation.SelectedRows(0).Cells(3).Value)
        Dim materialCatalogId As Integer = CInt(dgvDERation.SelectedRows(0).Cells(1).Value)
        dgvDEName.Rows.Add(materialId, materialNo, rowNumber, materialName)
        Dim maxId As Integer = 1
        Dim className As String = ""
        Dim itemName As String = ""
        Dim isZdy As Boolean = False
        ' Tabs 0, 1 and 4 save against the tlSwlMx selection; tabs 2, 3 and 5, and any other
        ' index, use tlQddeMx.
        Select Case TabQDItem.SelectedIndex
            Case 0, 1, 4
                isZdy = True
            Case 2, 3, 5
                isZdy = False
        End Select
        Dim tableName As String = ""
        If isZdy Then
            ' Without a selected detail row nothing is saved or reloaded, even though the name row
            ' was already added above.
            If tlSwlMx.Selection Is Nothing OrElse tlSwlMx.Selection(0) Is Nothing Then
                Exit Sub
            End If
            ' Columns 6 and 1 are the class and item names IsNeedSum matches on, so saved entries
            ' line up with those rows.
            className = CStr(tlSwlMx.Selection(0).Item(6))
            itemName = CStr(tlSwlMx.Selection(0).Item(1))
            If m_isQDRule Then
                tableName = ""
            Else
                tableName = ""
            End If
        Else
            If tlQddeMx.Selection Is Nothing OrElse tlQddeMx.Selection(0) Is Nothing Then
                Exit Sub
            End If
            className = CStr(tlQddeMx.Selection(0).Item(6))
            itemName = CStr(tlQddeMx.Selection(0).Item(1))
            tableName = ""
        End If
        ' The value from GetTableMaxID is handed to every SaveRationData call in the loop below.
        maxId = GetTableMaxID(tableName)
        Dim getData As GetDataClass
        If tlRation IsNot Nothing AndAlso tlRation.Nodes.Count > 0 Then
            ' One StageRationData per top-level tlRation node; each carries the same class, item
            ' and material fields taken from the selections.
            For Each tlNode As TreeListNode In tlRation.Nodes
                Dim srd As New StageRationData
                srd.classname = className
                srd.itemName = itemName
                srd.materialID = materialId
                srd.materialCatalogID = materialCatalogId
                srd.materialNo = materialNo
                srd.materialName = materialName
                SaveRationData(tlNode, isZdy, srd, tableName, maxId)
            Next
        End If
        getData = New GetDataClass
        ' After saving, only the dictionary for the current mode is reloaded: zdy with QD rule
        ' into m_dicStageRationZDYQD, zdy otherwise into m_dicStageRationZDY, else
        ' m_dicStageRation.
        If isZdy Then
            If m_isQDRule Then
                getData.GetStageRationData(True, True, m_dicStageRationZDYQD)
            Else
                getData.GetStageRationData(True, False, m_dicStageRationZDY)
            End If
        Else
            getData.GetStageRationData(False, True, m_dicStageRation)
        End If
    End Sub

End Class
