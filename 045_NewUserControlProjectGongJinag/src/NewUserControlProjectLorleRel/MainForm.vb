' Sorts the element types of the open Revit model and its loaded links into categories and leaf
' classes, shows them in a DevExpress grid, and lets the user move them between classes, set wall
' materials and pass the result on. InitData must run first, after funName is set: it fills the
' category lists, reads the XML keyword rules, builds the three-level tree from the database,
' loads and sorts the rule collection, records each type's instances in the shared m_AllElems
' through temporary 3D views, and then GetData splits the type ids between m_DataList and
' m_NoDataList. The tree selection and the two radio buttons decide which of those two lists
' LoadDatagrid shows. Grid edits, the change dialog and the rule dialog all write back into these
' same collections. OK, Apply, double-click and the wall button hand collections or ids to
' m_Userselect and call m_UserEx1Event.Raise with an OrderStr of Refresh, Select,
' CreateWallMaterial or ChangeWallMaterial.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.IO
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports SqlDbOperating
Imports RevitLibIxreVik

Namespace NewUserControlProjectLorleRel
Public Class MainForm
    ''' <summary>
    ''' Shared by all instances of the form. InitData sets it to False and FormClosed sets it back
    ''' to True, so it reads True before any form has been initialised and again after the last one
    ''' has closed.
    ''' </summary>
    Public Shared bOpen As Boolean = True    '存储窗体状态  
    ''' <summary>
    ''' Keyed by category name, plus a final "其它" key. Each value is a Collection of RuleData that
    ''' pairs a leaf class (ClassName) with one keyword (RuleText). LoadTypeRuleNew fills it,
    ''' OrderTypeRules sorts each inner list in place, and it is then passed to the DataGeting calls
    ''' that classify elements.
    ''' </summary>
    Public m_TypeRulesNew As Collection = New Collection
    ''' <summary>
    ''' The host entry comes first, then one entry for each loaded link. Each entry holds the type
    ''' ids from GetRevitFamilyId, and GetData walks this list in order.
    ''' </summary>
    Public m_DocAndElemidsList As List(Of DocAndElemids) = New List(Of DocAndElemids)
    ''' <summary>
    ''' Keyed by category name, or by second-level tree node text when funName is 轨道交通. Each value
    ''' is a Collection of ElemInfo. The classified grid view, the change dialogs and the Apply and
    ''' OK buttons all read it.
    ''' </summary>
    Public m_DataList As Collection = New Collection
    ''' <summary>
    ''' Holds one entry per document PathName with that document's unclassified type ids. Lists are
    ''' matched to grid rows by the file-name part of PathName, so two documents with the same file
    ''' name would both match a row.
    ''' </summary>
    Public m_NoDataList As List(Of DocNameAndElemids) = New List(Of DocNameAndElemids)
    Public m_AllCollection As List(Of DocAndCollection) = New List(Of DocAndCollection)
    Public m_doc As Autodesk.Revit.DB.Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public funName As String = ""
    ''' <summary>
    ''' Filled by GetAllLinkDoc. LoadDataTogridControl uses it to turn a row's file name back into
    ''' the linked Document that owns the element.
    ''' </summary>
    Public ClassLinkDocs As List(Of ClassLinkDoc) = New List(Of ClassLinkDoc)
    Public openDocName As String = ""
    ''' <summary>
    ''' Category lists keyed by funName: "" for the default set and 家装 for the home set. InitData
    ''' adds both keys, so a second InitData call on the same instance throws on Add.
    ''' </summary>
    Private dic As Dictionary(Of String, String()) = New Dictionary(Of String, String())
    Private DGVRow As Integer
    ''' <summary>
    ''' The outer key is a category's name attribute in the XML file. The inner dictionary maps each
    ''' child's name attribute to its tag attribute, a comma-separated keyword list.
    ''' ReadXmlSettingToDIC fills it, TypeRuleForm edits it and Button2_Click writes it back to
    ''' disk.
    ''' </summary>
    Public m_dicXmlKeyRule As Dictionary(Of String, Dictionary(Of String, String)) = New Dictionary(Of String, Dictionary(Of String, String))
    ''' <summary>
    ''' Shared across form instances and kept after the form closes. Key is a document PathName;
    ''' value is a Collection keyed by type id text, holding Collections of instance ElementIds.
    ''' </summary>
    Public Shared m_AllElems As New Collection    '记录全部构件
    '构造初始化
    Public Sub InitData(doc As Document)
        Dim xy() As String
        ' The order of this array is the order of category nodes in the tree and of category
        ' collections in m_DataList. The array has 15 names, and two of them contain commas:
        ' "墙,栏板(杆)" and "圈,反,过梁".
        xy = {"桩基", "基础", "柱", "梁", "板", "楼梯", "墙,栏板(杆)", "装配式", "门窗洞", "圈,反,过梁", "墙体保温", "零星", "装饰", "钢结构", "自定义构件"}
        dic.Add("", xy)
        xy = {"电器", "家具", "窗帘", "智能门锁", "标识", "智能水电表", "整体卫浴", "灭火器"}
        dic.Add("家装", xy)
        ' Must run before LoadTypeRuleNew, which builds the rules from m_dicXmlKeyRule when
        ' funName is "".
        Me.ReadXmlSettingToDIC() '读取xml配置文件到dictionary中
        bOpen = False
        ' Closing the editor and updating the current row commit any cell edit still in progress
        ' before the data source below is replaced.
        Me.AllView.CloseEditor() '关闭编辑器
        Me.AllView.UpdateCurrentRow() '在编辑完成的情况下更新单元格/行值
        Me.CZ.Visible = False   '材质隐藏
        Dim dt As New DataTable
        dt.Columns.Add("LX") '构件类型
        dt.Columns.Add("ElemID") 'ID
        dt.Columns.Add("ElemName") '名称
        dt.Columns.Add("ElemType") '算量类型
        dt.Columns.Add("ElemTypeName") '族类型-族名称
        dt.Columns.Add("MS") '描述
        dt.Columns.Add("YFL") '已分类的类型
        dt.Columns.Add("CZ") '材质
        dt.Columns.Add("DocName") '所隶属的项目
        ' A table with all nine columns and one placeholder row is bound, and the data source is
        ' then set to Nothing, so the grid is empty when the form first shows. Real rows come only
        ' from LoadDatagrid and the keyword search.
        Dim dr As DataRow = dt.NewRow  '初始化
        dr("LX") = "1" '构件类型
        dr("ElemID") = "1" 'ID
        dr("ElemName") = "1" '名称
        dr("ElemType") = "1" '算量类型
        dr("ElemTypeName") = "1" '族类型-族名称
        dr("MS") = "1" '描述
        dr("YFL") = "1" '已分类的类型
        dr("CZ") = "1" '材质
        dr("DocName") = "1" '所隶属的项目
        dt.Rows.Add(dr)
        ' Only the default function set keeps the wall-material button visible.
        If funName <> "" Then Button9.Visible = False
        Me.GC1.DataSource = dt
        Me.GC1.DataSource = Nothing
        InitClearDatas() '判断是展示"清除数据功能
        ' InitTreeView reads both dic and funName, so both must be set before this call.
        InitTreeView()
        txtKeyword.Text = "输入名称中关键字"
        txtKeyword.ForeColor = System.Drawing.Color.Gray
        m_doc = doc
        m_app = doc.Application
        ' openDocName is the file-name part of PathName, for example "C:\a\b.rvt" gives "b.rvt".
        ' An unsaved document gives "". It is compared with ElemInfo.DocName to tell host rows
        ' from link rows.
        Dim docArr() As String = doc.PathName.Split("\")
        openDocName = docArr(docArr.Count - 1)
        Me.RadioButton1.Checked = True
        ' Selecting the root makes the first classified view cover every leaf, because
        ' LoadDataTogridControl recurses through all child nodes.
        Me.TreeView1.SelectedNode = TreeView1.Nodes(0)
        For Each item As TreeNode In TreeView1.Nodes
            item.Expand()
        Next
        ' Rules are loaded and then sorted so that, inside each category, longer keywords come
        ' before shorter ones.
        LoadTypeRuleNew()
        OrderTypeRules(m_TypeRulesNew)
        Dim docs As DocAndElemids = New DocAndElemids()
        docs.m_doc = m_doc
        docs.m_DataListId = GetRevitData.GetRevitFamilyId(doc)
        docs.docName = m_doc.PathName
        m_DocAndElemidsList.Add(docs)
        ' Host instances are recorded first under the host PathName. GetAllElemColByLinkDocs then
        ' records each link under the PathName of the file it opens from disk, which is the same
        ' PathName GetData later looks up for that link.
        GetAllElemCol(doc)
        GetAllElemColByLinkDocs(m_doc, m_app)
        ' Runs after the previous call has unloaded and reloaded every link type, so the link
        ' documents collected here are taken from the reloaded links.
        GetAllLinkDoc(m_doc)
        If ClassLinkDocs.Count > 0 Then
            For Each item As ClassLinkDoc In ClassLinkDocs
                Dim docLink As DocAndElemids = New DocAndElemids
                docLink.m_doc = item.linkDoc
                docLink.m_DataListId = GetRevitData.GetRevitFamilyId(item.linkDoc)
                ' GetData reads m_doc.PathName, not docName, for both matching and keys.
                docLink.docName = m_doc.PathName
                m_DocAndElemidsList.Add(docLink)
            Next
        End If
        ' m_DocAndElemidsList now holds the host and every loaded link, so one GetData call fills
        ' both result lists for all documents.
        GetData(m_DocAndElemidsList, m_DataList)
    End Sub


    '初始化清除数据按钮
    Private Sub InitClearDatas()

        ' The button is shown only when a file named ClearData sits beside the add-in assembly.
        ' Its contents are not read.
        Dim dirPath As String = Path.GetDirectoryName((System.Reflection.Assembly.GetExecutingAssembly().Location())) & "\"
        Dim Arr As String = dirPath & "ClearData"
        If File.Exists(Arr) Then
            Button_ClearAll.Visible = True
        End If
    End Sub


    '初始化树
    Private Sub InitTreeView()
        ' Replaces the designer tree with "全部" plus the dic names found in pub_cpt_type, in dic
        ' order. A name repeated in the table gives repeated nodes. If the query fails, the
        ' designer tree is left as it is. For any funName other than "" and 家装, only the "全部" root
        ' is added.
        Dim sqlstr As String
        Dim ds As DataSet = Nothing
        ' g_db keeps its parameters between queries, so they are cleared before each parameterless
        ' query in this form.
        g_db.SqlParameters.Clear()
        sqlstr = "select id,cpttype from pub_cpt_type order by id"
        If Not g_db.QueryInterfacePara(sqlstr, ds, "查询图层信息") Then Return
        Dim xy() As String = {}
        If funName = "" Then
            xy = dic.Item("")
        ElseIf funName = "家装" Then
            xy = dic.Item("家装")
        End If
        TreeView1.Nodes.Clear()
        TreeView1.Nodes.Add("全部")
        ' The outer loop runs over the category array, so tree order follows dic and not the
        ' table's id order. Table names that are not in the array get no node.
        For n = 0 To xy.Length - 1
            For Each rows As DataRow In ds.Tables(0).Rows
                Dim pid As String = rows("cpttype")
                If pid = xy(n) Then
                    Dim Node As TreeNode = TreeView1.Nodes(0).Nodes.Add(xy(n))
                    ' Leaves are hung under each category, which gives the three levels (全部,
                    ' category, leaf) that GetTypeName and SetGCComboboxColumnItem walk.
                    AddSubNode(Node, pid)
                End If
            Next
        Next
    End Sub


    '添加树下子节点
    Private Sub AddSubNode(ByRef PNode As TreeNode, ByRef typename As String)
        ' The leaf names are the class names GetClassNameList returns for the category. Each
        ' becomes a third-level node, and GetTypeName uses that depth to find a leaf's category.
        Dim list As List(Of String) = ChangeElemTypeFrm.GetClassNameList(typename)
        For n = 0 To list.Count - 1
            Dim Node As TreeNode = PNode.Nodes.Add(list(n))
        Next
    End Sub

    '获取没有构件
    Public Sub GetData(m_DocAndElemidsList As List(Of DocAndElemids), DataList As Collection)
        ' Collection.Add throws on an existing key, so the lists must be cleared before GetData
        ' can be run again.
        If DataList IsNot Nothing Then DataList.Clear()
        Dim xy() As String = {}
        If funName = "" Then
            xy = dic.Item("")
        ElseIf funName = "家装" Then
            xy = dic.Item("家装")
        ElseIf funName = "轨道交通" Then
            ' For 轨道交通 the category keys are the second-level tree node texts. xy stays empty, so
            ' the loop below adds nothing.
            For Each item1 As TreeNode In TreeView1.Nodes
                For Each item As TreeNode In item1.Nodes
                    Dim coll As Collection = New Collection
                    DataList.Add(coll, item.Text)
                Next
            Next
        End If
        ' Each category gets an empty keyed Collection up front. Later lookups such as
        ' m_DataList(ClassName) need the key to exist, because indexing a Collection by a missing
        ' key throws.
        For Each item As String In xy
            Dim cl As Collection = New Collection
            DataList.Add(cl, item)
        Next
        For Each item As DocAndElemids In m_DocAndElemidsList
            Dim Allelem As Collection = New Collection
            ' The shared m_AllElems entry filled by GetAllElemCol is reused here. Only when
            ' GetAllElemCol never ran for this PathName is an empty collection stored.
            If m_AllElems.Contains(item.m_doc.PathName) Then
                Allelem = m_AllElems(item.m_doc.PathName)
            Else
                m_AllElems.Add(Allelem, item.m_doc.PathName)
            End If
            ' Only the file name is kept for item keys, for example "C:\p\b.rvt" gives "b.rvt".
            Dim docArr() As String = item.m_doc.PathName.Split("\")
            Dim docName As String = docArr(docArr.Count - 1)
            Dim flag As Boolean = False
            ' Each document gets exactly one m_NoDataList entry, keyed by full PathName. The entry
            ' is added even when every element classifies.
            For Each ch In m_NoDataList
                If item.m_doc.PathName = ch.m_doc.PathName Then
                    flag = True
                    Exit For
                End If
            Next
            If flag = False Then
                Dim dns As New DocNameAndElemids
                dns.docName = item.m_doc.PathName
                dns.m_doc = item.m_doc
                m_NoDataList.Add(dns)
            End If
            For Each elemid As ElementId In item.m_DataListId
                ' An ElementId whose IntegerValue is -1 does not refer to an element, so it is
                ' skipped before GetElement is called.
                If elemid.IntegerValue = -1 Then
                    Continue For
                End If
                ' Only type ids that GetAllElemCol recorded as having at least one instance are
                ' listed. A document with no m_AllElems entry gets an empty collection above, so
                ' all of its ids are skipped.
                If Allelem.Contains(elemid.ToString) = False Then Continue For
                ' CAD link types and names containing 筏板连接体 never reach either list.
                If item.m_doc.GetElement(elemid).GetType().ToString = "Autodesk.Revit.DB.CADLinkType" OrElse item.m_doc.GetElement(elemid).Name.Contains("筏板连接体") Then
                    Continue For
                End If
                ' GetElemInfoById picks a leaf class from the rules for this type. An empty
                ' ClassName is treated below as unclassified.
                Dim eInfo As ElemInfo = DataGeting.GetElemInfoById(item.m_doc, m_TypeRulesNew, elemid, funName)
                If eInfo.ClassName = "" Then
                    ' The entry for this PathName always exists, because the block above adds it
                    ' before the id loop. The Contains check keeps an id from being listed twice.
                    For Each m_Data In m_NoDataList
                        If item.m_doc.PathName = m_Data.m_doc.PathName Then
                            If m_Data.m_DataListId.Contains(elemid) = False Then
                                m_Data.m_DataListId.Add(elemid)
                            End If
                            Exit For
                        End If
                    Next
                Else
                    ' Elements classed "AZ" are left out of both the classified and the
                    ' unclassified lists.
                    If eInfo.ClassName = "AZ" Then Continue For
                    ' eInfo.ClassName is a leaf name and is mapped to its category. If the leaf is
                    ' not in the tree, or the category has no collection in DataList, the element
                    ' goes into neither list.
                    Dim ClassName As String = GetTypeName(eInfo.ClassName)
                    If ClassName <> "" Then
                        If DataList.Contains(ClassName) = True Then
                            ' Items are keyed by element id text plus file name, for example id
                            ' 12345 in "b.rvt" gives "12345b.rvt". Every lookup, move and removal
                            ' in this form rebuilds the key this way. Collection.Add throws on a
                            ' duplicate key, so Contains is checked first.
                            If DirectCast(DataList(ClassName), Collection).Contains(eInfo.ElemId.ToString & docName) = False Then
                                DirectCast(DataList(ClassName), Collection).Add(eInfo, eInfo.ElemId.ToString & docName)
                            End If

                        End If
                    End If
                End If
            Next
        Next
    End Sub

    '获取所有链接文件
    Public Sub GetAllLinkDoc(doc)
        ' The parameter has no declared type, so doc is passed to the collector late-bound.
        Dim col As FilteredElementCollector = New FilteredElementCollector(doc)
        Dim listLinks = col.OfClass(GetType(RevitLinkInstance)).WhereElementIsNotElementType().ToElements().ToList()
        ' With no link instances the method returns before the Clear, so ClassLinkDocs keeps
        ' whatever it already held.
        If listLinks.Count = 0 Then Exit Sub
        ' Cleared only when links exist, so each call with links rebuilds the list from scratch.
        ClassLinkDocs.Clear()
        Dim linkDoc As Document
        For Each rLink In listLinks
            If TypeOf rLink Is RevitLinkInstance Then
                Try
                    linkDoc = (TryCast(rLink, RevitLinkInstance)).GetLinkDocument()

                    ' An unloaded link gives Nothing and gets no ClassLinkDoc. Any other failure
                    ' for a link is swallowed by the empty Catch, and that link is left out.
                    If linkDoc Is Nothing Then Continue For
                    Dim ClassLinkDoc1 As ClassLinkDoc = New ClassLinkDoc
                    ' docName is the link instance's Name, not the file name. File-name matching
                    ' elsewhere reads linkDoc.PathName instead.
                    ClassLinkDoc1.docName = rLink.Name
                    ClassLinkDoc1.docElem = rLink
                    ClassLinkDoc1.linkDoc = linkDoc
                    ClassLinkDocs.Add(ClassLinkDoc1)

                Catch ex As Exception
                End Try
            End If
        Next
    End Sub

    '获取所有链接文件的构件
    Private Sub GetAllElemColByLinkDocs(doc As Autodesk.Revit.DB.Document, app As Autodesk.Revit.ApplicationServices.Application)
        Dim collL As FilteredElementCollector = New FilteredElementCollector(doc)
        ' Only link instances are collected, not link types. Each instance's type is fetched
        ' inside the loop so it can be unloaded and reloaded.
        Dim listLinks = collL.OfClass(GetType(RevitLinkInstance)).WhereElementIsNotElementType().ToElements().ToList()

        If listLinks.Count = 0 Then Exit Sub
        ' The flag stays True for the whole loop. All per-link errors are caught inside the loop,
        ' so the reset below is reached.
        RevitLibIxreVik.RevitClass.IsOpenDoc = True '阻止变更提示
        Dim linkDoc As Document = Nothing
        For Each rLink In listLinks
            If TypeOf rLink Is RevitLinkInstance Then
                Try
                    ' GetLinkDocument gives Nothing for an unloaded link, and such links are
                    ' skipped.
                    linkDoc = (TryCast(rLink, RevitLinkInstance)).GetLinkDocument()

                    If linkDoc Is Nothing Then Continue For
                    Dim etype = rLink.GetTypeId
                    Dim rType As RevitLinkType = TryCast(doc.GetElement(etype), RevitLinkType)
                    ' The path is read before Unload, because the link document is no longer
                    ' reachable once its type is unloaded.
                    Dim doPath As String = linkDoc.PathName
                    rType.Unload(New DefaultLoad)
                    ' The link file is opened as a separate document. GetAllElemCol creates and
                    ' deletes a temporary view in it, and Close(False) discards every change made
                    ' there.
                    Dim doc2 As Document = app.OpenDocumentFile(doPath)    '打开
                    GetAllElemCol(doc2)
                    doc2.Close(False)
                    ' The link is loaded again only after the separate copy has been closed.
                    rType.Load()
                Catch ex As Exception
                    '有的项目插入的链接文件不是rvt文件解释为IFC,SAT,NWC等的时候访问doc就会异常
                End Try
            End If
        Next
        RevitLibIxreVik.RevitClass.IsOpenDoc = False
    End Sub

    ''' <summary>
    ''' Answers SaveLinks whenever Revit asks how to handle modified links during the unload above.
    ''' </summary>
    Private Class DefaultLoad
        Implements ISaveSharedCoordinatesCallback
        Public Function GetSaveModifiedLinksOption(ByVal link As Autodesk.Revit.DB.RevitLinkType) As Autodesk.Revit.DB.SaveModifiedLinksOptions Implements Autodesk.Revit.DB.ISaveSharedCoordinatesCallback.GetSaveModifiedLinksOption

            Return Autodesk.Revit.DB.SaveModifiedLinksOptions.SaveLinks

        End Function

    End Class

    '读取xml文件将配置文件读取到dictionary中
    Public Sub ReadXmlSettingToDIC()
        Dim xml As New ProjectXmlAndImge.docConfigLib
        ' The rules file is read from PubModule.SysPath plus "PropertyConfig\GJXY.xml".
        Dim strXmlpath = PubModule.SysPath & "PropertyConfig\GJXY.xml"
        Dim xmlDoc As Xml.XmlDocument = xml.loadXml(strXmlpath)
        ' When the first load gives Nothing, EncryptionXml is run on the file and the load is
        ' tried once more. If that second load also gives Nothing, reading DocumentElement below
        ' throws.
        If xmlDoc Is Nothing Then  '说明是密文
            xml.EncryptionXml(strXmlpath)
            xmlDoc = xml.loadXml(strXmlpath)
        End If
        Dim node As Xml.XmlElement = xmlDoc.DocumentElement
        ' Cleared so that a re-read, such as the one after the rule dialog is cancelled, replaces
        ' the rules instead of adding to them.
        m_dicXmlKeyRule.Clear()
        For Each item As Xml.XmlElement In node.ChildNodes
            Dim attr As String = item.GetAttribute("name")
            ' This local dic hides the form's dic field inside the loop. Add throws if two
            ' children of one category share a name, and the outer Add throws if two categories
            ' share a name.
            Dim dic As Dictionary(Of String, String) = New Dictionary(Of String, String)
            For Each item1 As Xml.XmlElement In item.ChildNodes
                Dim param As String = item1.GetAttribute("name")
                Dim S_com As String = item1.GetAttribute("tag")
                dic.Add(param, S_com)
            Next
            m_dicXmlKeyRule.Add(attr, dic)
        Next

    End Sub
    '获取所有的构件id集合

    Public Function GetAllElemCol(doc As Autodesk.Revit.DB.Document) As Collection
        ' Returns the shared collection for this PathName, creating it on first use. The inner
        ' lists are unkeyed, so a second call for the same document appends the same instance ids
        ' again.
        Dim coll As Collection = New Collection
        If m_AllElems.Contains(doc.PathName) Then
            coll = m_AllElems(doc.PathName)
        Else
            m_AllElems.Add(coll, doc.PathName)
        End If
        Dim View3D As View3D = RevitClass.Create3DView(doc, "临时三维视图")
        '把view3D属性阶段设置为已建
        Dim nv As New Transaction(doc, "ChangePhase")
        nv.Start()
        Dim ph As Parameter = View3D.Parameter(BuiltInParameter.VIEW_PHASE)
        ph.[Set](New ElementId(-1))
        nv.Commit()
        If View3D Is Nothing Then
            MsgBox("数据获取发生异常！", vbOKOnly, "提示：")
            Return coll
        End If
        '根据分区名称找到属于该分区的构件
        Dim listElementAll11 = New FilteredElementCollector(doc, View3D.Id).ToElements().ToList()
        ' Filled regions belong to 2D views and are not picked up by a 3D view collector, so they
        ' are added separately.
        listElementAll11.AddRange(New FilteredElementCollector(doc).OfClass(GetType(FilledRegion)).ToElements().ToList())
        For Each ch In listElementAll11
            Dim id1 = ch.GetTypeId
            ' Elements without a type are not recorded, so they can never be listed or selected by
            ' double-click.
            If id1 Is Nothing OrElse id1 = New ElementId(-1) Then
                Continue For
            End If
            ' Type ids are stored as text keys, for example type 345 gives key "345", with a plain
            ' list of instance ids under each.
            If coll.Contains(id1.ToString) Then
                Dim coll1 As Collection = coll(id1.ToString)
                coll1.Add(ch.Id)
            Else
                Dim coll2 As Collection = New Collection
                coll2.Add(ch.Id)
                coll.Add(coll2, id1.ToString)
            End If
        Next
        ' The temporary view is deleted in its own transaction so it does not remain in the model.
        Dim delTran As Transaction = New Transaction(doc, "Delete")
        Try
            delTran.Start()
            doc.Delete(View3D.Id)
        Catch ex As Exception

        Finally
            ' The commit is in Finally, so it runs even when Delete throws. The Catch only stops
            ' that error from reaching the caller.
            delTran.Commit()
        End Try
        Return coll
    End Function

    '单选框变更后更新gridControl
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        ' CheckedChanged fires on RadioButton2 both when it becomes checked and when it is
        ' cleared, so this one handler refreshes the grid for both views.
        Me.GC1.DataSource = Nothing
        LoadDatagrid() '单选框过滤
    End Sub

    '确定
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' The collections are handed over by reference, so the receiver works on the same objects
        ' this form edits. The form then closes, and FormClosed sets bOpen back to True.
        m_Userselect.m_AllElems = m_AllElems
        m_Userselect.m_DataList = m_DataList
        m_Userselect.m_NoDataList = m_NoDataList
        m_Userselect.OrderStr = "Refresh"
        m_Userselect.mf = Me
        m_UserEx1Event.Raise()
        Me.Close()
    End Sub
    '选择构件树
    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If
        ' BeforeSelect clears the old node's colour, and this marks the new one so the choice
        ' stays visible when the tree loses focus.
        TreeView1.SelectedNode.BackColor = System.Drawing.Color.Gray
        ' AfterSelect fires for programmatic selection too, so setting SelectedNode in InitData
        ' and in the expand and collapse buttons also reloads the grid.
        LoadDatagrid()
    End Sub
    Public Sub LoadDatagrid()
        Dim dt As New DataTable
        Dim dc As DataColumn = dt.Columns.Add("LX") '构件类型
        dc.Caption = "构件类型"
        dt.Columns.Add("ElemID") 'ID
        dt.Columns.Add("ElemName") '名称
        dt.Columns.Add("ElemType") '算量类型
        dt.Columns.Add("ElemTypeName") '族类型-族名称
        dt.Columns.Add("MS") '描述
        dt.Columns.Add("YFL") '已分类的类型
        dt.Columns.Add("CZ") '材质
        dt.Columns.Add("DocName") '所隶属的项目
        ' In the classified view the table is filled here and bound. In the unclassified view
        ' NodataLoadInGC builds and binds its own table, and dt is not used.
        If RadioButton1.Checked Then  '已分类构件

            LoadDataTogridControl(TreeView1.SelectedNode, dt) '已划分构件信息
            Me.GC1.DataSource = dt
        Else '未分类
            NodataLoadInGC() '加载未划分构件数据
        End If
        If CZ.Visible = True Then
            ' CZ is shown only when LoadDataTogridControl met a wall-type leaf. It is then moved
            ' to visible position 5.
            CZ.VisibleIndex = 5
        End If

    End Sub

    '加载没有算量类型的构件
    Public Sub NodataLoadInGC(Optional kw As String = Nothing)
        CZ.Visible = False  '墙材料
        ' A category node gives "" here unless a leaf shares its text, and then no Case below
        ' matches.
        Dim ClassName As String = Me.GetTypeName(Me.TreeView1.SelectedNode.Text)
        ' Level 0 is the 全部 root, which lists every unclassified element through getAllData.
        ' Selecting a leaf lists the unclassified elements of its whole category, because
        ' unclassified ids have no leaf.
        If Me.TreeView1.SelectedNode.Level = 0 Then
            ClassName = "全部"
        End If
        CZ.Visible = False   '材质隐藏
        Dim dt As New DataTable
        dt.Columns.Add("LX") '构件类型
        dt.Columns.Add("ElemID") 'ID
        dt.Columns.Add("ElemName") '名称
        dt.Columns.Add("ElemType") '算量类型
        dt.Columns.Add("ElemTypeName") '族类型-族名称
        dt.Columns.Add("MS") '描述
        dt.Columns.Add("YFL") '已分类的类型
        dt.Columns.Add("CZ") '材质
        dt.Columns.Add("DocName") '所隶属的项目
        ' Rows from the host and from every link go into one table. Each GetRevitData filter picks
        ' the elements of one kind from that document's unclassified id list.
        For Each item As DocNameAndElemids In Me.m_NoDataList
            Select Case ClassName
                Case "柱"
                    LoadNoDataToGridControl(GetRevitData.getColumnsData(item.m_doc, item.m_DataListId), item.m_doc, dt, kw)
                Case "墙,栏板(杆)", "墙"
                    LoadNoDataToGridControl(GetRevitData.getWallData(item.m_doc, item.m_DataListId), item.m_doc, dt, kw)
                Case "梁", "圈,反,过梁"
                    LoadNoDataToGridControl(GetRevitData.getBeanData(item.m_doc, item.m_DataListId), item.m_doc, dt, kw)
                Case "板"
                    LoadNoDataToGridControl(GetRevitData.getFloorData(item.m_doc, item.m_DataListId), item.m_doc, dt, kw)
                Case "门窗洞"
                    LoadNoDataToGridControl(GetRevitData.getMCDData(item.m_doc, item.m_DataListId), item.m_doc, dt, kw)
                Case "基础" '基础
                    LoadNoDataToGridControl(GetRevitData.getBaseData(item.m_doc, item.m_DataListId), item.m_doc, dt, kw)
                Case "零星" '零星
                    LoadNoDataToGridControl(GetRevitData.getOtherData(item.m_doc, item.m_DataListId), item.m_doc, dt, kw)
                Case "楼梯"
                    LoadNoDataToGridControl(GetRevitData.getStairData(item.m_doc, item.m_DataListId), item.m_doc, dt, kw)
                Case "桩基"
                    LoadNoDataToGridControl(GetRevitData.getZJData(item.m_doc, item.m_DataListId), item.m_doc, dt, kw)
                Case "自定义构件"
                    LoadNoDataToGridControl(GetRevitData.getCustomData(item.m_doc, item.m_DataListId), item.m_doc, dt, kw)
                Case "墙体保温"
                    LoadNoDataToGridControl(GetRevitData.getBwData(item.m_doc, item.m_DataListId), item.m_doc, dt, kw)
                Case "装配式"
                    LoadNoDataToGridControl(GetRevitData.getZpsData(item.m_doc, item.m_DataListId), item.m_doc, dt, kw)
                Case "装饰"
                    Dim listNew As List(Of Element) = New List(Of Element)
                    Dim list As IList(Of Element) = GetRevitData.getZSData(item.m_doc, item.m_DataListId)
                    If list Is Nothing Then Continue For
                    For Each item1 As Element In list
                        Dim thick As Double = 0
                        Select Case item1.GetType.ToString
                            Case "Autodesk.Revit.DB.CeilingType"
                                ' Revit lengths are in feet; 304.8 converts them to millimetres,
                                ' so 0.1 ft gives 30.48 mm.
                                thick = item.m_doc.GetElement(item1.Id).Parameter(BuiltInParameter.CEILING_THICKNESS).AsDouble * 304.8
                            Case "Autodesk.Revit.DB.FloorType"
                                thick = item.m_doc.GetElement(item1.Id).Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble * 304.8
                            Case "Autodesk.Revit.DB.WallType"
                                thick = TryCast(item1, WallType).Width * 304.8
                        End Select
                        ' Only types thicker than 0 and thinner than 50.1 mm are listed. A 20 mm
                        ' finish is kept, while a 200 mm wall or any other element type, which
                        ' keeps thick at 0, is dropped.
                        If thick > 0 AndAlso thick < 50.1 Then
                            listNew.Add(item1)
                        End If
                    Next
                    LoadNoDataToGridControl(listNew, item.m_doc, dt, kw)
                Case "全部", "家具", "电器", "窗帘", "智能门锁", "标识", "智能水电表", "整体卫浴", "灭火器"
                    ' The 家装 categories share the 全部 branch, and getAllData gets funName, which
                    ' decides what counts as listed in each case.
                    LoadNoDataToGridControl(GetRevitData.getAllData(item.m_doc, item.m_DataListId, funName), item.m_doc, dt, kw)
            End Select
        Next

        Me.GC1.DataSource = dt

    End Sub
    Private Sub LoadNoDataToGridControl(elems As IList(Of Element), doc As Document, ByRef dt As DataTable, Optional kw As String = Nothing)
        ' A filter that gives Nothing adds no rows. A filter that gives an empty list adds none
        ' either.
        If elems Is Nothing Then Exit Sub
        For n = 0 To elems.Count - 1
            ' Reads the 构件类型 parameter, which fills the 已分类 (YFL) column for the row.
            Dim yfl As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(elems(n), doc, "构件类型")
            Dim dr As DataRow = dt.NewRow
            ' LX is the category of the selected node, the same value NodataLoadInGC switched on,
            ' so every row added in one call carries the same LX.
            dr("LX") = GetTypeName(Me.TreeView1.SelectedNode.Text)
            dr("ElemID") = elems(n).Id
            dr("ElemName") = elems(n).Name
            ' In VB a string compared with Nothing is treated as "", so an empty keyword also
            ' means no filter. Contains is case-sensitive, and skipped rows are never added to the
            ' table.
            If kw <> Nothing Then
                If Not elems(n).Name.Contains(kw) Then
                    Continue For
                End If
            End If
            dr("ElemType") = ""
            ' A Room row leaves ElemTypeName and MS empty and reads no family-and-type parameter.
            If elems(n).GetType.ToString = "Autodesk.Revit.DB.Architecture.Room" Then
            Else
                dr("ElemTypeName") = elems(n).Category.Name & "-" & elems(n).Parameter(BuiltInParameter.SYMBOL_FAMILY_AND_TYPE_NAMES_PARAM).AsString
                dr("MS") = DataGeting.GetDescrip(elems(n), doc)
            End If
            dr("YFL") = yfl
            dr("CZ") = ""
            ' The file name goes into DocName, because RefreshNoDataListId and RefreshNoDataListGC
            ' find the matching m_NoDataList entry by file name.
            Dim docArr() As String = doc.PathName.Split("\")
            dr("DocName") = docArr(docArr.Count - 1)
            dt.Rows.Add(dr)
        Next
    End Sub

    '填充构件信息到GridControl表格AllView上：需要类型，已分类好的按类型填充
    '参数 TreeNode为节点
    '参数 dt为DataTable
    Public Sub LoadDataTogridControl(TreeNode As TreeNode, ByRef dt As DataTable, Optional kw As String = Nothing)

        CZ.Visible = False  '墙材料
        ' Recursion reaches every leaf under the node, depth first, so the root lists every
        ' classified item and a category lists all its leaves.
        If TreeNode.Nodes.Count > 0 Then  '节点下有子节点的情况 找到最内层的子节点名字
            For Each item As TreeNode In TreeNode.Nodes
                LoadDataTogridControl(item, dt, kw)
            Next
        Else  '到了最内层的子节点
            Dim ClassName As String = TreeNode.Text
            ' CZ becomes visible if any visited leaf is a wall leaf. "全部" is reached here only
            ' when the root has no children.
            If ClassName = "墙,栏板(杆)" OrElse ClassName = "砌体内墙" OrElse ClassName = "砌体外墙" OrElse ClassName = "砼外墙" OrElse ClassName = "砼内墙" OrElse ClassName = "栏板" OrElse ClassName = "全部" Then
                CZ.Visible = True
            End If
            Dim ElemClassName As String = Me.GetTypeName(TreeNode.Text)
            If ElemClassName = "" Then Exit Sub    '没有分类
            ' Indexing a Collection by a missing key throws, so each category that has leaves must
            ' also have a key in m_DataList.
            Dim Elems As Collection = m_DataList(ElemClassName)  '单个构件集   
            If Elems.Count = 0 Then Exit Sub
            Dim count As Integer = Elems.Count
            ' VB Collection indexes are 1-based.
            For n As Integer = 1 To count
                Dim doc As Document = m_doc
                Dim eInfo As ElemInfo = Elems(n)
                ' A row whose file name matches no link falls back to the host document. When
                ' several links match, the last one wins.
                If eInfo.DocName <> openDocName Then
                    For Each linkdoc In ClassLinkDocs
                        Dim docArrsPay() As String = linkdoc.linkDoc.PathName.Split("\")
                        If eInfo.DocName = docArrsPay(docArrsPay.Count - 1) Then '说明是后来的链接模型属于link了
                            doc = linkdoc.linkDoc
                        End If
                    Next
                End If
                ' GetProperValue reads the element's 构件类型 parameter, from the link document when
                ' the row belongs to a link.
                Dim pValue As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(doc.GetElement(eInfo.ElemId), doc, "构件类型")
                If pValue.Contains("翻边") Then
                    Dim sss = 1
                End If
                ' For 轨道交通 the already-classified column shows the 显示类型 parameter instead of 构件类型.
                If funName = "轨道交通" Then
                    pValue = RevitLibIxreVik.RevitDBOClass.GetProperValue(doc.GetElement(eInfo.ElemId), doc, "显示类型")
                End If
                ' Only items whose leaf equals this node are added here. Other items in the same
                ' category are added when their own leaf node is visited.
                If eInfo.ClassName = TreeNode.Text Then
                    ElemClassName = Me.GetTypeName(eInfo.ClassName)
                    Dim dr As DataRow = dt.NewRow
                    dr("LX") = ElemClassName
                    dr("ElemID") = eInfo.ElemId
                    dr("ElemName") = eInfo.Name
                    Dim elem As Element = doc.GetElement(eInfo.ElemId)
                    ' The row is created first, but a row whose name lacks the keyword is never
                    ' added to the table.
                    If kw <> Nothing Then
                        If Not eInfo.Name.Contains(kw) Then
                            Continue For
                        End If
                    End If
                    dr("ElemType") = eInfo.ClassName
                    dr("YFL") = pValue
                    dr("DocName") = eInfo.DocName
                    If elem.GetType().ToString = "Autodesk.Revit.DB.Architecture.Room" Then
                    Else
                        dr("ElemTypeName") = elem.Category.Name & "-" & eInfo.FamilyName
                        dr("MS") = eInfo.Description

                    End If

                    ' An empty material is replaced by the default for the leaf and written back
                    ' to the ElemInfo, so the default is what gets sent on apply.
                    Select Case eInfo.ClassName
                        Case "砌体内墙", "砌体外墙"
                            Dim czalue As String = CType(Elems(n), ElemInfo).WallMaterial
                            If czalue <> "" And czalue <> Nothing Then
                                dr("CZ") = czalue
                            Else
                                dr("CZ") = "普通砖"
                                CType(Elems(n), ElemInfo).WallMaterial = "普通砖"
                            End If
                        Case "砼内墙", "砼外墙"
                            Dim czalue As String = CType(Elems(n), ElemInfo).WallMaterial
                            If czalue <> "" And czalue <> Nothing Then
                                dr("CZ") = czalue
                            Else
                                dr("CZ") = "混凝土"
                                CType(Elems(n), ElemInfo).WallMaterial = "混凝土"
                            End If
                        Case "栏板"
                            Dim czalue As String = CType(Elems(n), ElemInfo).WallMaterial
                            If czalue <> "" And czalue <> Nothing Then
                                dr("CZ") = czalue
                            Else
                                dr("CZ") = "栏板"
                                CType(Elems(n), ElemInfo).WallMaterial = "栏板"
                            End If
                        Case Else
                            dr("CZ") = ""
                    End Select
                    dt.Rows.Add(dr)

                End If
            Next
        End If

    End Sub

    '设置GridControl列控件的Combox的Item
    Private Sub SetGCComboboxColumnItem(str As String)
        ' The empty first item lets the user clear a row's leaf. RefreshDataListGC treats an empty
        ' value as a move back to the unclassified list.
        RepositoryItemComboBox1.Items.Clear()
        RepositoryItemComboBox1.Items.Add("")
        If TreeView1.Nodes.Count > 0 Then
            For Each item As TreeNode In TreeView1.Nodes
                For Each item2 As TreeNode In item.Nodes
                    ' str is a category name, and the choices are that category's leaf nodes, for
                    ' example the walls under "墙,栏板(杆)".
                    If item2.Text = str Then
                        For Each item3 As TreeNode In item2.Nodes
                            RepositoryItemComboBox1.Items.Add(item3.Text)
                        Next
                    End If
                Next
            Next
        End If
    End Sub

    '根据子节点查父节点
    Public Function GetTypeName(ByVal NodeText As String) As String
        ' Maps a leaf's text to its parent category's text. For example, if a leaf 砌体内墙 sits under
        ' 墙,栏板(杆), the result is "墙,栏板(杆)". The first match in tree order wins, and root or
        ' category texts give "".
        For Each item As TreeNode In Me.TreeView1.Nodes
            For Each item2 As TreeNode In item.Nodes
                For Each item3 As TreeNode In item2.Nodes
                    If NodeText = item3.Text Then
                        Return item2.Text
                    End If
                Next
            Next
        Next
        Return ""
    End Function
    '算量类型无真实值时
    Public Sub LoadTypeRuleNew()
        Dim strSql As String = Nothing
        Dim ds As DataSet = Nothing
        Dim tablename As String = "pub_cpt_Rule"
        ' Only prj_project.qdkname is read here, to choose the rule table used by the 家装 query.
        strSql = "select qdkname from prj_project"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strSql, ds, "查询构件类型表不成功！") Then Exit Sub

        If ds IsNot Nothing Then
            If ds.Tables(0) IsNot Nothing Then
                If ds.Tables(0).Rows.Count > 0 Then
                    ' Only the first prj_project row decides the table name, and it only affects
                    ' the 家装 query.
                    Dim qdkname As String = ds.Tables(0).Rows(0)("qdkname").ToString
                    If qdkname.Contains("愿景") Then
                        tablename = "pub_yj_Rule"
                    End If
                End If
            End If
        End If

        ' Rules whose leaf is one of these four names get a second copy in adddata, which is
        ' stored under the extra "其它" key after all categories.
        Dim zntype1() As String = {"集水井", "基坑开挖", "柱帽", "梯段"}
        Dim adddata As Collection = New Collection
        If funName = "" Then
            For Each item As KeyValuePair(Of String, Dictionary(Of String, String)) In m_dicXmlKeyRule
                For Each item2 As KeyValuePair(Of String, String) In item.Value
                    Dim tag As String = item2.Key
                    Dim Class1 As String = item2.Value
                    ' A category key seen again adds its rules to the existing collection. A new
                    ' key gets a fresh collection.
                    If m_TypeRulesNew.Contains(item.Key) Then
                        Dim Coll As Collection = m_TypeRulesNew(item.Key.ToString)
                        ' Empty pieces are skipped, so "A,,B," gives A and B.
                        Dim keyw As String() = Class1.Split(",")
                        For Each key1 In keyw
                            If key1 = "" Then
                                Continue For
                            End If
                            Dim RuleData As New RuleData
                            RuleData.ClassName = tag
                            RuleData.RuleText = key1
                            Coll.Add(RuleData)
                            If zntype1.Contains(tag) Then
                                Dim RuleData2 As New RuleData
                                RuleData2.ClassName = tag
                                RuleData2.RuleText = key1
                                adddata.Add(RuleData2)
                            End If
                        Next
                    Else
                        Dim Coll As Collection = New Collection
                        Dim keyw As String() = Class1.Split(",")
                        For Each key1 In keyw
                            If key1 = "" Then
                                Continue For
                            End If
                            Dim RuleData As New RuleData
                            RuleData.ClassName = tag
                            RuleData.RuleText = key1
                            Coll.Add(RuleData)
                            If zntype1.Contains(tag) Then
                                Dim RuleData2 As New RuleData
                                RuleData2.ClassName = tag
                                RuleData2.RuleText = key1
                                adddata.Add(RuleData2)
                            End If
                        Next
                        m_TypeRulesNew.Add(Coll, item.Key)
                    End If
                Next
            Next
            ' Add throws if "其它" is already a key, for example when the XML has a category of that
            ' name. m_TypeRulesNew is not cleared here.
            m_TypeRulesNew.Add(adddata, "其它")
        Else
            ' Any other non-empty funName runs no new query, so ds still holds the prj_project
            ' result when the loop below reads it.
            If funName = "家装" Then
                strSql =
                "select a.id,a.typename,b.keyword,c.cpttype from pub_cpt_class as a left join " & tablename & "  as b on a.id=b.id left join pub_cpt_type as c on c.id=a.pid  where a.pid=17 or a.pid=18 or a.pid=19 or a.pid=20 or a.pid=21 or a.pid=22 or a.pid=23 or a.pid=24  order by a.pid"
                g_db.SqlParameters.Clear()
                If Not g_db.QueryInterfacePara(strSql, ds, "查询构件类型表不成功！") Then Exit Sub
            ElseIf funName = "轨道交通" Then
                strSql =
                       "select  a.id,a.typeName,a.KeyWord,d.cpttype from pub_cpt_Rule_map a left JOIN pub_cpt_class_map b on (a.typeName=b.caption) left JOIN pub_cpt_class c on (c.id = b.pid) left JOIN pub_cpt_type d on (c.pid = d.id) order by a.id"
                g_db.SqlParameters.Clear()
                If Not g_db.QueryInterfacePara(strSql, ds, "查询构件类型表不成功！") Then Exit Sub
            End If
            ' Columns are read by position: 0 id, 1 leaf name, 2 keywords, 3 category. Both
            ' SELECTs must keep this order.
            For Each rows As DataRow In ds.Tables(0).Rows
                ' Here the category comes from the query's fourth column, and rules are grouped by
                ' it the same way as in the XML branch.
                If m_TypeRulesNew.Contains(rows(3).ToString) = True Then
                    Dim Coll As Collection = m_TypeRulesNew(rows(3).ToString)
                    Dim WallType As String = rows(1).ToString
                    Dim keyw As String = rows(2).ToString
                    Dim arr() As String = keyw.Split(",")
                    For Each item In arr
                        If item = "" Then
                            Continue For
                        End If
                        Dim RuleData As New RuleData
                        RuleData.ClassName = WallType
                        RuleData.RuleText = item
                        Coll.Add(RuleData)
                        If zntype1.Contains(WallType) Then
                            Dim RuleData2 As New RuleData
                            RuleData2.ClassName = WallType
                            RuleData2.RuleText = item
                            adddata.Add(RuleData2)
                        End If
                    Next

                Else
                    Dim Coll As Collection = New Collection
                    Dim WallType As String = rows(1).ToString
                    Dim keyw As String = rows(2).ToString
                    Dim arr() As String = keyw.Split(",")
                    For Each item In arr
                        If item = "" Then
                            Continue For
                        End If
                        Dim RuleData As New RuleData
                        RuleData.ClassName = WallType
                        RuleData.RuleText = item
                        Coll.Add(RuleData)
                        If zntype1.Contains(WallType) Then
                            Dim RuleData2 As New RuleData
                            RuleData2.ClassName = WallType
                            RuleData2.RuleText = item
                            adddata.Add(RuleData2)
                        End If
                    Next
                    m_TypeRulesNew.Add(Coll, rows(3).ToString)
                End If
            Next
            m_TypeRulesNew.Add(adddata, "其它")
        End If

    End Sub

    '对规则进行升序
    Public Sub OrderTypeRules(TypeRules As Collection)
        ' Each category's rules are sorted in place so that longer keywords come first, for
        ' example "ABC" before "AB". RuleText and ClassName are swapped field by field, because a
        ' VB Collection item cannot be replaced by index.
        For Each item1 As Collection In TypeRules
            For n = 1 To item1.Count - 1
                For j = n + 1 To item1.Count
                    If CType(item1(n), Global.NewUserControlProjectLorleRel.RuleData).RuleText.Length < CType(item1(j), Global.NewUserControlProjectLorleRel.RuleData).RuleText.Length Then
                        Dim RuleData2 As New RuleData
                        RuleData2.RuleText = CType(item1(n), Global.NewUserControlProjectLorleRel.RuleData).RuleText
                        RuleData2.ClassName = CType(item1(n), Global.NewUserControlProjectLorleRel.RuleData).ClassName
                        CType(item1(n), Global.NewUserControlProjectLorleRel.RuleData).RuleText = CType(item1(j), Global.NewUserControlProjectLorleRel.RuleData).RuleText
                        CType(item1(n), Global.NewUserControlProjectLorleRel.RuleData).ClassName = CType(item1(j), Global.NewUserControlProjectLorleRel.RuleData).ClassName
                        CType(item1(j), Global.NewUserControlProjectLorleRel.RuleData).RuleText = RuleData2.RuleText
                        CType(item1(j), Global.NewUserControlProjectLorleRel.RuleData).ClassName = RuleData2.ClassName
                    ElseIf CType(item1(n), Global.NewUserControlProjectLorleRel.RuleData).RuleText.Length = CType(item1(j), Global.NewUserControlProjectLorleRel.RuleData).RuleText.Length Then
                        If CType(item1(n), Global.NewUserControlProjectLorleRel.RuleData).RuleText.Length > 0 Then
                            ' For equal lengths, Asc on a double-byte character under a
                            ' double-byte code page returns a negative value. This swap puts a
                            ' keyword that starts with such a character ahead of one that starts
                            ' with an ASCII character.
                            If Asc(Mid(CType(item1(n), Global.NewUserControlProjectLorleRel.RuleData).RuleText, 1, 1)) > 0 AndAlso Asc(Mid(CType(item1(j), Global.NewUserControlProjectLorleRel.RuleData).RuleText, 1, 1)) < 0 Then
                                Dim RuleData2 As New RuleData
                                RuleData2.RuleText = CType(item1(n), Global.NewUserControlProjectLorleRel.RuleData).RuleText
                                RuleData2.ClassName = CType(item1(n), Global.NewUserControlProjectLorleRel.RuleData).ClassName
                                CType(item1(n), Global.NewUserControlProjectLorleRel.RuleData).RuleText = CType(item1(j), Global.NewUserControlProjectLorleRel.RuleData).RuleText
                                CType(item1(n), Global.NewUserControlProjectLorleRel.RuleData).ClassName = CType(item1(j), Global.NewUserControlProjectLorleRel.RuleData).ClassName
                                CType(item1(j), Global.NewUserControlProjectLorleRel.RuleData).RuleText = RuleData2.RuleText
                                CType(item1(j), Global.NewUserControlProjectLorleRel.RuleData).ClassName = RuleData2.ClassName
                            End If
                        End If

                    End If
                Next

            Next
        Next
    End Sub

    '修改构件分类
    Private Sub RefreshDataList(comb1 As String, comb2 As String, Optional comb3 As String = Nothing)
        ' comb1 is the target category, comb2 the target leaf and comb3 the material chosen in
        ' ChangeTypeForm. The category set here is replaced by each row's own LX below.
        Dim ClassName As String = Me.GetTypeName(Me.TreeView1.SelectedNode.Text)
        For Each item As Integer In Me.AllView.GetSelectedRows.ToList
            Dim eType As String = Me.AllView.GetDataRow(item).Item("ElemType").ToString
            Dim docName As String = Me.AllView.GetDataRow(item).Item("DocName").ToString
            Dim ElemId As ElementId = New ElementId(CInt(Me.AllView.GetDataRow(item).Item("ElemID").ToString))
            ClassName = Me.AllView.GetDataRow(item).Item("LX").ToString
            ' Rows whose key is not in their LX category are skipped, so a row from a stale grid
            ' changes nothing.
            If DirectCast(m_DataList(ClassName), Collection).Contains(ElemId.ToString & docName) = False Then Continue For

            If comb2 <> "" Then
                '选中的类型与原来的类型不一样，或者直接传入类型过来，将直接将运算类型变更,即将构件从一个分类集合移除到另外一个分类集合
                If comb1 <> ClassName Then '层分类不同时，需对数据列表（dataList）进行移动构件
                    '对数据列表进行层变更,变更后的层，放到新的层集合中，变更前的从旧的层集合中移除
                    Dim elemInfo1 As ElemInfo = (CType(m_DataList(ClassName), Collection)(ElemId.ToString & docName))
                    elemInfo1.ClassName = comb2
                    CType(m_DataList(comb1), Collection).Add(elemInfo1, ElemId.ToString & docName)
                    ' The same ElemInfo object is moved under the new category with the same key,
                    ' so its material and other fields carry over. It is added to the target
                    ' before being removed from the source.
                    CType(m_DataList(ClassName), Collection).Remove(ElemId.ToString & docName)
                    If comb3 IsNot Nothing AndAlso comb3 <> "" Then
                        elemInfo1.WallMaterial = comb3
                    End If
                Else '层分类相同时，修改构件具体分类：判断具体新旧其分类是否相同，相同则不做变更，不相同则修改运算类型
                    ' When the category and the leaf both stay the same, only a non-empty material
                    ' is written.
                    If comb2 = eType Then '新旧分类相同不变更,只修改材质
                        If comb3 IsNot Nothing AndAlso comb3 <> "" Then
                            CType(CType(m_DataList(comb1), Collection).Item(ElemId.ToString & docName), ElemInfo).WallMaterial = comb3
                        End If
                    Else '新旧分类不同时变更,更新字典中元素具体类型
                        CType(CType(m_DataList(comb1), Collection).Item(ElemId.ToString & docName), ElemInfo).ClassName = comb2
                        If comb3 IsNot Nothing AndAlso comb3 <> "" Then
                            CType(CType(m_DataList(comb1), Collection).Item(ElemId.ToString & docName), ElemInfo).WallMaterial = comb3
                        End If
                    End If
                End If
            Else
                '选择空类型，需要将改构件从分类集合中移除到为分类中去：
                CType(m_DataList(ClassName), Collection).Remove(ElemId.ToString & docName)
                '移除构件集合中对应构件的Id
                For Each nch In m_NoDataList
                    Dim docArr As String() = nch.m_doc.PathName.Split("\")
                    Dim docName2 As String = docArr(docArr.Count - 1)
                    If docName = docName2 Then
                        If nch.m_DataListId.Contains(ElemId) = False Then
                            nch.m_DataListId.Add(ElemId)
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    '未分类界面的修改
    Public Sub RefreshNoDataListId(comb1 As String, comb2 As String)
        For Each item As Integer In Me.AllView.GetSelectedRows.ToList
            Dim ElemId As ElementId = New ElementId(CInt(Me.AllView.GetDataRow(item).Item("ElemID").ToString))
            Dim DocName As String = Me.AllView.GetDataRow(item).Item("DocName").ToString
            ' In VB, Nothing compares equal to "", so both tests are the same and this branch runs
            ' only for a non-empty leaf.
            If comb2 <> "" OrElse comb2 <> Nothing Then
                For Each nch In m_NoDataList
                    Dim docArr As String() = nch.m_doc.PathName.Split("\")
                    Dim docName2 As String = docArr(docArr.Count - 1)
                    If DocName = docName2 Then
                        If nch.m_DataListId.Contains(ElemId) Then
                            nch.m_DataListId.Remove(ElemId)
                            ' A new ElemInfo is built for the chosen leaf comb2, and the id leaves
                            ' the unclassified list before the item is added to category comb1.
                            Dim eInfo As ElemInfo = DataGeting.GetElemInfo(nch.m_doc, m_TypeRulesNew, ElemId, comb2)
                            If nch.m_doc.GetElement(ElemId).GetType().ToString = "Autodesk.Revit.DB.Architecture.Room" Then
                            End If
                            If CType(m_DataList(comb1), Collection).Contains(ElemId.ToString & DocName) = False Then
                                CType(m_DataList(comb1), Collection).Add(eInfo, ElemId.ToString & DocName)
                            End If
                        End If
                    End If
                Next

            End If
        Next
    End Sub
    '关闭窗体
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Me.Close()
    End Sub
    '分类规则按钮
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The dialog gets the same dictionary and edits it in place, so Cancel re-reads the file
        ' below to drop any unsaved edits.
        Dim tForm As TypeRuleForm = New TypeRuleForm(m_dicXmlKeyRule)
        tForm.treeview = TreeView1
        tForm.funName = funName
        tForm.TopLevel = True
        Dim result As DialogResult = tForm.ShowDialog()
        If result = System.Windows.Forms.DialogResult.OK Then
            Dim docs As ProjectXmlAndImge.docConfigLib = New ProjectXmlAndImge.docConfigLib
            Dim doc As Xml.XmlDocument = New Xml.XmlDocument
            ' The written layout matches what ReadXmlSettingToDIC reads: a root element, one param
            ' per category with a name attribute, and nested params holding name and tag.
            Dim el As Xml.XmlElement = doc.CreateElement("root")
            Dim noede As Xml.XmlNode = doc.AppendChild(el)

            For Each item As KeyValuePair(Of String, Dictionary(Of String, String)) In m_dicXmlKeyRule
                Dim el2 As Xml.XmlElement = doc.CreateElement("param")
                el2.SetAttribute("name", item.Key)
                For Each item2 As KeyValuePair(Of String, String) In item.Value
                    Dim el3 As Xml.XmlElement = doc.CreateElement("param")
                    el3.SetAttribute("name", item2.Key)
                    el3.SetAttribute("tag", item2.Value)
                    el2.AppendChild(el3)
                Next
                noede.AppendChild(el2)
            Next

            ' This path must be the same folder that ReadXmlSettingToDIC reads through
            ' PubModule.SysPath, or the saved rules are not read back.
            Dim xmlPath As String = Path.GetDirectoryName((System.Reflection.Assembly.GetExecutingAssembly().Location())) & "\PropertyConfig\" & "GJXY.xml"
            doc.Save(xmlPath)
            ' The file is saved as plain XML and EncryptionXml is then run on it, which is the
            ' same step ReadXmlSettingToDIC takes when its first load fails.
            docs.EncryptionXml(xmlPath)

            Dim count As Integer = 0
            Dim Coll As Collection = New Collection
            For Each item As KeyValuePair(Of String, Dictionary(Of String, String)) In m_dicXmlKeyRule
                For Each item2 As KeyValuePair(Of String, String) In item.Value
                    Dim RuleData As New RuleData
                    RuleData = New RuleData
                    RuleData.ClassName = item2.Key
                    RuleData.RuleText = item2.Value
                    Coll.Add(RuleData)
                Next
            Next
        Else
            ReadXmlSettingToDIC()
        End If
    End Sub
    '展开
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' The selected node is restored after expanding, and the same is done after collapsing.
        Dim nodeCu As TreeNode = TreeView1.SelectedNode
        Me.TreeView1.ExpandAll()
        Me.TreeView1.SelectedNode = nodeCu

    End Sub
    '收缩
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim nodeCu As TreeNode = TreeView1.SelectedNode
        Me.TreeView1.CollapseAll()
        Me.TreeView1.SelectedNode = nodeCu
    End Sub
    '清除数据按钮
    Private Sub Button_ClearAll_Click(sender As Object, e As EventArgs) Handles Button_ClearAll.Click
        ' Only host type ids are processed, all in one transaction. An element that fails shows
        ' its id and the loop goes on, and the single commit keeps every change that succeeded.
        Dim EleIds As List(Of ElementId) = GetRevitData.GetRevitFamilyId(m_doc)
        Dim t As Transaction = New Transaction(m_doc, "Everything")
        t.Start()
        For Each item As ElementId In EleIds
            Try
                Dim elem As Element = m_doc.GetElement(item)
                RevitLibIxreVik.RevitDBOClass.ClearProperty(elem)
            Catch ex As Exception
                MsgBox(item.IntegerValue.ToString, vbOKOnly, "提示")
            End Try
        Next
        t.Commit()
        MsgBox("数据已清除！", vbOKOnly, "提示")
    End Sub

    '本项目未分类构件列表
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        ' Exit For ends the loop after the first entry. The host's entry is the first one GetData
        ' adds, so this block runs only when that entry's PathName equals the host PathName.
        For Each item As DocNameAndElemids In Me.m_NoDataList
            If item.m_doc.PathName = m_doc.PathName Then
                Dim list As IList(Of Element) = GetRevitData.getAllData(m_doc, item.m_DataListId, funName)
                If list Is Nothing OrElse list.Count = 0 Then
                    MsgBox("所有构件已分类。", vbOKOnly, "提示")
                Else
                    Dim nodataFrom As NoDataListForm = New NoDataListForm
                    nodataFrom.TopLevel = True
                    ' The dialog gets the same m_DataList and id list, so its changes appear after
                    ' the reload below.
                    nodataFrom.init(m_doc, m_DataList, item.m_DataListId, m_TypeRulesNew, Me.TreeView1, funName)
                    Dim RES As DialogResult = nodataFrom.ShowDialog()
                End If
                LoadDatagrid()
            End If
            Exit For
        Next


    End Sub
    '选择构件树
    Private Sub TreeView1_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView1.BeforeSelect
        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If
        ' Assigning Nothing gives Color.Empty, which restores the node's default background.
        TreeView1.SelectedNode.BackColor = Nothing
    End Sub
    '应用
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' Same handover as OK, but the form stays open. mf gives the receiver this form instance.
        m_Userselect.m_AllElems = m_AllElems
        m_Userselect.m_DataList = m_DataList
        m_Userselect.m_NoDataList = m_NoDataList
        m_Userselect.OrderStr = "Refresh"
        m_Userselect.mf = Me
        m_UserEx1Event.Raise()
    End Sub
    '设置墙类型
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ' With no 墙体材质类型 types in the host, the event is raised to create them. Otherwise the
        ' dialog's three material strings are sent with ChangeWallMaterial.
        Dim list As IList(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementType(m_doc, "墙体材质类型")
        If list Is Nothing OrElse list.Count = 0 Then
            m_Userselect.OrderStr = "CreateWallMaterial"
            m_UserEx1Event.Raise()
        Else
            Dim frm As WallMaterialForm = New WallMaterialForm

            frm.TopLevel = True
            frm.init(m_doc)
            Dim res As DialogResult = frm.ShowDialog()
            If res = System.Windows.Forms.DialogResult.OK Then
                m_Userselect.TQStr = frm.TQStr
                m_Userselect.QTQStr = frm.QTQStr
                m_Userselect.LBstr = frm.LBstr
                m_Userselect.OrderStr = "ChangeWallMaterial"
                m_UserEx1Event.Raise()
            End If
        End If
    End Sub
    '构件信息GridControl的选择
    Private Sub AllView_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles AllView.SelectionChanged
        ' The combo choices are rebuilt only for a single selected row. With several rows the
        ' previous choices stay as they were.
        If AllView.SelectedRowsCount > 1 Then Exit Sub
        If AllView.SelectedRowsCount = 1 Then
            SetGCComboboxColumnItem(Me.AllView.GetDataRow(Me.AllView.GetSelectedRows.First)("LX").ToString)
            SetCZinCombox(Me.AllView.GetDataRow(Me.AllView.GetSelectedRows.First)("ElemType").ToString)
        End If
    End Sub
    '获取墙材质到combox
    Private Sub SetCZinCombox(elemtype As String)
        RepositoryItemComboBox2.Items.Clear()
        Select Case elemtype
            Case "砌体内墙", "砌体外墙"
                Dim list As IList(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementType(m_doc, "墙体材质类型")
                If list.Count = 0 Then
                    Exit Sub
                End If
                ' The first element found is cast to TextNoteType. Its parameter holds the choices
                ' as one comma-separated string, for example "a,b" gives two items.
                Dim txNote As TextNoteType = list.Item(0)
                Dim qtqStr As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(txNote, "砌体墙材质", m_doc)
                Dim strarr = qtqStr.Split(",")
                RepositoryItemComboBox2.Items.AddRange(strarr)
            Case "砼内墙", "砼外墙"
                Dim list As IList(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementType(m_doc, "墙体材质类型")
                If list.Count = 0 Then
                    Exit Sub
                End If
                Dim txNote As TextNoteType = list.Item(0)
                Dim tqStr As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(txNote, "砼墙材质", m_doc)
                Dim strarr = tqStr.Split(",")
                RepositoryItemComboBox2.Items.AddRange(strarr)
            Case "栏板"
                Dim list As IList(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementType(m_doc, "墙体材质类型")
                If list.Count = 0 Then
                    Exit Sub
                End If
                Dim txNote As TextNoteType = list.Item(0)
                Dim lbStr As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(txNote, "栏板材质", m_doc)
                Dim strarr = lbStr.Split(",")
                RepositoryItemComboBox2.Items.AddRange(strarr)
        End Select
    End Sub
    '更新算量类型和墙体材质
    Private Sub AllView_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles AllView.CellValueChanged
        ' Edits in the ElemType column go to RefreshDataListGC in the classified view and to
        ' RefreshNoDataListGC in the unclassified view, each given the row's id, LX and file name.
        If e.Column.Name = "ElemType" Then
            Dim ElemId As ElementId = New ElementId(CInt(Me.AllView.GetDataRow(e.RowHandle)("ElemID").ToString))
            Dim ClassName As String = Me.AllView.GetDataRow(e.RowHandle)("LX").ToString
            Dim DocName As String = Me.AllView.GetDataRow(e.RowHandle)("DocName").ToString
            If Me.RadioButton1.Checked = True Then
                RefreshDataListGC(e.Value.ToString, ElemId, ClassName, DocName)

            Else
                RefreshNoDataListGC(e.Value.ToString, ElemId, ClassName, DocName)
            End If

        ElseIf e.Column.Name = "CZ" Then
            Dim NewValue As String = Me.AllView.GetDataRow(e.RowHandle)("CZ").ToString
            ' Materials are changed only in the "墙,栏板(杆)" category and are matched by id alone. If
            ' a host and a link share an id, the first match is the one changed.
            Dim wallColl As Collection = CType(m_DataList("墙,栏板(杆)"), Collection)
            If wallColl.Count = 0 Then Exit Sub
            Dim count As Integer = wallColl.Count
            For n As Integer = 1 To count
                Dim eInfo As ElemInfo = wallColl(n)
                If eInfo.ElemId.ToString = Me.AllView.GetDataRow(e.RowHandle)("ElemID").ToString Then
                    CType(wallColl(n), ElemInfo).WallMaterial = NewValue
                    Exit For
                End If
            Next
        End If
    End Sub

    '未分类构件界面算量类型值修改
    Private Sub RefreshNoDataListGC(ClassName As String, ElemId As ElementId, lxStr As String, DocName As String)
        ' ClassName is the leaf picked in the cell, and its category is looked up from the tree.
        ' An empty pick does nothing.
        Dim ClassnNoType As String = GetTypeName(ClassName)
        If ClassName <> "" Then
            For Each item In m_NoDataList '存储列表无分类的构件
                Dim docArr As String() = item.m_doc.PathName.Split("\")
                Dim docName2 As String = docArr(docArr.Count - 1)
                If DocName = docName2 Then
                    If item.m_DataListId.Contains(ElemId) Then
                        item.m_DataListId.Remove(ElemId)
                        '将值改变
                        Dim eInfo As ElemInfo = DataGeting.GetElemInfo(item.m_doc, m_TypeRulesNew, ElemId, ClassName)
                        ' The key check stops a second ElemInfo being added for an element already
                        ' in the category.
                        If CType(m_DataList(ClassnNoType), Collection).Contains(ElemId.ToString & DocName) = False Then
                            CType(m_DataList(ClassnNoType), Collection).Add(eInfo, ElemId.ToString & DocName)
                        End If
                    End If
                End If
            Next
            Me.GC1.DataSource = Nothing
            LoadDatagrid()
        End If
    End Sub
    '分类界面算量类型值修改
    Private Sub RefreshDataListGC(ClassName As String, ElemId As ElementId, lxStr As String, DocName As String)
        ' lxStr is the row's category and ClassName the newly picked leaf. Items in that category
        ' are matched by ElementId, and the removal key adds DocName.
        Me.AllView.Columns(0).Caption = ""
        Me.AllView.Columns(0).Caption = ""
        Dim classNameNoType As String = lxStr
        If m_DataList.Contains(classNameNoType) Then
            For Each item As ElemInfo In CType(m_DataList(classNameNoType), Collection)
                If ElemId = item.ElemId Then
                    If ClassName <> item.ClassName Then
                        If ClassName = "" Then '说明从有到无
                            CType(m_DataList(classNameNoType), Collection).Remove(ElemId.ToString & DocName)
                            '移除分类
                            For Each item2 As DocNameAndElemids In Me.m_NoDataList
                                Dim docArr As String() = item2.m_doc.PathName.Split("\")
                                Dim docName2 As String = docArr(docArr.Count - 1)
                                If DocName = docName2 Then
                                    If item2.m_DataListId.Contains(ElemId) = False Then
                                        item2.m_DataListId.Add(ElemId)
                                    End If

                                End If
                            Next
                        Else
                            If CType(m_DataList(classNameNoType), Collection).Contains(ElemId.ToString & DocName) Then
                                CType(CType(m_DataList(classNameNoType), Collection)(ElemId.ToString & DocName), ElemInfo).ClassName = ClassName
                                ' A changed leaf resets the material to that leaf's default and
                                ' drops any material set before. A leaf outside the wall groups
                                ' gets "".
                                Select Case ClassName
                                    Case "砌体内墙", "砌体外墙"
                                        CType(CType(m_DataList(classNameNoType), Collection)(ElemId.ToString & DocName), ElemInfo).WallMaterial = "普通砖"
                                    Case "砼内墙", "砼外墙"
                                        CType(CType(m_DataList(classNameNoType), Collection)(ElemId.ToString & DocName), ElemInfo).WallMaterial = "混凝土"
                                    Case "栏板"
                                        CType(CType(m_DataList(classNameNoType), Collection)(ElemId.ToString & DocName), ElemInfo).WallMaterial = "栏板"
                                    Case Else
                                        CType(CType(m_DataList(classNameNoType), Collection)(ElemId.ToString & DocName), ElemInfo).WallMaterial = ""
                                End Select

                            End If
                        End If
                    End If
                End If
            Next
        End If
        Me.GC1.DataSource = Nothing
        LoadDatagrid()
    End Sub
    '展开grid列表
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        AllView.ExpandAllGroups()
    End Sub
    '收缩grid列表
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        AllView.CollapseAllGroups()
    End Sub
    '关键字搜索
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ' The grey placeholder counts as no search, so the grid is left as it is.
        If txtKeyword.Text = "输入名称中关键字" Then
            Exit Sub
        End If
        ' Only spaces are stripped for the blank test, so text made only of spaces clears the box
        ' and shows every row.
        If txtKeyword.Text = Nothing OrElse Replace(txtKeyword.Text, " ", "") = "" Then
            txtKeyword.Text = ""
            LoadDatagridByKeyword(Nothing)
            Exit Sub

        End If
        LoadDatagridByKeyword(txtKeyword.Text)
    End Sub
    '根据关键字加载gridControl
    Public Sub LoadDatagridByKeyword(kw As String)

        Dim dt As New DataTable
        Dim dc As DataColumn = dt.Columns.Add("LX") '构件类型
        dc.Caption = "构件类型"
        dt.Columns.Add("ElemID") 'ID
        dt.Columns.Add("ElemName") '名称
        dt.Columns.Add("ElemType") '算量类型
        dt.Columns.Add("ElemTypeName") '族类型-族名称
        dt.Columns.Add("MS") '描述
        dt.Columns.Add("YFL") '已分类的类型
        dt.Columns.Add("CZ") '材质
        dt.Columns.Add("DocName") '所隶属的项目
        If RadioButton1.Checked Then  '已分类构件
            LoadDataTogridControl(TreeView1.SelectedNode, dt, kw) '已划分构件信息
            Me.GC1.DataSource = dt
        Else '未分类
            NodataLoadInGC(kw) '加载未划分构件数据
        End If
        If CZ.Visible = True Then
            CZ.VisibleIndex = 5
        End If
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        ' Resets the box to its placeholder and reloads without a keyword.
        txtKeyword.Text = "输入名称中关键字"
        txtKeyword.ForeColor = System.Drawing.Color.Gray
        LoadDatagrid()

    End Sub

    '修改构件分类
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If AllView.SelectedRowsCount = 0 Then
            MsgBox("请选择需修改项！", vbOKOnly, "提示")
            Exit Sub
        End If
        Dim ClassName As String = Me.GetTypeName(Me.TreeView1.SelectedNode.Text)
        Dim tpForm As ChangeTypeForm = New ChangeTypeForm()
        tpForm.funName = funName
        ' The dialog gets the selected node's category so it can offer that category's leaves.
        ' Only a Yes result changes any data.
        tpForm.Init(ClassName, m_doc, TreeView1)
        Dim res As DialogResult = tpForm.ShowDialog()
        If res = System.Windows.Forms.DialogResult.Yes Then
            If RadioButton1.Checked Then
                RefreshDataList(tpForm.m_TypeName, tpForm.m_ClassName, tpForm.m_WallMaterial)
            Else
                RefreshNoDataListId(tpForm.m_TypeName, tpForm.m_ClassName)
            End If
            LoadDatagrid()
        End If
    End Sub

    '输入名称中关键字
    Private Sub txtKeyword_Leave(sender As Object, e As EventArgs) Handles txtKeyword.Leave
        ' An empty box gets the grey placeholder back when it loses focus.
        If txtKeyword.Text = "" Then
            txtKeyword.Text = "输入名称中关键字"
            txtKeyword.ForeColor = System.Drawing.Color.Gray
        End If
    End Sub
    ''' <summary>
    ''' The placeholder text is compared literally here and in four other places, so all of them
    ''' must change together.
    ''' </summary>
    Private Sub txtKeyword_Enter(sender As Object, e As EventArgs) Handles txtKeyword.Enter
        If txtKeyword.Text = "输入名称中关键字" Then
            txtKeyword.Text = ""
            txtKeyword.ForeColor = System.Drawing.Color.Black
        End If
    End Sub
    ''' <summary>
    ''' ElemID holds a type id. Double-click expands each selected type into its instances from the
    ''' host's m_AllElems entry and sends them for selection. IsValidObject drops elements deleted
    ''' since collection.
    ''' </summary>
    Private Sub AllView_DoubleClick(sender As Object, e As EventArgs) Handles AllView.DoubleClick
        If AllView.SelectedRowsCount = 0 Then Exit Sub
        Dim list As List(Of ElementId) = New List(Of ElementId)
        For Each item As Integer In Me.AllView.GetSelectedRows.ToList
            Dim ElemId As ElementId = New ElementId(CInt(Me.AllView.GetDataRow(item).Item("ElemID").ToString))
            '把所有选择的id全部取到
            If CType(m_AllElems(m_doc.PathName), Collection).Contains(ElemId.ToString) = False Then
                Continue For
            Else
                Dim coll As Collection = CType(m_AllElems(m_doc.PathName), Collection)(ElemId.ToString)
                For Each elemid1 As ElementId In coll
                    Dim elem As Element = m_doc.GetElement(elemid1)
                    If elem.IsValidObject Then
                        list.Add(elem.Id)
                    End If
                Next
            End If
        Next
        ' The selection request is raised even when the list is empty.
        m_Userselect.OrderStr = "Select"
        m_Userselect.selectElems = list
        m_UserEx1Event.Raise()

    End Sub

    '关闭窗体时
    Private Sub MainForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        bOpen = True
    End Sub

    '代码快捷键
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim int As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        Dim fm As MainJQFrm = New MainJQFrm
        ' The shortcut window is shown modeless, so this form stays usable while it is open.
        fm.Show()
    End Sub

    ''' <summary>
    ''' Width - 1 and Height - 1 keep the right and bottom edges inside the control. A width of 738
    ''' draws from 0 to 737.
    ''' </summary>
    Private Sub GC1_Paint(sender As Object, e As PaintEventArgs) Handles GC1.Paint
        Dim Pn As Pen = New Pen(System.Drawing.Color.FromArgb(206, 206, 206))
        e.Graphics.DrawRectangle(Pn, New System.Drawing.Rectangle(0, 0, GC1.Width - 1, GC1.Height - 1))
        ' A new pen is made and disposed on every paint, so no pen stays alive between paints.
        Pn.Dispose()
    End Sub
End Class
End Namespace
