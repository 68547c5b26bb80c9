Imports System.Data.SqlClient
Imports SqlDbOperating.SqlPublicModule
Imports ReportCommonLib

Imports System.Windows.Forms.TreeListView
Imports System.Windows.Forms.TreeListView.Definitions
Imports System.Windows.Forms.TreeListView.Types

Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors

Imports CommonLib.m_CommonSqlFunc
Partial Public Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form

    Private Sub AddTreelistNodeFromTreelist(ByVal tlSource As TreeList, ByVal isHaveCondition As Boolean, _
                                           ByRef tlDest As TreeList)
        If tlSource Is Nothing OrElse tlSource.Nodes.Count <= 0 Then Return
        For Each tlNode As TreeListNode In tlSource.Nodes
            Dim tNode As TreeListNode = tlDest.Nodes.Add(
                New String() {tlNode.Item(0), tlNode.Item(1), tlNode.Item(2), tlNode.Item(3), tlNode.Item(4), tlNode.Item(5),
                              tlNode.Item(6), tlNode.Item(7), tlNode.Item(8), tlNode.Item(9), tlNode.Item(10), tlNode.Item(11)})
            tNode.Tag = tlNode.Tag
            '仅复制有要求的，所有复制
            If Not isHaveCondition Then
                AddTreelistNode(tlNode, tNode)
            Else
                If tlNode.Nodes.Count > 0 Then AddTreelistNode(tlNode, tNode)
            End If
        Next
    End Sub

    Private Sub AddTreelistNodeFromArraylist(ByVal arrListNode As ArrayList, ByRef tlDest As TreeList)
        If arrListNode Is Nothing OrElse arrListNode.Count <= 0 Then Return
        For Each tlNode As TreeListNode In arrListNode
            Dim tNode As TreeListNode = tlDest.Nodes.Add(
                New String() {tlNode.Item(0), tlNode.Item(1), tlNode.Item(2), tlNode.Item(3), tlNode.Item(4), tlNode.Item(5),
                              tlNode.Item(6), tlNode.Item(7), tlNode.Item(8), tlNode.Item(9), tlNode.Item(10), tlNode.Item(11)})
            tNode.Tag = tlNode.Tag
            If tlNode.Nodes.Count > 0 Then AddTreelistNode(tlNode, tNode)
        Next
    End Sub

    Private Sub AddTreelistNode(ByVal sourceNode As TreeListNode, ByRef destNode As TreeListNode)
        If sourceNode.Nodes.Count = 0 Then
            Dim tNode As TreeListNode = destNode.Nodes.Add(
               New String() {sourceNode.Item(0), sourceNode.Item(1), sourceNode.Item(2), sourceNode.Item(3), sourceNode.Item(4), sourceNode.Item(5),
                              sourceNode.Item(6), sourceNode.Item(7), sourceNode.Item(8), sourceNode.Item(9), sourceNode.Item(10), sourceNode.Item(11)})
            tNode.Tag = sourceNode.Tag
            Return
        End If

        For Each tlNode As TreeListNode In sourceNode.Nodes
            AddTreelistNode(tlNode, destNode)
        Next
    End Sub

  
    Private Sub tsStatusReplace_MouseEnter(sender As Object, e As EventArgs) Handles tsStatusReplace.MouseEnter
        tsStatusReplace.BackColor = Color.LightSkyBlue
    End Sub

    Private Sub tsStatusReplace_MouseLeave(sender As Object, e As EventArgs) Handles tsStatusReplace.MouseLeave
        tsStatusReplace.BackColor = Color.White
    End Sub

    Private Sub tsStatusReplace_Click(sender As Object, e As EventArgs) Handles tsStatusReplace.Click
        '替换
        If tlRation.Selection Is Nothing OrElse tlRation.Selection.Count = 0 Then Return '只管触发时，单选状态下能左边选择一个节点

        Dim frmReplace As New RationReplacementFrm
        frmReplace.m_dicCLLB1 = m_dicCLLB1
        frmReplace.m_dicCLLB2 = m_dicCLLB2
        frmReplace.m_dicCLBKeyIsBh = m_dicCLBKeyIsBh
        frmReplace.m_needReplacement = tlRation.Selection(0).Tag
        frmReplace.m_abandonedCLLB = m_abandonedCLLB
        If frmReplace.ShowDialog = Windows.Forms.DialogResult.OK AndAlso frmReplace.m_replacement IsNot Nothing Then
            Dim tempCurrentR As Double = 0.0F
            Dim clbh As String = "" '替换的工料机编号
            Dim bh As String = ""
            Select Case TabQDItem.SelectedIndex
                Case 0
                    If tlSwlMx.Selection IsNot Nothing Then
                        tempCurrentR = tlSwlMx.Selection(0).Item(3)
                        clbh = tlSwlMx.Selection(0).Item(6)
                        bh = tlSwlMx.Selection(0).Item(1)
                    End If
                Case 2
                    If tlQddeMx.Selection IsNot Nothing Then
                        tempCurrentR = tlQddeMx.Selection(0).Item(3)
                        clbh = tlQddeMx.Selection(0).Item(6)
                        bh = tlQddeMx.Selection(0).Item(1)
                    End If
            End Select
            ReplaceRationData(frmReplace.m_replacement, clbh, bh, tempCurrentR, tlRation)
            OrderRationTreelist(tlRation)
            SetSelection(frmReplace.m_replacement, tlRation)
        End If
    End Sub

    Private Sub OrderRationTreelist(ByRef tlRationData As TreeList)
        Dim haveChildrenList As New ArrayList
        Dim haveNotChildrenList As New ArrayList
        For Each tlNode As TreeListNode In tlRationData.Nodes
            If tlNode.Nodes.Count > 0 Then
                haveChildrenList.Add(tlNode)
            Else
                haveNotChildrenList.Add(tlNode)
            End If
        Next

        Dim temptlList As New TreeList
        temptlList.Columns.Add()
        temptlList.Columns.Add()
        temptlList.Columns.Add()
        temptlList.Columns.Add()
        temptlList.Columns.Add()
        temptlList.Columns.Add()
        temptlList.Columns.Add()
        temptlList.Columns.Add()
        temptlList.Columns.Add()
        temptlList.Columns.Add()
        temptlList.Columns.Add()
        temptlList.Columns.Add()
        If haveNotChildrenList.Count > 0 Then
            haveNotChildrenList.Sort(New RationOrder())
            AddTreelistNodeFromArraylist(haveNotChildrenList, temptlList)
        End If
        If haveChildrenList.Count > 0 Then
            haveChildrenList.Sort(New RationOrder())
            AddTreelistNodeFromArraylist(haveChildrenList, temptlList)
        End If

        tlRationData.Nodes.Clear()
        AddTreelistNodeFromTreelist(temptlList, True, tlRationData)
        temptlList.Dispose()
        ReOrderNumber(tlRationData)
    End Sub

    Private Sub ReOrderNumber(ByRef tempTlRation As TreeList)
        If tempTlRation Is Nothing Then Return
        tempTlRation.OptionsBehavior.ReadOnly = False
        Dim index As Integer = 0
        For Each tempTlRationNode As TreeListNode In tempTlRation.Nodes
            index += 1
            ReOrderNumber(index, tempTlRationNode)
        Next
        tempTlRation.Columns(3).OptionsColumn.ReadOnly = True
        tempTlRation.Columns(3).OptionsColumn.AllowEdit = False
    End Sub

    Private Sub ReOrderNumber(ByRef index As Integer, ByRef tempTlRationNode As TreeListNode)
        tempTlRationNode.Item(3) = index
        If tempTlRationNode.Nodes.Count > 0 Then
            For Each rationNode As TreeListNode In tempTlRationNode.Nodes
                index += 1
                ReOrderNumber(index, rationNode)
            Next
        End If
    End Sub

    Private Sub SetSelection(ByVal clb As CLB, ByRef tlRationData As TreeList)
        For Each tlNode As TreeListNode In tlRationData.Nodes
            '如果是第一级数据
            If tlNode.GetValue(2) = clb.CLBH Then
                tlNode.Selected = True
                Return
            Else
                Dim isSelected As Boolean = False
                SetSelection(clb, tlNode, isSelected)
                If isSelected Then Return
            End If
        Next
    End Sub

    Private Sub SetSelection(ByVal clb As CLB, ByRef tlRationNode As TreeListNode, ByRef isSelected As Boolean)
        If tlRationNode.GetValue(2) = clb.CLBH Then
            tlRationNode.Selected = True
            isSelected = True
            Return
        End If
        If tlRationNode.Nodes.Count > 0 Then
            For Each tlNode As TreeListNode In tlRationNode.Nodes
                SetSelection(clb, tlNode, isSelected)
            Next
        End If
    End Sub

    Private Sub tlSwlMx_Click(sender As Object, e As EventArgs) Handles tlSwlMx.Click
        If m_isQDRule Then
            BindDEMaterialData(tlSwlMx, True, True, dgvDEMatName)
        Else
            BindDEMaterialData(tlSwlMx, True, False, dgvDEMatName)
        End If
    End Sub

    Private Sub tlQddeMx_Click(sender As Object, e As EventArgs) Handles tlQddeMx.Click
        BindDEMaterialData(tlQddeMx, False, True, dgvDEMatName)
    End Sub

    Private Sub BindDEMaterialData(ByVal tl As TreeList, ByVal isZdy As Boolean, ByVal isQDRule As Boolean, ByRef dgvDEMaterial As DataGridView)
        Dim selection As TreeListMultiSelection = tl.Selection
        If selection Is Nothing Then Return

        Dim selectionNode As TreeListNode = selection.Item(0)
        If selectionNode Is Nothing OrElse selectionNode.Level <> 0 Then Return

        Dim classname As String = selectionNode.Item(6)
        Dim itemName As String = selectionNode.Item(1)
        If classname Is Nothing OrElse itemName Is Nothing Then Return

        If isZdy Then
            If isQDRule Then
                BindDEMaterialDataByClassname(classname, itemName, m_dicStageRationZDYQD, dgvDEMaterial)
            Else
                BindDEMaterialDataByClassname(classname, itemName, m_dicStageRationZDY, dgvDEMaterial)
            End If
        Else
            BindDEMaterialDataByClassname(classname, itemName, m_dicStageRation, dgvDEMaterial)
        End If
    End Sub

    Private Sub BindDEMaterialDataByClassname(ByVal classname As String, ByVal itemName As String,
                                              ByVal dicStageRatinoData As Dictionary(Of String, Dictionary(Of String, Collection)), _
                                              ByRef dgvDEMaterial As DataGridView)
        dgvDEMaterial.Rows.Clear()
        If dicStageRatinoData.ContainsKey(classname & itemName) Then
            Dim humanDic As Dictionary(Of String, Collection) = dicStageRatinoData(classname & itemName)
            Dim humanIndex As Integer = 0
            For Each humanName As String In humanDic.Keys
                Dim humanColl As Collection = humanDic.Item(humanName)
                If humanColl Is Nothing OrElse humanColl.Count = 0 Then Continue For
                humanIndex += 1
                Dim matID As Integer = DirectCast(humanColl.Item(1), StageRationData).materialID
                Dim matName As String = DirectCast(humanColl.Item(1), StageRationData).materialName
                dgvDEMaterial.Rows.Add(matID, humanName, humanIndex, matName)
            Next
        End If

        If dgvDEMaterial.RowCount > 0 Then
            dgvDEMaterial.Rows(0).Selected = True
            dgvDEMatName_Click(Nothing, Nothing)
        Else
            tlRation.Nodes().Clear()
        End If
    End Sub

    Private Sub dgvDEMatName_Click(sender As Object, e As EventArgs) Handles dgvDEMatName.Click
        If dgvDEMatName.SelectedRows.Count = 0 Then Return
        ShowRationData(dgvDEMatName)
        tbCatalog.SelectedIndex = 0
    End Sub

    Private Sub ShowRationData(ByVal dgv As DataGridView)
        If dgv.SelectedRows.Count = 0 Then Return

        Dim tempCurrentR As Double = 0.0#
        Dim dicTemp As Dictionary(Of String, Dictionary(Of String, Collection)) = Nothing
        Dim clbh As String = ""
        Dim bh As String = ""

        Select Case TabQDItem.SelectedIndex
            Case 0
                If tlSwlMx.Selection IsNot Nothing Then
                    tempCurrentR = tlSwlMx.Selection(0).Item(3)
                    clbh = tlSwlMx.Selection(0).Item(6)
                    bh = tlSwlMx.Selection(0).Item(1)
                End If
                If m_isQDRule Then
                    dicTemp = m_dicStageRationZDYQD
                Else
                    dicTemp = m_dicStageRationZDY
                End If
            Case 2
                If tlQddeMx.Selection IsNot Nothing Then
                    tempCurrentR = tlQddeMx.Selection(0).Item(3)
                    clbh = tlQddeMx.Selection(0).Item(6)
                    bh = tlQddeMx.Selection(0).Item(1)

                End If
                dicTemp = m_dicStageRation
            Case Else
                Return
        End Select

        '根据拦标号和编号获取定额材料，材料以后的工人
        If clbh = "" OrElse bh = "" Then Return
        Dim dicRationData As Dictionary(Of String, Collection) = Nothing
        If dicTemp IsNot Nothing AndAlso dicTemp.ContainsKey(clbh & bh) Then dicRationData = dicTemp(clbh & bh)
        If dicRationData Is Nothing OrElse dicRationData.Count = 0 Then Return

        Dim humanKey As String = dgv.SelectedRows(0).Cells(1).Value
        Dim rationData As Collection = Nothing
        If dicRationData.ContainsKey(humanKey) Then rationData = dicRationData(humanKey)
        If rationData Is Nothing OrElse rationData.Count = 0 Then Return
        BindRationByCLB(rationData, tempCurrentR)
        OrderRationTreelist(tlRation)
    End Sub

    Private Function IsChildrenCLB(ByVal clb As CLB) As Boolean
        Dim ID As Integer = m_dicCLBKeyIsBh(clb.CLBH).id
        Dim isChildren As Boolean
        If m_dicCLZC.ContainsKey(ID) Then
            isChildren = False
        Else
            isChildren = True
        End If
        Return isChildren
    End Function

    Private Function IsChildrenCLB(ByVal srd As StageRationData) As Boolean
        If srd.rationParentId = -1 Then Return False
        Return True
    End Function

  
    Private Sub 删除ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 删除ToolStripMenuItem.Click
        If dgvDEMatName.SelectedRows.Count = 0 Then Return

        '1.删除人员根据人员类型删除数据库数据，
        Dim isZDY As Boolean = False
        Dim clbh As String = ""
        Dim bh As String = ""
        Select Case TabQDItem.SelectedIndex
            Case 0, 1, 4
                isZDY = True
                '人员需要删除定额，材料，人员，工人数据
                If tlSwlMx.Selection IsNot Nothing Then
                    clbh = tlSwlMx.Selection(0).Item(6)
                    bh = tlSwlMx.Selection(0).Item(1)
                End If
            Case 2, 3, 5
                isZDY = False
                If tlQddeMx.Selection IsNot Nothing Then
                    clbh = tlQddeMx.Selection(0).Item(6)
                    bh = tlQddeMx.Selection(0).Item(1)
                End If
            Case Else
                Return
        End Select

        Dim humanType As String = ""
        If isZDY Then
            If m_isQDRule Then
                humanType = ComSqlStr.m_strZdyqdrtype
            Else
                humanType = ComSqlStr.m_strZdyrtype
            End If
        Else
            humanType = ComSqlStr.m_strQdrtype
        End If

        Dim dropStageRationHumanSql As String = ""
        For Each dgvRow As DataGridViewRow In dgvDEMatName.SelectedRows
            Dim humanName As String = dgvRow.Cells(1).Value
            dropStageRationHumanSql = String.Format(ComSqlStr.m_DropStageRationHuman, clbh, bh, humanName, humanType)
            g_db.SqlParameters.Clear()
            g_db.ExecSQLPara(dropStageRationHumanSql, True, "", CommandType.Text)
            dgvDEMatName.Rows().Remove(dgvRow)
        Next
        If dgvDEMatName.Rows().Count Then
            For rowIndex As Integer = 0 To dgvDEMatName.Rows.Count - 1 Step 1
                dgvDEMatName.Rows(rowIndex).Cells(2).Value = rowIndex + 1
            Next
        End If
        tlRation.Nodes().Clear()

        Dim sr As New GetDataClass
        If isZDY Then
            If m_isQDRule Then
                sr.GetStageRationData(True, True, m_dicStageRationZDYQD)
            Else
                sr.GetStageRationData(True, False, m_dicStageRationZDY)
            End If

        Else
            sr.GetStageRationData(False, True, m_dicStageRation)
        End If
        dgvDEMatName_Click(Nothing, Nothing)

    End Sub

    Private Sub tlSwlMx_CustomDrawNodeCell(sender As Object, e As CustomDrawNodeCellEventArgs) Handles tlSwlMx.CustomDrawNodeCell
        If e.Node.Selected Then
            e.Appearance.BackColor = Color.FromArgb(169, 169, 169)
        End If
    End Sub

    Private Sub tlQddeMx_CustomDrawNodeCell(sender As Object, e As CustomDrawNodeCellEventArgs) Handles tlQddeMx.CustomDrawNodeCell
        If e.Node.Selected Then
            e.Appearance.BackColor = Color.FromArgb(169, 169, 169)
        End If
    End Sub

    Private Sub btnSwlRationFilter_Click(sender As Object, e As EventArgs) Handles btnSwlRationFilter.Click
        Dim frm As New RationCatagoryFilterSettingFrm With {
            .m_isSwl = True
        }
        frm.ShowDialog()
        If frm.DialogResult = DialogResult.OK Then
            LoadRationFilteredData()
        End If
    End Sub

    Private Sub rbtnSwlRaionAll_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnSwlRaionAll.CheckedChanged
        LoadRationFilteredData()
    End Sub

    Private Sub rbtnSwlRaionMaterial_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnSwlRaionMaterial.CheckedChanged
        LoadRationFilteredData()
    End Sub

    Private Sub rbtnSwlRaionSPT_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnSwlRaionSPT.CheckedChanged
        LoadRationFilteredData()
    End Sub

    Private Sub rbtnSwlRaionBCP_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnSwlRaionBCP.CheckedChanged
        LoadRationFilteredData()
    End Sub

   
    Private Sub btnQDDERationFilter_Click(sender As Object, e As EventArgs) Handles btnQDDERationFilter.Click
        Dim frm As New RationCatagoryFilterSettingFrm With {
            .m_isSwl = False
        }
        frm.ShowDialog()
        If frm.DialogResult = DialogResult.OK Then
            LoadRationFilteredData()
        End If
    End Sub

    Private Sub rbtnQDDERaionAll_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnQDDERaionAll.CheckedChanged
        LoadRationFilteredData()
    End Sub

    Private Sub rbtnQDDERaionMaterial_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnQDDERaionMaterial.CheckedChanged
        LoadRationFilteredData()
    End Sub

    
End Class
