' Maintains keyword rules that map bill item names to a specialty and an element sort, and writes
' bill items into the public bill library, its divisions and the template detail table. The rules
' are held in m_dicXmlKeyRule (specialty → element sort → keyword text); they are loaded from an
' XML file under PropertyConfig and saved back to it. FillElementProperty reads that dictionary
' without loading it, so ReadXmlSettingToDIC must have run first. tableKey "_AZ" selects the
' suffixed XML file and tables, and IsAz/IsJz change how divisions and rule text are resolved.
' Every database step clears the shared g_db.SqlParameters list and then adds values in
' placeholder order.
Imports NPOI.XSSF.UserModel
Imports NPOI.HSSF.UserModel
Imports ProjectXmlAndImge
Imports System.Runtime.InteropServices
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraEditors
Imports System
Imports System.Xml
Partial Public Class ApplyBillRuleFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 构件分布提取关键字
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnBillKey_Click(sender As Object, e As EventArgs) Handles btnBillKey.Click
        ' Reloads the rules from the file so the dialog starts from the saved state rather than
        ' from any earlier in-memory edits.
        ReadXmlSettingToDIC()
        ' The dialog gets the dictionary instance itself. Whatever m_dicXmlKeyRule holds when the
        ' dialog returns OK is what gets written to disk below.
        Dim dlg As New TypeRuleForm(m_dicXmlKeyRule)
        dlg.treeview = tvElement
        dlg.funName = tableKey
        dlg.TopLevel = True
        Dim dr As DialogResult = dlg.ShowDialog()
        If dr = System.Windows.Forms.DialogResult.OK Then
            Dim m_xmlMenu As New ProjectXmlAndImge.docConfigLib
            ' Builds root > param(name = specialty) > param(name = element sort, tag = keyword
            ' text). This is exactly the shape that ReadXmlSettingToDIC parses, so the two must
            ' change together.
            Dim domBillKey As XmlDocument = New XmlDocument()
            Dim objEleroot As XmlElement = domBillKey.CreateElement("root")
            Dim objNode As XmlNode = domBillKey.AppendChild(objEleroot)
            For Each item In m_dicXmlKeyRule
                Dim objEle As XmlElement = domBillKey.CreateElement("param")
                objEle.SetAttribute("name", item.Key)
                For Each val As KeyValuePair(Of String, String) In item.Value
                    Dim objEleVal As XmlElement = domBillKey.CreateElement("param")
                    objEleVal.SetAttribute("name", val.Key)
                    objEleVal.SetAttribute("tag", val.Value)
                    objEle.AppendChild(objEleVal)
                Next
                objNode.AppendChild(objEle)
            Next
            Dim fileName As String = ""
            ' This path choice is duplicated in ReadXmlSettingToDIC. If the two disagree, saved
            ' rules are never read back.
            If tableKey = "_AZ" Then
                fileName = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\BillKeyName" + tableKey + ".xml"
            Else
                fileName = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\BillKeyName.xml"
            End If
            ' The file is saved as plain XML and then passed to EncryptionXml. The form left on
            ' disk is the one loadXml reads on the next ReadXmlSettingToDIC.
            domBillKey.Save(fileName)
            m_xmlMenu.EncryptionXml(fileName)
            Dim beginNewTask As Integer = 0
            Dim newTaskList As New Collection
            For Each item In m_dicXmlKeyRule
                For Each val As KeyValuePair(Of String, String) In item.Value
                    Dim newRuleData As New RuleData
                    newRuleData = New RuleData()
                    newRuleData.ClassName = val.Key
                    newRuleData.RuleText = val.Value
                    newTaskList.Add(newRuleData)
                Next
            Next
        Else
            ' On any result other than OK, rereading replaces m_dicXmlKeyRule with the file
            ' content, so edits made in the dialog do not survive.
            ReadXmlSettingToDIC()
        End If
    End Sub

    Sub ReadXmlSettingToDIC()
        Dim configlib As ProjectXmlAndImge.docConfigLib = New ProjectXmlAndImge.docConfigLib
        Dim fileName As String = ""
        If tableKey = "_AZ" Then
            fileName = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\BillKeyName" + tableKey + ".xml"
        Else
            fileName = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\BillKeyName.xml"
        End If
        ' If loadXml returns Nothing, the file goes through EncryptionXml and is loaded a second
        ' time. A second Nothing makes the DocumentElement access below throw.
        Dim domMenuSetting As XmlDocument = configlib.loadXml(fileName)
        If domMenuSetting Is Nothing Then
            configlib.EncryptionXml(fileName)
            domMenuSetting = configlib.loadXml(fileName)
        End If
        Dim xeMenuSetting As XmlElement = domMenuSetting.DocumentElement
        Dim lstSubjects() As String
        ' The dictionary is cleared before refilling. Dictionary.Add throws ArgumentException on a
        ' repeated name attribute, whether among specialties or among element sorts within one
        ' specialty. Children are typed as XmlElement, so a comment or text node in the file
        ' throws InvalidCastException.
        m_dicXmlKeyRule.Clear()
        For Each xe As XmlElement In xeMenuSetting.ChildNodes
            Dim fileKey As String = xe.GetAttribute("name")
            Dim subjectConfigParams As New Dictionary(Of String, String)
            For Each propertyitem As Xml.XmlElement In xe.ChildNodes
                Dim key As String = propertyitem.GetAttribute("name")
                Dim value As String = propertyitem.GetAttribute("tag")
                subjectConfigParams.Add(key, value)
            Next
            m_dicXmlKeyRule.Add(fileKey, subjectConfigParams)
        Next
    End Sub

    ''' <summary>
    ''' 按照最优的匹配:专业+构件分类+计算项+单位+匹配规则（规则名称，分部）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAutoApplySort_Click(sender As Object, e As EventArgs) Handles btnAutoApplySort.Click
        ' Only the Yes and No results act: Yes calls FillElementProperty(True) and No calls
        ' FillElementProperty(False). Any other result leaves the rows untouched.
        Dim dlg As New TipMessageFrm
        dlg.Label1.Text = "点击确定:清空已配置专业、构件类型和计算项目，覆盖相应项目;"
        dlg.Label2.Text = "点击应用:不清空已配置配置专业、构件类型和计算项目，覆盖空的相应项目;"
        dlg.Label3.Text = "点击取消:不清空已配置配置专业、构件类型和计算项目，不覆盖空的相应项目;"
        dlg.Width = 550
        Dim dr As DialogResult = dlg.ShowDialog()
        Select Case dr
            Case System.Windows.Forms.DialogResult.Yes
                FillElementProperty(True)
            Case System.Windows.Forms.DialogResult.No
                FillElementProperty(False)
        End Select
    End Sub

    ''' <summary>
    ''' Assigns Specialty, ElementSort and CalcItem to each bill row from the first keyword rule
    ''' whose text occurs in the row's bill name. With isReplace False, rows that already have a
    ''' Specialty are skipped. Rows that match no rule keep their previous values, even when
    ''' isReplace is True.
    ''' </summary>
    Private Sub FillElementProperty(ByVal isReplace As Boolean)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        For Each billruledata In lisBillRuleData
            ' Full-width parentheses are turned into ASCII ones in both the name and the keywords,
            ' so "墙（内）" and "墙(内)" compare equal.
            Dim qdname As String = billruledata.qd_name.Replace("（", "(").Replace("）", ")")
            If isReplace = False Then
                If String.IsNullOrEmpty(billruledata.Specialty) = False Then
                    Continue For
                End If
            End If
            Dim isFind As Boolean = False
            For Each moduleDic In m_dicXmlKeyRule
                For Each item In moduleDic.Value
                    ' Splitting the tag on "," gives alternative keyword groups. Any one group
                    ' that matches is enough.
                    Dim lstRuleKey() As String = item.Value.Split(",")
                    For Each item3 As String In lstRuleKey
                        item3 = item3.Replace("（", "(").Replace("）", ")")
                        If String.IsNullOrEmpty(item3) Then
                            Continue For
                        End If
                        Dim isRuleMatch As Boolean = True
                        Dim isNameMatch As Boolean = True
                        ' The group has already been split on ",", so only ";" divides it here,
                        ' and every part must occur in the name. Example: "混凝土;墙" matches "混凝土墙体"
                        ' but not "砖墙". An empty part left by a trailing ";" always passes,
                        ' because Contains("") is True.
                        Dim lstRuleKey1() As String = item3.Split({",", ";"}, System.StringSplitOptions.None)
                        For Each item4 In lstRuleKey1
                            If qdname.Contains(item4) = False Then
                                isRuleMatch = False
                                Exit For
                            End If
                        Next
                        If isRuleMatch Then
                            ' Rules are tried in the order the dictionaries enumerate them, and
                            ' the first matching group decides both keys.
                            billruledata.Specialty = moduleDic.Key
                            billruledata.ElementSort = item.Key
                            If String.IsNullOrEmpty(billruledata.Specialty) OrElse String.IsNullOrEmpty(billruledata.ElementSort) Then
                                billruledata.CalcItem = ""
                            Else
                                ' dicElementId maps "Specialty:ElementSort" to an id, and
                                ' dicElementCount maps that id to its calc items. A pair missing
                                ' from dicElementId throws KeyNotFoundException; an id without calc
                                ' items leaves CalcItem empty. When there is only one calc item it
                                ' is taken directly.
                                Dim countItems As List(Of String) = Nothing
                                If Not Me.dicElementCount.TryGetValue(Me.dicElementId(billruledata.Specialty + ":" + billruledata.ElementSort), countItems) Then
                                    billruledata.CalcItem = ""
                                ElseIf countItems.Count > 1 Then
                                    ' With several calc items, the row is matched against
                                    ' lisKeyCalcItem entries that have the same element sort and
                                    ' whose unit contains the row's unit. An empty row unit passes
                                    ' that unit test for every entry.
                                    For Each keyCalcItem1 In lisKeyCalcItem
                                        If billruledata.ElementSort <> keyCalcItem1.elementSort Then
                                            Continue For
                                        End If
                                        If Not keyCalcItem1.unit.Contains(billruledata.Unit) Then
                                            Continue For
                                        End If
                                        ' isNameMatch False means "found". An entry is chosen at
                                        ' the first Billkey part that is empty or occurs in the
                                        ' name. Example: Billkey "梁,柱" picks the entry for the
                                        ' name "框架柱".
                                        Dim lstSubject() As String = keyCalcItem1.Billkey.Split(",")
                                        For Each itemsubject As String In lstSubject
                                            Dim lstKeyCalcItem1() As String = itemsubject.Split({",", ";"}, System.StringSplitOptions.None)
                                            For Each item6 In lstKeyCalcItem1
                                                If item6 = "" Then
                                                    isNameMatch = False
                                                    Exit For
                                                End If
                                                If qdname.Contains(item6) Then
                                                    isNameMatch = False
                                                    Exit For
                                                End If
                                            Next
                                            If isNameMatch = False Then
                                                billruledata.CalcItem = keyCalcItem1.calcItem
                                                isFind = True
                                                Exit For
                                            End If
                                        Next
                                        ' If no entry qualifies, CalcItem is not assigned and
                                        ' keeps whatever it held before.
                                        If isFind Then
                                            Exit For
                                        End If
                                    Next
                                Else
                                    billruledata.CalcItem = countItems(0)
                                End If
                            End If
                            ' The search ends for this row once a keyword matched, even if
                            ' CalcItem ended up empty. The flag also breaks the two enclosing
                            ' loops below.
                            isFind = True
                            Exit For
                        End If
                    Next
                    If isFind = True Then
                        Exit For
                    End If
                Next
                If isFind = True Then
                    Exit For
                End If
            Next
        Next
        ' The rows are edited in place, so the grid only shows the new values after this refresh.
        Me.gcBillRule.RefreshDataSource()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' 替换规则名称
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnRepalceName_Click(sender As Object, e As EventArgs) Handles btnRepalceName.Click
        ' As with the sort dialog, only Yes (overwrite all) and No (fill empty names only) act.
        Dim dlg As New TipMessageFrm
        dlg.Label1.Text = "点击确定:清空已配置规则名称，覆盖已有规则名称;"
        dlg.Label2.Text = "点击应用:不清空已配置规则名称，覆盖空的规则名称;"
        dlg.Label3.Text = "点击取消:不清空已配置规则名称，不覆盖空的规则名称;"
        Dim dr As DialogResult = dlg.ShowDialog()
        Select Case dr
            Case System.Windows.Forms.DialogResult.Yes
                FillRlueName(True)
            Case System.Windows.Forms.DialogResult.No
                FillRlueName(False)
        End Select
    End Sub

    ''' <summary>
    ''' Copies each row's bill name into RuleName. With isReplace False, rows with a non-empty
    ''' RuleName are kept. The raw qd_name is used, without the parenthesis normalisation done in
    ''' FillElementProperty.
    ''' </summary>
    Private Sub FillRlueName(ByVal isReplace As Boolean)
        For Each billruledata In lisBillRuleData
            If isReplace = False Then
                If String.IsNullOrEmpty(billruledata.RuleName) = False Then
                    Continue For
                End If
            End If
            billruledata.RuleName = billruledata.qd_name
        Next
        Me.gcBillRule.RefreshDataSource()
    End Sub

    ''' <summary>
    ''' Creates a template detail row for the bill identified by qdId. When the code is not yet in
    ''' the public library, it first adds the library row, its division and its feature values. The
    ''' result is returned through billRuleData. If no bill record is found, the method returns
    ''' early and billRuleData is left unchanged.
    ''' </summary>
    Public Sub AddDbTemplateDetail_Qd(qdId As Integer, qd_no As String, ByRef billRuleData As BillRuleSetData)
        Dim jmrecord As DataSet = Nothing
        GetSys_qdkReCord(qdId, jmrecord)
        If jmrecord Is Nothing OrElse jmrecord.Tables Is Nothing OrElse jmrecord.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        Dim js_dw As String = jmrecord.Tables(0).Rows(0).Item("dw")
        Dim dw As String = ""
        Dim qdname As String = ""
        qdname = jmrecord.Tables(0).Rows(0).Item("qd_na")
        ' A unit containing one of these separators is cut at the first "|", so "m3|m2" becomes
        ' "m3". A unit such as "m/个" has no "|" and stays whole, but UpdataDw still runs for it.
        If js_dw.Contains("/") = True Or js_dw.Contains("、") = True Or js_dw.Contains("(") = True Or js_dw.Contains("|") = True Then
            Dim Spit_dw() As String = Nothing
            dw.Contains("|")
            Spit_dw = js_dw.Split("|")
            dw = Spit_dw(0)
            ' UpdataDw uses the qd_no passed by the caller, not the code stored in the record.
            UpdataDw(dw, qd_no)
        Else
            dw = js_dw
        End If
        Dim isExist As Boolean = False
        Dim billcount As Integer
        Dim fbName As String = ""
        ' For an existing library code, billcount receives that row's is_cs and isExist becomes
        ' True. Otherwise billcount stays 0 until it is set below.
        Dim pub_qdkNo As String = GetPub_qdkNextqdno(jmrecord.Tables(0).Rows(0).Item("qd_no"), billcount, isExist)
        If isExist = False Then
            '插入分布表 和 pub_qdk表
            Dim fbid As Integer = 1
            Dim billsort As Integer = 0 '默认给个分项

            ' Under IsAz, no division is written and fbid stays 1. Otherwise the division name and
            ' the cs value come from qd_noDic when the code is listed there, and fall back to
            ' "一般土建" and 0.
            If IsAz = False Then
                Dim defaultfb As String = "一般土建"
                If qd_noDic.ContainsKey(jmrecord.Tables(0).Rows(0).Item("qd_no")) Then
                    Dim element As Xml.XmlElement = Me.qd_noDic(jmrecord.Tables(0).Rows(0).Item("qd_no"))
                    defaultfb = element.GetAttribute("fb")
                    ' The cs attribute string is converted implicitly to Integer, so an empty or
                    ' non-numeric value throws here.
                    billsort = element.GetAttribute("cs")
                End If
                fbid = UpdateDbFenbu(defaultfb, pub_qdkNo) '判断分部是否已新增，未新增则新增后添加到清单库 ,再调用分部加载
            End If

            billcount = billsort
            ' Passes the bill record itself. InsertPub_qdk copies its first row, so the record
            ' must still be the sys_qdk result at this point.
            InsertPub_qdk(fbid, pub_qdkNo, jmrecord, billsort, dw, 0)
            AddSys_qd_xmtz2(pub_qdkNo) '新增时，要初始化特征值

        End If

        '插入清单项目构件
        Dim fbno As String = ""
        Dim fbds As DataSet = Nothing
        Dim sql As String = ""
        ' Although named fbno, this variable receives the division name, found by joining the
        ' library row's pid to pub_fb.id.
        sql = "select b.name from pub_qdk" + tableKey + " as a,pub_fb" + tableKey + " as b where a.qd_no =? and a.pid = b.id"
        Me.g_db.SqlParameters.Clear()
        Me.g_db.SqlParameters.Add(pub_qdkNo)
        Me.g_db.QueryInterfacePara(sql, fbds)
        If fbds IsNot Nothing AndAlso fbds.Tables.Count > 0 AndAlso fbds.Tables(0).Rows.Count > 0 Then
            fbno = fbds.Tables(0).Rows(0)(0)
        End If
        ''获取清单规则
        Dim qdruleText As String = ""
        ' The rule text comes from Proj_Calc_QD_CalcDescription (column Nr) under IsAz, and from
        ' pub_qd_rule (column ruleValue) otherwise. It stays "" when no row exists.
        If IsAz Then
            Dim calcQdId As Integer = jmrecord.Tables(0).Rows(0).Item("qd_id")
            sql = "select * from Proj_Calc_QD_CalcDescription where PID=?"
            Me.g_db.SqlParameters.Clear()
            Me.g_db.SqlParameters.Add(calcQdId)
            ' jmrecord is reused as the query output, so after this point it no longer holds the
            ' bill record.
            Me.g_db.QueryInterfacePara(sql, jmrecord)
            If jmrecord IsNot Nothing AndAlso jmrecord.Tables.Count > 0 AndAlso jmrecord.Tables(0).Rows.Count > 0 Then
                qdruleText = jmrecord.Tables(0).Rows(0).Item("Nr")
            End If
        Else
            sql = "select * from pub_qd_rule where qd_no=?"
            Me.g_db.SqlParameters.Clear()
            ' qd_no is read from the bill record before the query below replaces jmrecord.
            ' Reordering these lines would read the rule table instead.
            Me.g_db.SqlParameters.Add(CStr(jmrecord.Tables(0).Rows(0).Item("qd_no")))
            Me.g_db.QueryInterfacePara(sql, jmrecord)
            If jmrecord IsNot Nothing AndAlso jmrecord.Tables.Count > 0 AndAlso jmrecord.Tables(0).Rows.Count > 0 Then
                qdruleText = jmrecord.Tables(0).Rows(0).Item("ruleValue")
            End If
        End If
        Dim detail_id As Integer
        If tableKey = "_AZ" Then
            detail_id = GetTableNextID("sys_zdy_template_detail" + tableKey + "")
        Else
            detail_id = GetTableNextID("sys_zdy_template_detail")
        End If

        ' The new detail id is taken from the next free id of the detail table that tableKey
        ' selects, then used for the inserted row and for the returned object.
        UpdateGrdPudQd(detail_id, dw, pub_qdkNo, qdname, qdruleText)
        ' The bill sort text is looked up with billcount, so billcount must be a valid key or
        ' index of _dicQdFx.
        billRuleData = New BillRuleSetData(detail_id, pub_qdkNo, qdname, "", dw, fbno, Me._dicQdFx(billcount))


    End Sub

    ''' <summary>
    ''' Inserts one public library row whose values are copied from the first row of the bill record
    ''' ds. The statement has no column list, so the twelve values must follow the table's column
    ''' order.
    ''' </summary>
    Private Sub InsertPub_qdk(ByVal pid As Integer, ByVal pubqdno As String, ByVal ds As DataSet, ByVal iscs As Integer, ByVal dw As String, orderid As Integer)
        If ds Is Nothing Then Exit Sub
        Dim sql As String
        Dim infosql As String
        infosql = "insert into pub_qdk" + tableKey + " values(?,?,?,?,?,?,?,?,?,?,?,?)"
        Dim isSuccess As Boolean
        Me.g_db.SqlParameters.Clear()
        Me.g_db.SqlParameters.Add(pid)
        Me.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("qd_id"))
        Me.g_db.SqlParameters.Add(iscs)
        Me.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("zy_no"))
        Me.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("zy_na"))
        Me.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("fb_no"))
        Me.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("fb_na"))
        Me.g_db.SqlParameters.Add(pubqdno)
        Me.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("qd_na"))
        Me.g_db.SqlParameters.Add(dw)
        Me.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("qd_sx"))
        ' orderid is stored plus one, so the callers' 0 is saved as 1.
        Me.g_db.SqlParameters.Add(orderid + 1)
        isSuccess = Me.g_db.ExecSQLPara(infosql, True, "保存公共清单库出错")
    End Sub

    ''' <summary>
    ''' Returns the id of the division named fbName and points the library row pubQdno at it. The
    ''' division is created if missing. A failed lookup query returns -1 without writing anything.
    ''' </summary>
    Private Function UpdateDbFenbu(ByVal fbName As String, ByVal pubQdno As String) As Integer
        Dim fbId As Integer = -1
        Dim infosql As String
        infosql = "select id from pub_fb" + tableKey + " where name =?"
        Me.g_db.SqlParameters.Clear()
        Me.g_db.SqlParameters.Add(fbName)
        Dim ds As DataSet = Nothing
        Dim isSuccess = Me.g_db.QueryInterfacePara(infosql, ds, "查询分部信息出错！")
        If isSuccess Then
            If ds IsNot Nothing AndAlso ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                fbId = ds.Tables(0).Rows(0)("id")
                ' Callers run this before inserting the library row, so for a new code this update
                ' matches no row. The later insert carries fbid as its pid instead.
                infosql = "update pub_qdk" + tableKey + " set pid =? where qd_no =?"
                Me.g_db.SqlParameters.Clear()
                Me.g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("id"))
                Me.g_db.SqlParameters.Add(pubQdno)
                Me.g_db.ExecSQLPara(infosql, True, "更新分部信息出错！")
            Else
                ' A new division id comes from GetMinTableNextID under IsJz, and otherwise from
                ' GetTableNextID with a floor of 1.
                If IsJz Then
                    fbId = GetMinTableNextID("pub_fb" + tableKey + "")
                Else
                    fbId = GetTableNextID("pub_fb" + tableKey + "")
                    If fbId < 1 Then fbId = 1
                End If
                ' The new division's orderid is set equal to its id.
                infosql = "insert into pub_fb" + tableKey + " (id,name,orderid) values(?,?,?)"
                Me.g_db.SqlParameters.Clear()
                Me.g_db.SqlParameters.Add(fbId)
                Me.g_db.SqlParameters.Add(fbName)
                Me.g_db.SqlParameters.Add(fbId)
                Me.g_db.ExecSQLPara(infosql, True, "新增分部信息出错！")

                infosql = "update pub_qdk" + tableKey + " set pid = ? where qd_no = ?"
                Me.g_db.SqlParameters.Clear()
                Me.g_db.SqlParameters.Add(fbId)
                Me.g_db.SqlParameters.Add(pubQdno)
                Me.g_db.ExecSQLPara(infosql, True, "更新清单分部信息出错！")
                ' LoadFenBuData reloads the division data only after a division was added.
                LoadFenBuData()
            End If
        End If
        Return fbId
    End Function

    ''' <summary>
    ''' Same twelve-column insert as the DataSet overload, but the values come from a grid row. The
    ''' specialty and division codes and qd_sx are stored as empty strings, and fb_na takes
    ''' data.fbName.
    ''' </summary>
    Private Sub InsertPub_qdk(ByVal pid As Integer, ByVal pubqdno As String, ByVal qd_id As Integer, data As BillRuleSetData, ByVal iscs As Integer, orderid As Integer)
        Dim sql As String
        Dim infosql As String
        infosql = "insert into pub_qdk" + tableKey + " values(?,?,?,?,?,?,?,?,?,?,?,?)"
        Dim isSuccess As Boolean
        Me.g_db.SqlParameters.Clear()
        Me.g_db.SqlParameters.Add(pid)
        Me.g_db.SqlParameters.Add(qd_id)
        Me.g_db.SqlParameters.Add(iscs)
        Me.g_db.SqlParameters.Add("")
        Me.g_db.SqlParameters.Add("")
        Me.g_db.SqlParameters.Add("")
        Me.g_db.SqlParameters.Add(data.fbName)
        Me.g_db.SqlParameters.Add(pubqdno)
        Me.g_db.SqlParameters.Add(data.qd_name)
        Me.g_db.SqlParameters.Add(data.Unit)
        Me.g_db.SqlParameters.Add("")
        Me.g_db.SqlParameters.Add(orderid + 1)
        isSuccess = Me.g_db.ExecSQLPara(infosql, True, "保存公共清单库出错")
    End Sub

    ''' <summary>
    ''' Adds a template detail row marked "清单" for a bill code. It passes pid -1 and empty count
    ''' fields to Insertsys_zdy_template_detail.
    ''' </summary>
    Public Sub UpdateGrdPudQd(ByVal detailid As Integer, qd_dw As String, ByVal pubqdno As String, qd_na As String, calcrule As String)
        Dim pid As Integer = -1
        Dim isSuccess As Boolean
        Dim sx As String = ""
        Dim ex As String = ""
        Insertsys_zdy_template_detail(detailid, pid, "", pubqdno, qd_na, qd_dw, "清单", sx, ex, calcrule, "")
    End Sub

    ''' <summary>
    ''' Returns the library code to use for pre. A 9-character code gets "001" appended, making 12
    ''' characters, and any other length is used unchanged. isExist is only ever set to True, so
    ''' callers must start it at False.
    ''' </summary>
    Private Function GetPub_qdkNextqdno(ByVal pre As String, ByRef billIndex As Integer, ByRef isExist As Boolean) As String
        Dim ds As DataSet = Nothing
        Dim lastno As String
        Dim strsql As String = ""
        Dim info As String = ""
        Dim temp As String
        Dim billsort As Integer = 0
        If pre.Length = 9 Then
            strsql = "select qd_no,is_cs from pub_qdk" + tableKey + " where qd_no =?"
            Me.g_db.SqlParameters.Clear()
            Me.g_db.SqlParameters.Add(pre + "001")
            ' On a failed query the result is "", and callers go on with that empty code.
            If g_db.QueryInterfacePara(strsql, ds, "查询公共清单库失败！") = False Then
                Return ""
            End If
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                ' billIndex is set from is_cs only when the code is found. Otherwise the caller's
                ' value is kept.
                billIndex = ds.Tables(0).Rows(0).Item(1)
                isExist = True
            End If
            Return pre + "001"
        Else
            strsql = "select qd_no,is_cs from pub_qdk" + tableKey + " where qd_no =?"
            Me.g_db.SqlParameters.Clear()
            Me.g_db.SqlParameters.Add(pre)
            If g_db.QueryInterfacePara(strsql, ds, "查询公共清单库失败！") = False Then
                Return ""
            End If
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                billIndex = ds.Tables(0).Rows(0).Item(1)
                isExist = True
            End If
            Return pre
        End If
    End Function

    ''' <summary>
    ''' Fetches the sys_qdk record for qdid, using jmqdkCol as a cache.
    ''' </summary>
    Private Sub GetSys_qdkReCord(ByVal qdid As Integer, ByRef ds As DataSet)
        ' Only locked records are ever added to jmqdkCol, so an unlocked code is queried again on
        ' every call.
        If jmqdkCol.TryGetValue(qdid, ds) Then
            Exit Sub
        End If
        ds = Nothing
        Dim strsql As String = Nothing
        ' With IsJz the lookup reads sys_qdk_jz: TableNameKey_JZ is "_jz" then (ApplyBillRuleFrm_Load).
        strsql = "select * from sys_qdk" & TableNameKey & TableNameKey_JZ & " where qd_id=?"
        Me.g_db.SqlParameters.Clear()
        Me.g_db.SqlParameters.Add(qdid)
        g_db.QueryInterfacePara(strsql, ds)
        If ds Is Nothing Then   '编码不上传项目文档库，不存在
            Exit Sub
        End If
        ' When the query returns zero or several rows, the DataSet is still handed back. Callers
        ' check only for zero rows and otherwise read row 0.
        If ds.Tables(0).Rows.Count = 1 Then
            Dim islock As Integer = ds.Tables(0).Rows(0).Item("islock")
            If islock = 1 Then
                Dim backupqdno As String = ds.Tables(0).Rows(0).Item("qd_no")
                Dim backupqdname As String = ds.Tables(0).Rows(0).Item("qd_na")
                ' These two assignments write each value back unchanged.
                ds.Tables(0).Rows(0).Item("qd_no") = backupqdno
                ds.Tables(0).Rows(0).Item("qd_na") = backupqdname
                jmqdkCol.Add(qdid, ds)
            End If
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Inserts one row into the template detail table chosen by tableKey. The values are positional
    ''' and follow this order: pid, the literal "0", id, parentid, no, na, dw, CountItem, sx,
    ''' CountSize, calcrule, ex. Note that CountItem is added before sx, unlike the signature.
    ''' </summary>
    Private Sub Insertsys_zdy_template_detail(id As Integer, pid As Integer, parentid As String, no As String, na As String, dw As String, sx As String, CountItem As String, CountSize As String, calcrule As String, ex As String)

        Dim sql As String
        If tableKey = "_AZ" Then
            sql = "insert into sys_zdy_template_detail" + tableKey + " values(?,?,?,?,?,?,?,?,?,?,?,?)"
        Else
            sql = "insert into sys_zdy_template_detail values(?,?,?,?,?,?,?,?,?,?,?,?)"
        End If
        Me.g_db.SqlParameters.Clear()
        Me.g_db.SqlParameters.Add(pid)
        Me.g_db.SqlParameters.Add("0")
        Me.g_db.SqlParameters.Add(id)
        Me.g_db.SqlParameters.Add(parentid)
        Me.g_db.SqlParameters.Add(no)
        Me.g_db.SqlParameters.Add(na)
        Me.g_db.SqlParameters.Add(dw)
        Me.g_db.SqlParameters.Add(CountItem)
        Me.g_db.SqlParameters.Add(sx)
        Me.g_db.SqlParameters.Add(CountSize)
        Me.g_db.SqlParameters.Add(calcrule)
        Me.g_db.SqlParameters.Add(ex)
        Me.g_db.ExecSQLPara(sql, True, "插入实例清单项目表不成功！")
    End Sub

    ''' <summary>
    ''' Writes the unit to both the template detail rows and the library row for qd_no, then
    ''' refreshes the grid.
    ''' </summary>
    Private Sub UpdataDw(ByVal dw As String, ByVal qd_no As String)
        Dim sql As String

        If tableKey = "_AZ" Then
            sql = " Update sys_zdy_template_detail" + tableKey + " SET qd_dw=? WHERE qd_no = ?"
        Else
            sql = " Update sys_zdy_template_detail SET qd_dw=? WHERE qd_no = ?"
        End If
        Me.g_db.SqlParameters.Clear()
        Me.g_db.SqlParameters.Add(dw)
        Me.g_db.SqlParameters.Add(qd_no)
        Me.g_db.ExecSQLPara(sql, True, "更新构件计算项目出错！")

        ' The library table always carries tableKey, while the detail table above is suffixed only
        ' for "_AZ".
        sql = " Update pub_qdk" + tableKey + " SET dw=? WHERE qd_no = ?"
        Me.g_db.SqlParameters.Clear()
        Me.g_db.SqlParameters.Add(dw)
        Me.g_db.SqlParameters.Add(qd_no)
        Me.g_db.ExecSQLPara(sql, True, "更新单位出错！")
        gcBillRule.RefreshDataSource()
    End Sub

    ''' <summary>
    ''' Adds a template detail row for an edited grid row, creating the library row and its division
    ''' when the code is new. It then stores the new detail id and library code on billRuleData. The
    ''' library row is inserted from the grid values, not from the sys_qdk record.
    ''' </summary>
    Private Sub AddDbTemplateDetail_Qd(ByVal billRuleData As BillRuleSetData, Optional ByVal isCopy As Boolean = False)
        Dim jmrecord As DataSet = Nothing
        GetSys_qdkReCord(billRuleData.qd_no, jmrecord)

        Dim isExist As Boolean = False
        Dim billcount As Integer
        Dim pub_qdkNo As String = GetPub_qdkNextqdno(billRuleData.qd_no, billcount, isExist)
        Dim pub_qdk_id As Integer = 1
        ' Without a sys_qdk record, the library row is inserted with qd_id 1.
        If jmrecord Is Nothing OrElse jmrecord.Tables Is Nothing OrElse jmrecord.Tables(0).Rows.Count = 0 Then

        Else
            pub_qdk_id = jmrecord.Tables(0).Rows(0).Item("qd_id")
        End If
        If isExist = False Then
            '插入分布表 和 pub_qdk表
            Dim fbid As Integer = 1
            Dim billsort As Integer = 0 '默认给个分项

            If IsAz = False Then
                ' Values from qd_noDic only fill blanks: fbName when empty, and the sort number
                ' only when the BillSort text is empty. Otherwise the sort number stays 0.
                If qd_noDic.ContainsKey(billRuleData.qd_no) Then
                    Dim element As Xml.XmlElement = qd_noDic(billRuleData.qd_no)
                    If billRuleData.fbName = "" Then
                        billRuleData.fbName = element.GetAttribute("fb")
                    End If
                    If billRuleData.BillSort = "" Then
                        billsort = element.GetAttribute("cs")
                    End If
                End If
                If billRuleData.fbName = "" Then
                    billRuleData.fbName = "一般土建"
                End If
            Else
                ' Unlike the other overload, IsAz also writes a division, defaulting to "电气".
                If billRuleData.fbName = "" Then
                    billRuleData.fbName = "电气"
                End If

            End If
            ' The division may be created here, and the library row is linked to it through fbid.
            fbid = UpdateDbFenbu(billRuleData.fbName, pub_qdkNo) '判断分部是否已新增，未新增则新增后添加到清单库 ,再调用分部加载

            billcount = billsort
            InsertPub_qdk(fbid, pub_qdkNo, pub_qdk_id, billRuleData, billsort, 0)
            AddSys_qd_xmtz2(pub_qdkNo, billRuleData.Character) '新增时，要初始化特征值
        Else
            ' For an existing code, feature values are written again unless the call is a copy.
            If isCopy = False Then
                AddSys_qd_xmtz2(pub_qdkNo, billRuleData.Character) '新增时，要初始化特征值
            End If
        End If
        '插入清单项目构件
        Dim detail_id As Integer
        If tableKey = "_AZ" Then
            detail_id = GetTableNextID("sys_zdy_template_detail" + tableKey + "")
        Else
            detail_id = GetTableNextID("sys_zdy_template_detail")
        End If
        ' The rule text is passed as "", so this detail row starts without a calculation rule.
        UpdateGrdPudQd(detail_id, billRuleData.Unit, pub_qdkNo, billRuleData.qd_name, "")
        billRuleData.id = detail_id
        billRuleData.qd_no = pub_qdkNo
        '这句话是为了不新增清单时，因名称转码导致清单计算规则乱码，估用原规则名称
        Dim Specialty As String
        Dim ElementSort As String
        Dim CalcItem As String
        Dim RuleValue As String
        Dim RuleName As String
        Dim fbName As String
        Dim billSortText As String
        ' Each property is read and then assigned the same value. Any effect can come only from
        ' the BillRuleSetData property setters.
        Specialty = billRuleData.Specialty
        ElementSort = billRuleData.ElementSort
        CalcItem = billRuleData.CalcItem
        RuleValue = billRuleData.RuleValue
        RuleName = billRuleData.RuleName
        fbName = billRuleData.fbName
        billSortText = billRuleData.BillSort
        billRuleData.Specialty = Specialty
        billRuleData.ElementSort = ElementSort
        billRuleData.CalcItem = CalcItem
        billRuleData.RuleValue = RuleValue
        billRuleData.RuleName = RuleName
        billRuleData.fbName = fbName
        billRuleData.BillSort = billSortText
    End Sub

End Class
