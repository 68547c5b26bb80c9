Imports System.IO
Imports System.Xml
Imports DevExpress.XtraGrid.Views.Grid

''' <summary>
''' The button and grid handlers of the rule template window: the rules of the focused component type (order, rule
''' value, check, import and export), its bill rows' features (order, call-up, copy) and the type tree.
''' </summary>
Partial Public Class ZdytemplateFrm
    Inherits System.Windows.Forms.Form

#Region "规则"
    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        MoveRule(-1)
    End Sub

    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        MoveRule(1)
    End Sub

    ''' <summary>Swaps the order of the focused rule and its neighbour; focus follows the moved rule.</summary>
    Private Sub MoveRule(ByVal offset As Integer)
        Dim target As Integer = GridViewRule.FocusedRowHandle + offset
        If GridViewRule.RowCount < 2 OrElse GridViewRule.FocusedRowHandle < 0 OrElse target < 0 OrElse target > GridViewRule.RowCount - 1 Then Return
        Dim current As ZdyRuleClass = GridViewRule.GetRow(GridViewRule.FocusedRowHandle)
        Dim other As ZdyRuleClass = GridViewRule.GetRow(target)
        Dim sql As String = "update pub_calc_template" & tableKey & " set orderid=? where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(other.OrderId, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(current.Id, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "规则移动出错！", CommandType.Text)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(current.OrderId, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(other.Id, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "规则移动出错！", CommandType.Text)
        LoadCalcTemplateData()
        GridViewRule.FocusedRowHandle = target
    End Sub

    ''' <summary>The rule column's button: the conditions of the focused rule (RuleSetFrm), saved at once.</summary>
    Private Sub RepositoryItemButtonEdit1_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit1.ButtonClick
        Dim rule As ZdyRuleClass = GridViewRule.GetFocusedRow
        If rule Is Nothing OrElse treeCxTypes.FocusedNode Is Nothing OrElse treeCxTypes.FocusedNode.Level <> 1 Then Exit Sub
        Dim frm As New RuleSetFrm
        frm.RuleValue = rule.RuleValue
        ' installation rules go by the component's id, the others by its type name
        frm.ClassName = If(IsAz, CStr(treeCxTypes.FocusedNode.GetValue(1)), CStr(treeCxTypes.FocusedNode.GetValue(0)))
        frm.componentNma = CStr(treeCxTypes.FocusedNode.GetValue(0))
        frm.systemName = CStr(treeCxTypes.FocusedNode.ParentNode.GetValue(0))
        frm.propertyData = allTextProperty
        frm.IsAz = IsAz
        frm.g_db = g_db
        frm.IsJz = IsJz
        If frm.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' stored as "name∈calc∈value" joined by "∑", as the bill-rule form stores it
        rule.RuleValue = String.Join("∑", frm.OkDic.Select(Function(p) p.ProperName & "∈" & p.Calc & "∈" & p.Value))
        Dim sql As String = "update pub_calc_template" & tableKey & " set ruleValue=? where id=? and pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(rule.RuleValue, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(rule.Id, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(rule.Pid, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "更新规则出错！", CommandType.Text)
        GridViewRule.RefreshData()
    End Sub

    Private Sub GridViewRule_CustomDrawRowIndicator(sender As Object, e As RowIndicatorCustomDrawEventArgs) Handles GridViewRule.CustomDrawRowIndicator
        If e.Info.IsRowIndicator AndAlso e.RowHandle >= 0 Then e.Info.DisplayText = (e.RowHandle + 1).ToString()
    End Sub

    ''' <summary>
    ''' Checks the rules of the focused component type as the bill-rule form checks its rows: a rule without
    ''' conditions, or a bill row without a calculation item, is listed in the check window.
    ''' </summary>
    Private Sub BtnCheck_Click(sender As Object, e As EventArgs) Handles BtnCheck.Click
        If CheckBillRulefrm.IsOpen Then Exit Sub
        Dim frm As New CheckBillRulefrm()
        frm.lisCheckRuleData = GetErrorData()
        frm.Owner = Me
        frm.Show(Me)
    End Sub

    Public Function GetErrorData() As List(Of CheckRuleData)
        Dim checkData As New List(Of CheckRuleData)
        Dim rules As List(Of ZdyRuleClass) = TryCast(GridControlRule.DataSource, List(Of ZdyRuleClass))
        If rules Is Nothing Then Return checkData
        Dim i As Integer = 1
        For Each rule As ZdyRuleClass In rules
            Dim ds As DataSet = Nothing
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(rule.Id, Nothing, Nothing, Nothing)
            If Not g_db.QueryInterfacePara("select id,qd_no,qd_name,countitem from sys_zdy_template_detail" & tableKey & " where property='清单' and pid=? order by id", ds, "") Then Continue For
            For Each row As DataRow In ds.Tables(0).Rows
                Dim err As String = ""
                If String.IsNullOrEmpty(row("countitem").ToString()) Then err &= "未选择计算项目;" & vbCrLf
                If String.IsNullOrEmpty(rule.RuleValue) Then err &= "未设置规则;" & vbCrLf
                If err = "" Then Continue For
                checkData.Add(New CheckRuleData(i, CInt(row("id")), row("qd_no").ToString(), rule.Name & "：" & row("qd_name").ToString(), err))
                i += 1
            Next
        Next
        Return checkData
    End Function

    ''' <summary>Writes the rule library (the project database) to a file of the user's choice.</summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Dim sfd As New SaveFileDialog With {.Title = "导出规则库", .Filter = "规则库文件(*.sdf)|*.sdf", .FileName = "规则库.sdf"}
        If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub
        File.Copy(g_db.m_cn.DataSource, sfd.FileName, True)
        MsgBox("导出成功!", MsgBoxStyle.OkOnly, "提示")
    End Sub

    ''' <summary>Replaces the project's rules, bill rows and features with those of an exported rule library.</summary>
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim ofd As New OpenFileDialog With {.Title = "导入规则库", .Filter = "规则库文件(*.sdf)|*.sdf", .Multiselect = False}
        If ofd.ShowDialog() <> DialogResult.OK Then Exit Sub
        If MessageBox.Show(Me, "导入将覆盖当前工程的规则，确定要导入吗？", "询问", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Exit Sub
        Dim bll As New CustomRuleDbBLL(ofd.FileName, g_db.m_cn.DataSource, IsAz)
        bll.ImportData()
        TreeList1_AfterFocusNode(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Adds the bills of an Excel sheet (read as the bill-rule form reads it) to the focused rule, found in the bill
    ''' library by their code; 替换 first removes the rule's bill rows.
    ''' </summary>
    Private Sub btnImportExcel_Click(sender As Object, e As EventArgs) Handles btnImportExcel.Click
        If GetZdyId() < 0 Then
            MsgBox("请先选择规则！", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        Dim ofd As New OpenFileDialog With {.Multiselect = False, .Title = "打开文件", .Filter = "Excel文件(*.xls,*.xlsx)|*.xls;*.xlsx"}
        If ofd.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim frm As New TitleSetFrm(ofd.FileName)
        Dim dr As DialogResult = frm.ShowDialog()
        If dr = DialogResult.Cancel Then Exit Sub
        If dr = DialogResult.Yes AndAlso _dtTemplateDetail IsNot Nothing Then
            For Each row As DataRow In _dtTemplateDetail.Select("property='清单'")
                DeleteDbTemplateDetail(row)
            Next
        End If
        For Each item As BillRuleSetData In frm.BillRuleSetDatas
            If String.IsNullOrEmpty(item.qd_no) Then Continue For
            ' a project code (library code + 3 digits) is found by its library code
            Dim libNo As String = If(item.qd_no.Length = 12, item.qd_no.Substring(0, 9), item.qd_no)
            Dim ds As DataSet = Nothing
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(libNo, Nothing, Nothing, Nothing)
            If Not g_db.QueryInterfacePara("select qd_id,qd_no from sys_qdk" & TableNameKey & TableNameKey_JZ & " where qd_no=?", ds, "") OrElse ds.Tables(0).Rows.Count = 0 Then Continue For
            AddDbTemplateDetail_Qd(CInt(ds.Tables(0).Rows(0)("qd_id")), ds.Tables(0).Rows(0)("qd_no").ToString())
        Next
        Loadsys_zdy_template_detail(-1)
    End Sub
#End Region

#Region "构件类型"
    Private Sub btnExpandAll_Click(sender As Object, e As EventArgs) Handles btnExpandAll.Click
        treeCxTypes.ExpandAll()
    End Sub

    Private Sub btnCloseAll_Click(sender As Object, e As EventArgs) Handles btnCloseAll.Click
        treeCxTypes.CollapseAll()
    End Sub
#End Region

#Region "项目特征"
    Private Sub gvXmtz_CustomDrawRowIndicator(sender As Object, e As RowIndicatorCustomDrawEventArgs) Handles gvXmtz.CustomDrawRowIndicator
        If e.Info.IsRowIndicator AndAlso e.RowHandle >= 0 Then e.Info.DisplayText = (e.RowHandle + 1).ToString()
    End Sub

    Private Sub btnXmtzUp_Click(sender As Object, e As EventArgs) Handles btnXmtzUp.Click
        XmtzMove(-1)
    End Sub

    Private Sub btnXmtzDown_Click(sender As Object, e As EventArgs) Handles btnXmtzDown.Click
        XmtzMove(1)
    End Sub

    ''' <summary>Swaps the order of the focused feature and its neighbour; focus follows the moved feature.</summary>
    Private Sub XmtzMove(ByVal offset As Integer)
        Dim row As XmtzClass = gvXmtz.GetFocusedRow()
        If row Is Nothing Then Exit Sub
        Dim target As Integer = gvXmtz.FocusedRowHandle + offset
        If target < 0 OrElse target > gvXmtz.RowCount - 1 Then Exit Sub
        Dim targetRow As XmtzClass = gvXmtz.GetRow(target)
        If targetRow Is Nothing Then Exit Sub
        Table_Xmtz.MoveData(row, targetRow, tableKey1 & tableKey)
        LoadSys_qd_xmtz2(row.Fx_no)
        gvXmtz.FocusedRowHandle = target
    End Sub

    ''' <summary>
    ''' Calls up features for the focused bill row: the feature names that the feature configuration gives the focused
    ''' component type, and those added to it in the rule dialog (CustomlRuleData).
    ''' </summary>
    Private Sub btnXmtzCall_Click(sender As Object, e As EventArgs) Handles btnXmtzCall.Click
        Dim qdRow As DataRow = gvAccount.GetFocusedDataRow()
        If qdRow Is Nothing OrElse treeCxTypes.FocusedNode Is Nothing OrElse treeCxTypes.FocusedNode.Level <> 1 Then Exit Sub
        Dim docLib As New ProjectXmlAndImge.docConfigLib
        Dim folder As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
        Dim doc As XmlDocument = If(IsAz, docLib.loadNewXml(folder & "\PropertyConfig\安装工程特征.xml"), docLib.loadXml(folder & "\PropertyConfig\土建工程特征.xml"))
        If doc Is Nothing Then Return
        Dim elementName As String = CStr(treeCxTypes.FocusedNode.GetValue(0))
        Dim specialtyName As String = CStr(treeCxTypes.FocusedNode.ParentNode.GetValue(0))
        Dim elementId As String = If(IsAz, CStr(treeCxTypes.FocusedNode.GetValue(1)), elementName)
        Dim names As New HashSet(Of String)
        For Each node As XmlElement In doc.SelectSingleNode("root").ChildNodes
            If node.GetAttribute("Name") <> elementId Then Continue For
            For Each subNode As XmlElement In node.ChildNodes
                names.Add(subNode.GetAttribute("Name"))
            Next
        Next
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara("select * from CustomlRuleData", ds, "") Then
            For Each row As DataRow In ds.Tables(0).Rows
                If row("ComponentName").ToString() <> elementName OrElse row("SystemName").ToString() <> specialtyName Then Continue For
                For Each p As String In row("AddedProperty").ToString().Split(","c)
                    names.Add(p)
                Next
            Next
        End If
        Dim lisXmtz As List(Of String) = names.Where(Function(n) Not String.IsNullOrEmpty(n)).ToList()
        If lisXmtz.Count = 0 Then
            MessageBox.Show(Me, "当前数据库没有已添加参数，无法调用", "参数调用", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim fom As New XmtzCallFrom(lisXmtz)
        fom.ShowDialog()
        For Each item As String In fom.LisAddProeprty
            Table_Xmtz.AddXmtzData(qdRow, tableKey1 & tableKey, item)
        Next
        LoadSys_qd_xmtz2(qdRow("qd_no").ToString())
        gvXmtz.FocusedRowHandle = gvXmtz.DataRowCount - 1
    End Sub

    ''' <summary>Gives the chosen bill rows of the rule the features of the focused bill row, in place of theirs.</summary>
    Private Sub btnXmtzCopy_Click(sender As Object, e As EventArgs) Handles btnXmtzCopy.Click
        Dim qdRow As DataRow = gvAccount.GetFocusedDataRow()
        If qdRow Is Nothing OrElse _dtTemplateDetail Is Nothing Then Exit Sub
        Dim bills As DataRow() = _dtTemplateDetail.Select("property='清单'")
        If bills.Length = 0 Then Exit Sub
        Dim frm As New CopyXmtzForm(bills.CopyToDataTable())
        frm.orginName = qdRow("qd_no") & " " & qdRow("qd_name")
        If frm.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim key As String = tableKey1 & tableKey
        Dim source As List(Of XmtzClass) = Table_Xmtz.Where(Function(x) x.Fx_no = qdRow("qd_no").ToString()).OrderBy(Function(x) x.Orderid).ToList()
        For Each target As CopyXmtzForm.CopyXmtzData In frm.lisDataRow
            Table_Xmtz.DeleteXmtzData(target.qd_no, key)
            For Each x As XmtzClass In source
                Table_Xmtz.AddXmtzData(target.qd_no, key, x)
            Next
        Next
        LoadSys_qd_xmtz2(qdRow("qd_no").ToString())
    End Sub
#End Region

End Class
