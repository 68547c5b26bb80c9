' Lets the user assemble the bill items (清单) for rule configuration and edit each item's project
' features (项目特征) in a second grid. Bill items reach lisBillRuleData from a selection dialog or an
' Excel import. Both paths send each item through AddDbTemplateDetail_Qd, skip items whose id is
' -1, fill Character from GetCharacter, and bind the list to gcBillRule. Feature edits go through
' Table_Xmtz or UpdateDbXmtz. LoadSys_qd_xmtz2 then replaces the shared Table_Xmtz and rebinds
' gcXmtz before GetCharacter rebuilds the focused bill's summary, so the summary is always built
' from the newly created table object. A tableKey of "_AZ" picks suffixed table and config-file
' names.
Imports RaldaZa.Az3D
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports ProjectXmlAndImge
Imports System.IO
Imports System.Xml
Partial Public Class ApplyBillRuleFrm
    Inherits System.Windows.Forms.Form

#Region "定义数据"
    '当前清单项的项目特征标识列表

#End Region

    '小按钮
    '清单项
    '项目特征

#Region "加载数据"
    ''' <summary>
    ''' 构造树
    ''' </summary>
    Private Sub AzTVClass_Load(ClassName As String, azXmlConfig As Base.AzXmlConfig3D, ByRef treeNode As TreeNode)
        ' Only specialty items whose Name equals ClassName contribute children. Each child node
        ' uses RuleId as its key and Name as its text, and dicElementId maps "ClassName:Name" to
        ' that RuleId; btnXmtzCall_Click reads this map in install mode.
        Dim nodeClass As TreeNode = treeNode.Nodes.Add(ClassName)
        dicSpecialtyTypes.Add(ClassName, New List(Of String))
        For Each item As Base.SpecialtyItem In azXmlConfig.SpecialtysByCptTypeList
            If item.Name <> ClassName Then Continue For
            For Each subItem As Base.ClassificationItem In item.ClassificationItemList
                nodeClass.Nodes.Add(subItem.RuleId, subItem.Name.ToString)
                dicElementId.Add(ClassName & ":" & subItem.Name, subItem.RuleId)
                dicSpecialtyTypes(ClassName).Add(subItem.Name)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Reads the addstr column of the 清单 template-detail row with dataObj.id and stores the first
    ''' column of the first row in Addparam. If the query fails or finds no row, it returns quietly
    ''' and leaves Addparam unchanged.
    ''' </summary>
    Private Sub RefreshAddStrData(ByVal dataObj As BillRuleSetData)
        Dim sql As String
        Dim ds As DataSet = Nothing
        ' Only the exact key "_AZ" suffixes the table name here; any other tableKey uses the plain
        ' table. UpdateDbXmtz, by contrast, appends tableKey whatever its value.
        If tableKey = "_AZ" Then
            sql = "select addstr from sys_zdy_template_detail" + tableKey + " t1 where t1.property='清单' and t1.id=?"
        Else
            sql = "select addstr from sys_zdy_template_detail t1 where t1.property='清单' and t1.id=?"
        End If
        ' g_db keeps a single shared parameter collection, so it is cleared before the one
        ' positional ? is bound to dataObj.id.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dataObj.id, Nothing, Nothing, Nothing)

        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        dataObj.Addparam = ds.Tables(0).Rows(0).Item(0)
        gcBillRule.Refresh()
    End Sub

#End Region


#Region "选择清单项"
    ''' <summary>
    ''' The dialog result decides the mode. Yes replaces the list and, through CleanData, empties
    ''' the template tables. No appends checked items to the current list. Any other result adds
    ''' nothing, but the grid is still rebound.
    ''' </summary>
    Private Sub btnSelectBill_Click(sender As Object, e As EventArgs) Handles btnSelectBill.Click
        Dim f As New BillQuotaDataFrm
        f.g_db = g_db
        f.SX = "清单"
        If (IsAz) Then
            f.tableKey = "_AZ"
        End If
        If (IsJz) Then
            f.key = "_jz"
        End If

        Dim bx = f.ShowDialog()
        Select Case bx
            Case DialogResult.Yes
                ' The list and the database tables are cleared before any item is added, so only
                ' the newly checked items remain.
                Me.lisBillRuleData.Clear()
                CleanData()
                For Each ids As KeyValuePair(Of String, List(Of QDDataClass)) In f.dicBillData
                    For Each item As QDDataClass In ids.Value
                        If item.IsCheck = False Then Continue For
                        Dim billData As BillRuleSetData = Nothing
                        ' billData starts as Nothing and is tested after the call. Items that are
                        ' still Nothing, or that come back with id -1, are skipped and get no
                        ' Character.
                        AddDbTemplateDetail_Qd(item.Qd_id, item.Qd_no, billData)
                        If billData Is Nothing OrElse billData.id = -1 Then Continue For
                        Dim Character = GetCharacter(billData.qd_no)
                        billData.Character = Character
                        lisBillRuleData.Add(billData)
                    Next
                Next
            ' Same loop as the Yes branch but without clearing, and no duplicate check is made
            ' against items already in lisBillRuleData.
            Case DialogResult.No
                For Each ids As KeyValuePair(Of String, List(Of QDDataClass)) In f.dicBillData
                    For Each item As QDDataClass In ids.Value
                        If item.IsCheck = False Then Continue For
                        Dim billData As BillRuleSetData = Nothing
                        AddDbTemplateDetail_Qd(item.Qd_id, item.Qd_no, billData)
                        If billData Is Nothing OrElse billData.id = -1 Then Continue For
                        Dim Character = GetCharacter(billData.qd_no)
                        billData.Character = Character
                        lisBillRuleData.Add(billData)
                    Next
                Next

        End Select
        ' Rebinding runs for every dialog result, so the grid always shows the current state of
        ' lisBillRuleData.
        gcBillRule.DataSource = lisBillRuleData
        gcBillRule.RefreshDataSource()
    End Sub

#End Region

    ''' <summary>
    ''' The chosen file goes to TitleSetFrm, which supplies BillRuleSetDatas. Cancel aborts before
    ''' the grid is rebound. Yes clears the list and the tables first, as in btnSelectBill_Click,
    ''' and any other result appends.
    ''' </summary>
    Private Sub btnImportExl_Click(sender As Object, e As EventArgs) Handles btnImportExl.Click
        Dim OFD As New OpenFileDialog
        With OFD
            .Multiselect = False
            .Title = "打开文件"
            .Filter = "Excel文件(*.xls,*.xlsx)|*.xls;*.xlsx"
        End With
        ' If the file dialog is cancelled, execution falls through to the rebind below with the
        ' list untouched.
        If OFD.ShowDialog = DialogResult.OK Then
            Dim fom2 As New TitleSetFrm(OFD.FileName)
            Dim bx = fom2.ShowDialog()
            If bx = DialogResult.Cancel Then Exit Sub
            If bx = DialogResult.Yes Then
                Me.lisBillRuleData.Clear()
                CleanData()
            End If
            For Each item As BillRuleSetData In fom2.BillRuleSetDatas
                ' Rows lacking a bill name or number are dropped before any database work is done.
                If String.IsNullOrEmpty(item.qd_name) OrElse String.IsNullOrEmpty(item.qd_no) Then Continue For
                AddDbTemplateDetail_Qd(item, False)
                ' An id of -1 after AddDbTemplateDetail_Qd marks an item that is not kept.
                If item.id = -1 Then Continue For
                item.Character = GetCharacter(item.qd_no)
                lisBillRuleData.Add(item)
            Next
        End If
        gcBillRule.DataSource = lisBillRuleData
        gcBillRule.RefreshDataSource()
    End Sub
    ''' <summary>
    ''' Deletes every row, with no WHERE clause, from the template add table, the template detail
    ''' table and the calculation template table. The "_AZ" suffix is used only when tableKey is
    ''' exactly "_AZ".
    ''' </summary>
    Private Sub CleanData()
        Dim sql As String
        If tableKey = "_AZ" Then
            sql = "delete from sys_zdy_template_detail_add" + tableKey + " "
        Else
            sql = "delete from sys_zdy_template_detail_add "
        End If
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)

        If tableKey = "_AZ" Then
            sql = "delete from sys_zdy_template_detail" + tableKey + " "
        Else
            sql = "delete from sys_zdy_template_detail "
        End If
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)


        '计算
        If tableKey = "_AZ" Then
            sql = "delete from pub_calc_template" + tableKey + ""
        Else
            sql = "delete from pub_calc_template"
        End If
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Reads the XML file that sits in a PropertyConfig folder beside the executing assembly. For
    ''' example, with IsJz True a node with isjz="0" is skipped and a node with isjz="1" is kept.
    ''' Each node needs numeric isjz and Id attributes, because GetAttribute returns an empty string
    ''' when the attribute is absent and CInt of that throws.
    ''' </summary>
    Private Sub LoadQingdanCbx()
        Dim docLib As New ProjectXmlAndImge.docConfigLib
        Dim xmlPath = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\PropertyConfig\家装分部分项名称.xml"
        Dim doc As XmlDocument = docLib.loadXml(xmlPath)
        If doc Is Nothing Then Return

        Dim root As XmlNode = doc.SelectSingleNode("Root")
        For Each node As XmlElement In root.ChildNodes
            Dim jzFlag = CInt(node.GetAttribute("isjz"))
            If IsJz = True AndAlso jzFlag <> 1 Then Continue For
            If IsJz = False AndAlso (jzFlag <> 0) Then Continue For
            Dim id = CInt(node.GetAttribute("Id"))
            ' Ids already present are skipped, so calling this again never duplicates dropdown
            ' entries.
            If _dicQdFx.ContainsKey(id) Then Continue For
            Dim value = node.GetAttribute("Value")
            '加入集合
            _dicQdFx.Add(id, value)
            '加入下拉列表
            ricboBill.Items.Add(value)
        Next
    End Sub
    ''' <summary>
    ''' Each child of root becomes a keyCalcItem appended to lisKeyCalcItem. The list is not cleared
    ''' here, so calling this twice appends every entry again.
    ''' </summary>
    Public Sub LoadCalcItemKey()
        Dim docLib As New ProjectXmlAndImge.docConfigLib
        Dim filename As String
        If tableKey = "_AZ" Then
            filename = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\PropertyConfig\匹配计算项目" & tableKey & ".xml"
        Else
            filename = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\PropertyConfig\匹配计算项目.xml"
        End If
        Dim doc As XmlDocument = docLib.loadXml(filename)
        If doc Is Nothing Then Return

        Dim root As XmlNode = doc.SelectSingleNode("root")
        For Each node As XmlElement In root.ChildNodes
            Dim item As New keyCalcItem
            item.elementSort = node.GetAttribute("name")
            ' Full-width parentheses in the tag are turned into ASCII ones, so "墙（内）" is stored as
            ' "墙(内)".
            item.Billkey = node.GetAttribute("tag").Replace("（", "(").Replace("）", ")")
            item.unit = node.GetAttribute("unit")
            item.calcItem = node.GetAttribute("calcItem")
            lisKeyCalcItem.Add(item)
        Next
    End Sub

#Region "导出表格"
    ''' <summary>
    ''' Exports the gvwBillRule view as displayed to an .xls file; cancelling the save dialog exits
    ''' before any export.
    ''' </summary>
    Private Sub btnExportExl_Click(sender As Object, e As EventArgs) Handles btnExportExl.Click
        Dim filepath As String
        Dim sfd As New SaveFileDialog()
        With sfd
            .FileName = "清单规则配置表"
            .Title = "导出Excel"
            .Filter = "Excel文件(*.xls)|*.xls"
        End With
        If sfd.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        Else
            filepath = sfd.FileName
        End If
        Dim options As DevExpress.XtraPrinting.XlsExportOptions = New DevExpress.XtraPrinting.XlsExportOptions()
        Me.gvwBillRule.ExportToXls(filepath, options)
        MsgBox("保存成功!", MsgBoxStyle.OkOnly, "提示")
    End Sub
#End Region

    Private Sub btnCollapse_Click(sender As Object, e As EventArgs) Handles btnCollapse.Click
        ' The button text is the only record of panel state, and any text other than ▽ makes the
        ' next click show the panel.
        If btnCollapse.Text = "▽" Then
            CharacterPanel.Visible = False
            btnCollapse.Text = "△"
        Else
            CharacterPanel.Visible = True
            btnCollapse.Text = "▽"
        End If

    End Sub
#Region "特征"
    ''' <summary>
    ''' Writes the focused feature row straight to the database, then rebuilds the focused bill's
    ''' summary so the bill grid reflects the edit.
    ''' </summary>
    Private Sub gvXmtz_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles gvXmtz.CellValueChanged
        '更新项目名称
        Dim rowIndex = gvXmtz.FocusedRowHandle
        Dim row As XmtzClass = gvXmtz.GetRow(rowIndex)
        UpdateDbXmtz(row)
        Dim BillRow As BillRuleSetData = gvwBillRule.GetFocusedRow
        If (BillRow Is Nothing) Then Exit Sub
        BillRow.Character = GetCharacter(BillRow.qd_no)
        gcBillRule.RefreshDataSource()
    End Sub

    Private Sub gvXmtz_RowCellClick(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles gvXmtz.RowCellClick
        ' The check column is toggled on click rather than through the editor. The change is
        ' stored at once and RefreshData redraws the box.
        If e.Column.Equals(gccXmtzIsCheck) Then '是否选择
            Dim rowIndex = gvXmtz.FocusedRowHandle
            Dim row As XmtzClass = gvXmtz.GetRow(rowIndex)
            row.isCheck = Not row.isCheck
            UpdateDbXmtz(row)
            gvXmtz.RefreshData()
        End If
    End Sub

    Private Sub gvXmtz_CustomDrawRowIndicator(sender As Object, e As RowIndicatorCustomDrawEventArgs) Handles gvXmtz.CustomDrawRowIndicator
        If e.Info.IsRowIndicator Then
            ' Shows 1-based numbers, so handle 0 displays "1". Negative handles are left with
            ' their default text.
            If e.RowHandle >= 0 Then
                e.Info.DisplayText = (e.RowHandle + 1).ToString()
            End If
        End If
    End Sub

    Private Sub btnAddXmtz_Click(sender As Object, e As EventArgs) Handles btnAddXmtz.Click
        Dim billObj As BillRuleSetData = gvwBillRule.GetFocusedRow
        If billObj Is Nothing Then Exit Sub
        ' Adds a feature named 自定义特征 to the focused bill, then reloads and puts focus on the last
        ' data row.
        Table_Xmtz.AddXmtzData(billObj.qd_no, tableKey, "自定义特征")

        LoadSys_qd_xmtz2(billObj.qd_no)
        gvXmtz.FocusedRowHandle = gvXmtz.DataRowCount - 1
        billObj.Character = GetCharacter(billObj.qd_no)
        gcBillRule.RefreshDataSource()
    End Sub

    Private Sub btnDeleteXmtz_Click(sender As Object, e As EventArgs) Handles btnDeleteXmtz.Click
        Dim dataObj As XmtzClass = gvXmtz.GetFocusedRow()
        Dim i As Integer = 0
        ' Nothing happens without a selection. i holds the first selected handle before deletion
        ' and is restored after the reload, so focus lands on the row that now occupies that
        ' position.
        If gvXmtz.GetSelectedRows.Length > 0 Then
            i = gvXmtz.GetSelectedRows.ToList(0)
            Dim billData As BillRuleSetData = gvwBillRule.GetFocusedRow()
            If dataObj IsNot Nothing Then
                Table_Xmtz.DeleteXmtzData(dataObj, tableKey)
                gvXmtz.DeleteRow(gvXmtz.FocusedRowHandle)
                LoadSys_qd_xmtz2(dataObj.Fx_no)
                billData.Character = GetCharacter(billData.qd_no)
                gvXmtz.FocusedRowHandle = i
            End If
            gcBillRule.RefreshDataSource()
        End If
    End Sub

    Private Sub btnXmtzUp_Click(sender As Object, e As EventArgs) Handles btnXmtzUp.Click
        ' Moving changes the order, and GetCharacter numbers features in Table_Xmtz enumeration
        ' order, so the summary is rebuilt after each move.
        XmtzMove(True)
        Dim billData As BillRuleSetData = gvwBillRule.GetFocusedRow()
        If (billData Is Nothing) Then Exit Sub
        billData.Character = GetCharacter(billData.qd_no)
        gcBillRule.RefreshDataSource()
    End Sub

    Private Sub btnXmtzDown_Click(sender As Object, e As EventArgs) Handles btnXmtzDown.Click
        XmtzMove(False)
        Dim billData As BillRuleSetData = gvwBillRule.GetFocusedRow()
        If (billData Is Nothing) Then Exit Sub
        billData.Character = GetCharacter(billData.qd_no)
        gcBillRule.RefreshDataSource()
    End Sub


#End Region

    ''' <summary>
    ''' Gathers candidate feature names from two sources. The first is the XML node whose Name
    ''' equals elementId: the install file is used when IsAz is set, otherwise the civil file. The
    ''' second is the comma-separated AddedProperty values of CustomlRuleData rows that match the
    ''' bill's component and specialty. The chosen names are then added as features.
    ''' </summary>
    Private Sub btnXmtzCall_Click(sender As Object, e As EventArgs) Handles btnXmtzCall.Click
        Dim billRow As BillRuleSetData = gvwBillRule.GetFocusedRow()
        If billRow Is Nothing Then Exit Sub
        Dim lisproperty As New List(Of ProperNameClass)
        Dim docLib As New ProjectXmlAndImge.docConfigLib
        Dim filename As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\PropertyConfig\土建工程特征.xml"
        Dim doc As XmlDocument = Nothing
        If IsAz Then
            filename = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\PropertyConfig\安装工程特征.xml"
            doc = docLib.loadNewXml(filename)
        Else
            doc = docLib.loadXml(filename)
        End If
        If doc Is Nothing Then Return

        ' A HashSet, so a name that comes from both the XML and the database appears once.
        Dim ElemnetList As New HashSet(Of String)

        Dim elementId As String = ""
        ' Install mode maps "Specialty:ElementSort" to a rule id through dicElementId, which
        ' AzTVClass_Load fills. Other modes use ElementSort itself as the element id.
        If IsAz Then
            If String.IsNullOrEmpty(billRow.Specialty) Then
                MsgBox("请确定专业，否则无法调用", vbOKOnly, "提示")
                Exit Sub
            End If
            If String.IsNullOrEmpty(billRow.ElementSort) Then
                MsgBox("请确定构件类型，否则无法调用", vbOKOnly, "提示")
                Exit Sub
            End If
            If Not dicElementId.ContainsKey(billRow.Specialty & ":" & billRow.ElementSort) Then
                MsgBox("未找到该专业和构件类型的对应项，无法调用", vbOKOnly, "提示")
                Exit Sub
            End If
            elementId = dicElementId(billRow.Specialty & ":" & billRow.ElementSort)
        Else
            If String.IsNullOrEmpty(billRow.ElementSort) Then
                MsgBox("请确定构件类型，否则无法调用", vbOKOnly, "提示")
                Exit Sub
            End If
            elementId = billRow.ElementSort
        End If

        Dim ElementName As String = billRow.ElementSort
        Dim SpecialtyName As String = billRow.Specialty

        For Each Node As XmlElement In doc.SelectSingleNode("root").ChildNodes
            If Node.GetAttribute("Name") <> elementId Then Continue For
            For Each SubNode As XmlElement In Node.ChildNodes
                ElemnetList.Add(SubNode.GetAttribute("Name"))
            Next
        Next
        Dim ds As DataSet = Nothing
        Dim sql = "select * from CustomlRuleData "
        ' The query's success flag is ignored; a missing result is caught by the ds check below.
        g_db.QueryInterfacePara(sql, ds, "")
        If Not ds Is Nothing AndAlso ds.Tables.Count <> 0 Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim ElemnetName As String = row("ComponentName").ToString
                Dim SpecialtyName1 As String = row("SystemName").ToString
                ' String.Equals is an exact ordinal comparison, so both ComponentName and
                ' SystemName must match the bill's ElementSort and Specialty character for
                ' character.
                If Not ElemnetName.Equals(ElementName) Then
                    Continue For
                Else
                    '检查专业
                    If Not SpecialtyName1.Equals(SpecialtyName) Then
                        Continue For
                    Else
                        ' Splitting "a,,b" yields an empty entry; empty names are filtered out in
                        ' the loop below.
                        Dim AddedProperty = row("AddedProperty").ToString.Split(",")
                        For Each [property] In AddedProperty
                            ElemnetList.Add([property])
                        Next
                    End If
                End If
            Next
        End If

        Dim lisXmtz As New List(Of String)
        For Each item In ElemnetList
            If String.IsNullOrEmpty(item) Then Continue For
            lisXmtz.Add(item)
        Next

        ' An empty candidate list ends the action with an error box before the picker opens.
        If lisXmtz.Count = 0 Then
            MessageBox.Show(Me, "当前数据库没有已添加参数，无法调用", "参数调用", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim fom As New XmtzCallFrom(lisXmtz)
        fom.ShowDialog()

        If fom.LisAddProeprty.Count > 0 Then
            If billRow Is Nothing Then Exit Sub
            ' Each picked property is inserted and the feature grid reloaded per item; the bill
            ' summary is rebuilt once afterwards.
            For Each item In fom.LisAddProeprty
                Table_Xmtz.AddXmtzData(billRow.qd_no, tableKey, item)
                LoadSys_qd_xmtz2(billRow.qd_no)
            Next
            billRow.Character = GetCharacter(billRow.qd_no)
            gcBillRule.RefreshDataSource()
            gvXmtz.FocusedRowHandle = gvXmtz.DataRowCount - 1
        End If
    End Sub

    Private Sub btnXmtzCopy_Click(sender As Object, e As EventArgs)
        Dim billObj As BillRuleSetData = gvwBillRule.GetFocusedRow
        If billObj Is Nothing Then Exit Sub
        Dim billNa = billObj.qd_no & " " & billObj.qd_name
    End Sub


#Region "数据库操作"
    ''' <summary>
    ''' Parameters are positional and must follow the order of the ? marks: tz_na, tz_nr, isCheck
    ''' stored as 1 or 0, fx_no, tz_id.
    ''' </summary>
    Private Sub UpdateDbXmtz(row As XmtzClass)
        Dim sql = "update sys_qd_xmtz2" + tableKey + " set tz_na =?, tz_nr =?,isCheck=? where fx_no =? and tz_id =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(row.Tz_na, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row.Tz_nr, Nothing, Nothing, Nothing)
        If row.isCheck Then
            g_db.SqlParameters.Add(1, Nothing, Nothing, Nothing)
        Else
            g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
        End If
        g_db.SqlParameters.Add(row.Fx_no, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row.Tz_id, Nothing, Nothing, Nothing)

        g_db.ExecSQLPara(sql, True, "更新项目特征出错！", CommandType.Text)

    End Sub
    ''' <summary>
    ''' The target handle is one above or below the focused one. For example, focus 0 moving up
    ''' gives -1 and exits, and the last row moving down exits the same way.
    ''' </summary>
    Private Sub XmtzMove(isUp As Boolean)
        Dim row As XmtzClass = gvXmtz.GetFocusedRow()
        If row Is Nothing Then Exit Sub
        Dim focus = gvXmtz.FocusedRowHandle
        '实体数据
        Dim lis As List(Of XmtzClass) = gcXmtz.DataSource
        If isUp Then focus -= 1 Else focus += 1
        If focus < 0 OrElse focus > lis.Count - 1 Then Exit Sub

        Dim targetRow As XmtzClass = gvXmtz.GetRow(focus)
        If targetRow Is Nothing Then Exit Sub

        ' Both rows go to Table_Xmtz.MoveData. Focus is then set to the target handle, so it
        ' follows the moved feature after the reload.
        Table_Xmtz.MoveData(row, targetRow, tableKey)

        LoadSys_qd_xmtz2(row.Fx_no)
        gvXmtz.FocusedRowHandle = focus
    End Sub
#End Region

    ''' <summary>
    ''' Creates Table_Xmtz on first use. A feature is dropped only when its name and content are
    ''' both empty and it is unchecked. Each remaining feature becomes one numbered line joined by
    ''' CRLF with no trailing break. For example, features A/x and B/y give "1、A:x", a CRLF, then
    ''' "2、B:y", and no matching features give "".
    ''' </summary>
    Private Function GetCharacter(qd_no As String) As String
        If Table_Xmtz Is Nothing Then
            Table_Xmtz = New TableXmtzClass(tableKey, g_db)
        End If
        Dim q = From row As XmtzClass In Table_Xmtz
                Where (row.Fx_no = qd_no AndAlso
                    Not (String.IsNullOrEmpty(row.Tz_na) AndAlso
                     String.IsNullOrEmpty(row.Tz_nr) AndAlso
                     row.isCheck = False))
        Dim lisTz As List(Of XmtzClass) = q.ToList()
        Dim strCharacter As String = ""
        If lisTz Is Nothing Then Return strCharacter
        Dim index = 1
        For Each item As XmtzClass In lisTz
            If index = lisTz.Count Then
                strCharacter = strCharacter & index & "、" & item.Tz_na & ":" & item.Tz_nr
            Else
                strCharacter = strCharacter & index & "、" & item.Tz_na & ":" & item.Tz_nr & vbCrLf
                index = index + 1
            End If

        Next

        Return strCharacter
    End Function
    ''' <summary>
    ''' Uses the same filter as GetCharacter, but the lines carry no numbers and every line, the
    ''' last included, ends with CRLF.
    ''' </summary>
    Private Function GetCharacter1(qd_no As String) As String
        If Table_Xmtz Is Nothing Then
            Table_Xmtz = New TableXmtzClass(tableKey, g_db)
        End If
        Dim q = From row As XmtzClass In Table_Xmtz
                Where (row.Fx_no = qd_no AndAlso
                    Not (String.IsNullOrEmpty(row.Tz_na) AndAlso
                     String.IsNullOrEmpty(row.Tz_nr) AndAlso
                     row.isCheck = False))
        Dim lisTz As List(Of XmtzClass) = q.ToList()
        Dim strCharacter As String = ""
        If lisTz Is Nothing Then Return strCharacter
        Dim index = 1
        For Each item As XmtzClass In lisTz
            strCharacter = strCharacter & item.Tz_na & ":" & item.Tz_nr & vbCrLf
            index = index + 1
        Next

        Return strCharacter
    End Function
    Private Sub LoadSys_qd_xmtz2(pubqdno As String)
        ' A new TableXmtzClass replaces Table_Xmtz on every call, and GetCharacter uses it from
        ' then on. The grid is unbound first, so it stays empty when no bill row is focused.
        Table_Xmtz = New TableXmtzClass(tableKey, g_db)
        Me.gcXmtz.DataSource = Nothing
        Dim billobj As BillRuleSetData = Me.gvwBillRule.GetFocusedRow
        If billobj Is Nothing Then Return

        ' Only features whose Fx_no equals the given bill number are bound to the feature grid.
        Dim q = From row As XmtzClass In Table_Xmtz
                Where (row.Fx_no = pubqdno)
        Dim lisTz As List(Of XmtzClass) = q.ToList()
        If lisTz Is Nothing Then Return
        Me.gcXmtz.DataSource = lisTz
    End Sub


End Class
