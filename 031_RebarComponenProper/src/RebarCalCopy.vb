' Copies rebar calculation-formula rows from a SQL Server CE template file (.sdf) chosen in
' TextBox2 into the current database g_db. It also copies the rebar_graphy and rebar_graphy_mxd
' rows that those formulas reference through bmphmapid. On load the form builds two trees:
' TLClass, from the rebar definition catalog XML and the model's custom rebar elements grouped by
' name, and TreeList1, from the model's floors. BtnOK copies by checked floors and element groups
' through ExcuteCopy, which matches template rows on level and cpt_name and copies each graphic
' only when a row first needs it. SelectEleMerge instead lets the user pick elements in Revit, and
' CalCopy matches template rows on ParentID and element name. In both paths temp_db is only read
' and g_db only written, each target gets a gj_compute_result_copy row, and bmphmapid is rewritten
' to the new rebar_graphy id or "-1".
Imports System.Data.SqlClient
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports SqlDbOperating
Imports System.Xml
Imports RevitLib
Imports RevitGeometryLib
Imports System.Data.SqlServerCe
Imports DevExpress.XtraTreeList.Nodes
Imports BaseControlLib.Progress
Imports BaseControlLib.Exceptions
Imports BaseControlLib.ControlHelper


Public Class RebarCalCopy

    ''' <summary>
    ''' Read side of every copy: it is logged into the template path from TextBox2 at the start of
    ''' ExcuteCopy (via InitFromDB) and of CalCopy, and all inserts go to g_db instead.
    ''' </summary>
    Public temp_db As New SqlDB.DbClass

    ''' <summary>
    ''' 钢筋或带GUID的钢筋计算式map
    ''' </summary>
    ''' <remarks></remarks>
    Private Pub_cpt_itemDic As New Dictionary(Of String, String)

    ''' <summary>
    ''' 安装 钢筋或带GUID的计算式map
    ''' </summary>
    ''' <remarks></remarks>
    Private ins_cpt_itemDic As New Dictionary(Of String, String)
    Private EditedBeamDic As New Dictionary(Of String, String)

    ''' <summary>
    ''' Used for floors and picked elements, so it must be set before the form loads, because
    ''' InitTreeList reads floors from it during Load.
    ''' </summary>
    Public doc As Document = Nothing
    Public app As Autodesk.Revit.ApplicationServices.Application = Nothing
    ''' <summary>
    ''' GetCheckedLevel appends the id of each checked floor on every OK click and does not clear it
    ''' first, so ids from earlier clicks remain.
    ''' </summary>
    Public FloorListId As New List(Of String)
    ''' <summary>
    ''' Filled during Load with every catalog sub-type name plus the two member class names of the
    ''' composite sub-types; DoFunc accepts a picked element only when its Class value is in this
    ''' list. Duplicates can occur, which is harmless because the list is only queried with
    ''' Contains.
    ''' </summary>
    Public ClassNameList As New List(Of String)
    Public elemsldic As New Dictionary(Of String, String)
    Public ckey As Integer
    Public ckey1 As Integer
    Public ckey2 As Integer
    Public ErrorText As String = ""
    Public commandData As Autodesk.Revit.UI.ExternalCommandData = Nothing

    ''' <summary>
    ''' Shared, so a single flag serves all instances: Load sets it True, and both BtnClose and
    ''' FormClosed set it False.
    ''' </summary>
    Public Shared IsShow As Boolean = False
    Private Shared mDicXmlDoc As New Dictionary(Of String, XmlDocument)
    Private DefalueGjzsTableIdDic As New Dictionary(Of String, String)


    Private Sub RebarCalCopy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IsShow = True
        Dim classtypes() As String = New String() {}
        Dim gjType As Collection = New Collection
        ' Passing True drops every catalog type and sub-type marked IsCreate="否", so they get no
        ' tree nodes.
        LoadRebarDefinitionCatalogXml(classtypes, gjType, True)

        ' TLClass is built four levels deep: root "Class", component type, sub-type (Tag =
        ' sub-type name), and one leaf per element-name group whose Tag is a KeyValuePair of name
        ' and ids. GetCheckedClassName walks exactly these four levels.
        Dim node1 As DevExpress.XtraTreeList.Nodes.TreeListNode = TLClass.Nodes.Add(New Object() {"Class"})
        Dim elmeneList As RebarEngine.CustomElementManager = RebarFunc.FilterElementClass.InitCustomElementManager(doc)
        For Each className As String In classtypes
            Dim node2 As DevExpress.XtraTreeList.Nodes.TreeListNode = node1.Nodes.Add(New Object() {className})
            ' The type node is added before this test, so a type without a sub-type collection
            ' still shows as an empty node.
            If Not gjType.Contains(className) Then
                Continue For
            Else
                For Each elementtype As String In gjType(className)
                    Dim Tnode As DevExpress.XtraTreeList.Nodes.TreeListNode = node2.Nodes.Add(New Object() {elementtype})
                    Tnode.Tag = elementtype
                    ClassNameList.Add(elementtype)
                    Dim elemList As List(Of RebarEngine.ICustomElementBase) = elmeneList.FilterElemByClassName(elementtype)
                    ' For the five composite sub-types handled below, the list found by the
                    ' sub-type's own name is replaced by the elements of its two member classes.
                    ' For example, "柱钢筋" gathers the "纵筋" and "箍筋" elements, and those names also
                    ' enter ClassNameList so DoFunc accepts picks of them.
                    If elementtype.Contains("柱钢筋") Then
                        ClassNameList.Add("纵筋")
                        ClassNameList.Add("箍筋")
                        Dim elemList1 As New List(Of RebarEngine.ICustomElementBase)
                        For Each elem As RebarEngine.ICustomElementBase In elmeneList.FilterElemByClassName("纵筋")
                            elemList1.Add(elem)
                        Next

                        For Each elem As RebarEngine.ICustomElementBase In elmeneList.FilterElemByClassName("箍筋")
                            elemList1.Add(elem)
                        Next
                        elemList = elemList1
                    End If
                    If elementtype.Contains("梁钢筋") Then
                        ClassNameList.Add("上部钢筋")
                        ClassNameList.Add("下部钢筋")
                        Dim elemList1 As New List(Of RebarEngine.ICustomElementBase)
                        For Each elem As RebarEngine.ICustomElementBase In elmeneList.FilterElemByClassName("上部钢筋")
                            elemList1.Add(elem)
                        Next

                        For Each elem As RebarEngine.ICustomElementBase In elmeneList.FilterElemByClassName("下部钢筋")
                            elemList1.Add(elem)
                        Next
                        elemList = elemList1
                    End If
                    If elementtype.Contains("墙钢筋") Then
                        ClassNameList.Add("水平筋")
                        ClassNameList.Add("垂直筋")
                        Dim elemList1 As New List(Of RebarEngine.ICustomElementBase)
                        For Each elem As RebarEngine.ICustomElementBase In elmeneList.FilterElemByClassName("水平筋")
                            elemList1.Add(elem)
                        Next

                        For Each elem As RebarEngine.ICustomElementBase In elmeneList.FilterElemByClassName("垂直筋")
                            elemList1.Add(elem)
                        Next
                        elemList = elemList1
                    End If
                    If elementtype.Contains("板钢筋") Then
                        ClassNameList.Add("负筋")
                        ClassNameList.Add("受力筋")
                        Dim elemList1 As New List(Of RebarEngine.ICustomElementBase)
                        For Each elem As RebarEngine.ICustomElementBase In elmeneList.FilterElemByClassName("负筋")
                            elemList1.Add(elem)
                        Next

                        For Each elem As RebarEngine.ICustomElementBase In elmeneList.FilterElemByClassName("受力筋")
                            elemList1.Add(elem)
                        Next
                        elemList = elemList1
                    End If
                    If elementtype.Contains("条形基础钢筋") Then
                        ClassNameList.Add("纵筋")
                        ClassNameList.Add("板筋")
                        Dim elemList1 As New List(Of RebarEngine.ICustomElementBase)
                        For Each elem As RebarEngine.ICustomElementBase In elmeneList.FilterElemByClassName("纵筋")
                            elemList1.Add(elem)
                        Next

                        For Each elem As RebarEngine.ICustomElementBase In elmeneList.FilterElemByClassName("板筋")
                            elemList1.Add(elem)
                        Next
                        elemList = elemList1
                    End If
                    ' Groups element ids by elem.Elem.Name, so all elements sharing that value
                    ' fall under a single leaf.
                    Dim MNDic As New Dictionary(Of String, List(Of String))
                    For Each elem As RebarEngine.ICustomElementBase In elemList
                        If MNDic.ContainsKey(elem.Elem.Name.ToString) Then
                            MNDic(elem.Elem.Name.ToString).Add(elem.Id.ToString)
                        Else
                            Dim elemIdList As New List(Of String)
                            elemIdList.Add(elem.Id.ToString)
                            MNDic.Add(elem.Elem.Name.ToString, elemIdList)

                        End If
                    Next
                    For Each elemName As KeyValuePair(Of String, List(Of String)) In MNDic
                        ' The group key goes through CInt as an element id, so every Name value
                        ' here must be an integer string or CInt throws. The leaf then displays
                        ' that element's Name, not the key itself.
                        Dim elem As Element = RebarFunc.PubModule.m_doc.GetElement(New ElementId(CInt(elemName.Key)))
                        Dim enode As DevExpress.XtraTreeList.Nodes.TreeListNode = Tnode.Nodes.Add(New Object() {elem.Name})
                        ' The whole pair is kept as the Tag: GetCheckedClassName casts it back,
                        ' and ExcuteCopy parses the key and iterates the id list.
                        enode.Tag = elemName
                    Next
                Next
            End If
        Next

        InitTreeList()

    End Sub

    ''' <summary>
    ''' 加载构件定义目录XML
    ''' </summary>
    ''' <param name="classtypes"></param>
    ''' <param name="gjType"></param>
    ''' <remarks></remarks>
    Public Shared Sub LoadRebarDefinitionCatalogXml(ByRef classtypes() As String, ByRef gjType As Collection, Optional ByVal b As Boolean = False)
        ' Stays Nothing until the first accepted type, then grows by one slot per accepted type.
        Dim retClassTypes() As String = Nothing
        Dim retGjType As New Collection
        Dim xmlFilePath As String = RebarEngine.PubModule.CalDoc.SysPath & "\SystemDefine\RebarDefinitionCatalog.xml"
        Dim _XmlDoc As XmlDocument = RebarEngine.XmlRebarData.GetXmlDocument(xmlFilePath)
        ' When the XML cannot be loaded, both ByRef arguments keep the caller's values; Load's
        ' empty array then yields a tree with only the root.
        If _XmlDoc Is Nothing Then
            Return
        End If
        Dim xmlElement1 As XmlElement = _XmlDoc.DocumentElement

        Dim nodeList1 As XmlNodeList = xmlElement1.GetElementsByTagName("构件类型")
        For i As Integer = 0 To nodeList1.Count - 1
            Dim xmlElement2 As XmlElement = CType(nodeList1.Item(i), XmlElement)
            Dim value As String = xmlElement2.GetAttribute("IsCreate")
            ' The IsCreate filter applies only when b is True; otherwise every type is read.
            If b AndAlso value IsNot Nothing AndAlso value = "否" Then
                Continue For
            End If
            ' GetElementsByTagName searches all descendants, so sub-type elements at any depth
            ' under this type are collected.
            Dim nodeList2 As XmlNodeList = xmlElement2.GetElementsByTagName("构件子类型")
            If retClassTypes Is Nothing Then
                ReDim retClassTypes(0)
            Else
                ' Example: with two accepted types the length is 2; ReDim Preserve(2) makes it 3,
                ' and the new name goes into index 2.
                ReDim Preserve retClassTypes(retClassTypes.Length)
            End If
            retClassTypes(retClassTypes.Length - 1) = xmlElement2.GetAttribute("名称")


            Dim gjType_sub As New Collection
            For j As Integer = 0 To nodeList2.Count - 1
                Dim value1 As String = CType(nodeList2.Item(j), XmlElement).GetAttribute("IsCreate")
                If b AndAlso value1 IsNot Nothing AndAlso value1 = "否" Then
                    Continue For
                End If
                gjType_sub.Add(CType(nodeList2.Item(j), XmlElement).GetAttribute("名称"))
            Next
            ' The Collection is keyed by type name, so two types with the same 名称 make Add throw.
            ' If no type is accepted, classtypes returns Nothing while gjType is an empty
            ' Collection.
            retGjType.Add(gjType_sub, xmlElement2.GetAttribute("名称"))
        Next
        ' The outputs are assigned only at the end, so a failure during parsing leaves the
        ' caller's arguments untouched.
        classtypes = retClassTypes
        gjType = retGjType
    End Sub


    ''' <summary>
    ''' 初始化侧面树
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitTreeList()

        Me.TreeList1.Nodes.Clear()
        ' Top node of the floor tree; GetCheckedLevel looks only at this node's direct children.
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.TreeList1.AppendNode(New Object() {"楼层节点"}, -1) '添加顶级节点

        '加载楼层，以楼层为节点的信息
        Dim floors As Dictionary(Of String, FloorDefinition) = New Dictionary(Of String, FloorDefinition)
        RevitDBOClass.loadFloorInformation(Me.doc, floors)
        For Each floor As KeyValuePair(Of String, FloorDefinition) In floors
            Dim node1 As DevExpress.XtraTreeList.Nodes.TreeListNode = node.Nodes.Add(New Object() {floor.Key})
            ' The Tag must stay an ElementId, because GetCheckedLevel casts it back with CType to
            ' fetch the Level.
            node1.Tag = floor.Value.mElementId
        Next

        Me.TreeList1.EndUnboundLoad() '这个方法是形象的表示：将未绑定添加节点的方法
        Me.TreeList1.ExpandToLevel(0)

        Me.TLClass.ExpandAll()
    End Sub

    Private Sub BtnTemp_cxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTemp_cxt.Click
        Dim OpenFileD As New OpenFileDialog
        OpenFileD.Filter = "数据库文件 (*.sdf)|*.sdf"
        Dim DR As DialogResult = OpenFileD.ShowDialog
        If DR = Windows.Forms.DialogResult.Cancel Then
            Return
        Else
            TextBox2.Text = OpenFileD.FileName
        End If
    End Sub

    Private Sub TLClass_AfterCheckNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles TLClass.AfterCheckNode
        ' Passes the node's new check state to TreeTool for its child nodes and then for its
        ' parent nodes.
        Call TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        Call TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

    Private Sub TreeList1_AfterCheckNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
        ' Same handling as TLClass, applied to the floor tree.
        Call TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        Call TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        IsShow = False
        Me.Close()
    End Sub

    Private Sub Expand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Expand.Click
        If TLClass Is Nothing Then Return
        TLClass.ExpandAll()
    End Sub

    Private Sub Shrink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Shrink.Click
        If TLClass Is Nothing Then Return
        TLClass.CollapseToLevel(1)
    End Sub

    ''' <summary>
    ''' Walks children recursively, treating Checked and Indeterminate alike. It adds each tagged
    ''' child's Tag to classNames, expanding composite tags into their two member classes.
    ''' </summary>
    Public Sub GetCheckedParentNodes(ByVal MNode As DevExpress.XtraTreeList.Nodes.TreeListNode _
                                     , ByRef classNames As List(Of String) _
                                     , ByRef ElemNameList As List(Of String) _
                                     , ByRef ElemNamedic As Dictionary(Of String, List(Of String)))
        For m As Integer = 0 To MNode.Nodes.Count - 1
            If MNode.Nodes(m).CheckState <> CheckState.Unchecked Then
                If MNode.Nodes(m).Tag IsNot Nothing AndAlso MNode.Nodes(m).Tag.ToString <> "" Then
                    classNames.Add(MNode.Nodes(m).Tag.ToString)

                    ' Same composite pairs as in Load, plus "筏板基础钢筋", which expands to "底筋" and
                    ' "面筋" only here.
                    If MNode.Nodes(m).Tag.ToString = "条形基础钢筋" Then
                        classNames.Add("纵筋")
                        classNames.Add("板筋")
                    End If

                    If MNode.Nodes(m).Tag.ToString = "板钢筋" Then
                        classNames.Add("负筋")
                        classNames.Add("受力筋")
                    End If

                    If MNode.Nodes(m).Tag.ToString = "筏板基础钢筋" Then
                        classNames.Add("底筋")
                        classNames.Add("面筋")
                    End If

                    If MNode.Nodes(m).Tag.ToString = "柱钢筋" Then
                        classNames.Add("纵筋")
                        classNames.Add("箍筋")
                    End If

                    If MNode.Nodes(m).Tag.ToString = "梁钢筋" Then
                        classNames.Add("上部钢筋")
                        classNames.Add("下部钢筋")
                    End If

                    If MNode.Nodes(m).Tag.ToString = "墙钢筋" Then
                        classNames.Add("水平筋")
                        classNames.Add("垂直筋")
                    End If
                End If

                ' Tests the parent's Tag, not the child's: the display texts of children under a
                ' tagged node go into ElemNameList.
                If MNode.Tag IsNot Nothing AndAlso MNode.Tag.ToString <> "" Then
                    ElemNameList.Add(MNode.Nodes(m).GetDisplayText(0))
                End If

                If MNode.Nodes(m).Nodes.Count > 0 Then
                    GetCheckedParentNodes(MNode.Nodes(m), classNames, ElemNameList, ElemNamedic)
                    If MNode.Nodes(m).Tag IsNot Nothing AndAlso MNode.Nodes(m).Tag.ToString <> "" Then
                        ' The same ElemNameList object is stored under every key, so each entry
                        ' sees all names gathered during the entire walk. A repeated tag makes Add
                        ' throw.
                        ElemNamedic.Add(CStr(MNode.Nodes(m).Tag), ElemNameList)
                    End If

                End If
            End If
        Next
    End Sub
    Private Sub SelectEleMerge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectEleMerge.Click
        ' The pick runs in DoFunc through RevitCommandManager.SendCommand rather than directly in
        ' the click handler; no arguments are passed.
        RevitCommandManager.SendCommand(New RevitCommandManager.DoFunc(AddressOf DoFunc), New Object() {})
    End Sub

    Private Sub DoFunc(ByVal app As UIApplication, ByVal args() As Object)
        Dim EleIdList As List(Of ElementId)

        Dim Eles As IList(Of Reference) = Nothing
        Try
            ' Any exception ends the pick silently, including the cancellation exception that
            ' PickObjects throws when the user presses Esc.
            Eles = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, "选择钢筋构件")
        Catch ex As Exception                           '捕获异常
            Return
        End Try

        If Eles Is Nothing OrElse Eles.Count = 0 Then
            MsgBox("选择钢筋构件", , "提示")
            Return
        Else
            EleIdList = New List(Of ElementId)
            ' Ends as 1 if any pick is accepted and as 2 otherwise; 0 remains only when nothing
            ' was examined.
            Dim iIsEle As Integer = 0  '0,无钢筋构件，1：钢筋构件，2：其他构件或图元
            For i As Integer = 0 To Eles.Count - 1
                Dim ele As Element = doc.GetElement(Eles.Item(i).ElementId)
                Dim ClassPara As String = RevitDBOClass.GetPropertyValue(ele, "Class", RebarFunc.PubModule.m_doc)
                If ClassPara.Contains("钢筋") And ClassPara <> "附加钢筋" Then
                    ' The 混凝土图元 value is read as a list of integer ids, each ending in "$", and
                    ' every id found is queued for copying.
                    Dim elemsIdstr As String = RevitDBOClass.GetPropertyValue(RebarFunc.PubModule.m_doc.GetElement(Eles.Item(i).ElementId), "混凝土图元", RebarFunc.PubModule.m_doc)
                    While elemsIdstr <> ""
                        Dim Index As Integer = elemsIdstr.IndexOf("$")
                        Dim id_ As New ElementId(CInt(elemsIdstr.Substring(0, Index)))
                        If Not EleIdList.Contains(id_) Then EleIdList.Add(id_)
                        ' Example: "123$456$" gives Index 3 and id 123, leaves "$456$", and Remove
                        ' turns it into "456$"; the next pass yields 456 and "". An id without a
                        ' trailing "$" makes IndexOf return -1, and Substring then throws.
                        elemsIdstr = elemsIdstr.Substring(Index, elemsIdstr.Length - Index)
                        elemsIdstr = elemsIdstr.Remove(0, 1)
                    End While
                End If
                ' Only the picked element's own id depends on ClassNameList; ids from 混凝土图元 were
                ' already added for any class containing "钢筋" except "附加钢筋".
                If ClassNameList.Contains(ClassPara) Then
                    iIsEle = 1
                    ' The picked element's own id is checked for duplicates, as the ids taken from
                    ' 混凝土图元 above are.
                    If EleIdList.Contains(Eles.Item(i).ElementId) Then
                        Continue For
                    Else
                        EleIdList.Add(Eles.Item(i).ElementId)
                    End If
                Else
                    ' Value 2 is set only while no accepted pick has been seen, and a later
                    ' accepted pick resets it to 1. So picking [wall, column rebar] still copies,
                    ' and only all-unaccepted picks show the message.
                    If iIsEle = 0 Then
                        iIsEle = 2
                    End If
                End If
            Next

            If iIsEle = 2 Then
                MsgBox("选择的不是钢筋构件", , "提示")
                Return
            ElseIf iIsEle = 1 Then
                CalCopy(EleIdList)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Copies by picked element: the template's formula rows are grouped by ParentID and cpt_name
    ''' and matched to each element's id and name. Every template graphic is copied first, so
    ''' bmphmapid can be remapped.
    ''' </summary>
    Private Sub CalCopy(ByVal eleIdList As List(Of ElementId))
        If TextBox2.Text Is Nothing OrElse TextBox2.Text.ToString = "" Then
            MsgBox("选择模板文件名A", , "提示")
            Return
        End If
        ' Every exit after this point closes the progress window: the early return, the Catch
        ' before rethrowing, and the normal end.
        SingleProgress.Start()
        Try
        Dim ElementIDName As New Dictionary(Of String, String)
        For Each eleid As ElementId In eleIdList
            Dim ele As Element = doc.GetElement(eleid)
            Dim ClassPara As String = RevitDBOClass.GetPropertyValue(ele, "Class", RebarFunc.PubModule.m_doc)
            Dim elename As String = ele.Name
            ' Dictionary.Add throws on a repeated id; DoFunc passes each id only once.
            ElementIDName.Add(eleid.ToString, elename)

        Next
        temp_db.DbLogin(TextBox2.Text, "Null")
        Dim sql As String                 ''SQL语句
        sql = "select * from gj_compute_result"
        Dim gj_compute_result As New DataSet
        temp_db.QueryInterfacePara(sql, gj_compute_result, Nothing)  '得到表的信息

        ' A template without gj_compute_result rows ends the copy with no message and no inserts.
        If Not (gj_compute_result IsNot Nothing AndAlso gj_compute_result.Tables.Count <> 0) OrElse gj_compute_result.Tables(0).Rows.Count = 0 Then
            SingleProgress.Close()
            Return '错误
        End If

        ' Outer key is ParentID and inner key cpt_name; below, ParentID must equal the element id
        ' string and cpt_name the element name.
        Dim AllCalDataList As New Dictionary(Of String, Dictionary(Of String, List(Of DataRow)))
        For Each row As DataRow In gj_compute_result.Tables(0).Rows

            Dim Caldic As New Dictionary(Of String, List(Of DataRow))
            Dim cpt_name As String = row("cpt_name").ToString '记录获取计算式的钢筋名称
            Dim ParentID As String = row("ParentID").ToString 'ParentID,记录构件的ID（这里是ifc的GUID）

            If AllCalDataList.ContainsKey(ParentID) Then
                Caldic = AllCalDataList(ParentID)
            Else
                AllCalDataList.Add(ParentID, Caldic)
            End If

            If Caldic.ContainsKey(cpt_name) Then
                Caldic(cpt_name).Add(row)
            Else
                Dim datarowlist As New List(Of DataRow)
                datarowlist.Add(row)
                Caldic.Add(cpt_name, datarowlist)
            End If


        Next


        sql = "select * from gj_compute_result_copy"
        ' The same DataSet is reused for each query, and the loops below read Tables(0) after each
        ' one.
        temp_db.QueryInterfacePara(sql, gj_compute_result, Nothing)  '得到表的信息
        Dim AllCalCopyDataList As New Dictionary(Of String, List(Of DataRow))
        If gj_compute_result IsNot Nothing AndAlso gj_compute_result.Tables.Count > 0 Then
            For Each row As DataRow In gj_compute_result.Tables(0).Rows
                ' These rows are grouped by their rebar_graphy_id column. Below, the group under a
                ' graphic's old id is written to rebar_graphy_mxd with that column replaced by the
                ' new id.
                Dim cpt_name As String = row("rebar_graphy_id").ToString
                If AllCalCopyDataList.ContainsKey(cpt_name) Then
                Else
                    AllCalCopyDataList.Add(cpt_name, New List(Of DataRow))
                End If
                AllCalCopyDataList(cpt_name).Add(row)
            Next
        End If

        Dim rebar_graphyIdDic As New Dictionary(Of String, String)
        sql = "select * from rebar_graphy"
        temp_db.QueryInterfacePara(sql, gj_compute_result, Nothing)  '得到表的信息
        If gj_compute_result IsNot Nothing AndAlso gj_compute_result.Tables.Count > 0 Then
            For Each row As DataRow In gj_compute_result.Tables(0).Rows
                ' Every template rebar_graphy row is copied, whether or not a formula references
                ' it, and each gets a fresh id from GetMinTableNextID.
                Dim newid As Integer = DBOperationClass.GetMinTableNextID("rebar_graphy")
                Dim temp As String = CStr(row("id"))
                ' Maps old id to new id; if an old id repeats, the first mapping is kept, yet
                ' every row is still inserted.
                If rebar_graphyIdDic.ContainsKey(temp) = False Then
                    rebar_graphyIdDic.Add(temp, CStr(newid))
                End If
                sql = "insert into rebar_graphy values("
                For i As Integer = 0 To row.ItemArray.Length - 1
                    ' Every value is written as a quoted literal in column order, and the insert
                    ' has no column list. Template and target tables therefore need the same
                    ' columns in the same order.
                    If row.Table.Columns(i).ColumnName.ToLower = "id" Then
                        sql += "'" & CStr(newid) & "',"
                    Else
                        sql += "'" & SqlText(row.Item(i).ToString) & "',"
                    End If
                Next
                ' Drops the trailing comma left after the last value.
                sql = sql.TrimEnd(","c)
                sql += ")"
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)

                If AllCalCopyDataList.ContainsKey(temp) Then
                    For Each Dr As DataRow In AllCalCopyDataList(temp)
                        sql = "insert into rebar_graphy_mxd values("
                        For i As Integer = 0 To Dr.ItemArray.Length - 1
                            If Dr.Table.Columns(i).ColumnName.ToLower = "rebar_graphy_id" Then
                                sql += "'" & CStr(newid) & "',"
                            Else
                                sql += "'" & SqlText(Dr.Item(i).ToString) & "',"
                            End If
                        Next
                        sql = sql.TrimEnd(","c)
                        sql += ")"
                        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
                    Next
                End If

            Next
        End If

        For Each RebarID As ElementId In eleIdList
            Dim RebarName As String = ElementIDName.Item(RebarID.ToString)
            ' A log row is written for every picked element, even when no template rows match it
            ' below.
            sql = "insert into gj_compute_result_copy(ParentID,cpt_name) values('" & SqlText(RebarID.ToString) & "','" & SqlText(RebarName) & "')"
            g_db.ExecSQLPara(sql, True, "", CommandType.Text)

            If AllCalDataList.ContainsKey(RebarID.ToString) = False Then
                Continue For
            End If
            If AllCalDataList(RebarID.ToString).ContainsKey(RebarName) = False Then
                Continue For
            End If

            For Each DR As DataRow In AllCalDataList(RebarID.ToString).Item(RebarName)
                sql = "insert into gj_compute_result values("
                For i As Integer = 0 To DR.ItemArray.Length - 1
                    ' Example: a template row with bmphmapid "7", where graphic 7 was copied as
                    ' 120, is inserted with "120"; an id absent from the map becomes "-1".
                    If DR.Table.Columns(i).ColumnName.ToLower = "bmphmapid" Then
                        Dim refvalue As String = "-1"
                        If rebar_graphyIdDic.ContainsKey(DR.Item(i).ToString) Then
                            refvalue = rebar_graphyIdDic.Item(DR.Item(i).ToString)
                        End If
                        sql += "'" & refvalue & "',"
                    Else
                        sql += "'" & SqlText(DR.Item(i).ToString) & "',"
                    End If
                Next
                sql = sql.TrimEnd(","c)
                sql += ")"
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next
        Next

        Catch
            ' Closes the progress window before rethrowing, so it does not stay open after a
            ' failure.
            SingleProgress.Close()
            Throw
        End Try
        SingleProgress.Close()
        ' The elapsed-time text is read after Close and appended to the success message.
        Dim cosTime As String = SingleProgress.GetNumTime
        MsgBox("复制" & eleIdList.Count & "根钢筋计算式成功。" & cosTime, , "提示")
    End Sub

    Private Sub RebarInfoCopy_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        IsShow = False
    End Sub

    Private Sub InitFromDB(ByVal path As String)
        ' Logs temp_db into the template file, passing the literal string "Null" as the second
        ' argument.
        temp_db.DbLogin(path, "Null")

    End Sub


    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' Inputs are checked in a fixed order: template path, then checked element groups, then
        ' checked floors; the first failure shows its message and stops.
        If String.IsNullOrWhiteSpace(TextBox2.Text) Then
            MsgBox("选择模板文件名A", , "提示")
            Return
        End If

        Dim ClassNameDic As Dictionary(Of String, List(Of String)) = GetCheckedClassName()
        If ClassNameDic.Count = 0 Then
            MsgBox("请选择钢筋类型", , "提示")
            Return
        End If

        Dim levelList As List(Of Level) = Nothing
        GetCheckedLevel(levelList)
        If levelList Is Nothing OrElse levelList.Count = 0 Then
            MsgBox("请选择楼层", , "提示")
            Return
        End If
        Try
            SingleProgress.Start()
            SingleProgress.SetProgress("正在查找符合条件的构件...", 0.0)
            Dim copyCount As Integer = 0
            ExcuteCopy(levelList, ClassNameDic, copyCount)
            SingleProgress.Close()
            Dim cosTime As String = SingleProgress.GetNumTime

            MsgBox("复制" & copyCount & "根钢筋计算式成功。" & cosTime, , "提示")

        Catch ex As Exception
            SingleProgress.Close()

            ' A ProgressException is reported as a cancelled copy; any other exception shows its
            ' message. In both cases the progress window is closed first.
            If TypeOf ex Is ProgressException Then
                MsgBox("取消复制钢筋计算式！", MsgBoxStyle.Information, "提示")
            Else
                MsgBox(ex.Message, MsgBoxStyle.Information, "提示")
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Only fourth-level TLClass nodes (element-name leaves) are read, and only when Checked is
    ''' True. Their Tag pairs become the result, keyed by element name.
    ''' </summary>
    Private Function GetCheckedClassName() As Dictionary(Of String, List(Of String))
        Dim classid As New Dictionary(Of String, List(Of String))
        For Each node1 As DevExpress.XtraTreeList.Nodes.TreeListNode In TLClass.Nodes
            For Each node2 As DevExpress.XtraTreeList.Nodes.TreeListNode In node1.Nodes
                For Each node3 As DevExpress.XtraTreeList.Nodes.TreeListNode In node2.Nodes
                    For Each node4 As DevExpress.XtraTreeList.Nodes.TreeListNode In node3.Nodes
                        If node4.Checked Then
                            Dim tagPair As KeyValuePair(Of String, List(Of String)) = CType(node4.Tag, KeyValuePair(Of String, List(Of String)))
                            ' Keys are element names. A name checked under two types is kept
                            ' once.
                            If Not classid.ContainsKey(tagPair.Key) Then classid.Add(tagPair.Key, tagPair.Value)
                        End If
                    Next
                Next

            Next
        Next
        Return classid
    End Function



    ''' <summary>
    ''' 获取勾选的楼层
    ''' </summary>
    ''' <param name="levelList"></param>
    ''' <remarks></remarks>
    Private Sub GetCheckedLevel(ByRef levelList As List(Of Level))
        ' Only the direct children of top-level nodes whose CheckState is exactly Checked are
        ' taken; indeterminate nodes are skipped.
        levelList = New List(Of Level)
        For s As Integer = 0 To TreeList1.Nodes.Count - 1
            Dim n1 As DevExpress.XtraTreeList.Nodes.TreeListNode = TreeList1.Nodes(s)

            For z As Integer = 0 To n1.Nodes.Count - 1
                If n1.Nodes(z).CheckState = CheckState.Checked Then
                    FloorListId.Add(CType(n1.Nodes(z).Tag, ElementId).ToString)
                    Dim ceng As Level = CType(doc.GetElement(CType(n1.Nodes(z).Tag, ElementId)), Level)
                    levelList.Add(ceng)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' 执行复制
    ''' </summary>
    ''' <param name="levelList">楼层列表</param>
    ''' <param name="dic">钢筋名称——钢筋ID列表</param>
    ''' <param name="copyCount"></param>
    ''' <remarks></remarks>
    Private Sub ExcuteCopy(ByVal levelList As List(Of Level), ByVal dic As Dictionary(Of String, List(Of String)), ByRef copyCount As Integer)
        ' Logs temp_db into the template path again, so each OK click reads the file currently
        ' named in TextBox2.
        InitFromDB(TextBox2.Text)
        Dim sql As String = ""
        Dim ds As DataSet = Nothing

        ' Rows are keyed by the template's level text, then cpt_name. Nothing or an empty result
        ' ends the copy before any insert, and copyCount stays as the caller set it.
        Dim all_gj_compute_result As Dictionary(Of String, Dictionary(Of String, List(Of DataRow))) = Load_gj_compute_result()        ' gj_compute_result
        If all_gj_compute_result Is Nothing OrElse all_gj_compute_result.Count = 0 Then
            Return
        End If
        Dim sys_rebar_graphy As Dictionary(Of String, List(Of DataRow)) = Load_sys_rebar_graphy()
        Dim sys_rebar_graphy_name As Dictionary(Of String, DataRow) = Load_sys_rebar_graphy_name()
        Dim rebar_graphyIdDic As New Dictionary(Of String, String)
        ' Progress per floor and per element group. Example: 4 floors and 5 groups give 25 and 5,
        ' so floor i=2, group num=3 reports 2*25+3*5=65. BtnOK guarantees both counts are above
        ' zero.
        Dim level_progress As Double = (100 / levelList.Count)
        Dim rebar_progress As Double = level_progress / dic.Count
        copyCount = 0
        For i As Integer = 0 To levelList.Count - 1
            Dim curLevel As Level = levelList(i)
            Dim level_name As String = RevitDBOClass.GetPropertyValue(curLevel, "Name", doc)
            Dim num As Integer = 0
            For Each nameIDList As KeyValuePair(Of String, List(Of String)) In dic
                ' The group key is again parsed as an element id, here only to show its Name in
                ' the progress text.
                Dim ele As Element = RebarFunc.PubModule.m_doc.GetElement(New ElementId(CInt(nameIDList.Key)))
                Dim rebarname As String = ele.Name
                SingleProgress.SetProgress("正在复制" & level_name & "层的钢筋信息。" & ";" & rebarname, i * level_progress + num * rebar_progress)
                For Each rebarid As String In nameIDList.Value
                    ' The log row holds ParentID = floor name and cpt_name = rebar id, unlike
                    ' CalCopy's element id and element name. It is written before the lookup, so
                    ' ids without template rows are logged too.
                    sql = "insert into gj_compute_result_copy(ParentID,cpt_name) values('" & SqlText(level_name) & "','" & SqlText(rebarid) & "')"
                    g_db.ExecSQLPara(sql, True, "", CommandType.Text)
                    ' A floor matches only if its Name equals the template's level text exactly,
                    ' and a rebar only if its id string equals cpt_name.
                    If all_gj_compute_result.ContainsKey(level_name.ToString) = False Then
                        Continue For
                    End If
                    If Not (all_gj_compute_result.Item(level_name.ToString).ContainsKey(rebarid)) Then
                        Continue For
                    End If
                    ' Counts ids that have template rows on this floor, not rows copied; an id
                    ' matched on two floors counts twice.
                    copyCount += 1
                    For Each DR As DataRow In all_gj_compute_result.Item(level_name.ToString).Item(rebarid)

                        sql = "insert into gj_compute_result values("
                        For i1 As Integer = 0 To DR.ItemArray.Length - 1
                            If DR.Table.Columns(i1).ColumnName.ToLower = "bmphmapid" Then
                                Dim refvalue As String = "-1"
                                Dim copyvalue As String = DR.Item(i1).ToString
                                ' The map persists across all floors and ids, so each referenced
                                ' template graphic is copied at most once per run, and
                                ' unreferenced graphics are not copied at all.
                                If rebar_graphyIdDic.ContainsKey(copyvalue) Then
                                    refvalue = rebar_graphyIdDic.Item(copyvalue)
                                Else
                                    Dim nameDr As DataRow = Nothing
                                    ' TryGetValue leaves nameDr as Nothing for an unknown id, and
                                    ' CopyRebarBitmap then returns "-1". That result is not
                                    ' cached, so the lookup repeats for the next row with the same
                                    ' id.
                                    sys_rebar_graphy_name.TryGetValue(copyvalue, nameDr)
                                    refvalue = CopyRebarBitmap(nameDr, sys_rebar_graphy, rebar_graphyIdDic)
                                End If
                                sql += "'" & refvalue & "',"
                            Else
                                sql += "'" & SqlText(DR.Item(i1).ToString) & "',"
                            End If
                        Next
                        sql = sql.TrimEnd(","c)
                        sql += ")"
                        g_db.ExecSQLPara(sql, True, "", CommandType.Text)

                    Next
                Next
                num += 1
            Next
        Next

    End Sub

    ''' <summary>
    ''' 拷贝钢筋表示
    ''' </summary>
    ''' <param name="nameDr"></param>
    ''' <param name="sys_rebar_graphyDic"></param>
    ''' <param name="rebar_graphyIdDic"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CopyRebarBitmap(ByVal nameDr As DataRow, ByVal sys_rebar_graphyDic As Dictionary(Of String, List(Of DataRow)), ByRef rebar_graphyIdDic As Dictionary(Of String, String)) As String
        ' Without a template graphic row, nothing is inserted and "-1" is written into bmphmapid.
        If nameDr Is Nothing Then
            Return "-1"
        End If
        Dim newid As Integer = DBOperationClass.GetMinTableNextID("rebar_graphy")
        Dim rebar_graphyID As String = CStr(nameDr("id"))
        If rebar_graphyIdDic.ContainsKey(rebar_graphyID) = False Then
            ' The mapping is recorded before the inserts, so later rows in ExcuteCopy that
            ' reference the same old id reuse the new id.
            rebar_graphyIdDic.Add(rebar_graphyID, CStr(newid))
        End If
        Dim sql As String = "insert into rebar_graphy values("
        For i As Integer = 0 To nameDr.ItemArray.Length - 1
            If nameDr.Table.Columns(i).ColumnName.ToLower = "id" Then
                sql += "'" & CStr(newid) & "',"
            Else
                sql += "'" & SqlText(nameDr.Item(i).ToString) & "',"
            End If
        Next
        sql = sql.TrimEnd(","c)
        sql += ")"
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        ' Detail rows are grouped by old graphic id in Load_sys_rebar_graphy; each is inserted
        ' with rebar_graphy_id replaced by the new id.
        If sys_rebar_graphyDic.ContainsKey(rebar_graphyID) Then
            For Each mDr As DataRow In sys_rebar_graphyDic.Item(rebar_graphyID)
                sql = "insert into rebar_graphy_mxd values("
                For i As Integer = 0 To mDr.ItemArray.Length - 1
                    If mDr.Table.Columns(i).ColumnName.ToLower = "rebar_graphy_id" Then
                        sql += "'" & CStr(newid) & "',"
                    Else
                        sql += "'" & SqlText(mDr.Item(i).ToString) & "',"
                    End If
                Next
                sql = sql.TrimEnd(","c)
                sql += ")"
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next
        End If
        Return CStr(newid)
    End Function


    ''' <summary>
    ''' 加载原始的gj_compute_result信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Load_gj_compute_result() As Dictionary(Of String, Dictionary(Of String, List(Of DataRow)))
        Dim sql As String                            '' SQL语句
        sql = "select * from gj_compute_result"      ''所有的计算式信息表
        Dim ds As New DataSet
        temp_db.QueryInterfacePara(sql, ds, Nothing)
        ' Returns Nothing when there is no table or no rows; ExcuteCopy takes that as nothing to
        ' copy.
        If Not (ds IsNot Nothing AndAlso ds.Tables.Count <> 0) OrElse ds.Tables(0).Rows.Count = 0 Then
            Return Nothing '错误
        End If

        Dim all_gj_compute_result As New Dictionary(Of String, Dictionary(Of String, List(Of DataRow)))

        For Each row As DataRow In ds.Tables(0).Rows
            '层是一样的，主要是层中的类型不同
            Dim cal_data_list As New Dictionary(Of String, List(Of DataRow))
            Dim level As String = row("level").ToString
            Dim cpt_name As String = row("cpt_name").ToString
            ' Rows sharing a level text share one inner dictionary; within it, rows are grouped by
            ' cpt_name.
            If all_gj_compute_result.ContainsKey(level) Then
                cal_data_list = all_gj_compute_result.Item(level)
            Else
                all_gj_compute_result.Add(level, cal_data_list)
            End If

            If cal_data_list.ContainsKey(cpt_name) Then
                cal_data_list.Item(cpt_name).Add(row)
            Else
                Dim dataRowList As New List(Of DataRow)
                dataRowList.Add(row)
                cal_data_list.Add(cpt_name, dataRowList)
            End If
        Next
        Return all_gj_compute_result
    End Function


    ''' <summary>
    ''' 加载原始的sys_rebar_graphy信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Load_sys_rebar_graphy() As Dictionary(Of String, List(Of DataRow))
        Dim sql As String                            '' SQL语句
        sql = "select * from rebar_graphy_mxd"
        Dim sys_rebar_graphy_mxd As DataSet = Nothing
        temp_db.QueryInterfacePara(sql, sys_rebar_graphy_mxd, Nothing)
        Dim sys_rebar_graphy As New Dictionary(Of String, List(Of DataRow))
        If sys_rebar_graphy_mxd IsNot Nothing AndAlso sys_rebar_graphy_mxd.Tables.Count > 0 Then
            For Each scrow As DataRow In sys_rebar_graphy_mxd.Tables(0).Rows
                Dim rebar_graphy_id As String = scrow("rebar_graphy_id").ToString
                ' Builds a list per rebar_graphy_id on first sight, so every detail row of a
                ' graphic ends up in one list.
                If sys_rebar_graphy.ContainsKey(rebar_graphy_id) = False Then
                    sys_rebar_graphy.Add(rebar_graphy_id, New List(Of DataRow))
                End If
                sys_rebar_graphy(rebar_graphy_id).Add(scrow)
            Next
        End If
        Return sys_rebar_graphy
    End Function

    ''' <summary>
    ''' 加载原始的sys_rebar_graphy名字信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Load_sys_rebar_graphy_name() As Dictionary(Of String, DataRow)
        Dim sql As String                            '' SQL语句
        sql = "select * from rebar_graphy"
        Dim sys_rebar_graphy As DataSet = Nothing
        temp_db.QueryInterfacePara(sql, sys_rebar_graphy, Nothing)
        Dim sys_rebar_graphy_name As New Dictionary(Of String, DataRow)
        If sys_rebar_graphy IsNot Nothing AndAlso sys_rebar_graphy.Tables.Count > 0 AndAlso sys_rebar_graphy.Tables(0).Rows.Count > 0 Then
            For Each scrow As DataRow In sys_rebar_graphy.Tables(0).Rows
                Dim rebar_graphy_id As String = scrow("id").ToString
                ' Keyed by id; two rebar_graphy rows with the same id make Add throw.
                sys_rebar_graphy_name.Add(rebar_graphy_id, scrow)
            Next
        End If
        Return sys_rebar_graphy_name
    End Function

    ''' <summary>
    ''' SQL 文本值转义
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        ' Doubles single quotes for use inside the quoted SQL literals above, e.g. "a'b" becomes
        ' "a''b"; Nothing becomes an empty string.
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

End Class
