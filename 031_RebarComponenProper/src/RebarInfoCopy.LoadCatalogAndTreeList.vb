' Fills the form's two check trees and handles its buttons. On load, LoadRebarDefinitionCatalogXml
' reads the rebar catalog XML into an array of category names and a Collection of bar-name lists
' keyed by category. Each bar name is matched against the document's custom elements, and their
' ids are grouped by element type to form a third tree level. InitTreeList then fills the level
' tree. A check change in either tree spreads to children and parents, and BtnOK passes the two
' merge flags to DoDataMerging through RevitCommandManager.
Option Strict Off
Imports DevExpress.XtraTreeList.Nodes
Imports BaseControlLib
Imports BaseControlLib.Progress
Imports RebarFunc
Imports RevitLib

Partial Public Class RebarInfoCopy
    Inherits System.Windows.Forms.Form

    Private Sub RebarInfoCopy_Load(sender As Object, e As EventArgs)
        IsShow = True '每次打开窗体默认加载显示框和图例

        ' Starts as an empty array because the loader returns early without assigning when the XML
        ' cannot be read; the class tree then holds only its root node.
        Dim classtypes() As String = New String() {}   '当前存在的构建类型
        Dim gjType As Collection = New Collection
        'gjType为XML文件的@code值，classtype为钢筋类型
        '添加自定义

        cxtfilelist.Add("")
        ' Passing True keeps only the categories and bars marked 常用, so the tree shows that subset
        ' rather than the whole catalog.
        LoadRebarDefinitionCatalogXml(classtypes, gjType, True)

        '加载钢筋类型
        Dim node As TreeListNode = Me.TLClass.Nodes.Add(New Object() {"钢筋类别"})
        Dim elemfilter As RebarEngine.CustomElementManager = FilterElementClass.InitCustomElementManager(doc)
        ' A category node is added even when it has no bar list, so such categories appear as
        ' leaves without children.
        For Each subclassname In classtypes
            Dim subnode = node.Nodes.Add(New Object() {subclassname})
            If Not gjType.Contains(subclassname) Then
                Continue For
            End If
            Dim childnode As TreeListNode
            For Each child As String In gjType(subclassname)
                childnode = subnode.Nodes.Add(New Object() {child})
                ' The bar name goes into the node's Tag so later code can identify the class
                ' without reading the display text.
                childnode.Tag = child
                ClassNameList.Add(child)

                ' This default list is replaced by the three Contains checks below. Because they
                ' match substrings, a bar named 圈梁拉筋 also enters the 拉筋 branch and gets the union
                ' of both classes.
                Dim elemlist = elemfilter.FilterElemByClassName(child)
                Dim noneleclass As List(Of RebarEngine.ICustomElementBase)
                ' Column stirrups are stored under two class names, so the node collects elements
                ' from both, and both names are added to ClassNameList.
                If child.Contains("柱箍筋") Then
                    noneleclass = New List(Of RebarEngine.ICustomElementBase)
                    ClassNameList.Add("矩形柱箍筋")
                    ClassNameList.Add("圆柱箍筋")

                    For Each item In elemfilter.FilterElemByClassName("矩形柱箍筋")
                        noneleclass.Add(item)
                    Next
                    For Each item In elemfilter.FilterElemByClassName("圆柱箍筋")
                        noneleclass.Add(item)
                    Next
                    elemlist = noneleclass
                End If

                If child.Contains("门窗洞口暗梁") Then
                    noneleclass = New List(Of RebarEngine.ICustomElementBase)
                    ClassNameList.Add("洞口暗梁")
                    ClassNameList.Add("门窗洞口暗梁")
                    For Each item In elemfilter.FilterElemByClassName("洞口暗梁")
                        noneleclass.Add(item)
                    Next
                    For Each item In elemfilter.FilterElemByClassName("门窗洞口暗梁")
                        noneleclass.Add(item)
                    Next
                    elemlist = noneleclass
                End If

                If child.Contains("拉筋") Then
                    noneleclass = New List(Of RebarEngine.ICustomElementBase)
                    ClassNameList.Add("拉筋")
                    ClassNameList.Add("圈梁拉筋")
                    For Each item In elemfilter.FilterElemByClassName("拉筋")
                        noneleclass.Add(item)
                    Next
                    For Each item In elemfilter.FilterElemByClassName("圈梁拉筋")
                        noneleclass.Add(item)
                    Next
                    elemlist = noneleclass
                End If

                ' Groups element ids by their type id string. For example, ids 5, 6 and 7 with
                ' types 1001, 1001 and 1002 become {"1001": [5, 6], "1002": [7]}.
                Dim groupDic As New Dictionary(Of String, List(Of String))
                For Each item In elemlist
                    If groupDic.ContainsKey(item.Elem.type.ToString) Then
                        groupDic(item.Elem.type.ToString).Add(item.Id.ToString)
                    Else
                        Dim idlist As New List(Of String)
                        idlist.Add(item.Id.ToString)
                        groupDic.Add(item.Elem.type.ToString, idlist)
                    End If
                Next

                For Each item In groupDic
                    ' The key is parsed back with CInt to look up the type element. Its Name
                    ' labels the node, and the whole key/id-list pair is stored in Tag for later
                    ' use.
                    Dim subelemgroup = RebarFunc.PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(item.Key)))
                    Dim subsubnode = childnode.Nodes.Add(New Object() {subelemgroup.Name})
                    subsubnode.Tag = item
                Next

            Next
        Next

        ' Runs after the class tree is built, because InitTreeList also expands TLClass.
        Me.InitTreeList()
    End Sub


    ''' <summary>
    ''' 获取钢筋配筋定义库数据
    ''' </summary>
    ''' <param name="classtypes"></param>
    ''' <param name="gjType"></param>
    ''' <param name="b">默认返回全部分类；如果b==true就只返回常用钢筋分类</param>
    ''' <remarks></remarks>
    Public Shared Sub LoadRebarDefinitionCatalogXml(ByRef classtypes() As String, ByRef gjType As Collection,
                                      Optional b As Boolean = False)

        ' Stays Nothing until the first Code is kept. If none passes the filter, classtypes is set
        ' to Nothing, not to an empty array.
        Dim classtypeList() As String = Nothing
        Dim gjTypeCollection As New Collection

        Dim RebarDefinitionCatalogXmlname As String = RebarEngine.PubModule.CalDoc.SysPath & "\Data\RebarDefinitionCatalog.xml"
        Dim xmlDoc As Xml.XmlDocument = RebarEngine.XmlRebarData.GetXmlDocument(RebarDefinitionCatalogXmlname)
        ' Returning here leaves the caller's classtypes and gjType exactly as they were passed in.
        If xmlDoc Is Nothing Then Return

        Dim rootNode As Xml.XmlElement = xmlDoc.DocumentElement
        '遍历所有的Code元素
        Dim elemNodes = rootNode.GetElementsByTagName("Code")
        For j = 0 To elemNodes.Count - 1
            Dim codeNode As Xml.XmlElement = elemNodes.Item(j)
            Dim page As String = codeNode.GetAttribute("page")

            ' With b True this method keeps only the Codes whose page is 常用, and inside a kept Code it
            ' keeps only the gj entries whose page is 常用. GetAttribute returns an empty string for
            ' a missing attribute, so a gj without page is dropped too.
            If b = True Then
                If Not page Is Nothing Then
                    If Not page = "常用" Then
                        Continue For
                    End If
                End If
            End If

            Dim gj = codeNode.GetElementsByTagName("gj")
            '记录钢筋类型
            If classtypeList Is Nothing Then
                ' The array grows by one for each kept Code. With length 2, ReDim Preserve (2)
                ' gives length 3, and the new value goes into index 2.
                ReDim classtypeList(0)
            Else
                ReDim Preserve classtypeList(classtypeList.Length)
            End If
            classtypeList(classtypeList.Length - 1) = codeNode.GetAttribute("value")
            Dim gjss As New Collection

            For Each item In gj
                Dim page1 As String = CType(item, Xml.XmlElement).GetAttribute("page")
                If b = True Then
                    If Not page1 Is Nothing Then
                        If Not page1 = "常用" Then
                            Continue For
                        End If
                    End If
                End If
                gjss.Add(CType(item, Xml.XmlElement).GetAttribute("value"))
            Next
            '记录钢筋数据
            gjTypeCollection.Add(gjss, codeNode.GetAttribute("value"))
        Next
        classtypes = classtypeList
        gjType = gjTypeCollection '从RebarDefinitionCatalog.xml获取
    End Sub

    ''' <summary>
    ''' Rebuilds the level tree from scratch, so calling it again does not duplicate nodes.
    ''' </summary>
    Public Sub InitTreeList()
        '加载楼层信息
        TreeList_Level.Nodes.Clear()
        Dim rootnode = TreeList_Level.AppendNode(New Object() {"楼层数据"}, -1)
        Dim levelDic As New Dictionary(Of String, FloorDefinition)
        '加载当前项目的楼层明细
        RevitDBOClass.loadFloorInformation(doc, levelDic)
        For Each item In levelDic
            Dim levelnode = rootnode.Nodes.Add(New Object() {item.Key})
            ' Each level node carries the floor's element id in Tag, while the dictionary key is
            ' only the display text.
            levelnode.Tag = item.Value.mElementId
        Next
        TreeList_Level.EndUnboundLoad()
        ' Expanding to level 0 opens just the root, so the floor nodes are visible but not
        ' expanded.
        TreeList_Level.ExpandToLevel(0)
        TLClass.ExpandAll()
    End Sub

    Private Sub BtnTemp_rvt_Click(sender As Object, e As EventArgs) Handles BtnTemp_rvt.Click
        Dim myfiledialog As New OpenFileDialog
        myfiledialog.Filter = "Ifc files(*.rvt) | *.rvt"
        Dim mydialogresult = myfiledialog.ShowDialog()
        If mydialogresult = DialogResult.Cancel Then
            Return
        End If
        TextBox_PathRvt.Text = myfiledialog.FileName

        Dim path As String = TextBox_PathRvt.Text

        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo("正在导入rvt")
        Try

            ' The flag is raised only while the file opens. Finally resets it on both success and
            ' failure.
            RevitClass.IsOpenDoc = True
            linkedDoc = app.OpenDocumentFile(path)

        Catch ex As Exception
            MessageHelper.MessageBoxTool.ShowMessageBox("开启失败", "发生错误")
            ' Clearing the path on failure keeps the text box from naming a file that was never
            ' opened.
            TextBox_PathRvt.Text = ""
        Finally
            MarqueeProgress.close()
            RevitClass.IsOpenDoc = False
        End Try
    End Sub

    Private Sub BtnTemp_cxt_Click(sender As Object, e As EventArgs) Handles BtnTemp_cxt.Click
        Dim myfiledialog As New OpenFileDialog
        myfiledialog.Filter = "Ifc files(*.rac) | *.rac"
        Dim mydialogresult = myfiledialog.ShowDialog()
        If mydialogresult = DialogResult.Cancel Then
            Return
        End If
        ' Only the path is recorded here; nothing is loaded from the file at this point.
        TextBox_PathCxt.Text = myfiledialog.FileName
    End Sub

    Private Sub TLClass_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TLClass.AfterCheckNode
        ' Applies the new check state down to all children and then up to the parents, so parent
        ' nodes reflect their children.
        ControlHelper.TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        ControlHelper.TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList_Level.AfterCheckNode
        ControlHelper.TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        ControlHelper.TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        ' At least one of the two options must be checked, otherwise nothing is sent.
        If CheckBox_LKHB.Checked = False And CheckBox_GJHB.Checked = False Then
            MsgBox("【楼板】和【钢筋】请至少选择一个！", MsgBoxStyle.OkOnly, "发生错误")
            Exit Sub
        ElseIf CheckBox_LKHB.Checked = True And CheckBox_GJHB.Checked = True Then
            ' ckey is set to 2 only when both options are checked; with only one checked, its
            ' previous value is kept.
            ckey = 2
        End If
        ' DoDataMerging is sent as a Revit command along with both check states, so it can tell
        ' which merge to perform.
        RevitLib.RevitCommandManager.SendCommand(AddressOf DoDataMerging, CheckBox_LKHB.Checked, CheckBox_GJHB.Checked)
        ErrorText = ""
    End Sub
End Class
