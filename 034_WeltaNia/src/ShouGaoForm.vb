' Exports the project's calculation results to an XML file that another program opens. On load,
' the form builds a tree of component types and classes and a checklist of result sets, and the
' mode it reads from PubJssClass decides what that checklist holds. BtnYes_Click turns the checked
' tree nodes into ClassNameCol and classTypeCol, then Outsl writes the XML. GetDatas loads the
' public result collections once, AddCol filters them and can merge grid items, and GetGroupList
' groups the rows into nested Folder elements.
Imports System.Xml
Imports ReportCommonLib
Imports LockClass
Public Class ShouGaoForm
    ''' <summary>
    ''' Filled by PubJssClass.GetMode in Load. 0 selects the four-entry checklist and the
    ''' GetListByQd path; any other value selects the two-entry checklist and the GetListByde path.
    ''' </summary>
    Dim mode As Integer
    Dim prjname As String
    ''' <summary>
    ''' Makes GetDatas query the data only on its first call, so later exports from the same form
    ''' reuse the loaded collections.
    ''' </summary>
    Dim isFirst As Boolean = True
    ''' <summary>
    ''' The result collections hold DataResluts items. GetDatas fills them through GetDataClass, and
    ''' AddCol reads them; in the field names, the sg, union and zdy sets sit beside the main ones.
    ''' </summary>
    Public qdkResultCol As New Collection
    Public DekResultCol As New Collection
    Public CsqdResultcol As New Collection
    Public CsdeResultCol As New Collection
    Public sgqdkResultCol As New Collection
    Public sgDekResultCol As New Collection
    Public sgCsqdResultcol As New Collection
    Public sgCsdeResultCol As New Collection
    Public unionqdkResultCol As New Collection
    Public unionDekResultCol As New Collection
    Public unionCsqdResultcol As New Collection
    Public unionCsdeResultCol As New Collection
    Public zdyUnionqdkResultCol As New Collection
    Public zdyUnionDekResultCol As New Collection
    Public zdyUnionCsqdResultcol As New Collection
    Public zdyUnionCsdeResultCol As New Collection
    Public swlResultCol As New Collection
    Public zdyQDUnionqdkResultCol As New Collection
    Public zdyQDUnionDekResultCol As New Collection
    Public zdyQDUnionCsqdResultcol As New Collection
    Public zdyQDUnionCsdeResultCol As New Collection
    Public swlQDResultCol As New Collection
    ''' <summary>
    ''' Class names whose rows AddCol may merge through CombingGrid when the combine option is on.
    ''' Load fills it, keyed by the class name itself.
    ''' </summary>
    Public GridCptClass As New Collection
    ''' <summary>
    ''' Keys are the class names checked in the tree. AddCol drops any row whose cptclass is not a
    ''' key here.
    ''' </summary>
    Public ClassNameCol As New Collection
    ''' <summary>
    ''' Maps class name (key) to its type-node text (value). It is filled in step with ClassNameCol,
    ''' so any row that passes AddCol's class filter can be looked up here by cptclass.
    ''' </summary>
    Public classTypeCol As New Collection '构件名称  构件类别
    Dim IsLeveTow As Boolean = False
    Dim IsLeveOne As Boolean = False
    ''' <summary>
    ''' Picks the output format in BtnYes_Click and which open-after-export check box Load shows.
    ''' </summary>
    Public issl As Boolean = True
    Public m_isQDRule As Boolean = True  ''实物清单工程量时是否执行清单计算规则
    ''' <summary>
    ''' Class names that belong to types with id above 16. They are passed to GetDataClass so their
    ''' results are excluded.
    ''' </summary>
    Dim m_dicNotShowResultClassname As New Dictionary(Of String, String)
    ''' <summary>
    ''' Type names with id above 16. InitNode leaves these out of the tree.
    ''' </summary>
    Dim m_dicNotShowReusltType As New Dictionary(Of String, String)

    Private Sub ShouGaoForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both exclusion dictionaries must be filled before InitNode and before GetDatas, because
        ' both read them.
        GetNotShowClassname(m_dicNotShowResultClassname)
        GetNotShowType(m_dicNotShowReusltType)
        If issl = True Then
            CheckOpen.Visible = True
            CheckOpen17.Visible = False
        Else
            CheckOpen.Visible = False
            CheckOpen17.Visible = True
        End If
        InitNode(m_dicNotShowReusltType)
        ' The checklist entries added below depend on mode. GetListByQd only acts when there are 4
        ' entries and GetListByde only when there are 2, so the entries and the mode stay matched.
        PubJssClass.GetMode(mode)
        CheckListgcl.Items.Clear()
        If mode = 0 Then
            CheckListgcl.Items.Add("分部清单")
            CheckListgcl.Items.Add("分部清单包含定额")
            CheckListgcl.Items.Add("措施清单")
            CheckListgcl.Items.Add("措施清单包含定额")
        Else
            CheckListgcl.Items.Add("分部定额")
            CheckListgcl.Items.Add("措施定额")
        End If

        ' Starts with every checklist entry checked.
        BtnAll_Click(Nothing, Nothing)
        ' These class names become eligible for merging in AddCol when CheckGridCom is checked.
        GridCptClass.Add("基础梁", "基础梁")
        GridCptClass.Add("框架梁", "框架梁")
        GridCptClass.Add("次梁", "次梁")
        GridCptClass.Add("独立梁", "独立梁")
        GridCptClass.Add("连梁", "连梁")

    End Sub
    ''' <summary>
    ''' Clears the dictionary, then fills it with each distinct non-blank typename of the classes
    ''' whose parent type has id above 16. If the query fails or returns no rows, the dictionary
    ''' stays empty.
    ''' </summary>
    Private Sub GetNotShowClassname(ByRef dicNotShowResultClassname As Dictionary(Of String, String))
        dicNotShowResultClassname.Clear()
        Dim sql As String = "select a.id,a.cpttype,b.typename from pub_cpt_type as a,pub_cpt_class as b  where a.id>16 and a.id=b.pid"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()

        If Not g_db.QueryInterfacePara(sql, ds, "") Then Exit Sub
        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Exit Sub
        For Each dr As DataRow In ds.Tables(0).Rows
            If IsDBNull(dr.Item("typename")) Then Continue For
            If String.IsNullOrWhiteSpace(dr.Item("typename").ToString) Then Continue For
            ' The dictionary's Add throws on a duplicate key, so the key is checked first.
            If Not dicNotShowResultClassname.ContainsKey(dr.Item("typename").ToString) Then
                dicNotShowResultClassname.Add(dr.Item("typename").ToString, dr.Item("typename").ToString)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Same pattern as GetNotShowClassname, but it collects the cpttype names of the types
    ''' themselves.
    ''' </summary>
    Private Sub GetNotShowType(ByRef dicNotShowResultType As Dictionary(Of String, String))
        dicNotShowResultType.Clear()
        Dim sql As String = "select id,cpttype from pub_cpt_type where id>16"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "") Then Exit Sub
        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Exit Sub
        For Each dr As DataRow In ds.Tables(0).Rows
            If IsDBNull(dr.Item("cpttype")) Then Continue For
            If String.IsNullOrWhiteSpace(dr.Item("cpttype").ToString) Then Continue For
            If Not dicNotShowResultType.ContainsKey(dr.Item("cpttype").ToString) Then
                dicNotShowResultType.Add(dr.Item("cpttype").ToString, dr.Item("cpttype").ToString)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Also called from Load with Nothing arguments, since it does not use sender or e.
    ''' </summary>
    Private Sub BtnAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAll.Click
        If CheckListgcl.Items.Count = 0 Then Exit Sub
        For i As Integer = 0 To CheckListgcl.Items.Count - 1
            CheckListgcl.SetItemChecked(i, True)
        Next
    End Sub


    Private Sub BtnNotAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNotAll.Click
        If CheckListgcl.Items.Count = 0 Then Exit Sub
        For i As Integer = 0 To CheckListgcl.Items.Count - 1
            CheckListgcl.SetItemChecked(i, False)
        Next
    End Sub


    ''' <summary>
    ''' Clears the qdk, Dek, Csqd and Csde sets, their sg counterparts and GridCptClass.
    ''' </summary>
    Private Sub ShouGaoForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        qdkResultCol.Clear()
        DekResultCol.Clear()
        CsqdResultcol.Clear()
        CsdeResultCol.Clear()
        sgqdkResultCol.Clear()
        sgDekResultCol.Clear()
        sgCsqdResultcol.Clear()
        sgCsdeResultCol.Clear()
        GridCptClass.Clear()
    End Sub


    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds both class collections from the tree: the root, then type nodes, then class nodes.
    ''' Only class-level nodes that are checked count. A checked type node with no checked children
    ''' adds nothing.
    ''' </summary>
    Private Sub GetClassNameCol()
        classTypeCol.Clear()
        ClassNameCol.Clear()
        Dim RootNode As TreeNode = TreeViewCom.Nodes(0)
        For i As Integer = 0 To RootNode.Nodes.Count - 1
            Dim PNode As TreeNode = RootNode.Nodes(i)
            For j As Integer = 0 To PNode.Nodes.Count - 1
                If PNode.Nodes(j).Checked = False Then Continue For
                ' Collection.Add throws when the key already exists, so each class name may appear
                ' under only one type node.
                ClassNameCol.Add(PNode.Nodes(j).Text, PNode.Nodes(j).Text)
                classTypeCol.Add(PNode.Text, PNode.Nodes(j).Text)
            Next
        Next
        ' The last root child is the custom node that InitNode adds last. Its check state alone
        ' adds both the hand-entered and custom entries. The hand-entered node has no children, so
        ' the loop above adds nothing for it.
        If RootNode.Nodes(RootNode.Nodes.Count - 1).Checked = True Then
            ClassNameCol.Add("手工", "手工")
            classTypeCol.Add("手工", "手工")

            ClassNameCol.Add("自定义", "自定义")
            classTypeCol.Add("自定义", "自定义")
        End If


    End Sub
    ''' <summary>
    ''' Validates the tree selection, builds the default file name, asks for a path and writes the
    ''' file. The file is opened afterwards only if Outsl succeeded and the matching check box is
    ''' checked.
    ''' </summary>
    Private Sub BtnYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnYes.Click

        GetClassNameCol()
        If ClassNameCol.Count = 0 Then
            MsgBox("没有选择导入的构件", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "算量")
            Exit Sub
        End If
        ' prjname is also read by Outsl as the prjecttree name, so it must be set before Outsl
        ' runs.
        prjname = ""
        ReportCommonLib.PubJssClass.GetPrjName(prjname)
        ' The text of the chosen radio button is appended to the name. For example, project name P
        ' with RadioBtnqdde gives "P-" followed by that button's text.
        If RadioBtnqdde.Checked = True Then
            prjname += "-" & RadioBtnqdde.Text
        ElseIf RadioBtnQDswl.Checked = True Then
            prjname += "-" & RadioBtnQDswl.Text
        ElseIf RadioBtnDEswl.Checked = True Then
            prjname += "-" & RadioBtnDEswl.Text
        End If


        ' The two branches differ only in the dialog filter, the extension and the open-file
        ' registration; both call the same Outsl.
        If issl Then
            Dim sodlg As New SaveFileDialog
            sodlg.Filter = "晨曦08手稿算量文件(*.sl)|*.sl"
            sodlg.DefaultExt = "sl"
            sodlg.Title = "导出晨曦08手稿算量文件"
            sodlg.FileName = prjname
            If sodlg.ShowDialog() = DialogResult.Cancel Then Exit Sub

            If Outsl(sodlg.FileName) = True Then
                MsgBox("导出完成！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "算量")
                If CheckOpen.Checked = True Then
                    Dim OpenFileClass As New OpenFileClass
                    OpenFileClass.init(".sl", "晨曦算量2008文件")
                    OpenFileClass.OpenFilePath(sodlg.FileName)
                End If
            End If
        Else
            Dim sodlg As New SaveFileDialog
            sodlg.Filter = "晨曦17手稿算量文件(*.17sg)|*.17sg"
            sodlg.DefaultExt = "17sg"
            sodlg.Title = "导出晨曦17手稿算量文件"
            sodlg.FileName = prjname
            If sodlg.ShowDialog() = DialogResult.Cancel Then Exit Sub

            If Outsl(sodlg.FileName) = True Then
                MsgBox("导出完成！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "算量")
                If CheckOpen17.Checked = True Then
                    Dim OpenFileClass As New OpenFileClass
                    OpenFileClass.init("晨曦工程计算手稿工程文件", "晨曦工程计算手稿2017文件")
                    OpenFileClass.OpenFilePath(sodlg.FileName)
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Returns True only when the document was saved. A failed save shows a message and returns
    ''' False. Any other exception propagates, but the Finally block still closes the progress
    ''' display.
    ''' </summary>
    Private Function Outsl(ByVal fileName As String) As Boolean
        Dim asydg As New LoadingProgressClass
        asydg.StartProgress("正在导出数据")

        Try
            Dim doc As New XmlDocument
            '增加xml定义 
            Dim xmldef As XmlNode = doc.CreateXmlDeclaration("1.0", "GB2312", "")
            doc.AppendChild(xmldef)

            '增加根节点 工程
            Dim prjnode As XmlElement = doc.CreateElement("", "prject", "")
            ' jjlx mirrors mode here and again in the Jjlx attribute item that Addattribs writes.
            prjnode.SetAttribute("gcid", "")
            If mode = 0 Then
                prjnode.SetAttribute("jjlx", "工程量清单计价")
            Else
                prjnode.SetAttribute("jjlx", "工程量定额计价")
            End If
            doc.AppendChild(prjnode)

            '增加工程
            Dim Ptjfnode As XmlElement = doc.CreateElement("", "prjecttree", "")
            Ptjfnode.SetAttribute("name", prjname)
            prjnode.AppendChild(Ptjfnode)
            ' The call order sets the child order under prjecttree: attribs first, then the folder
            ' tree.
            Addattribs(Ptjfnode)
            AddFolder(Ptjfnode)

            Try
                doc.Save(fileName)
            Catch
                MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "导出.sl文件")
                Outsl = False
                Exit Function
            End Try
            Outsl = True
        Finally
            asydg.EndProgress()
        End Try

    End Function
    ''' <summary>
    ''' Appends an axis element with empty titles, rows and calcvarlist children.
    ''' </summary>
    Private Sub AddAxis(ByRef xmlelem As System.Xml.XmlElement)
        Dim doc As XmlDocument = xmlelem.OwnerDocument
        Dim axisnode As XmlElement = doc.CreateElement("", "axis", "")
        xmlelem.AppendChild(axisnode)

        Dim titlenode As XmlElement = doc.CreateElement("", "titles", "")
        axisnode.AppendChild(titlenode)

        Dim rownode As XmlElement = doc.CreateElement("", "rows", "")
        axisnode.AppendChild(rownode)

        Dim Calcdatanode As XmlElement = doc.CreateElement("", "calcvarlist", "")
        axisnode.AppendChild(Calcdatanode)

    End Sub
    Private Sub Addgroupdata(ByRef xmlelem As System.Xml.XmlElement)
        Dim doc As XmlDocument = xmlelem.OwnerDocument
        Dim Calcdatanode As XmlElement = doc.CreateElement("", "groupdata", "")
        xmlelem.AppendChild(Calcdatanode)
    End Sub
    ''' <summary>
    ''' Appends a calcdata element with empty calcitems and tablecalcitems children.
    ''' </summary>
    Private Sub Addcalcdata(ByRef xmlelem As System.Xml.XmlElement)
        Dim doc As XmlDocument = xmlelem.OwnerDocument
        Dim Calcdatanode As XmlElement = doc.CreateElement("", "calcdata", "")
        xmlelem.AppendChild(Calcdatanode)
        Dim calcnode As XmlElement = doc.CreateElement("", "calcitems", "")
        Calcdatanode.AppendChild(calcnode)
        Dim calctablenode As XmlElement = doc.CreateElement("", "tablecalcitems", "")
        Calcdatanode.AppendChild(calctablenode)
    End Sub
    ''' <summary>
    ''' Writes project information as item elements under attribs/attriblist, using the first row of
    ''' prj_project. If the query fails or returns no rows, the two container elements are still
    ''' present but empty.
    ''' </summary>
    Private Sub Addattribs(ByRef xmlelem As System.Xml.XmlElement)
        Dim doc As XmlDocument = xmlelem.OwnerDocument
        Dim attnode As XmlElement = doc.CreateElement("", "attribs", "")
        xmlelem.AppendChild(attnode)

        Dim attilistnode As XmlElement = doc.CreateElement("", "attriblist", "")
        attnode.AppendChild(attilistnode)

        Dim sql As String = "select * from prj_project"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询工程信息出错") Then Exit Sub
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Exit Sub

        Dim Itemnode As XmlElement
        Itemnode = doc.CreateElement("", "item", "")
        Itemnode.SetAttribute("name", "Gcmc")
        ' The value of each item comes straight from a column of that first row.
        Itemnode.SetAttribute("value", ds.Tables(0).Rows(0).Item("name"))
        Itemnode.SetAttribute("caption", "工程名称")
        attilistnode.AppendChild(Itemnode)

        Itemnode = doc.CreateElement("", "item", "")
        Itemnode.SetAttribute("name", "Jmc")
        Itemnode.SetAttribute("value", ds.Tables(0).Rows(0).Item("area"))
        Itemnode.SetAttribute("caption", "建筑面积")
        attilistnode.AppendChild(Itemnode)

        Itemnode = doc.CreateElement("", "item", "")
        Itemnode.SetAttribute("name", "Bzdw")
        Itemnode.SetAttribute("value", ds.Tables(0).Rows(0).Item("writeunit"))
        Itemnode.SetAttribute("caption", "编制单位")
        attilistnode.AppendChild(Itemnode)

        Itemnode = doc.CreateElement("", "item", "")
        Itemnode.SetAttribute("name", "Bzr")
        Itemnode.SetAttribute("value", ds.Tables(0).Rows(0).Item("writer"))
        Itemnode.SetAttribute("caption", "编制人")
        attilistnode.AppendChild(Itemnode)

        Itemnode = doc.CreateElement("", "item", "")
        Itemnode.SetAttribute("name", "Jsdw")
        Itemnode.SetAttribute("value", ds.Tables(0).Rows(0).Item("createunit"))
        Itemnode.SetAttribute("caption", "建设单位")
        attilistnode.AppendChild(Itemnode)

        ' Unlike the other items, this one is not read from the database. Its value follows mode,
        ' and its items attribute lists both choices.
        Itemnode = doc.CreateElement("", "item", "")
        Itemnode.SetAttribute("name", "Jjlx")
        If mode = 0 Then
            Itemnode.SetAttribute("value", "工程量清单计价")
        Else
            Itemnode.SetAttribute("value", "定额计价")
        End If
        Itemnode.SetAttribute("caption", "计价类型")
        Itemnode.SetAttribute("items", "工程量清单计价,定额计价")
        attilistnode.AppendChild(Itemnode)

    End Sub
    Private Sub Addrefer(ByRef xmlelem As System.Xml.XmlElement)
        Dim doc As XmlDocument = xmlelem.OwnerDocument
        Dim ReferNode As XmlElement = doc.CreateElement("", "refer", "")
        xmlelem.AppendChild(ReferNode)
    End Sub
    ''' <summary>
    ''' Appends hztj with a single tj1 child whose attributes are fixed.
    ''' </summary>
    Private Sub AddHztj(ByRef xmlelem As System.Xml.XmlElement)
        Dim doc As XmlDocument = xmlelem.OwnerDocument
        Dim TjNode As XmlElement = doc.CreateElement("", "hztj", "")
        xmlelem.AppendChild(TjNode)
        Dim tjnode1 As XmlElement = doc.CreateElement("", "tj1", "")
        tjnode1.SetAttribute("LB", "全部")
        tjnode1.SetAttribute("PRIFIX", "2")
        TjNode.AppendChild(tjnode1)
    End Sub
    ''添加文件夹信息
    Private Sub AddFolder(ByRef xmlelem As System.Xml.XmlElement)
        ' RadioBtnqdde selects the grouped list path. Either of the other two radio buttons goes
        ' to AddSWLFolder, which reads m_isQDRule to tell them apart.
        If RadioBtnqdde.Checked = True Then
            AddQddeFolder(xmlelem)

        Else
            AddSWLFolder(xmlelem)
        End If
    End Sub
    ''' <summary>
    ''' Builds a top Folder, then one child Folder per fb_name group. Each class-type list inside a
    ''' group is handed to ShouGaoQDClass (mode 0) or ShouGaoDeClass to write its nodes. In mode 0,
    ''' ItemUIDCol is shared across all groups.
    ''' </summary>
    Private Sub AddQddeFolder(ByRef xmlelem As System.Xml.XmlElement)
        Dim doc As XmlDocument = xmlelem.OwnerDocument
        Dim folderNode As XmlElement = doc.CreateElement("", "Folder", "")
        folderNode.SetAttribute("name", "单项工程")
        xmlelem.AppendChild(folderNode)
        ' The result collections must be loaded before the lists are built; GetDatas does this
        ' only once.
        GetDatas()
        Dim ItemUIDCol As New Collection
        Dim qdkResultlist As New ArrayList
        If mode = 0 Then
            GetListByQd(CheckFs.Checked, CheckZero.Checked, CheckGridCom.Checked, qdkResultlist)
            Dim fbNameCol As Collection = Nothing
            Dim GroupCol As Collection = Nothing
            GetGroupList(qdkResultlist, fbNameCol, GroupCol)
            ' GetGroupList leaves GroupCol Nothing when no rows survived filtering. The file then
            ' holds only the empty top folder.
            If GroupCol Is Nothing Then Exit Sub
            For i As Integer = 1 To fbNameCol.Count
                Dim doc1 As XmlDocument = xmlelem.OwnerDocument
                Dim folderNode1 As XmlElement = doc1.CreateElement("", "Folder", "")
                folderNode1.SetAttribute("name", fbNameCol(i))
                folderNode.AppendChild(folderNode1)
                Dim classcol As Collection = GroupCol(CStr(fbNameCol(i)))
                If classcol.Count = 0 Then Continue For
                For j As Integer = 1 To classcol.Count
                    Dim shgcls As New ShouGaoQDClass
                    If CType(classcol(j), System.Collections.ArrayList).Count = 0 Then Continue For
                    Dim classname As String = ""
                    ' Every row in one list has the same type name, so the type is read from the
                    ' first item through classTypeCol.
                    classname = classTypeCol(CType(CType(classcol(j), System.Collections.ArrayList).Item(0), DataResluts).cptclass)
                    shgcls.AddNodes(classcol(j), classname, folderNode1, False, ItemUIDCol)
                Next
            Next
        Else
            GetListByde(CheckFs.Checked, CheckZero.Checked, CheckGridCom.Checked, qdkResultlist)
            Dim fbNameCol As Collection = Nothing
            Dim GroupCol As Collection = Nothing
            GetGroupList(qdkResultlist, fbNameCol, GroupCol)
            If GroupCol Is Nothing Then Exit Sub
            For i As Integer = 1 To fbNameCol.Count
                Dim doc1 As XmlDocument = xmlelem.OwnerDocument
                Dim folderNode1 As XmlElement = doc1.CreateElement("", "Folder", "")
                folderNode1.SetAttribute("name", fbNameCol(i))
                folderNode.AppendChild(folderNode1)
                Dim classcol As Collection = GroupCol(CStr(fbNameCol(i)))
                If classcol.Count = 0 Then Continue For
                For j As Integer = 1 To classcol.Count
                    Dim shgcls As New ShouGaoDeClass
                    ' In this branch init is called before the empty-list check, unlike the mode 0
                    ' branch.
                    shgcls.init(CType(classcol(j), System.Collections.ArrayList))
                    If CType(classcol(j), System.Collections.ArrayList).Count = 0 Then Continue For
                    Dim classname As String = ""
                    classname = classTypeCol(CType(CType(classcol(j), System.Collections.ArrayList).Item(0), DataResluts).cptclass)
                    shgcls.AddNodes(classcol(j), classname, folderNode1, False, False)
                Next
            Next
        End If

    End Sub
    ''实物清单工程量  
    Private Sub AddSWLFolder(ByRef xmlelem As System.Xml.XmlElement)
        Dim doc As XmlDocument = xmlelem.OwnerDocument
        Dim folderNode As XmlElement = doc.CreateElement("", "Folder", "")
        folderNode.SetAttribute("name", "单项工程")
        xmlelem.AppendChild(folderNode)
        GetDatas()

        Dim swlList As New ArrayList

        If mode = 0 Then
            ' m_isQDRule is passed through, and GetListBySWL uses it to pick between the
            ' swlQD/zdyQD sets and the swl/zdy sets.
            If m_isQDRule = True Then
                GetListBySWL(m_isQDRule, CheckFs.Checked, CheckZero.Checked, CheckGridCom.Checked, swlList)
            Else
                GetListBySWL(m_isQDRule, CheckFs.Checked, CheckZero.Checked, CheckGridCom.Checked, swlList)
            End If
            Dim fbNameCol As Collection = Nothing
            Dim GroupCol As Collection = Nothing
            GetGroupList(swlList, fbNameCol, GroupCol)
            If GroupCol Is Nothing Then Exit Sub
            For i As Integer = 1 To fbNameCol.Count
                Dim doc1 As XmlDocument = xmlelem.OwnerDocument
                Dim folderNode1 As XmlElement = doc1.CreateElement("", "Folder", "")
                folderNode1.SetAttribute("name", fbNameCol(i))
                folderNode.AppendChild(folderNode1)
                Dim classcol As Collection = GroupCol(CStr(fbNameCol(i)))
                If classcol.Count = 0 Then Continue For
                For j As Integer = 1 To classcol.Count
                    Dim shgcls As New ShouGaoQDClass
                    If CType(classcol(j), System.Collections.ArrayList).Count = 0 Then Continue For
                    Dim classname As String = ""
                    classname = classTypeCol(CType(CType(classcol(j), System.Collections.ArrayList).Item(0), DataResluts).cptclass)
                    ' True and a new Collection are passed here, whereas the list path passes
                    ' False and the shared ItemUIDCol.
                    shgcls.AddNodes(classcol(j), classname, folderNode1, True, New Collection)
                Next
            Next
        End If

    End Sub
    ''' <summary>
    ''' Sorts the list with GJQddeReverserClass. It then groups the rows by fb_name, and inside each
    ''' group by the type name found through classTypeCol. fbnamecol keeps the groups in order of
    ''' first appearance after sorting. For example, rows with fb_name A, A, B become groups A and
    ''' B, each with a sub-collection keyed by type. An empty list leaves both ByRef outputs
    ''' untouched.
    ''' </summary>
    Private Sub GetGroupList(ByVal list As ArrayList, ByRef fbnamecol As Collection, ByRef groupCol As Collection)
        If list.Count = 0 Then Exit Sub

        Dim comparer As New GJQddeReverserClass
        list.Sort(comparer)
        groupCol = New Collection
        fbnamecol = New Collection
        For i As Integer = 0 To list.Count - 1
            Dim res As DataResluts = DirectCast(list(i), DataResluts)
            Dim subcol As Collection
            ' Collection lookups by key are used for both levels, so fb_name and the type name act
            ' as keys.
            If groupCol.Contains(res.fb_name) = True Then
                subcol = groupCol.Item(res.fb_name)
            Else
                subcol = New Collection
                groupCol.Add(subcol, res.fb_name)
                fbnamecol.Add(res.fb_name)
            End If
            Dim classname As String = classTypeCol(res.cptclass)

            Dim arlist As ArrayList
            If subcol.Contains(classname) = True Then
                arlist = subcol.Item(classname)
            Else
                arlist = New ArrayList
                subcol.Add(arlist, classname)
            End If
            arlist.Add(res)

        Next
    End Sub

    ''' <summary>
    ''' Runs only with the four mode-0 entries. Entry 1 includes the qdk and Dek sets; if entry 1 is
    ''' unchecked, entry 0 includes only the qdk sets. Entries 3 and 2 work the same way for Csqd
    ''' and Csde. Only the main collections use the caller's negative and combine flags. The sg and
    ''' union sets always keep negatives and are never merged.
    ''' </summary>
    Private Sub GetListByQd(fsbn As Boolean, zerobn As Boolean, iscombine As Boolean, ByRef list As ArrayList)
        If CheckListgcl.Items.Count = 4 Then
            If CheckListgcl.GetItemChecked(1) Then
                '分部清单
                AddCol(qdkResultCol, fsbn, zerobn, iscombine, list)
                AddCol(DekResultCol, fsbn, zerobn, iscombine, list)
                AddCol(sgqdkResultCol, True, zerobn, False, list)
                AddCol(sgDekResultCol, True, zerobn, False, list)
                AddCol(unionqdkResultCol, True, zerobn, False, list)
                AddCol(unionDekResultCol, True, zerobn, False, list)
            Else
                If CheckListgcl.GetItemChecked(0) Then
                    AddCol(qdkResultCol, fsbn, zerobn, iscombine, list)
                    AddCol(sgqdkResultCol, True, zerobn, False, list)
                    AddCol(unionqdkResultCol, True, zerobn, False, list)
                End If
            End If
            If CheckListgcl.GetItemChecked(3) Then
                '措施清单
                AddCol(CsqdResultcol, fsbn, zerobn, False, list)
                AddCol(CsdeResultCol, fsbn, zerobn, iscombine, list)
                AddCol(sgCsqdResultcol, True, zerobn, False, list)
                AddCol(sgCsdeResultCol, True, zerobn, False, list)
                AddCol(unionCsqdResultcol, True, zerobn, False, list)
                AddCol(unionCsdeResultCol, True, zerobn, False, list)
            Else
                If CheckListgcl.GetItemChecked(2) Then
                    AddCol(CsqdResultcol, fsbn, zerobn, False, list)
                    AddCol(sgCsqdResultcol, True, zerobn, False, list)
                    AddCol(unionCsqdResultcol, True, zerobn, False, list)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Needs no checklist entry. It always adds the main swl set (chosen by isQDRule),
    ''' sgqdkResultCol and the matching zdy qdk and Dek union sets. The zdy Csqd and Csde sets are
    ''' loaded but not added here.
    ''' </summary>
    Private Sub GetListBySWL(isQDRule As Boolean, nebn As Boolean, zerobn As Boolean, iscombine As Boolean, ByRef list As ArrayList)
        If isQDRule = True Then '执行清单计算规则
            '分部实物清单
            AddCol(swlQDResultCol, nebn, zerobn, iscombine, list)
            AddCol(sgqdkResultCol, True, zerobn, False, list)
            AddCol(zdyQDUnionqdkResultCol, True, zerobn, False, list)
            AddCol(zdyQDUnionDekResultCol, True, zerobn, False, list)
        Else
            '分部实物清单
            AddCol(swlResultCol, nebn, zerobn, iscombine, list)
            AddCol(sgqdkResultCol, True, zerobn, False, list)
            AddCol(zdyUnionqdkResultCol, True, zerobn, False, list)
            AddCol(zdyUnionDekResultCol, True, zerobn, False, list)

            ''措施实物清单只有一个汇总后的
        End If
    End Sub

    ''' <summary>
    ''' Runs only with the two non-zero-mode entries. Entry 0 adds the Dek sets and entry 1 the Csde
    ''' sets, each as main, sg and union.
    ''' </summary>
    Private Sub GetListByde(nebn As Boolean, zerobn As Boolean, iscombine As Boolean, ByRef list As ArrayList)
        If CheckListgcl.Items.Count = 2 Then
            If CheckListgcl.GetItemChecked(0) Then
                '分部定额
                AddCol(DekResultCol, nebn, zerobn, iscombine, list)
                AddCol(sgDekResultCol, True, zerobn, False, list)
                AddCol(unionDekResultCol, True, zerobn, False, list)
            End If
            If CheckListgcl.GetItemChecked(1) Then
                '措施定额
                AddCol(CsdeResultCol, nebn, zerobn, iscombine, list)
                AddCol(sgCsdeResultCol, True, zerobn, False, list)
                AddCol(unionCsdeResultCol, True, zerobn, False, list)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends to list each DataResluts from col whose class is selected and that passes the sign
    ''' and zero filters. When iscombine is set, rows whose class is in GridCptClass are held back
    ''' per class and sent to CombingGrid. Merged rows are therefore appended after all the other
    ''' rows of this collection.
    ''' </summary>
    Public Sub AddCol(ByVal col As Collection, nebn As Boolean, ByVal ZeroBn As Boolean, iscombine As Boolean, ByRef list As ArrayList)
        Dim res As DataResluts
        Dim combciteemcol As New Collection
        For Each item In col
            res = DirectCast(item, DataResluts)
            '排除负数和0值
            If ClassNameCol.Contains(res.cptclass) = False Then Continue For
            ' Non-zero nebn keeps negatives and non-zero ZeroBn keeps near-zero values. For
            ' example, -2 is dropped when nebn is False, and 0.0004 or -0.0003 is dropped when
            ' ZeroBn is False, because its absolute value is below 0.0005.
            If (res.result < 0 And nebn = False) Or (Math.Abs(res.result) < 0.0005 And ZeroBn = False) Then Continue For
            If iscombine Then
                If GridCptClass.Contains(res.cptclass) Then
                    If combciteemcol.Contains(res.cptclass) Then
                        CType(combciteemcol.Item(res.cptclass), ArrayList).Add(res)
                    Else
                        Dim reslist As New ArrayList
                        reslist.Add(res)
                        combciteemcol.Add(reslist, res.cptclass)
                    End If

                Else
                    list.Add(res)
                End If

            Else
                list.Add(res)
            End If

        Next
        If iscombine Then
            CombingGrid(combciteemcol, list)
        End If
    End Sub
    ''' <summary>
    ''' For each class in gridCol, it sorts the rows with GridReverserClass and walks them in order.
    ''' It folds each run of consecutive rows that agree on qd_no, value, floorfrom, Gj_name,
    ''' remark, TQD and pfid into the first row of the run. Only neighbours are compared, so the
    ''' sort must bring matching rows together.
    ''' </summary>
    Private Sub CombingGrid(gridCol As Collection, ByRef list As ArrayList)
        Dim gridlist As ArrayList
        If gridCol Is Nothing OrElse gridCol.Count = 0 Then Exit Sub
        Dim comparer As New GridReverserClass
        Dim combiterm As New DataResluts
        Dim res As DataResluts
        Dim formula As String
        Dim result As Double
        Dim combpos As String
        Dim count As Integer
        For i As Integer = 1 To gridCol.Count
            gridlist = gridCol(i)
            '要先对各个构件进行排序
            gridlist.Sort(comparer)
            ' combiterm is the current run's first row, and formula, result and combpos gather the
            ' run's totals until the run ends.
            combiterm = DirectCast(gridlist(0), DataResluts)
            formula = combiterm.formula
            result = combiterm.result
            combpos = combiterm.position
            count = 1
            If gridlist.Count = 1 Then
                list.Add(combiterm)
            Else
                For j As Integer = 1 To gridlist.Count - 1
                    res = DirectCast(gridlist(j), DataResluts)
                    If combiterm.qd_no = res.qd_no And combiterm.value = res.value And combiterm.floorfrom = res.floorfrom And combiterm.Gj_name = res.Gj_name And combiterm.remark = res.remark And combiterm.TQD = res.TQD And combiterm.pfid = res.pfid Then
                        '可合并构件
                        result += res.result
                        ' The merged row takes its position from the last merged row whose fid
                        ' equals its pfid. If no such row exists, it keeps the first row's
                        ' position.
                        If res.fid = res.pfid Then
                            combpos = res.position
                        End If
                        If count = 1 Then
                            Dim gjid As String = GetGirdMS(combiterm.Gj_id)
                            Dim gjid2 As String = GetGirdMS(res.Gj_id)
                            formula = "【" & combiterm.Gj_name & "(" & gjid & ")】" & combiterm.formula & "+" & "【" & res.Gj_name & "(" & gjid2 & ")】" & res.formula
                        Else
                            Dim gjid2 As String = GetGirdMS(res.Gj_id)
                            formula += "+" & "【" & res.Gj_name & "(" & gjid2 & ")】" & res.formula
                        End If
                        count += 1
                    Else
                        '不可合并构件
                        If count = 1 Then
                            list.Add(combiterm)
                        Else
                            combiterm.formula = formula
                            combiterm.result = result
                            combiterm.position = combpos
                            list.Add(combiterm)
                        End If
                        combiterm = res
                        formula = combiterm.formula
                        result = combiterm.result
                        combpos = combiterm.position
                        count = 1
                    End If
                    ' On the last row, the open run is written here, because the loop has no step
                    ' after it.
                    If j = gridlist.Count - 1 Then
                        If count = 1 Then
                            list.Add(combiterm)
                        Else
                            combiterm.formula = formula
                            combiterm.result = result
                            combiterm.position = combpos
                            list.Add(combiterm)
                        End If
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the descript of the pub_cpt_item row with this id, or an empty string if the query
    ''' fails or finds nothing.
    ''' </summary>
    Public Function GetGirdMS(ByVal id As Integer) As String
        Dim ds As DataSet = Nothing
        Dim wjm As String = ""
        Dim strs As String = "select descript from pub_cpt_item where id =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(strs, ds, "查询公共构件出错") Then Return wjm
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Return wjm
        wjm = ds.Tables(0).Rows(0).Item(0)
        ds.Dispose()
        ds = Nothing
        Return wjm

    End Function
    ''' <summary>
    ''' The first call loads every result collection, and later calls do nothing. GetZDYDataResluts
    ''' runs twice: False fills the swl/zdy sets and True fills the swlQD/zdyQD sets that
    ''' GetListBySWL picks from.
    ''' </summary>
    Private Sub GetDatas()
        If isFirst Then
            Dim Obj As New GetDataClass
            Obj.GetDataResluts(mode, m_dicNotShowResultClassname, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, _
                              sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, _
                              unionqdkResultCol, unionDekResultCol, unionCsqdResultcol, unionCsdeResultCol)
            ''获取以前的自定义汇总实物清单
            Obj.GetZDYDataResluts(mode, m_dicNotShowResultClassname, False, swlResultCol, zdyUnionqdkResultCol, zdyUnionDekResultCol, zdyUnionCsqdResultcol, zdyUnionCsdeResultCol)

            Obj.GetZDYDataResluts(mode, m_dicNotShowResultClassname, True, swlQDResultCol, zdyQDUnionqdkResultCol, zdyQDUnionDekResultCol, zdyQDUnionCsqdResultcol, zdyQDUnionCsdeResultCol)

            isFirst = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the check tree: a root node, one child per type in id order except the hidden ones,
    ''' their classes from AddSubNode, then the hand-entered and custom nodes. GetClassNameCol
    ''' relies on the custom node being added last. Every node starts checked.
    ''' </summary>
    Private Sub InitNode(dicNotShowReusltType As Dictionary(Of String, String))
        TreeViewCom.Nodes.Clear()
        Dim treenode As TreeNode = TreeViewCom.Nodes.Add("所有构件")
        treenode.Checked = True
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select id,cpttype from pub_cpt_type order by id", ds, "查询图层信息") Then Exit Sub
        Dim TRw As DataRow
        Dim pNode As TreeNode
        For Each TRw In ds.Tables(0).Rows
            If dicNotShowReusltType.ContainsKey(TRw("cpttype").ToString) Then
                Continue For
            End If
            pNode = treenode.Nodes.Add(CStr(TRw.Item("cpttype")))
            pNode.Checked = True

            AddSubNode(pNode, CInt(TRw.Item("id")))
        Next
        pNode = treenode.Nodes.Add("手工")
        pNode.Checked = True
        pNode = treenode.Nodes.Add("自定义")
        pNode.Checked = True

        treenode.Expand()

    End Sub
    ''' <summary>
    ''' Adds one checked child per pub_cpt_class row whose pid equals the type id. These child texts
    ''' are the class names that later fill ClassNameCol.
    ''' </summary>
    Private Sub AddSubNode(ByRef PNode As TreeNode, ByVal pid As Integer)
        Dim ds1 As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If Not g_db.QueryInterfacePara("select typename from pub_cpt_class where pid=?", ds1, "查询图层信息出错！") Then Exit Sub
        Dim subnode As TreeNode
        Dim i As Integer
        For i = 0 To ds1.Tables(0).Rows.Count - 1
            subnode = New TreeNode
            subnode.Checked = True
            subnode.Text = ds1.Tables(0).Rows(i).Item("typename")

            PNode.Nodes.Add(subnode)
        Next
    End Sub

    ''' <summary>
    ''' A root change sets every type and class node to match the root, and a type-node change sets
    ''' its class nodes. Setting Checked in code raises AfterCheck again for each child, so the
    ''' cascade repeats one level down. A class-node change does nothing.
    ''' </summary>
    Private Sub TreeViewCom_Aftercheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewCom.AfterCheck
        Dim cn As TreeNode
        cn = e.Node
        If cn.Level = 0 Then
            IsLeveOne = True
            Dim p As TreeNode = Nothing
            Dim s As TreeNode = Nothing
            For Each p In cn.Nodes
                p.Checked = cn.Checked
                For Each s In p.Nodes
                    s.Checked = p.Checked
                Next
            Next
            IsLeveOne = False
        ElseIf cn.Level = 1 Then
            IsLeveTow = True
            Dim p As TreeNode = Nothing
            For Each p In cn.Nodes
                p.Checked = cn.Checked
            Next
            IsLeveTow = False
        ElseIf cn.Level = 2 Then

        End If
    End Sub

    ''' <summary>
    ''' Checking RadioBtnQDswl turns the list rule on, and unchecking it turns the rule off.
    ''' RadioBtnDEswl's handler sets the rule the opposite way, so the two buttons agree on
    ''' m_isQDRule.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnQDswl.CheckedChanged
        If RadioBtnQDswl.Checked = True Then
            CheckListgcl.Enabled = True
            m_isQDRule = True
        Else
            CheckListgcl.Enabled = False
            m_isQDRule = False
        End If
    End Sub
    ''' <summary>
    ''' Enables the checklist only while RadioBtnqdde is checked, since only AddQddeFolder's list
    ''' builders read it.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnqdde.CheckedChanged
        If RadioBtnqdde.Checked = True Then
            CheckListgcl.Enabled = True
        Else
            CheckListgcl.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Checking RadioBtnDEswl makes AddSWLFolder use the swl/zdy sets instead of the swlQD/zdyQD
    ''' sets.
    ''' </summary>
    Private Sub RadioBtnDEswl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnDEswl.CheckedChanged
        If RadioBtnDEswl.Checked = True Then
            m_isQDRule = False
        Else
            m_isQDRule = True
        End If
    End Sub


End Class
