' Manages the rows of the bill-rule settings grid and the project-feature data behind them.
' Bill-library records and feature lists are cached on first use in jmqdkColByqd_no, dicXmtz and
' dicXmtz1 and are not refreshed here. Feature rows for a bill number are written through
' Table_Xmtz. Rows in lisBillRuleData are validated into CheckRuleData entries, and copy, paste,
' copy-to and delete actions run on gvwBillRule. Every query clears the shared g_db.SqlParameters
' list before adding its positional values. SelectCopyData holds the copied row: the copy button
' sets it, Escape clears it, and paste and row styling read it.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports SqlDB

Partial Public Class ApplyBillRuleFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the feature content and id of one sys_qd_xmtz row; these are the values stored in
    ''' dicXmtz1.
    ''' </summary>
    Private Class xmtz
        Public tz_nr As String
        Public tz_id As String
    End Class

#Region "new"
    ''' <summary>
    ''' 根据清单编号，获取清单信息
    ''' </summary>
    ''' <param name="qd_no"></param>
    ''' <param name="ds"></param>
    Private Sub GetSys_qdkReCord(qd_no As String, ByRef ds As DataSet)
        '12位清单编号转9位
        If qd_no.Length = 12 Then
            ' Only the first 9 characters are kept, so "010101001001" becomes "010101001". Both
            ' the cache key and the query parameter use this shortened form.
            qd_no = qd_no.Substring(0, 9)
        End If
        ' A cache hit hands back the stored DataSet without touching the database. Only locked
        ' records are ever stored, as the check below shows.
        If jmqdkColByqd_no.TryGetValue(qd_no, ds) Then
            Return
        End If
        ' Reset first, so the caller sees Nothing if the query produces no DataSet.
        ds = Nothing
        Dim sql As String = Nothing
        ' With IsJz the lookup reads sys_qdk_jz: TableNameKey_JZ is "_jz" then (ApplyBillRuleFrm_Load).
        sql = "select * from sys_qdk" & TableNameKey & TableNameKey_JZ & " where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qd_no)
        g_db.QueryInterfacePara(sql, ds)
        ' No DataSet leaves ds as Nothing, and the caller treats the bill as not found.
        If ds Is Nothing Then
            Return
        End If
        ' With zero or several matching rows, the DataSet is still returned to the caller but is
        ' not cached. Callers check Rows.Count themselves.
        If ds.Tables(0).Rows.Count = 1 Then
            Dim islock As Integer = ds.Tables(0).Rows(0)("islock")
            If islock = 1 Then
                Dim qdNo As String = ds.Tables(0).Rows(0)("qd_no")
                Dim qdNa As String = ds.Tables(0).Rows(0)("qd_na")
                ds.Tables(0).Rows(0)("qd_no") = qdNo
                ds.Tables(0).Rows(0)("qd_na") = qdNa
                ' Only records with islock = 1 are cached; unlocked records are queried again on
                ' every call. The TryGetValue check above uses the same key, so Add never meets a
                ' duplicate.
                jmqdkColByqd_no.Add(qd_no, ds)
            End If
        Else
            Return
        End If
    End Sub

    ''' <summary>
    ''' 添加公共项目特征数据中，还没有的
    ''' </summary>
    ''' <param name="pubqdno">清单编号</param>
    Private Sub AddSys_qd_xmtz2(pubqdno As String)
        ' The pub_qdk id is resolved first, then the bill record to get its qd_no, then the
        ' feature names for that code. For each name the feature record is looked up and added to
        ' Sys_qd_xmtz2 through Table_Xmtz.
        Dim xmtcna As List(Of String) = Nothing
        ' Returns 0 when the query fails or no pub_qdk row matches. That 0 is still passed on to
        ' the record lookup.
        Dim qd_id As Integer = GetSys_qdkid(pubqdno)
        Dim qdkRecord As DataSet = Nothing
        GetSys_qdkReCord(qd_id, qdkRecord)
        ' No bill record means there is nothing to add, and the table stays unchanged.
        If qdkRecord Is Nothing OrElse qdkRecord.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim bm As String = qdkRecord.Tables(0).Rows(0)("qd_no")
        GetXmtzna(bm, xmtcna) '根据清单编码 获取 项目特征
        ' Nothing means dicXmtz has no feature names for this code.
        If xmtcna Is Nothing Then
            Return
        End If
        Dim sql As String
        sql = "insert into Sys_qd_xmtz2" & tableKey & " values(?,?,?,?,?,?,?) "
        For k = 0 To xmtcna.Count - 1
            '根据清单编号和项目特征名称。获取项目特征信息
            Dim d1 As xmtz = Nothing
            ' This receives pubqdno rather than bm, so GetSys_qd_xmtzReCord repeats the id and
            ' record lookup itself.
            GetSys_qd_xmtzReCord(pubqdno, xmtcna(k), d1)
            If d1 Is Nothing Then
                Continue For
            End If
            ' Splits on commas and semicolons. "C20;C30" gives two options, so Tz_nr is stored
            ' empty; "C20" gives one item, which is stored as is.
            Dim nr() As String = d1.tz_nr.Split(New Char() {",", ";"}) '逗号，分号分隔
            Dim lisln As List(Of String) = nr.ToList
            Dim newXmtz As New XmtzClass
            newXmtz.Fx_no = pubqdno
            newXmtz.Tz_id = d1.tz_id
            newXmtz.Tz_na = xmtcna(k)
            If lisln.Count = 1 Then
                newXmtz.Tz_nr = lisln(0)
            Else
                newXmtz.Tz_nr = "" '有选项的项目特征，不导入选项。根据项目特征查找
            End If
            Table_Xmtz.AddXmtzData(pubqdno, tableKey, newXmtz)

        Next

    End Sub
    Private Sub AddSys_qd_xmtz2(pubqdno As String, CharacterStr As String)
        '清单项目特征_定额
        Table_Xmtz.DeleteXmtzData(pubqdno, tableKey)
        Dim sql As String
        sql = "insert into Sys_qd_xmtz2" & tableKey & " values(?,?,?,?,?,?,?)"
        ' Each line is expected as "name:value". Full-width colons are changed to ASCII first, so
        ' "1、材质：C30" becomes "1、材质:C30".
        For Each lineStr As String In SplitToLines(CharacterStr)
            Dim replaceStr As String = Replace(lineStr, "：", ":")
            Dim characters As List(Of String) = replaceStr.Split(":").ToList
            ' Split always returns at least one element, so index 0 is safe. A blank line yields
            ' "" here and is skipped.
            If characters(0) = "" Then
                Continue For  '跳过空行
            End If
            Dim NewDJXmtz As New XmtzClass
            NewDJXmtz.Fx_no = pubqdno
            ' Splitting the name part on 、 or . separates a leading number from the feature name.
            Dim xmtzCha() As String = characters(0).Split(New Char() {"、", "."}) '根据 顿号  或者 点 分隔 取项目特征内容
            ' With no separator the whole name part is kept.
            If xmtzCha.Length = 1 Then
                NewDJXmtz.Tz_na = characters(0)
            ElseIf Not IsNumeric(xmtzCha(0)) Then
                NewDJXmtz.Tz_na = characters(0)
            Else
                NewDJXmtz.Tz_na = ""
                ' Each pass overwrites Tz_na, so only the last piece remains. "1、材质" gives "材质",
                ' and "1.2.名称" gives "名称".
                For index = 1 To xmtzCha.Length - 1
                    NewDJXmtz.Tz_na = xmtzCha(index)
                Next
            End If
            ' Only a line with exactly one colon gets a value. "时间:10:30" splits into three parts,
            ' so its value is stored as "".
            If characters.Count = 2 Then '有为属性值
                NewDJXmtz.Tz_nr = characters(1) '项目内容
            Else
                NewDJXmtz.Tz_nr = ""
            End If
            Table_Xmtz.AddXmtzData(pubqdno, tableKey, NewDJXmtz)
        Next
    End Sub

    ''' <summary>
    ''' 获取清单ID
    ''' </summary>
    ''' <param name="pubqdno"></param>
    ''' <returns></returns>
    Private Function GetSys_qdkid(pubqdno As String) As Integer
        ' Returns the qd_id of the first pub_qdk row with this number. It returns 0 when the query
        ' reports failure (the third argument is the error text passed to QueryInterfacePara) or
        ' when no row matches.
        Dim QuerysqldataSet As DataSet = Nothing
        Dim sql As String
        sql = "select qd_id from pub_qdk" & tableKey & " where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubqdno)
        If g_db.QueryInterfacePara(sql, QuerysqldataSet, "查询公共清单库出错！") = False Then
            Return 0
        End If
        If QuerysqldataSet.Tables(0).Rows.Count = 0 Then
            Return 0
        Else
            ' The first column of the first row is implicitly converted to Integer.
            Return QuerysqldataSet.Tables(0).Rows(0)(0)
        End If
    End Function

#End Region

    ''' <summary>
    ''' 根据清单编码 获取 项目特征（公共项目特征数据）
    ''' </summary>
    ''' <param name="qdno">清单编码</param>
    ''' <param name="na">项目特征名称</param>
    Private Sub GetXmtzna(qdno As String, ByRef na As List(Of String))
        ' The first call loads the whole sys_qd_xmtz table into dicXmtz, mapping each fx_no to its
        ' list of tz_na. Later calls only do a lookup. DISTINCT also covers tz_bm, so one name can
        ' appear twice in a list if its tz_bm values differ.
        If dicXmtz Is Nothing Then
            dicXmtz = New Dictionary(Of String, List(Of String))
            Dim ds As DataSet = Nothing
            Dim sql As String = Nothing
            sql = "select distinct fx_no,tz_na,tz_bm from sys_qd_xmtz" & TableNameKey & " order by fx_no"
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(sql, ds)
            ' An empty table leaves dicXmtz created but empty, so this and every later call finds
            ' nothing.
            If ds.Tables(0).Rows.Count = 0 Then
                Return
            End If
            Dim dr As DataRow
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                dr = ds.Tables(0).Rows(i)
                ' Rows without a feature name or bill code cannot be keyed and are skipped.
                If Convert.IsDBNull(dr("tz_na")) = True Then
                    Continue For
                End If
                If Convert.IsDBNull(dr("fx_no")) = True Then
                    Continue For
                End If
                Dim fxno As String = dr("fx_no")
                Dim tzna As String = dr("tz_na")
                Dim xmtzlist As List(Of String) = Nothing
                If dicXmtz.TryGetValue(fxno, xmtzlist) = False Then
                    xmtzlist = New List(Of String)
                    dicXmtz.Add(fxno, xmtzlist)
                End If
                xmtzlist.Add(tzna)

            Next
        End If
        ' On a miss, TryGetValue sets na to Nothing. Callers rely on this to detect that the code
        ' has no features.
        dicXmtz.TryGetValue(qdno, na)
    End Sub

    ''' <summary>
    ''' Returns the highest orderid for fx_no plus one; for example, a maximum of 7 gives 8. It
    ''' returns 1 when there is no row or the MAX is NULL because no features exist yet. It returns
    ''' 0 when the query reports failure.
    ''' </summary>
    Private Function Getcmtz_NextOrderid(fxno As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String
        sql = "select max(orderid) from sys_qd_xmtz2" & tableKey & " where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If g_db.QueryInterfacePara(sql, ds, "查询公共项目特征不成功！") = False Then
            Return 0
        End If
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return 1 '不存在查询结果，返回第一行
        End If
        ' MAX over zero rows gives one row holding DBNull, so this branch is the usual "first
        ' feature" case.
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0)(0)) + 1
        End If
    End Function

    ''' <summary>
    ''' Resolves the pub_qdk id, then the bill record, whose qd_no becomes fbno. It then looks up
    ''' "fbno-tzna" in dicXmtz1. Every early return leaves xmtz as the caller passed it, which is
    ''' Nothing in the shown calls.
    ''' </summary>
    Private Sub GetSys_qd_xmtzReCord(qdno As String, tzna As String, ByRef xmtz As xmtz)
        Dim qdkSql As String = "select qd_id from pub_qdk" & tableKey & " where qd_no=?"
        Dim sysQdkDs As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(qdkSql, sysQdkDs, "查询公共清单库出错！") = False Then
            Return
        End If
        If sysQdkDs.Tables(0).Rows.Count = 0 Then
            Return
        End If
        Dim qd_id As Integer = sysQdkDs.Tables(0).Rows(0)(0)
        sysQdkDs = Nothing
        GetSys_qdkReCord(qd_id, sysQdkDs)
        If sysQdkDs Is Nothing OrElse sysQdkDs.Tables(0).Rows.Count = 0 Then
            Return
        End If
        Dim fbno As String = sysQdkDs.Tables(0).Rows(0)("qd_no")

        '获取项目特征数据列表
        If dicXmtz1 Is Nothing Then
            ' Built once from all sys_qd_xmtz rows, keyed by fx_no and tz_na joined with "-".
            dicXmtz1 = New Dictionary(Of String, xmtz)

            Dim sql As String = "select * from sys_qd_xmtz" & TableNameKey
            g_db.SqlParameters.Clear()
            Dim ds As DataSet = Nothing
            g_db.QueryInterfacePara(sql, ds)
            ' An empty table leaves dicXmtz1 empty but non-Nothing, so it is never reloaded.
            If ds.Tables(0).Rows.Count = 0 Then
                Return
            End If
            Dim dr As DataRow
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                dr = ds.Tables(0).Rows(i)

                If Convert.IsDBNull(dr("tz_na")) = True Then
                    Continue For
                End If
                If Convert.IsDBNull(dr("fx_no")) = True Then
                    Continue For
                End If
                Dim fxno As String = dr("fx_no")
                Dim tzna2 As String = dr("tz_na")
                Dim xmtz2 As New xmtz
                ' Convert.ToString turns DBNull into "", so tz_nr is never Nothing.
                ' AddSys_qd_xmtz2 calls Split on it without a check.
                xmtz2.tz_id = Convert.ToString(dr("tz_id"))
                xmtz2.tz_nr = Convert.ToString(dr("tz_nr"))
                ' The first row for each key wins, and later rows with the same code and name are
                ' ignored.
                If dicXmtz1.ContainsKey(fxno & "-" & tzna2) Then
                    Continue For
                End If
                dicXmtz1.Add(fxno & "-" & tzna2, xmtz2)
            Next
        End If
        ' For example, fbno "010101001" and name "X" give the key "010101001-X". A miss sets xmtz
        ' to Nothing.
        dicXmtz1.TryGetValue(fbno & "-" & tzna, xmtz)
    End Sub

    Private Sub btnCheckConfigure_Click(sender As Object, e As EventArgs) Handles btnCheckConfigure.Click
        ' Opens the check window without blocking, with the error list computed at click time. The
        ' list is not updated while the window stays open.
        Dim canfigure As New CheckBillRulefrm()
        canfigure.lisCheckRuleData = GetErrorData()
        canfigure.Owner = Me
        canfigure.Show(Me)
    End Sub
    ''' <summary>
    ''' Builds one CheckRuleData for each row with at least one problem. Messages are joined, each
    ''' ending with CRLF. The serial number i counts only failing rows, so the first failing row is
    ''' 1 wherever it sits in the list.
    ''' </summary>
    Public Function GetErrorData() As List(Of CheckRuleData)
        Dim checkData As New List(Of CheckRuleData)
        Dim i As Integer = 1
        For Each data As BillRuleSetData In lisBillRuleData
            Dim err As String = ""
            If String.IsNullOrEmpty(data.Specialty) = True Then
                err = err & "未选择专业;" & vbCrLf
            End If
            If String.IsNullOrEmpty(data.ElementSort) = True Then
                err = err & "未选择构件类型;" & vbCrLf
            End If
            If String.IsNullOrEmpty(data.CalcItem) = True Then
                err = err & "未选择计算项目;" & vbCrLf
            End If
            If String.IsNullOrEmpty(data.RuleName) = True Then
                err = err & "规则名称不能为空;" & vbCrLf
            ElseIf String.IsNullOrEmpty(data.Specialty) = False AndAlso String.IsNullOrEmpty(data.ElementSort) = False Then
                Dim ErrText As String = GetRuleName(data)
                If String.IsNullOrEmpty(ErrText) = False Then
                    err = err & ErrText & vbCrLf
                End If
            End If

            If String.IsNullOrEmpty(data.fbName) = True Then
                err = err & "未填写分部名称;" & vbCrLf
            End If
            If String.IsNullOrEmpty(data.RuleValue) = True Then
                err = err & "未设置规则;" & vbCrLf
            End If
            ' Rows with no problem add nothing and do not advance the serial number.
            If String.IsNullOrEmpty(err) = False Then
                Dim checkRule As New CheckRuleData(i, data.id, data.qd_no, data.qd_name, err)
                checkData.Add(checkRule)
                i = i + 1
            End If
        Next
        Return checkData
    End Function
    ''' <summary>
    ''' Groups the templates under the element's id by name and flags every name held by more than
    ''' one template. It then lists the detail ids of those templates. The result depends only on
    ''' Specialty and ElementSort, so every row sharing them gets the same text.
    ''' </summary>
    Public Function GetRuleName(billRuleData As BillRuleSetData) As String
        Dim errText As String
        Dim sql As String
        ' The "_AZ" key reads tables with that suffix; every other key reads the base tables.
        If Me.tableKey = "_AZ" Then
            sql = "select id,name from pub_calc_template" & Me.tableKey & " where pid = ?"
        Else
            sql = "select id,name from pub_calc_template where pid = ?"
        End If
        Dim ds As DataSet = Nothing
        Dim dsDetail As DataSet = Nothing
        '找重复的规则名称
        Dim DicRuleName As New Dictionary(Of String, List(Of Integer))
        Dim DicRuleNameId As New Dictionary(Of Integer, List(Of String))
        '拼接错误信息
        errText = "与序号"
        Me.g_db.SqlParameters.Clear()
        ' The key is "Specialty:ElementSort", and the dictionary is indexed directly, so a missing
        ' key throws KeyNotFoundException.
        Me.g_db.SqlParameters.Add(dicElementId(billRuleData.Specialty & ":" & billRuleData.ElementSort))
        If Me.g_db.QueryInterfacePara(sql, ds) = False Then
            Return ""
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return ""
        End If
        '遍历查询结果匹配的规则名称，添加到字典中
        For Each dr As DataRow In ds.Tables(0).Rows
            ' Column 1 is the template name and column 0 its id; both are late-bound Objects used
            ' as dictionary keys.
            Dim ruleName = dr(1)
            Dim id = dr(0)
            If DicRuleName.ContainsKey(ruleName) Then
                DicRuleName.Item(ruleName).Add(id)
            Else
                Dim tempList = New List(Of Integer)
                tempList.Add(id)
                DicRuleName.Add(ruleName, tempList)
            End If
        Next
        '遍历查询到的规则，找到对应的规则内容，添加到字典中，字典中一个规则可以对应多条规则内容
        If Me.tableKey = "_AZ" Then
            sql = "select pid,id from sys_zdy_template_detail" & Me.tableKey & ""
        Else
            sql = "select pid,id from sys_zdy_template_detail"
        End If
        ' Loads every detail row with no filter, mapping each template id (pid) to its detail ids.
        Me.g_db.QueryInterfacePara(sql, dsDetail)
        For Each dr As DataRow In dsDetail.Tables(0).Rows
            '一个规则对应多个规则内容
            If DicRuleNameId.ContainsKey(dr(0)) Then
                DicRuleNameId.Item(dr(0)).Add(dr(1))
            Else
                Dim tempList = New List(Of String)
                tempList.Add(dr(1))
                DicRuleNameId.Add(dr(0), tempList)
            End If
        Next
        '遍历字典中的一个key，里面存在多个值，就是重复的规则名称，多条设置行中存在(每个key的个数 >1)
        Dim HasError = False
        For Each item In DicRuleName
            If item.Value.Count > 1 Then
                HasError = True
                '拼接错误序号
                For Each value As Integer In item.Value
                    ' For example, templates 5 and 9 share a name, template 5 has details 11 and
                    ' 12, and template 9 has detail 20. The text built is "与序号11、12、20、规则名称重复".
                    ' Templates with no details contribute nothing.
                    For Each value1 In If(DicRuleNameId.ContainsKey(value), DicRuleNameId.Item(value), New List(Of String))
                        errText = errText & value1 & "、"
                    Next
                Next
            End If
        Next
        If HasError = True Then
            errText = errText & "规则名称重复"
            Return errText
        Else
            ' An empty string means no duplicates, and GetErrorData then adds nothing for this
            ' check.
            errText = ""
            Return errText
        End If
    End Function
    Public Sub FocusedRow(ByVal id As Integer)
        ' Scans the data rows for the one whose id matches and focuses it. If there is no match,
        ' it falls back to the first row.
        Dim handle As Integer = 0
        For handle = 0 To gvwBillRule.DataRowCount - 1
            Dim ElementData As BillRuleSetData = gvwBillRule.GetRow(handle)
            If ElementData Is Nothing Then
                Continue For
            End If
            If ElementData.id = id Then
                gvwBillRule.FocusedRowHandle = handle
                Return
            End If
        Next
        gvwBillRule.FocusedRowHandle = 0
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
    Private Sub ApplyBillRuleFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Clears IsOpen once the form has closed.
        IsOpen = False
    End Sub

    Private Sub ApplyBillRuleFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        '规则名称为空，且专业和构件类型都不为空：提示用户如何处理
        Dim name As Boolean = False
        For Each data As BillRuleSetData In lisBillRuleData
            If String.IsNullOrEmpty(data.Specialty) = False Then
                If String.IsNullOrEmpty(data.ElementSort) = False Then
                    If String.IsNullOrEmpty(data.RuleName) = True Then
                        name = True
                    End If
                End If
            End If
        Next
        If name = True Then
            Dim tip As New TipMessageFrm()
            tip.Label1.Text = "点击确定:空的规则名称填入清单名称，保存数据并退出功能;"
            tip.Label2.Text = "点击应用:空的规则名称对应行设置数据清空，保存数据并退出;"
            tip.Label3.Text = "点击取消:返回界面，不退出命令;"
            tip.Width = 550
            Dim re As DialogResult = tip.ShowDialog()
            Select Case re
                ' Yes fills each empty rule name with the bill name, then closing continues.
                Case DialogResult.Yes
                    For Each data As BillRuleSetData In lisBillRuleData
                        If String.IsNullOrEmpty(data.Specialty) = False Then
                            If String.IsNullOrEmpty(data.ElementSort) = False Then
                                If String.IsNullOrEmpty(data.RuleName) = True Then data.RuleName = data.qd_name
                            End If
                        End If
                    Next
                ' No makes no change to the data in this handler, and the form closes.
                Case DialogResult.No

                Case DialogResult.Cancel
                    ' Cancel stops the close, and the form stays open.
                    e.Cancel = True
            End Select
        End If
    End Sub

    Private Sub btnCopyRow_Click(sender As Object, e As EventArgs) Handles btnCopyRow.Click
        Dim focusedData As BillRuleSetData = gvwBillRule.GetFocusedRow()
        If focusedData Is Nothing Then
            MsgBox("请选择需要复制的行！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        ' Only a reference is stored. The row is cloned at paste time, so edits made to the source
        ' before pasting appear in the pasted copy.
        SelectCopyData = focusedData
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim focusedData As BillRuleSetData = gvwBillRule.GetFocusedRow()
        If focusedData Is Nothing Then
            MsgBox("请选择需要删除的行！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        ' A row with id -1 has no database id; it is left in both the list and the grid.
        If focusedData.id = -1 Then
            Return
        End If
        Dim index = lisBillRuleData.IndexOf(focusedData)
        ' IndexOf returns -1 for a missing row, and the Contains guard keeps RemoveAt from
        ' receiving it.
        If lisBillRuleData.Contains(focusedData) Then
            lisBillRuleData.RemoveAt(index)
        End If
        '从数据库删除该行
        Dim sql As String
        ' The row is removed from the list before the DELETE, whose result is not checked. Both
        ' qd_no and id must match in the database.
        If Me.tableKey = "_AZ" Then
            sql = "delete from sys_zdy_template_detail" & Me.tableKey & " where qd_no = ? and id = ? "
        Else
            sql = "delete from sys_zdy_template_detail where qd_no = ? and id = ? "
        End If
        Me.g_db.SqlParameters.Clear()
        Me.g_db.SqlParameters.Add(focusedData.qd_no)
        Me.g_db.SqlParameters.Add(focusedData.id)
        Me.g_db.ExecSQLPara(sql)
        Me.g_db.SqlParameters.Clear()
    End Sub

    Private Sub btnPasteRow_Click(sender As Object, e As EventArgs) Handles btnPasteRow.Click
        If SelectCopyData Is Nothing Then
            MsgBox("请先复制行！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        ' Pastes a clone of the copied row, so the copy and its source can be edited
        ' independently.
        Dim NewBillData = SelectCopyData.Copy()
        Dim focusedData As BillRuleSetData = gvwBillRule.GetFocusedRow()

        '序号赋值  插入数据库生成主键赋值给id主键
        AddDbTemplateDetail_Qd(NewBillData, True)
        ' An id still at -1 means no database row was created, so nothing is added to the list.
        If NewBillData.id = -1 Then
            Return
        End If
        ' Loads the feature text for the bill number into the new row.
        NewBillData.Character = GetCharacter(NewBillData.qd_no)
        If focusedData Is Nothing Then
            '在最后一行追加一行
            lisBillRuleData.Add(NewBillData)
        Else
            Dim index = lisBillRuleData.IndexOf(focusedData)
            ' The new row goes at the end when nothing is focused, when the focused row is last,
            ' or when it is not in the list. Otherwise it is inserted right after the focused row.
            If index = -1 OrElse index = lisBillRuleData.Count - 1 Then
                '选中的行是最后一行，在最后一行追加一行
                lisBillRuleData.Add(NewBillData)
            Else
                '选中的行不是最后一行，插入到选中行的后面
                lisBillRuleData.Insert(index + 1, NewBillData)
            End If
        End If

    End Sub

    Private Sub btnCopyTo_Click(sender As Object, e As EventArgs) Handles btnCopyTo.Click
        Dim focusedData As BillRuleSetData = gvwBillRule.GetFocusedRow()
        Dim Dialog As CopyTo
        If focusedData Is Nothing Then
            MsgBox("请选择需要复制的行！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        ' The dialog receives the focused row and the full list, and it returns the chosen target
        ' rows and field flags.
        Dialog = New CopyTo(focusedData, Me.lisBillRuleData)

        If Dialog.ShowDialog() = DialogResult.OK Then
            '项目特征
            Dim xmtz As String = GetCharacter1(focusedData.qd_no)

            For Each billData As BillRuleSetData In Dialog.lisDataRow
                '规则名称
                If Dialog.GZMC = True Then
                    billData.RuleName = focusedData.RuleName
                End If
                '分部名称
                If Dialog.FBMC = True Then
                    billData.fbName = focusedData.fbName
                End If
                '清单
                If Dialog.QD = True Then
                    billData.BillSort = focusedData.BillSort
                End If
                '项目特征
                If Dialog.XMTZ = True Then
                    billData.Character = focusedData.Character
                    ' Overwrites each target bill's stored features with the text parsed from the
                    ' source bill. This goes through the overload that deletes first.
                    AddSys_qd_xmtz2(billData.qd_no, xmtz)
                End If
                ' These strings must match the dialog's choice text exactly. Any other value
                ' leaves Specialty, ElementSort, CalcItem and RuleValue unchanged. Fields that
                ' depend on a field copied above them are cleared, not kept.
                Select Case Dialog.select1
                    Case "专业 + 构件类型 + 计算项目 + 规则"
                        billData.Specialty = focusedData.Specialty
                        billData.ElementSort = focusedData.ElementSort
                        billData.CalcItem = focusedData.CalcItem
                        billData.RuleValue = focusedData.RuleValue
                    Case "专业 + 构件类型 + 计算项目(规则清空)"
                        billData.Specialty = focusedData.Specialty
                        billData.ElementSort = focusedData.ElementSort

                        billData.CalcItem = focusedData.CalcItem
                        billData.RuleValue = ""
                    Case "专业 + 构件类型(计算项目、规则清空)"
                        billData.Specialty = focusedData.Specialty
                        billData.ElementSort = focusedData.ElementSort
                        billData.CalcItem = ""
                        billData.RuleValue = ""
                    Case "专业(构件类型、计算项目、规则清空)"
                        billData.Specialty = focusedData.Specialty
                        billData.ElementSort = ""
                        billData.CalcItem = ""
                        billData.RuleValue = ""
                End Select
            Next


        End If
        ' The grid is refreshed even when the dialog is cancelled.
        gvwBillRule.RefreshData()
    End Sub

    Private Sub gvwBillRule_RowStyle(sender As Object, e As RowStyleEventArgs) Handles gvwBillRule.RowStyle
        ' Paints the copied row yellow. It paints any row missing Specialty, ElementSort,
        ' CalcItem, RuleName or fbName light orange. The copied row stays yellow even when
        ' incomplete, and RuleValue does not affect the colour.
        Dim View As GridView = sender
        Dim data As BillRuleSetData = View.GetRow(e.RowHandle)
        If Not data Is Nothing Then
            If SelectCopyData IsNot Nothing Then
                If SelectCopyData.id = data.id Then
                    'RGB = 255 255 128 底色黄色
                    e.Appearance.BackColor = Color.FromArgb(255, 255, 128)
                ElseIf Not (String.IsNullOrEmpty(data.Specialty) = False AndAlso
                    String.IsNullOrEmpty(data.ElementSort) = False AndAlso
                    String.IsNullOrEmpty(data.CalcItem) = False AndAlso
                    String.IsNullOrEmpty(data.RuleName) = False) OrElse
                    String.IsNullOrEmpty(data.fbName) Then
                    'RGB = 255 224 192 底色深黄
                    e.Appearance.BackColor = Color.FromArgb(255, 224, 192)
                End If

            ElseIf Not (String.IsNullOrEmpty(data.Specialty) = False AndAlso
                String.IsNullOrEmpty(data.ElementSort) = False AndAlso
                String.IsNullOrEmpty(data.CalcItem) = False AndAlso
                String.IsNullOrEmpty(data.RuleName) = False) OrElse
                String.IsNullOrEmpty(data.fbName) Then
                'RGB = 255 224 192 底色深黄
                e.Appearance.BackColor = Color.FromArgb(255, 224, 192)
            End If
        End If
    End Sub

    Private Sub ApplyBillRuleFrm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Escape clears the copy marker. The grid is refreshed on every key so that the row
        ' colours are recomputed.
        If e.KeyCode = Keys.Escape Then
            SelectCopyData = Nothing
        End If
        gvwBillRule.RefreshData()
    End Sub

    Private Sub gcBillRule_Click(sender As Object, e As EventArgs) Handles gcBillRule.Click

    End Sub

End Class
