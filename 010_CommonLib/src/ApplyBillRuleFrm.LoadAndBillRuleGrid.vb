' Builds the lookup lists for the bill rule form from XML config files and database tables, then
' fills the bill rule grid from a join over template detail, template, bill library and section
' tables. The IsAz and IsJz flags pick the table suffixes ("_AZ" or "_tj", plus "_jz"), the config
' files, and which section id range is used: positive ids normally, negative ids when IsJz is set.
' Load order matters. The specialty and element lookups (dicSpecialtyTypes, dicElementId) and
' dicElementCount must be filled before LoadBillRuleData maps template keys back to
' "specialty:element" pairs and before the grid events build their drop-downs. Grid events then
' rebuild the unit, element and count-item lists for the focused row, and open dialogs whose
' results are written back into the bound BillRuleSetData objects.
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports CommonLib.DBCommon
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList
Imports CommonLib.PubClass
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Partial Public Class ApplyBillRuleFrm
    Inherits System.Windows.Forms.Form

#Region "数据保存和读取"

    Private Sub ApplyBillRuleFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '加载清单表
        Call LoadQingdanCbx()

        ' The feature check column starts hidden. It is shown, together with the name and content
        ' columns, only when the config root sets IsShowUserProperty.
        gccXmtzIsCheck.VisibleIndex = -1
        ' The tableKey suffix chosen here is appended to table names in every later query, so it
        ' must be set before GetLisCalcCount, the section steps, LoadFenBuData and
        ' LoadBillRuleData run.
        If IsAz Then
            tableKey = "_AZ"
            Table_Xmtz = New TableXmtzClass(tableKey, g_db)
            Call LoadPub_cpt_typeAz()
        Else
            tableKey = "_tj"
            Table_Xmtz = New TableXmtzClass(tableKey, g_db)
            Call LoadPub_cpt_type()
        End If

        '将表名赋值到编辑窗体中，用于增删改时连接数据库
        BillRuleSetData.tableKey = tableKey
        ' These are assigned through the class name, so every BillRuleSetData row editor shares
        ' the same lookups and database connection.
        BillRuleSetData._dicQdFx = _dicQdFx
        BillRuleSetData.dicElementId = dicElementId
        BillRuleSetData.IsJz = IsJz
        BillRuleSetData.g_db = g_db

        ' Fills dicElementCount (element id to count item names), which GetCountItems reads
        ' whenever a row is focused or its element changes.
        Call GetLisCalcCount()
        Call LoadCalcItemKey()

        Dim configX As ProjectXmlAndImge.docConfigLib = New ProjectXmlAndImge.docConfigLib()
        Dim xmlPath As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\土建工程特征.xml"
        Dim xmlDoc As Xml.XmlDocument = Nothing
        ' Install mode reads its feature file with loadNewXml, and the other mode reads its file
        ' with loadXml. Only the root's IsShowUserProperty attribute is used from either file.
        If IsAz Then
            xmlPath = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\安装工程特征.xml"
            xmlDoc = configX.loadNewXml(xmlPath)
        Else
            xmlDoc = configX.loadXml(xmlPath)
        End If

        Dim isShowXmtz As Boolean = False
        Dim rootEle As Xml.XmlElement = xmlDoc.SelectSingleNode("root")
        If rootEle IsNot Nothing Then
            If rootEle.HasAttribute("IsShowUserProperty") Then
                Dim isShow As String = rootEle.GetAttribute("IsShowUserProperty")
                ' Only the exact text "1" turns the feature columns on. Any other value, or a
                ' missing attribute, leaves them hidden.
                If isShow IsNot Nothing AndAlso isShow = "1" Then
                    isShowXmtz = True
                End If
            End If
        End If

        If isShowXmtz = True Then
            Me.btnXmtzCall.Visible = True
            Me.gccXmtzName.VisibleIndex = 0
            Me.gccXmtzNr.VisibleIndex = 1
            Me.gccXmtzIsCheck.VisibleIndex = 2
        End If

        IsOpen = True
        TableNameKey = ""
        ' TableNameKey and TableNameKey_JZ are joined in FocusedRowChanged to pick the sys_qdk
        ' table that supplies units.
        If IsJz Then
            TableNameKey_JZ = "_jz"
        End If

        '后台计算时阻止普通的计算窗体打开
        CheckBillRulefrm.IsOpen = False

        ' Maps each bill number to its first XML element. A later element with the same qd_no is
        ' ignored.
        qd_noDic = New Dictionary(Of String, Xml.XmlElement)

        '2022-3-15改为此处不再获取分部分项，改为获取清单定额文件中的分部分项
        If IsAz = False Then
            ' In non-install mode, section names come from qdkFbfx.xml, and any name not yet in
            ' the pub_fb table is inserted before the section list is loaded.
            Dim QdFbFxxmlPath As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\qdkFbfx.xml"
            Dim qdkXml As Xml.XmlDocument = configX.loadXml(QdFbFxxmlPath)
            ' If qdkFbfx.xml cannot be loaded, the section steps below are skipped, and the
            ' section list, settings and rule grid are still loaded.
            If qdkXml IsNot Nothing Then

            Dim qdFileNameList As New List(Of String)
            Dim rootNode1 As Xml.XmlNode = qdkXml.SelectSingleNode("root")
            Dim qdiglc As New Collection()
            Dim fbList As New HashSet(Of String) '使用一个Hashset将集合中不重复的分部与分项加入列表

            ' Each child carries jz, qd_no and fb attributes. With IsJz False, an element with
            ' jz="1" adds neither its section nor its bill number.
            For Each c As Xml.XmlElement In rootNode1.ChildNodes
                Dim jz As String = c.GetAttribute("jz")
                If Not IsJz = True AndAlso jz = "1" Then
                    Continue For
                End If

                Dim qd_no As String = c.GetAttribute("qd_no")
                Dim qdfb As String = c.GetAttribute("fb")

                ' The set collects each section name once, so each name gets at most one database
                ' lookup and insert below.
                If Not fbList.Contains(qdfb) Then
                    fbList.Add(qdfb)
                End If

                '加入到字典中
                If Not qd_noDic.ContainsKey(qd_no) Then
                    qd_noDic.Add(qd_no, c)
                End If
            Next

            Dim sql As String

            '建分部的列表信息集合
            For Each qd_fb As String In fbList
                '查询分部表并插入分部信息
                sql = "select id from pub_fb" + tableKey + " where name =?"
                ' In IsJz mode only negative-id rows count as existing, so a same-named
                ' positive-id section does not stop a negative-id copy from being inserted.
                If IsJz Then
                    sql = "select id from pub_fb" + tableKey + " where name =? and id<0"
                End If
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(qd_fb)

                Dim _ds_fb As DataSet = Nothing

                If g_db.QueryInterfacePara(sql, _ds_fb, "查询分部信息出错！") Then
                    ' A row is inserted only when the query succeeds and returns no rows. A failed
                    ' query leaves that section alone.
                    If _ds_fb IsNot Nothing AndAlso _ds_fb.Tables.Count > 0 AndAlso _ds_fb.Tables(0).Rows.Count = 0 Then
                        '建分部表数据 
                        Dim max_id As Integer = GetTableNextID("pub_fb" + tableKey + "")
                        If max_id < 1 Then max_id = 1
                        If IsJz Then
                            max_id = GetMinTableNextID("pub_fb" + tableKey + "")
                        End If

                        sql = "insert into pub_fb" + tableKey + " (id,name,orderid) values(?,?,?)"

                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(max_id)
                        g_db.SqlParameters.Add(qd_fb)
                        ' The same number is used for orderid, so new sections sort in the order
                        ' they were created.
                        g_db.SqlParameters.Add(max_id)

                        g_db.ExecSQLPara(sql, True, "新增分部信息出错！", CommandType.Text)
                    End If
                End If
            Next
            End If
        End If

        ' Runs after the inserts above, so the section drop-down includes newly added names. The
        ' grid rows are loaded last, after the lookups they depend on are ready.
        LoadFenBuData()
        ReadXmlSettingToDIC()
        LoadBillRuleData()

    End Sub

    ''' <summary>
    ''' The dialog opens only for rows that already have a non-empty add string. Adddlg receives the
    ''' row id, and RefreshAddStrData reloads the row once the modal dialog closes.
    ''' </summary>
    Private Sub gvwBillRule_RowCellClick(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles gvwBillRule.RowCellClick
        If e.Column.FieldName.Equals("Addparam") = True Then
            Dim billRuleData As BillRuleSetData = gvwBillRule.GetFocusedRow
            Dim addstr As String = billRuleData.Addparam
            If Not addstr = "" Then
                Dim countItem As String = billRuleData.CalcItem
                Dim id As Integer = billRuleData.id
                Dim frm As New Adddlg
                frm.IsSys = 2
                frm.qddeid = id
                frm.Owner = Me
                frm.ShowDialog(Me)
                Me.RefreshAddStrData(billRuleData)
            End If
        End If
    End Sub

    Private Sub gvwBillRule_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles gvwBillRule.CustomDrawCell
    End Sub

    ''' <summary>
    ''' A Specialty edit rebuilds the element drop-down, and an ElementSort edit rebuilds the
    ''' count-item drop-down. The values already stored in the row are not changed here.
    ''' </summary>
    Private Sub gvwBillRule_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles gvwBillRule.CellValueChanged
        Dim bRuleData As BillRuleSetData = gvwBillRule.GetFocusedRow
        If bRuleData IsNot Nothing Then
            Select Case e.Column.FieldName
                Case "Specialty"
                    Call GetElementItems(bRuleData)
                Case "ElementSort"
                    Call GetCountItems(bRuleData)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Clears the feature grid first, so a row with no features never shows the previous row's
    ''' features. The unit list, features and drop-downs are then rebuilt for the newly focused row.
    ''' </summary>
    Private Sub gvwBillRule_FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs) Handles gvwBillRule.FocusedRowChanged
        gcXmtz.DataSource = Nothing
        Dim bRuleData As BillRuleSetData = gvwBillRule.GetFocusedRow
        If bRuleData IsNot Nothing Then
            ricboUnit.BeginUpdate()
            ricboUnit.Items.Clear()
            Dim sql As String
            Dim _ds As DataSet = Nothing
            Dim qd_no As String = bRuleData.qd_no
            sql = "select * from sys_qdk" + TableNameKey + TableNameKey_JZ + " where qd_no=?"
            g_db.SqlParameters.Clear()
            ' The library row is found by the bill number minus its last three characters. For
            ' example, "010101001001" is looked up as "010101001".
            g_db.SqlParameters.Add(bRuleData.qd_no.Substring(0, bRuleData.qd_no.Length - 3))
            g_db.QueryInterfacePara(sql, _ds, "")
            If _ds.Tables(0).Rows.Count > 0 Then
                Dim dw As String = _ds.Tables(0).Rows(0).Item("dw")
                Dim u_dw As String = ""

                ' The unit text is split only on "|". "m3|m2" gives two items, while "m3/m2" stays
                ' as one item. Text with none of the four marks is added whole.
                If dw.Contains("/") Or dw.Contains("、") Or dw.Contains("(") Or dw.Contains("|") Then
                    Dim spString() As String = CType(Nothing, String())
                    If u_dw.Contains("|") Then

                    End If
                    spString = dw.Split("|")
                    For i As Integer = 0 To spString.Count - 1
                        ricboUnit.Items.Add(spString(i).ToString)
                    Next
                Else
                    ricboUnit.Items.Add(dw.ToString)
                End If


            End If
            ricboUnit.EndUpdate()

            ' Loads the features for the row's bill number, then refills the element and count
            ' lists to match its specialty and element.
            Call LoadSys_qd_xmtz2(bRuleData.qd_no)
            Call GetElementItems(bRuleData)
            Call GetCountItems(bRuleData)
        End If
    End Sub

    ''' <summary>
    ''' A rule needs both an element type and a rule name. Install mode passes the element id from
    ''' dicElementId as ClassName, and other modes pass the element name itself.
    ''' </summary>
    Private Sub ribtnRule_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ribtnRule.ButtonClick
        Dim billRuleData As BillRuleSetData = gvwBillRule.GetFocusedRow
        If billRuleData Is Nothing Then Exit Sub
        If String.IsNullOrEmpty(billRuleData.ElementSort) OrElse String.IsNullOrEmpty(billRuleData.RuleName) Then
            MsgBox("请先选择构件类型和规则名称!", , "提示")
            Exit Sub
        End If

        Dim frm As New RuleSetFrm
        frm.RuleValue = billRuleData.RuleValue
        If IsAz Then
            frm.ClassName = dicElementId(billRuleData.Specialty + ":" + billRuleData.ElementSort)
        Else
            frm.ClassName = billRuleData.ElementSort
        End If
        frm.componentNma = billRuleData.ElementSort
        frm.systemName = billRuleData.Specialty
        frm.propertyData = allTextProperty
        frm.IsAz = IsAz
        frm.g_db = g_db
        frm.IsJz = IsJz
        If frm.ShowDialog() = DialogResult.OK Then
            Dim str As String = ""
            Dim ProDic As List(Of ProperDataClass) = frm.OkDic
            Dim ProStr As String = ""
            ' Each property is written as "∑name∈calc∈value", and the outer ∑ marks are trimmed
            ' afterward. For example, properties (A, >, 1) and (B, =, 2) give "A∈>∈1∑B∈=∈2".
            For Each pro As ProperDataClass In ProDic
                ProStr = ProStr + "∑" + pro.ProperName + "∈" + pro.Calc + "∈" + pro.Value
            Next
            ProStr = ProStr.TrimEnd("∑")
            ProStr = ProStr.TrimStart("∑")
            billRuleData.RuleValue = ProStr
            ProStr = ProStr.Replace("∑", " 且 ")
            ' The editor is closed before refreshing, so the grid shows the new RuleValue instead
            ' of a stale cell editor.
            gvwBillRule.CloseEditor()
            gvwBillRule.RefreshData()
        End If
    End Sub

    ''' <summary>
    ''' A blank first item lets the user clear the element. A specialty missing from
    ''' dicSpecialtyTypes leaves only the blank item.
    ''' </summary>
    Private Sub GetElementItems(ByVal billRuleData As BillRuleSetData)
        ricboElement.BeginUpdate()
        ricboElement.Items.Clear()
        ricboElement.Items.Add("")
        If Not String.IsNullOrEmpty(billRuleData.Specialty) Then
            Dim pubketList As List(Of String)
            If dicSpecialtyTypes.TryGetValue(billRuleData.Specialty, pubketList) Then
                ricboElement.Items.AddRange(pubketList)
            End If
        End If
        ricboElement.EndUpdate()
    End Sub

    ''' <summary>
    ''' Starts with a blank item. The list is filled from dicElementCount, using the element id
    ''' found through dicElementId for the row's "specialty:element" pair.
    ''' </summary>
    Private Sub GetCountItems(ByVal billRuleData As BillRuleSetData)
        ricboCountItem.BeginUpdate()
        ricboCountItem.Items.Clear()
        ricboCountItem.Items.Add("")
        If Not String.IsNullOrEmpty(billRuleData.ElementSort) Then
            ' The specialty and element pair must exist in dicElementId. An id without entries in
            ' dicElementCount adds no count items.
            Dim elementId As String = dicElementId(billRuleData.Specialty + ":" + billRuleData.ElementSort)
            If dicElementCount.ContainsKey(elementId) Then
                For Each str As String In dicElementCount(elementId)
                    ricboCountItem.Items.Add(str)
                Next
            End If
        End If
        ricboCountItem.EndUpdate()
    End Sub

    ''' <summary>
    ''' Seeds the install section table with three fixed sections, giving each the same id and
    ''' orderid of 1, 2 and 3. LoadFenBuData calls it only when that table returns no rows.
    ''' </summary>
    Private Sub addFenBuData_Az()
        Dim sql As String
        Dim fbNames As New List(Of String) From {"电气", "水暖", "通风空调"}
        Dim id As Integer = 1
        For Each fbName As String In fbNames
            sql = "insert into pub_fb" + tableKey + " (id,name,orderid) values(" + CStr(id) + ",'" + fbName + "'," + CStr(id) + ")"
            g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            id = id + 1
        Next
    End Sub

    ''' <summary>
    ''' Negative ids are handed out downward, so a minimum of -3 gives -4. A failed query, no rows,
    ''' or a null minimum (no negative ids yet) all give -1.
    ''' </summary>
    Public Function GetMinTableNextID(ByVal tableName As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String = "select min(id) from " + tableName + " where id<0"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "获取下一个id出错") Then
            Return -1
        ElseIf ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return -1
        Else
            Dim value As Object = ds.Tables(0).Rows(0)(0)
            If Convert.IsDBNull(value) Then
                ds.Dispose()
                ds = Nothing
                Return -1
            Else
                Dim nextId As Integer = CInt(value) - 1
                If nextId > 0 Then nextId = -1
                ds.Dispose()
                ds = Nothing
                Return nextId
            End If
        End If
    End Function

    ''' <summary>
    ''' Gives max(id)+1, or 1 when the table is empty and max is null. A failed query returns 0,
    ''' which callers must raise to a valid id themselves.
    ''' </summary>
    Public Function GetTableNextID(ByVal tableName As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String = "select max(id) from " + tableName
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "获取下一个id出错") Then
            Return 0
        ElseIf ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return 1
        Else
            Dim value As Object = ds.Tables(0).Rows(0)(0)
            If Convert.IsDBNull(value) Then
                ds.Dispose()
                ds = Nothing
                Return 1
            Else
                Dim nextId As Integer = CInt(value) + 1
                ds.Dispose()
                ds = Nothing
                Return nextId
            End If
        End If
    End Function

    ''' <summary>
    ''' Collects the text of each specialty from the install config. Any exception is swallowed, so
    ''' a partial or empty list can come back, and an empty list makes LoadPub_cpt_typeAz stop
    ''' before building the tree.
    ''' </summary>
    Private Function GetAzXmlTypeData(ByVal azXmlConfig As RaldaZa.Az3D.Base.AzXmlConfig3D) As ArrayList
        Dim typeList As New ArrayList
        Try
            For Each item As RaldaZa.Az3D.Base.SpecialtyItem In azXmlConfig.SpecialtysByCptTypeList
                typeList.Add(item.ToString)
            Next
        Catch ex As Exception
        End Try
        Return typeList
    End Function

    ''' <summary>
    ''' Returns the Name attribute of each child of root in ComponentType.xml. Errors are swallowed
    ''' and leave whatever names were already collected.
    ''' </summary>
    Private Function GetXmlTypeData() As ArrayList
        Dim typeList As New ArrayList
        Dim xmlDoc As New Xml.XmlDocument
        Dim xmlPath As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\ComponentType.xml"
        Try
            Dim configX As New ProjectXmlAndImge.docConfigLib
            xmlDoc = configX.loadXml(xmlPath)
            Dim rootNode As Xml.XmlNode = xmlDoc.SelectSingleNode("//root")
            For Each node As Xml.XmlElement In rootNode.ChildNodes
                typeList.Add(node.GetAttribute("Name"))
            Next
        Catch ex As Exception
        End Try
        Return typeList
    End Function

    ''' <summary>
    ''' Install mode reads suffixed template tables, while other modes read the unsuffixed template
    ''' tables but still join suffixed library and section tables. The left joins keep detail rows
    ''' that have no template, bill or section. A failed query or an empty result leaves the grid
    ''' unbound.
    ''' </summary>
    Private Sub LoadBillRuleData()
        Dim sql As String = ""
        Dim ds As DataSet = Nothing
        If tableKey = "_AZ" Then
            sql = "select a.pid,a.id,a.qd_no,qd_name,qd_dw,countitem,addstr,b.pid as keyId,b.name,ruleValue,is_cs,d.name as fbName from sys_zdy_template_detail" + tableKey + " as a " + vbCrLf +
                "        left join pub_calc_template" + tableKey + "  as b on a.pid = b.id " + vbCrLf +
                "        left join pub_qdk" + tableKey + " as c on a.qd_no = c.qd_no " + vbCrLf +
                "        left join pub_fb" + tableKey + " as d on c.pid = d.id"
        Else
            sql = "select a.pid,a.id,a.qd_no,qd_name,qd_dw,countitem,addstr,b.pid as keyId,b.name,ruleValue,is_cs,d.name as fbName from sys_zdy_template_detail as a " + vbCrLf +
                "        left join pub_calc_template  as b on a.pid = b.id " + vbCrLf +
                "        left join pub_qdk" + tableKey + " as c on a.qd_no = c.qd_no " + vbCrLf +
                "        left join pub_fb" + tableKey + " as d on c.pid = d.id"
        End If
        If Not g_db.QueryInterfacePara(sql, ds, "查询分部表不成功！") OrElse ds.Tables(0).Rows.Count = 0 Then Return

        For Each row As DataRow In ds.Tables(0).Rows
            If row("id") Is Nothing Then Continue For
            Dim id As Integer = CInt(row("id"))
            Dim qd_no As Object = row("qd_no")
            Dim qd_name As Object = row("qd_name")
            Dim qd_character As String = GetCharacter(CStr(qd_no))
            Dim qd_dw As Object = row("qd_dw")
            Dim specialty As String = ""
            Dim elementSort As String = ""
            Dim countItem As String = ""
            Dim addStr As String = ""
            Dim ruleName As String = ""
            Dim ruleValue As String = ""
            Dim fbName As String = ""
            Dim qdFx As String = ""
            ' A null is_cs converts to an empty string, so such rows are dropped from the grid.
            If String.IsNullOrEmpty(row("is_cs").ToString) Then
                Continue For
            End If
            ' is_cs is mapped to its item type text through _dicQdFx. Values not in the dictionary
            ' leave qdFx blank.
            If _dicQdFx.ContainsKey(CInt(row("is_cs"))) Then qdFx = _dicQdFx(CInt(row("is_cs")))
            If Not IsDBNull(row("fbName")) Then fbName = CStr(row("fbName"))
            Dim billRuleData As BillRuleSetData
            If Not IsDBNull(row("keyId")) AndAlso row("keyId") IsNot Nothing AndAlso Not String.IsNullOrEmpty(CStr(row("keyId"))) Then
                ' This is a reverse lookup: it finds the first dicElementId entry whose id equals
                ' keyId and splits its "specialty:element" key. For example, key "A:B" gives
                ' specialty A and element B. With no match, the row shows no specialty, element or
                ' rule.
                Dim elementList As List(Of KeyValuePair(Of String, String)) = dicElementId.Where(Function(kv) kv.Value = row("keyId").ToString).ToList()
                If elementList.Count <> 0 Then
                    Dim keys() As String = elementList(0).Key.Split(":"c)
                    specialty = keys(0)
                    elementSort = keys(1)
                    ' Count item and add string are kept only when both key parts are non-empty.
                    ' The rule name and value are kept whenever a match is found.
                    If Not (String.IsNullOrEmpty(specialty) OrElse String.IsNullOrEmpty(elementSort)) Then
                        countItem = CStr(row("countitem"))
                        addStr = CStr(row("addstr"))
                    End If
                    ruleName = CStr(row("name"))
                    ruleValue = CStr(row("ruleValue"))
                End If
            End If
            billRuleData = New BillRuleSetData(id, CStr(qd_no), CStr(qd_name), qd_character, CStr(qd_dw), specialty, elementSort, countItem, addStr, ruleName, ruleValue, fbName, qdFx)
            lisBillRuleData.Add(billRuleData)
        Next
        gcBillRule.DataSource = lisBillRuleData
        gcBillRule.RefreshDataSource()
    End Sub

    ''' <summary>
    ''' Lists positive-id sections normally and negative-id sections under IsJz. An empty install
    ''' table is seeded and re-queried. A failed first query leaves the drop-down unchanged.
    ''' </summary>
    Private Sub LoadFenBuData()
        Dim sql As String
        Dim ds As DataSet = Nothing
        sql = "select name from pub_fb" + tableKey + " where id>0"
        If IsJz Then sql = "select name from pub_fb" + tableKey + " where id<0"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询分部表不成功！") Then Return
        If ds.Tables(0).Rows.Count = 0 AndAlso tableKey = "_AZ" Then
            Call addFenBuData_Az()
            sql = "select name from pub_fb" + tableKey + " where id>0"
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(sql, ds, "查询分部表不成功！")
        End If
        ricboFb.Items.Clear()
        For Each row As DataRow In ds.Tables(0).Rows
            ricboFb.Items.Add(row(0).ToString)
        Next
    End Sub

    ''' <summary>
    ''' Specialties come from ComponentType.xml plus a fixed extra name. IsJz replaces the whole
    ''' list with eight fixed names. Each name becomes a tree node, a Specialtys entry and a
    ''' drop-down item.
    ''' </summary>
    Private Sub LoadPub_cpt_type()
        Dim typeList As ArrayList = GetXmlTypeData()
        typeList.Add("钢筋")
        If IsJz Then
            typeList = New ArrayList
            typeList.Add("电器")
            typeList.Add("家具")
            typeList.Add("窗帘")
            typeList.Add("智能门锁")
            typeList.Add("标识")
            typeList.Add("智能水电表")
            typeList.Add("整体卫浴")
            typeList.Add("灭火器")
        End If
        If typeList Is Nothing OrElse typeList.Count = 0 Then Return
        tvElement.Nodes.Clear()
        ricboSpecialty.Items.Clear()
        ricboSpecialty.Items.Add("")
        Dim rootNode As TreeNode = tvElement.Nodes.Add("全部构件")
        For Each className As String In typeList
            Call TVClass_Load(className, rootNode)
            Specialtys.Add(className)
            ricboSpecialty.Items.Add(className)
        Next
    End Sub

    ''' <summary>
    ''' Adds the class node and an empty element list before querying, so a failed query still
    ''' leaves both in place. Each returned row adds a child node keyed by id, an entry in
    ''' dicElementId mapping "class:typename" to the id, and the type name in dicSpecialtyTypes.
    ''' </summary>
    Private Sub TVClass_Load(ByVal ClassName As String, ByRef parentNode As TreeNode)
        Dim classNode As TreeNode = parentNode.Nodes.Add(ClassName)
        dicSpecialtyTypes.Add(ClassName, New List(Of String))
        Dim sql As String = PubClass.SelectPub_cpt_classSql
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ClassName)
        If Not g_db.QueryInterfacePara(sql, ds, "查询构件类型表不成功！") Then Return
        For Each row As DataRow In ds.Tables(0).Rows
            classNode.Nodes.Add(row("id").ToString, row("typename").ToString)
            dicElementId.Add(ClassName + ":" + row("typename").ToString, row("id").ToString)
            dicSpecialtyTypes(ClassName).Add(row("typename").ToString)
        Next
    End Sub

    ''' <summary>
    ''' Reads the install property config through PeltaTia.XmlHelp.GetDecryptContent and builds the
    ''' specialty list from AzXmlConfig3D. Each specialty is added to the drop-down and to
    ''' Specialtys, and is then loaded into the tree by AzTVClass_Load.
    ''' </summary>
    Private Sub LoadPub_cpt_typeAz()
        tvElement.Nodes.Clear()
        Dim xmlPath As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\晨曦安装属性设置new.xml"
        Dim xmlDoc As Xml.XmlDocument = PeltaTia.XmlHelp.GetDecryptContent(xmlPath)
        Dim azXmlConfig As New RaldaZa.Az3D.Base.AzXmlConfig3D(xmlDoc)
        Dim typeList As ArrayList = GetAzXmlTypeData(azXmlConfig)
        If typeList Is Nothing OrElse typeList.Count = 0 Then Return
        ricboSpecialty.Items.Clear()
        ricboSpecialty.Items.Add("")
        Dim index As Integer = 0
        Dim rootNode As TreeNode = tvElement.Nodes.Add("全部构件")
        For Each specialty As String In typeList
            ricboSpecialty.Items.Add(specialty)
            Specialtys.Add(specialty)
            Call AzTVClass_Load(specialty, azXmlConfig, rootNode)
            index = index + 1
        Next
    End Sub

    ''' <summary>
    ''' Groups count item names by the pid in the first column. For example, rows (7,"a"), (7,"b")
    ''' and (8,"c") give "7" → [a, b] and "8" → [c]. Rows with an empty pid are skipped.
    ''' </summary>
    Private Sub GetLisCalcCount()
        Dim sql As String = ""
        If tableKey = "_AZ" Then
            sql = "select pid,name from pub_cpt_count" + tableKey + ""
        Else
            sql = "select pid,name from pub_cpt_count"
        End If
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        For Each row As DataRow In ds.Tables(0).Rows
            If row(0) Is Nothing OrElse String.IsNullOrEmpty(CStr(row(0))) Then
                Continue For
            End If
            If dicElementCount.ContainsKey(row(0).ToString) Then
                dicElementCount(row(0).ToString).Add(row(1).ToString)
            Else
                Dim countList As New List(Of String)
                countList.Add(row(1).ToString)
                dicElementCount.Add(row(0).ToString, countList)
            End If
        Next
    End Sub

#End Region


End Class
