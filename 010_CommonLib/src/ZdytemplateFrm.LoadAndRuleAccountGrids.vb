' Sets up the custom template form when it loads. It fills the bill-item combo box and picks the
' table-name suffixes. It builds the component-type tree from the installation config when IsAz is
' set, and from ComponentType.xml plus the database otherwise. It reads the feature XML to decide
' whether user-defined features are shown, and outside installation mode it adds to the division
' (pub_fb) table any division names from qdkFbfx.xml that it does not yet hold. The tree has
' category nodes at level 0 and type nodes at level 1. Focusing a type node loads its rules into
' GridControlRule and its count items into cbxCountItem. Table names are built by joining
' tableKey1 and tableKey, and home-decoration (IsJz) divisions use negative ids while other
' divisions use positive ids.
Imports System.IO
Imports System.String
Imports System.Xml
Imports RaldaZa.Az3D.Base
Imports CommonLib.PubClass
Imports System.Windows.Forms
Imports PeltaTia
Imports SqlDB
Imports BaseControlLib
Imports ProjectXmlAndImge

Partial Public Class ZdytemplateFrm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Load order matters: the suffix fields set here feed every later query, and the division
    ''' seeding must finish before LoadFenBuData fills cbxFenBu.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LoadQingdanCbx()
        ' The check column stays hidden unless the feature XML sets IsShowUserProperty to "1", in
        ' which case it is moved to index 2 below.
        gccXmtzIsCheck.VisibleIndex = -1

        ' The installation branch sets only tableKey to "_AZ" and builds the tree from the
        ' installation config; the other branch sets only tableKey1 to "_tj" and builds it from
        ' ComponentType.xml.
        If IsAz Then
            tableKey = "_AZ"
            btnImportExcel.Visible = False
            Table_Xmtz = New TableXmtzClass(tableKey1 & tableKey, g_db)
            LoadPub_cpt_typeAz()
        Else
            tableKey1 = "_tj"
            btnImportExcel.Visible = True
            Table_Xmtz = New TableXmtzClass(tableKey1 & tableKey, g_db)
            LoadPub_cpt_type()

        End If

            gvAccount.RefreshData()

        Dim doc As New ProjectXmlAndImge.docConfigLib
        ' The civil-works feature file is the default path; installation mode swaps in its own
        ' file and reads it with loadNewXml instead of loadXml.
        Dim SpecialCustomizePartPath = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & "\PropertyConfig\土建工程特征.xml"
        Dim xmldoc As XmlDocument = Nothing

        If IsAz Then

            SpecialCustomizePartPath = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & "\PropertyConfig\安装工程特征.xml"
            xmldoc = doc.loadNewXml(SpecialCustomizePartPath)
        Else
            xmldoc = doc.loadXml(SpecialCustomizePartPath)
        End If

        Dim IsShowUserProp As Boolean = False '是否显示用户自定义工程特征
        ' If the document failed to load, the null-conditional makes xmlRoot Nothing, so
        ' IsShowUserProp stays False and the extra buttons remain hidden.
        Dim xmlRoot As XmlElement = xmldoc?.SelectSingleNode("root")
        If xmlRoot IsNot Nothing Then
            If xmlRoot.HasAttribute("IsShowUserProperty") Then
                If xmlRoot.GetAttribute("IsShowUserProperty") IsNot Nothing Then
                    ' Only the exact string "1" turns the feature on; any other value, including
                    ' "true", leaves it off.
                    If xmlRoot.GetAttribute("IsShowUserProperty") = "1" Then
                        IsShowUserProp = True
                    End If
                End If
            End If

        End If
        If IsShowUserProp Then
            btnXmtzCall.Visible = True
            btnXmtzCopy.Visible = True
            gccXmtzIsCheck.VisibleIndex = 2
        Else

        End If

        IsOpen = True
        Me.TableNameKey = ""
        ' TableNameKey_JZ is only ever set here, and only in home-decoration mode; it is not
        ' cleared otherwise.
        If IsJz = True Then
            TableNameKey_JZ = "_jz"
        End If

        BillNavigateFrm.IsOpen = False
        CheckBillRulefrm.IsOpen = False

        ControlHelper.AppearanceSetting.SetTreeListAppearance(Me.treeCxTypes)
        ControlHelper.AppearanceSetting.SetTreeListAppearance(Me.TreeList1)
        Me.TreeList1.OptionsView.ShowCheckBoxes = False
        Me.treeCxTypes.OptionsView.ShowCheckBoxes = False

        ' qd_noDic is rebuilt on each load but is filled only outside installation mode, from
        ' qdkFbfx.xml, keyed by qd_no.
        qd_noDic = New Dictionary(Of String, XmlElement)

        If Not IsAz Then
            Dim qdkFbfxPath = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & "\PropertyConfig\qdkFbfx.xml"
            Dim qdkFbfxXmlDoc = doc.loadXml(qdkFbfxPath)
            ' A missing qdkFbfx.xml returns before LoadFenBuData, so cbxFenBu is left unfilled for
            ' this load.
            If qdkFbfxXmlDoc Is Nothing Then
                Exit Sub
            End If
            Dim fbList = New List(Of String)
            Dim xmlRoot2 = qdkFbfxXmlDoc.SelectSingleNode("root")
            Dim fbNames As New Collection
            Dim hash As New HashSet(Of String)

            For Each xmlChild As XmlElement In xmlRoot2.ChildNodes

                ''判断是国标还是家装定额
                ''0不是家装，1是家装
                Dim isJz_str = xmlChild.GetAttribute("jz")
                ' Entries marked jz="1" are kept only in home-decoration mode; entries with jz="0"
                ' or no jz attribute are kept in both modes.
                If Not Me.IsJz AndAlso isJz_str = "1" Then
                    Continue For
                End If
                Dim qd_no = xmlChild.GetAttribute("qd_no")
                Dim FbName = xmlChild.GetAttribute("fb")

                ' The set keeps each division name once, so the existence check and insert below
                ' run once per distinct name.
                If Not hash.Contains(FbName) Then
                    hash.Add(FbName)
                End If
                ' When qd_no repeats, the first element read is kept and later ones are ignored.
                If Not qd_noDic.ContainsKey(qd_no) Then
                    qd_noDic.Add(qd_no, xmlChild)
                End If
            Next
            ' In home-decoration mode only negative-id rows count as existing, so a name present
            ' only with a positive id gets a second, negative-id row.
            For Each FbName_ As String In hash
                Dim sql As String = "select id from pub_fb" & tableKey1 & Me.tableKey & " where name =?"
                If Me.IsJz Then
                    sql = "select id from pub_fb" & tableKey1 & Me.tableKey & " where name =? and id<0"
                End If
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(FbName_, Nothing, Nothing, Nothing)
                Dim ds As DataSet = Nothing

                If g_db.QueryInterfacePara(sql, ds, "查询分部信息出错！") Then
                    ' A row is inserted only when the query succeeded and found nothing; a failed
                    ' query skips that name silently.
                    If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count = 0 Then
                        ' The normal id is max+1, for example max 7 gives 8. An empty table gives
                        ' 1, and a failed query returns 0, which is raised to 1. In
                        ' home-decoration mode the id is replaced by the next negative one, and
                        ' orderid is always set equal to id.
                        Dim id = GetTableNextID("pub_fb" & tableKey1 & tableKey & "")
                        If id < 1 Then
                            id = 1
                        End If
                        If Me.IsJz Then
                            id = GetMinTableNextID("pub_fb" & tableKey1 & Me.tableKey & "")
                        End If
                        sql = "insert into pub_fb" & tableKey1 & Me.tableKey & " (id,name,orderid) values(?,?,?)"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
                        g_db.SqlParameters.Add(FbName_, Nothing, Nothing, Nothing)
                        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
                        g_db.ExecSQLPara(sql, True, "新增分部信息出错！", CommandType.Text)
                    End If
                End If
            Next



        Else

        End If
        LoadFenBuData()
        Me.TableNameKey = ""
    End Sub

    ''' <summary>
    ''' Returns one below the smallest negative id, for example a minimum of -5 gives -6. It returns
    ''' -1 when the query fails, returns no row, or finds no negative id, so the result is never
    ''' positive.
    ''' </summary>
    Public Function GetMinTableNextID(tableName As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sql_max As String = "select min(id) from " & tableName & " where id<0"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql_max, ds, "获取下一个id出错") = False Then
            Return -1
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return -1
        Else
            Dim id As Object = ds.Tables(0).Rows(0)(0)
            If Convert.IsDBNull(id) Then
                ds.Dispose()
                ds = Nothing
                Return -1
            Else
                Dim id_temp = CInt(id) - 1
                If id_temp > 0 Then
                    id_temp = -1
                End If
                ds.Dispose()
                ds = Nothing
                Return id_temp
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the decoration item names from a file whose root element is "Root", with a capital R
    ''' unlike the other config files. It adds each matching Value to both _dicQdFx and cbxQingdan.
    ''' Every child needs numeric isjz and Id attributes for CInt to succeed.
    ''' </summary>
    Private Sub LoadQingdanCbx()
        Dim QdkFbfxXml As docConfigLib = New docConfigLib()
        Dim XmlFilePath As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\家装分部分项名称.xml"  '文件的路径
        Dim xmldoc As XmlDocument = QdkFbfxXml.loadXml(XmlFilePath)
        If xmldoc Is Nothing Then

            Return
        End If
        Dim xmlRoot As XmlNode
        xmlRoot = xmldoc.SelectSingleNode("Root")

        For Each element_child As XmlElement In xmlRoot.ChildNodes

            Dim isJzValue As Integer = CInt(element_child.GetAttribute("isjz"))
            ' AndAlso binds tighter than OrElse, so this reads as (IsJz and isjz=1) or (not IsJz
            ' and isjz=0).
            If Me.IsJz AndAlso isJzValue = 1 OrElse (Not Me.IsJz AndAlso isJzValue = 0) Then

                Dim Id As Integer = CInt(element_child.GetAttribute("Id"))
                ' When an Id repeats, the first Value is kept, so the dictionary and the combo box
                ' stay in step.
                If Not _dicQdFx.ContainsKey(Id) Then
                    Dim Value As String = element_child.GetAttribute("Value")
                    _dicQdFx.Add(Id, Value)
                    Me.cbxQingdan.Items.Add(Value)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Returns max(id)+1, or 1 for an empty table or a null max. It returns 0 on query failure,
    ''' which callers must treat as invalid, as Form1_Load does by raising it to 1.
    ''' </summary>
    Public Function GetTableNextID(ByVal tableName As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sql_max As String = "select max(id) from " & tableName
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql_max, ds, "获取下一个id出错") = False Then
            Return 0
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return 1
        Else
            Dim id As Object = ds.Tables(0).Rows(0)(0)
            If Convert.IsDBNull(id) Then
                ds.Dispose()
                ds = Nothing
                Return 1
            Else
                Dim id_temp = CInt(id) + 1
                ds.Dispose()
                ds = Nothing
                Return id_temp
            End If
        End If
    End Function

    ''' <summary>
    ''' Only countitem is normalized: an empty countitem, or one that is Nothing, is written as "".
    ''' The four parameters are added in the same order as the ? placeholders in the SQL.
    ''' </summary>
    Private Sub Updatesys_zdy_template_detail(ByVal countitem As String, ByVal addstr As String, ByVal ex As String, ByVal id As Integer)
        Dim sql As String = "update sys_zdy_template_detail" & tableKey & " set countitem=? , addstr=? ,express=?  where ID=?"
        g_db.SqlParameters.Clear()
        If countitem = Nothing Then
            countitem = ""
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(countitem, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(addstr, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ex, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "更新构件计算项目出错！", CommandType.Text)

    End Sub

    Private Sub LoadPub_cpt_type()
        Me.treeCxTypes.Nodes.Clear()
        Me.treeCxTypes.BeginInit()
        Dim XmlTypeList As ArrayList = GetXmlTypeData()
        ' Rebar is appended after the XML types, but in home-decoration mode the whole list is
        ' replaced by the fixed decoration categories below.
        XmlTypeList.Add("钢筋")
        If IsJz Then
            XmlTypeList = New ArrayList
            XmlTypeList.Add("电器")
            XmlTypeList.Add("家具")
            XmlTypeList.Add("窗帘")
            XmlTypeList.Add("智能门锁")
            XmlTypeList.Add("标识")
            XmlTypeList.Add("智能水电表")
            XmlTypeList.Add("整体卫浴")
            XmlTypeList.Add("灭火器")


        End If
        If XmlTypeList Is Nothing OrElse XmlTypeList.Count = 0 Then

            Return
        End If

        ' classNameDic is cleared before the rebuild because classNameDir_Load uses Add, which
        ' would throw on an id already present.
        Me.classNameDic.Clear()
        For Each item As String In XmlTypeList
            TVClass_Load(item)
        Next
        classNameDir_Load()
        Me.treeCxTypes.EndInit()
    End Sub

    ''' <summary>
    ''' Builds one top node per specialty with its classification items as children. The loop index
    ''' i is passed to Az_classNameDir_Load, which works because GetAzXmlTypeData lists the
    ''' specialties in the same order as SpecialtysByCptTypeList.
    ''' </summary>
    Private Sub LoadPub_cpt_typeAz()
        Me.treeCxTypes.Nodes.Clear()
        Me.treeCxTypes.BeginInit()
        Dim XmlConfigPath As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\晨曦安装属性设置new.xml"
        Dim XmlConfig As XmlDocument = XmlHelp.GetDecryptContent(XmlConfigPath)
        Dim AzXmlConfig As AzXmlConfig3D = New AzXmlConfig3D(XmlConfig)
        Dim XmlTypeList As ArrayList = GetAzXmlTypeData(AzXmlConfig)
        If XmlTypeList Is Nothing OrElse XmlTypeList.Count = 0 Then
            Me.treeCxTypes.EndInit()

            Return
        End If
        Me.classNameDic.Clear()
        Dim i As Integer = 0
        For Each item As String In XmlTypeList
            AzTVClass_Load(item, AzXmlConfig)
            Az_classNameDir_Load(i, AzXmlConfig)
            i = i + 1
        Next
        Me.treeCxTypes.EndInit()
    End Sub

    ''' <summary>
    ''' Any exception, such as a missing file or root node, is swallowed, and the names read so far,
    ''' possibly none, are returned.
    ''' </summary>
    Private Function GetXmlTypeData() As ArrayList
        Dim XmlTypeList As New ArrayList
        Dim xmldoc As New XmlDocument
        Dim XmlFilePath As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\ComponentType.xml"  '文件的路径
        Try
            Dim XM As docConfigLib = New docConfigLib
            xmldoc = XM.loadXml(XmlFilePath)
            Dim xmlRoot As XmlNode
            xmlRoot = xmldoc.SelectSingleNode("//root")
            For Each element_child As XmlElement In xmlRoot.ChildNodes
                XmlTypeList.Add(element_child.GetAttribute("Name"))
            Next
        Catch ex As Exception

        End Try

        Return XmlTypeList

    End Function

    ''' <summary>
    ''' The text of each item comes from the specialty's ToString, and any exception yields the
    ''' items gathered before it.
    ''' </summary>
    Private Function GetAzXmlTypeData(ByVal azXmlConfig As AzXmlConfig3D) As ArrayList
        Dim XmlTypeList As New ArrayList
        Try
            For Each specialty As SpecialtyItem In azXmlConfig.SpecialtysByCptTypeList
                XmlTypeList.Add(specialty.ToString)
            Next
        Catch ex As Exception

        End Try

        Return XmlTypeList

    End Function

    ''' <summary>
    ''' Each child row stores typename, id and typename in that order. Column 1, the id, is what the
    ''' focus handler later reads as the pid for rules and count items. If the query fails, the top
    ''' node stays childless.
    ''' </summary>
    Private Sub TVClass_Load(ByVal ClassName As String)
        Dim offsetNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.treeCxTypes.AppendNode(New Object() {ClassName}, -1)
        Dim tsql As String = SelectPub_cpt_classSql
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ClassName, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(tsql, ds, "查询构件类型表不成功！") Then
            Exit Sub
        End If

        For Each aRow As DataRow In ds.Tables(0).Rows
            Dim nodeAdd As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.treeCxTypes.AppendNode(New Object() {aRow("typename").ToString(), aRow("id").ToString(), aRow("typename").ToString()}, offsetNode)
        Next
        ' Focus is reset to the first child of the first category after each category is added, so
        ' after the loop it rests there.
        Me.treeCxTypes.SetFocusedNode(Me.treeCxTypes.Nodes(0)?.Nodes(0)) ' 设置焦点
        Me.treeCxTypes.ExpandAll()
    End Sub

    Private Sub AzTVClass_Load(ByVal ClassName As String, ByVal azXmlConfig As AzXmlConfig3D)
        Dim offsetNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.treeCxTypes.AppendNode(New Object() {ClassName}, -1)
        For Each specialty As SpecialtyItem In azXmlConfig.SpecialtysByCptTypeList
            If specialty.Name <> ClassName Then
                Continue For
            End If
            For Each classItem As ClassificationItem In specialty.ClassificationItemList
                ' Installation children store the classification's RuleId in both columns 1 and 2,
                ' so RuleId plays the role the database id plays in the other mode.
                Dim nodeAdd As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.treeCxTypes.AppendNode(New Object() {classItem.Name.ToString(), classItem.RuleId, classItem.RuleId}, offsetNode)
            Next

        Next

        Me.treeCxTypes.SetFocusedNode(Me.treeCxTypes.Nodes(0)?.Nodes(0)) ' 设置焦点
        Me.treeCxTypes.ExpandAll()
    End Sub

    ''' <summary>
    ''' Loads every row of pub_cpt_class with no suffix, mapping id to typename. The query's success
    ''' is not checked, and the ids must be unique or Add throws.
    ''' </summary>
    Private Sub classNameDir_Load()
        Dim tsql As String = "select * from pub_cpt_class"
        Dim ds As DataSet = New DataSet
        g_db.QueryInterfacePara(tsql, ds, "")
        For Each aRow As Object In ds.Tables(0).Rows
            Dim id As String = aRow.item("id").ToString
            Dim typename As String = aRow.item("typename").ToString
            Me.classNameDic.Add(id, typename)
        Next
    End Sub

    ''' <summary>
    ''' Number indexes SpecialtysByCptTypeList, and each classification's RuleId maps to its name,
    ''' so RuleIds must be unique across all specialties.
    ''' </summary>
    Private Sub Az_classNameDir_Load(ByVal Number As Int32, ByVal azXmlConfig As AzXmlConfig3D)
        For i = 0 To (azXmlConfig.SpecialtysByCptTypeList(Number).ClassificationItemList.Count - 1)
            Dim _name = azXmlConfig.SpecialtysByCptTypeList(Number).ClassificationItemList(i).Name
            Dim _id = azXmlConfig.SpecialtysByCptTypeList(Number).ClassificationItemList(i).RuleId
            Me.classNameDic.Add(_id, _name)
        Next

    End Sub


    Private Sub TreeList1_AfterFocusNode(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles treeCxTypes.AfterFocusNode
        Me.GridControlRule.DataSource = Nothing
        ' Focusing a category forwards focus to its first child, so the grid ends up showing that
        ' type's rules and not an empty category.
        If treeCxTypes.FocusedNode.Level <> 1 Then
            Dim childs = treeCxTypes.FocusedNode.Nodes
            If childs IsNot Nothing AndAlso childs.Count > 0 Then
                treeCxTypes.SetFocusedNode(childs(0))
            End If
            Exit Sub
        End If
        LoadCalcTemplateData()
        ' A blank column 1 means the node carries no id, so the count items are left as they were.
        If Not treeCxTypes.FocusedNode.GetValue(1).ToString = "" Then
            LoadCountItemsData(treeCxTypes.FocusedNode.GetValue(1))
        End If


    End Sub

    ''' <summary>
    ''' Table_ZdyRule is recreated on every focus change, so it reflects current data. The grid is
    ''' bound to the rules whose Pid equals the focused node's id.
    ''' </summary>
    Private Sub LoadCalcTemplateData()
        Table_ZdyRule = New TableZdyRuleClass(Me.tableKey, g_db)

        If treeCxTypes.FocusedNode.GetValue(1).ToString = "" Then

            Exit Sub
        End If

        Dim list = Table_ZdyRule.Where(Function(x) x.Pid = treeCxTypes.FocusedNode.GetValue(1)).ToList

        GridControlRule.DataSource = list

        GridControlRule.Refresh()

    End Sub

    Private Sub LoadFenBuData()

        Dim sql As String
        Dim ds As DataSet = Nothing
        ' Normal divisions have positive ids and home-decoration divisions negative ids, matching
        ' how the seeding in Form1_Load assigns them.
        sql = "select name from pub_fb" & tableKey1 & Me.tableKey & " where id>0"

        If Me.IsJz Then
            sql = "select name from pub_fb" & tableKey1 & Me.tableKey & " where id<0"
        End If

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询分部表不成功！") Then
            Exit Sub
        End If

        ' An empty installation table is seeded with three default divisions and re-queried with
        ' id>0, which matches the ids 1 to 3 the seed uses.
        If ds.Tables(0).Rows.Count = 0 AndAlso tableKey = "_AZ" Then
            addFenBuData_Az()
            sql = "select name from pub_fb" & tableKey1 & Me.tableKey & " where id>0"
            g_db.SqlParameters.Clear()
            Call g_db.QueryInterfacePara(sql, ds, "查询分部表不成功！")
        End If
        Me.cbxFenBu.Items.Clear()

        For Each arow As DataRow In ds.Tables(0).Rows
            Me.cbxFenBu.Items.Add(arow(0).ToString)
        Next
    End Sub

    ''' <summary>
    ''' Inserts the three installation divisions with id and orderid both 1, 2 and 3. It is only
    ''' called when the table has no rows, so these ids are free.
    ''' </summary>
    Private Sub addFenBuData_Az()
        Dim fbl As New List(Of String) From {
            "电气",
            "水暖",
            "通风空调"
        }
        Dim id As Int32 = 1
        Dim sql As String
        For Each item As String In fbl
            sql = "insert into pub_fb" & tableKey1 & Me.tableKey & " (id,name,orderid) values(" & id & ",'" & item & "'," & id & ")"
            Call g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            id += 1
        Next

    End Sub

    ''' <summary>
    ''' The leading blank entry lets the user pick no count item. If the query fails or returns
    ''' nothing, that blank entry is all that remains.
    ''' </summary>
    Private Sub LoadCountItemsData(ByVal pid As Integer)

        Me.cbxCountItem.Items.Clear()
        Me.cbxCountItem.Items.Add("")
        Dim ds As DataSet = Nothing
        Dim sql As String = "select name from pub_cpt_count" & Me.tableKey & " where pid=? order by id"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表出错！") Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        For Each arow As DataRow In ds.Tables(0).Rows
            Me.cbxCountItem.Items.Add(arow(0).ToString)
        Next

    End Sub

End Class
