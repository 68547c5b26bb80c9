' Edits a project's quantity calculation rules as a chain of dependent grids: a tree of
' specialties and their classification items, the rule templates for the selected item, the bill
' detail rows for the focused rule, and the item features and quantity descriptions for the
' focused detail row. Every database call goes through _projDB, which Form1_Load builds from
' ProjectDocumentManager, so both public properties must be set before the form loads. Each
' refresh method reads the focused row of the grid above it, so refreshes run top down. Whole rule
' libraries can also be imported from an .mdf file or exported as a copy of the project database.
Imports RaldaZa
Imports RaldaZa.Az3D.Base
Imports System.IO
Partial Public Class BillQuotaEditorFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents gcCalcDescription As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvCalcDescription As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn8 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn9 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn11 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btnMatcTZ As System.Windows.Forms.Button
    Friend WithEvents btnTZSort As System.Windows.Forms.Button
    Friend WithEvents btnCheckRule As System.Windows.Forms.Button
    Friend WithEvents GridColumn10 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btnRecover As System.Windows.Forms.Button
    Friend WithEvents btnXMTMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnXMTMoveUp As System.Windows.Forms.Button

    ''' <summary>
    ''' Supplies SpecialtysByCptTypeList, which Form1_Load turns into the component tree.
    ''' </summary>
    Public Property AzXmlConfig3DObj As Az3D.Base.AzXmlConfig3D
        Get
            Return _azXmlConfig3DObj
        End Get
        Set(value As Az3D.Base.AzXmlConfig3D)
            _azXmlConfig3DObj = value
        End Set
    End Property

    ''' <summary>
    ''' Its ProjectDB is wrapped in _projDB when the form loads, so assigning it after Load has no
    ''' effect on the editor.
    ''' </summary>
    Public Property ProjectDocumentManager As AzCommon3D.AzData.ProjectDocument
        Get
            Return mProjectDocumentManager
        End Get
        Set(value As AzCommon3D.AzData.ProjectDocument)
            mProjectDocumentManager = value
        End Set
    End Property

    ''' <summary>
    ''' Level-0 nodes show a specialty and level-1 nodes a classification item with its Id in Tag;
    ''' the rule methods depend on this, using Parent.Text as the specialty name and Tag as the item
    ''' id.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _projDB = New ProjDBOperation(mProjectDocumentManager.ProjectDB)
        tvwComponentList.BeginUpdate()

        For Each cptsp As SpecialtyItem In _azXmlConfig3DObj.SpecialtysByCptTypeList
            Dim ciNode = tvwComponentList.Nodes.Add(cptsp.ToString())
            Dim ciList As List(Of ClassificationItem) = cptsp.ClassificationItemList
            Dim node As TreeNode
            For Each item As ClassificationItem In ciList
                node = ciNode.Nodes.Add(item.ToString())
                node.Tag = item.Id
            Next
        Next
        ' Requires at least one specialty that has at least one item; selecting that first item
        ' raises AfterSelect, which fills the grids.
        tvwComponentList.Nodes(0).Expand()
        tvwComponentList.EndUpdate()
        tvwComponentList.SelectedNode = tvwComponentList.Nodes(0).Nodes(0)
    End Sub
    ''' <summary>
    ''' 定额库导入
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim dig As New OpenFileDialog
        dig.Filter = "ElteNex(.mdf)|*.mdf"
        dig.Title = "选择定额库文件"
        If dig.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        If MessageBox.Show("此操作将会把选择的定额库导入到当前项目，确定要导入吗？", "询问", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            Dim inputMdfFile As String = dig.FileName
            ' The chosen file is opened as a database and its rules are merged into the project;
            ' on success, every grid is reloaded from the rules downward so the focused rows stay
            ' consistent.
            Dim dbOld = Az3D.Base.CommDBOperation.GetOpenDB(inputMdfFile)
            If _projDB.ImputCalcRuleQDData(dbOld) Then
                MessageBox.Show(Me, "定额库导入成功！", "友情提示")
                RefreshCalc_TemplateData()
                '刷新清单
                RefreshTemplate_DetailData()
                RefreshQDAndQD_XMTZ()
                '刷新工程量描述
                RefreshCalc_QD_CalcDescriptionData()
            Else
                MessageBox.Show(Me, "导入失败！", "友情提示")
            End If
        End If

    End Sub
    ''' <summary>
    ''' 定额库导出
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        ' The current project database's data source is the source of the copy, so the export
        ' holds the whole project database.
        Dim curProjectFileNamed As String = _projDB.ProjDB.Connection.DataSource.ToString()
        Dim dig As New SaveFileDialog
        dig.Filter = "ElteNex(.mdf)|*.mdf"
        dig.Title = "导出定额库"
        dig.FileName = "出定额库文件.mdf"
        If dig.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        Dim fileName = dig.FileName
        ' If the target file already exists, nothing is copied and no message is shown.
        If File.Exists(fileName) = False Then
            File.Copy(curProjectFileNamed, fileName, True)
            MessageBox.Show(Me, "导出定额库成功！", "友情提示")
        End If
    End Sub

    ''' <summary>
    ''' Swaps orderId between the focused rule and the one above it. For example, focused handle 2
    ''' with orderId 3 and handle 1 with orderId 2 give {focusedID: 2, aboveID: 3}. After reloading,
    ''' focus moves to handle 1 so it stays on the moved rule, which assumes the grid lists rules by
    ''' orderId.
    ''' </summary>
    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        ' Nothing can move with fewer than two rows or when the top row is focused.
        If gvRule.RowCount < 2 OrElse gvRule.FocusedRowHandle = 0 Then
            Return
        End If
        Dim upRowIdx As Integer = gvRule.FocusedRowHandle - 1
        Dim drmod As Proj_Calc_Template = gvRule.GetRow(gvRule.FocusedRowHandle)
        Dim drdown As Proj_Calc_Template = gvRule.GetRow(upRowIdx)
        Dim dic As New Dictionary(Of Integer, Integer)
        dic.Add(drmod.ID, drdown.orderId)
        dic.Add(drdown.ID, drmod.orderId)
        _projDB.EditProj_Calc_TemplateSort(dic)
        RefreshCalc_TemplateData()
        gvRule.FocusedRowHandle = upRowIdx
    End Sub

    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        ' The bottom row cannot move down: with 5 rows, focused handle 4 returns here.
        If gvRule.RowCount < 2 OrElse gvRule.RowCount - 1 = gvRule.FocusedRowHandle Then
            Return
        End If
        Dim downRowIdx As Integer = gvRule.FocusedRowHandle + 1
        Dim drmod As Proj_Calc_Template = gvRule.GetRow(gvRule.FocusedRowHandle)
        Dim drdown As Proj_Calc_Template = gvRule.GetRow(downRowIdx)
        Dim dic As New Dictionary(Of Integer, Integer)
        dic.Add(drmod.ID, drdown.orderId)
        dic.Add(drdown.ID, drmod.orderId)
        _projDB.EditProj_Calc_TemplateSort(dic)
        RefreshCalc_TemplateData()
        gvRule.FocusedRowHandle = downRowIdx
    End Sub
    ''' <summary>
    ''' 刷新算量表达式
    ''' </summary>
    Private Sub RefreshCalc_TemplateData()
        ' The bound list is cleared in place, so if the selected node is not a level-1 item, the
        ' grid goes empty instead of keeping stale rules.
        Dim sltNode As TreeNode = tvwComponentList.SelectedNode
        If _listCalc_Template IsNot Nothing Then
            _listCalc_Template.Clear()
        End If
        If sltNode IsNot Nothing AndAlso sltNode.Level = 1 Then
            Dim cptSpecNa = sltNode.Parent.Text
            _listCalc_Template = _projDB.GetProj_Calc_TemplateList(cptSpecNa, sltNode.Tag)
            gcRule.DataSource = _listCalc_Template
        End If
        gvRule.RefreshData()
    End Sub
    ''' <summary>
    ''' 刷新清单
    ''' </summary>
    Private Sub RefreshTemplate_DetailData()
        If _listTemplate_Detail IsNot Nothing Then
            _listTemplate_Detail.Clear()
        End If
        ' With no focused rule, the cleared list leaves the detail grid empty.
        Dim calcTemplate As Proj_Calc_Template = gvRule.GetRow(gvRule.FocusedRowHandle)
        If calcTemplate IsNot Nothing Then
            _listTemplate_Detail = _projDB.GetProj_Template_DetailList(calcTemplate.ID)
            gcAccount.DataSource = _listTemplate_Detail
        End If
        gvAccount.RefreshData()
    End Sub
    ''' <summary>
    ''' 刷新项目特征
    ''' </summary>
    Private Sub RefreshCalc_QD_XMTData()
        If _listCalc_QD_XMT IsNot Nothing Then
            _listCalc_QD_XMT.Clear()
        End If
        ' Same pattern one level down: features follow the focused detail row, and the grid
        ' empties when there is none.
        Dim fxTemplate_Detail As Proj_Template_Detail = gvAccount.GetRow(gvAccount.FocusedRowHandle)
        If fxTemplate_Detail IsNot Nothing Then
            _listCalc_QD_XMT = _projDB.GetProj_Calc_QD_XMTList(fxTemplate_Detail.ID)
            gcXmtz.DataSource = _listCalc_QD_XMT
        End If
        gvXmtz.RefreshData()
    End Sub
    ''' <summary>
    ''' 刷新工程量描述
    ''' </summary>
    Private Sub RefreshCalc_QD_CalcDescriptionData()
        ' Descriptions are keyed by the detail's qd_no, not its ID. The old list is not cleared,
        ' so with no focused detail the grid keeps its previous rows.
        Dim fxTemplate_Detail As Proj_Template_Detail = gvAccount.GetRow(gvAccount.FocusedRowHandle)
        If fxTemplate_Detail IsNot Nothing Then
            gcCalcDescription.DataSource = _projDB.GetProj_Calc_QD_CalcDescriptionList(fxTemplate_Detail.qd_no)
        End If
        gvCalcDescription.RefreshData()
    End Sub
    ''' <summary>
    ''' 添加结算（算量）表达式
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        ' Rules can only be added under a classification item (level 1), since that node supplies
        ' the item id and, through its parent, the specialty.
        Dim sltNode As TreeNode = tvwComponentList.SelectedNode
        If sltNode Is Nothing OrElse sltNode.Level = 0 Then
            Return
        End If
        Dim cptSpecNa = sltNode.Parent.Text
        ' The name and orderId come from the row count: with 3 rules, the new one is numbered 4
        ' and focused at handle 3, which assumes it sorts last.
        Dim tjbdsNa = String.Format("新建项规则{0}", gvRule.RowCount + 1)
        Dim orderIdn = gvRule.RowCount + 1
        _projDB.AddProj_Calc_Template(sltNode.Tag, cptSpecNa, tjbdsNa, "", orderIdn)
        RefreshCalc_TemplateData()
        gvRule.FocusedRowHandle = orderIdn - 1
    End Sub

    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles BtnDel.Click
        ' Deletes every selected rule, then renumbers the rest 1..n in list order so orderId stays
        ' contiguous for the move buttons. For example, orders 1,2,3,4 with 2 deleted become
        ' 1,2,3.
        Dim rowHandles() As Integer = gvRule.GetSelectedRows
        Dim cTempalte As Proj_Calc_Template
        For Each r As Integer In rowHandles
            cTempalte = gvRule.GetRow(r)
            _projDB.DeleteProj_Calc_TemplateById(cTempalte.ID)
        Next
        RefreshCalc_TemplateData()

        Dim idx As Integer = 1
        Dim dic As New Dictionary(Of Integer, Integer)
        For Each c As Proj_Calc_Template In _listCalc_Template
            dic.Add(c.ID, idx)
            idx += 1
        Next
        _projDB.EditProj_Calc_TemplateSort(dic)
        RefreshCalc_TemplateData()
        ' The deleted rules may have been focused, so the detail, feature and description grids
        ' are reloaded.
        RefreshQDAndQD_XMTZ()

    End Sub

    Private Sub tvwComponentList_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwComponentList.AfterSelect
        ' Runs for both tree levels; on a specialty node the rule grid and its dependants come up
        ' empty.
        Dim sltNode As TreeNode = tvwComponentList.SelectedNode
        If sltNode Is Nothing Then
            Return
        End If
        RefreshCalc_TemplateData()
        RefreshTemplate_DetailData()
        RefreshCalc_QD_XMTData()
    End Sub
    ''' <summary>
    ''' 刷新清单和项目特征
    ''' </summary>
    Public Sub RefreshQDAndQD_XMTZ()
        RefreshTemplate_DetailData()
        RefreshCalc_QD_XMTData()
        RefreshCalc_QD_CalcDescriptionData()
    End Sub
    ''' <summary>
    ''' 添加清单项
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnAddQd_Click(sender As Object, e As EventArgs) Handles btnAddQd.Click
        ' Opens the feature editor non-modally and topmost, sharing this form's _projDB and
        ' document, and only if it is not already open. Nothing happens when no rule is focused.
        Dim calc_Template As Proj_Calc_Template = gvRule.GetRow(gvRule.FocusedRowHandle)
        If calc_Template IsNot Nothing Then
            Dim tempLateDetail As New Proj_Template_Detail
            Dim fm As New BillQuotaXMTZFrm(Me)
            fm.ProjectDocumentManager = mProjectDocumentManager
            fm.projDB = _projDB
            fm.TopMost = True
            If Not PeltaTia.CommonClass.IsFromOpen(fm) Then
                fm.Show(New PeltaTia.WindowsHandler)
            End If
        End If
    End Sub

    Private Sub btnDeleteQd_Click(sender As Object, e As EventArgs) Handles btnDeleteQd.Click
        ' Deletes each selected detail row by ID, then reloads the detail grid and the grids that
        ' depend on it.
        Dim rowIdxs() As Integer = gvAccount.GetSelectedRows
        Dim tempDetail As Proj_Template_Detail
        For Each idx As Integer In rowIdxs
            tempDetail = gvAccount.GetRow(idx)
            _projDB.DeleteProj_Template_DetailById(tempDetail.ID)
        Next
        RefreshQDAndQD_XMTZ()
    End Sub
    ''' <summary>
    ''' 刷新Rule 选择改变事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub gvRule_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvRule.FocusedRowChanged
        ' Handles below zero mean no data row is focused, so the dependent grids are left as they
        ' are.
        If e.FocusedRowHandle > -1 Then
            RefreshTemplate_DetailData()
            RefreshCalc_QD_XMTData()
            RefreshCalc_QD_CalcDescriptionData()
        End If
    End Sub
    ''' <summary>
    ''' 刷新清单 选择改变事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub gvAccount_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvAccount.FocusedRowChanged
        ' Only features and descriptions depend on the detail row, so the rule and detail grids
        ' are not reloaded.
        If e.FocusedRowHandle > -1 Then
            RefreshCalc_QD_XMTData()
            RefreshCalc_QD_CalcDescriptionData()
        End If
    End Sub
    ''' <summary>
    ''' 添加项目特征
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnAddQD_XMTZ_Click(sender As Object, e As EventArgs) Handles btnAddQD_XMTZ.Click
        ' A new feature is linked to the focused detail through PID (its ID) and fx_No (its
        ' qd_no). Its name number and orderId are the current feature count plus one.
        Dim calc_template_detail As Proj_Template_Detail = gvAccount.GetRow(gvAccount.FocusedRowHandle)
        If calc_template_detail IsNot Nothing Then
            Dim calc_qd_xmt As New Proj_Calc_QD_XMT
            calc_qd_xmt.PID = calc_template_detail.ID
            calc_qd_xmt.fx_No = calc_template_detail.qd_no
            calc_qd_xmt.tz_Na = String.Format("新建特征{0}", gvXmtz.RowCount + 1)
            calc_qd_xmt.orderId = gvXmtz.RowCount + 1
            _projDB.AddProj_Calc_QD_XMT(calc_qd_xmt)
            RefreshCalc_QD_XMTData()
        End If
    End Sub
    ''' <summary>
    ''' 删除项目特征
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnDeletQD_XMTZ_Click(sender As Object, e As EventArgs) Handles btnDeletQD_XMTZ.Click
        ' Same pattern as rule deletion: each selected feature is deleted by ID, the list is
        ' reloaded, and the remaining features are renumbered 1..n before a final reload so the
        ' grid shows the new order.
        Dim rows() As Integer = gvXmtz.GetSelectedRows
        Dim calc_qd_xmt As Proj_Calc_QD_XMT
        For Each r As Integer In rows
            calc_qd_xmt = gvXmtz.GetRow(r)
            _projDB.DeleteAllProj_Calc_QD_XMTById(calc_qd_xmt.ID)
        Next
        RefreshCalc_QD_XMTData()
        Dim idx As Integer = 1
        Dim dic As New Dictionary(Of Integer, Integer)
        For Each c As Proj_Calc_QD_XMT In _listCalc_QD_XMT
            dic.Add(c.ID, idx)
            idx += 1
        Next
        _projDB.EditProj_Calc_QD_XMTSort(dic)
        RefreshCalc_QD_XMTData()
    End Sub
End Class
