' Lets the user show or hide Revit elements by specialty and CPT type through a three-level check
' tree: an all-categories root, specialty nodes with their classification children taken from the
' 3D config, and an unclassified leaf. On construction the form scans the document for elements
' hidden in the active view and pre-checks the classification pairs that stay shown. Each check
' change is turned into a list of specialty/CPT pairs, resolved to element ids, and handed with
' the check state to ExecuteShowHideHandler through its shared members. Raising the external event
' then runs the handler later, when Revit services the request.
Option Explicit On
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Common.AzComm3D
Imports RaldaZa.Common.AzCommon
Imports DevExpress.XtraTreeList

Imports DevExpress.XtraTreeList.Nodes
Imports RaldaZa.Revit.Function.FamilyPara
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports AZCommInit
Public Class GJXYFrm
    ''' <summary>
    ''' Handler that does the show/hide work; the form fills its shared members before each raise of
    ''' _exEvent.
    ''' </summary>
    Dim exc As ExecuteShowHideHandler
    Dim _exEvent As ExternalEvent

    Public IsStop As Boolean = True
    Dim isShow As Boolean = False
    Public mMateClass As MateClassification
    Dim IsChangeUnclassifiedVisible As Boolean
    ''' <summary>
    ''' Specialty/CPT pairs grouped by specialty name, rebuilt on every check change and passed to
    ''' the handler as the same list instance.
    ''' </summary>
    Private CptNameList As New List(Of CPTSpecialty)
    Private ReadOnly doc As Document
    Public Sub New(doc As Document)

        ' Stored first because both MateClassification and the hidden-element scan below read
        ' Me.doc.
        Me.doc = doc
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。

        mMateClass = New MateClassification(Me.doc, CommInit.AzXmlConfig3D.CptTypeMatchKeyList)

        ' 图纸属性初始化
        exc = New ExecuteShowHideHandler()
        _exEvent = ExternalEvent.Create(exc)

        ' Must run before InitTreeViewCptType, whose initial check states come from this result.
        Dim specialtyList = HideCTPTypeNameList(Me.doc)

        '初始化 CPT 类型
        InitTreeViewCptType(specialtyList)

    End Sub

    ''' <summary>
    ''' 读取Revit中被隐藏的CPT类型，定义专业CPT类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Private Function HideCTPTypeNameList(ByVal doc As Document) As List(Of CPTShowHideInfo)

        '获取Revit中所有构件
        Dim allFamilyCollector As New FilteredElementCollector(doc)
        ' Keeps instances only, not element types; elements without a Location are dropped in the
        ' loop.
        Dim allFamilyInstanceCollector = allFamilyCollector.WhereElementIsNotElementType()

        Dim specialtyList As New List(Of CPTShowHideInfo)

        For Each elem As Element In allFamilyInstanceCollector

            If elem.Location Is Nothing Then Continue For
            '获取构件的CPT类型
            Dim cpt = CommInit.PropertyOperate.GetPropertyValue(elem, "CPT")
            ' Elements with no CPT value belong to no pair and never reach the list.
            If String.IsNullOrEmpty(cpt) Then Continue For
            '获取构件的专业
            Dim SpecialtyName = CommInit.PropertyOperate.GetPropertyValue(elem, "AZ_SPECIALTY_NAME")

            '查找基本实体中是否存在此专业
            Dim speciRev = specialtyList.FirstOrDefault(Function(x) x.SpecialtyName = SpecialtyName AndAlso x.CPTName = cpt)
            ' One entry per (specialty, CPT) pair; the first element seen with that pair creates
            ' it.
            If speciRev Is Nothing Then
                speciRev = New CPTShowHideInfo(SpecialtyName, cpt)

                specialtyList.Add(speciRev)

            End If


            '如果标准中规则为不显示，则此处不再进行后续判断，继续判断下个元素。
            If Not speciRev.IsShow Then Continue For


            '如果修改图纸中构件的隐藏显示状态，则关联到classifyRule上
            If elem.IsHidden(doc.ActiveView) Then
                ' Once a pair is marked not shown, later elements of it are skipped above; for
                ' three elements of one pair where the second is hidden, the pair ends not shown
                ' and the third is never checked.
                speciRev.IsShow = False
            End If

        Next

        ' Empty when no located element has a CPT value, which InitTreeViewCptType treats as a
        ' first import.
        Return specialtyList


    End Function
    ''' <summary>
    ''' 初始化 CPT 类型
    ''' </summary>
    ''' <param name="specialtyList"></param>
    ''' <remarks></remarks>
    Private Sub InitTreeViewCptType(ByVal specialtyList As List(Of CPTShowHideInfo))

        ' Level-0 root; AfterCheckNode uses the node level to decide what a check means.
        Dim allNode As TreeListNode = Me.treeCPT.AppendNode(New Object() {"所有类别"}, 0)

        ' On a first import every classification node is left unchecked and only the root is
        ' checked.
        If specialtyList.Count = 0 Then
            '如果是空，说明是初次导入
            For Each specialty As SpecialtyItem In CommInit.AzXmlConfig3D.SpecialtysByCptTypeList
                Dim nodeSpeiclty As TreeListNode

                nodeSpeiclty = Me.treeCPT.AppendNode(New Object() {specialty.Name}, allNode)

                For Each classfy As ClassificationItem In specialty.ClassificationItemList
                    Dim nodeclassfy As TreeListNode
                    nodeclassfy = Me.treeCPT.AppendNode(New Object() {classfy.Name}, nodeSpeiclty)
                Next

            Next

            '如果是空，说明是初次导入，默认第一个节点
            Me.treeCPT.Nodes.Item(0).Checked = True
        Else

            ' 初始化专业树形结构
            For Each specialty As SpecialtyItem In CommInit.AzXmlConfig3D.SpecialtysByCptTypeList
                Dim nodeSpeiclty As TreeListNode
                nodeSpeiclty = Me.treeCPT.AppendNode(New Object() {specialty.Name}, allNode)

                For Each classfy As ClassificationItem In specialty.ClassificationItemList
                    Dim nodeclassfy As TreeListNode
                    nodeclassfy = Me.treeCPT.AppendNode(New Object() {classfy.Name}, nodeSpeiclty)

                    ' A classification node is checked only if the scan found its exact
                    ' specialty/CPT pair still shown.
                    If specialtyList.Any(Function(x) x.IsShow AndAlso x.SpecialtyName = specialty.Name AndAlso x.CPTName = classfy.Name) Then
                        nodeclassfy.Checked = True

                        If nodeclassfy.Checked Then
                            ' The parent is set to Indeterminate once any child is checked; it
                            ' becomes Checked below when every child ends up checked.
                            nodeSpeiclty.CheckState = CheckState.Indeterminate
                        End If
                    End If

                Next
                ' For a specialty with three classifications, two shown leave it Indeterminate and
                ' three make it Checked; with none shown its state is left untouched.
                If nodeSpeiclty.CheckState = CheckState.Indeterminate AndAlso specialty.ClassificationItemList.All(Function(c) specialtyList.Any(Function(x) x.IsShow AndAlso x.SpecialtyName = specialty.Name AndAlso x.CPTName = c.Name)) Then
                    nodeSpeiclty.CheckState = CheckState.Checked
                End If
            Next


        End If

        ' Added last and without children, so the level-0 branch of AfterCheckNode skips it
        ' through its HasChildren test.
        Me.treeCPT.AppendNode(New Object() {"未分类"}, allNode)


        Me.treeCPT.Nodes.Item(0).Expand()


    End Sub

    ''' <summary>
    ''' 递归设置父节点的选中状态 
    ''' </summary>
    ''' <param name="currNode">子节点</param>
    ''' <param name="state">选中状态</param>
    ''' <remarks></remarks>
    Private Sub SetParentNodeCheckedState(ByVal currNode As TreeNode, ByVal state As Boolean)
        ' Needs currNode to have a parent; each call sets one ancestor.
        Dim parentNode As TreeNode = currNode.Parent
        parentNode.Checked = state

        ' From a level-2 node this sets its parent, then the top node, and stops where the parent
        ' has no parent.
        If currNode.Parent.Parent IsNot Nothing Then
            SetParentNodeCheckedState(currNode.Parent, state)
        End If

    End Sub
    ''' <summary>
    ''' 递归设置孩子节点的选中状态
    ''' </summary>
    ''' <param name="currNode">当前节点</param>
    ''' <param name="state">选中状态</param> 
    ''' <remarks></remarks>
    ''' 
    Private Sub SetChildNodeCheckedState(ByVal currNode As TreeNode, ByVal state As Boolean)
        Dim nodes As TreeNodeCollection = currNode.Nodes
        Dim cptspeci As CPTSpecialty = Nothing
        ' Non-leaf nodes pass the state down; only leaves add entries to CptNameList, keyed by
        ' their parent's text.
        If (nodes.Count > 0) Then

            For Each tn As TreeNode In nodes
                tn.Checked = state
                SetChildNodeCheckedState(tn, state)
            Next tn


        Else
            cptspeci = CptNameList.FirstOrDefault(Function(x) x.SpecialtyName = currNode.Parent.Text)
            If cptspeci Is Nothing Then
                cptspeci = New CPTSpecialty(currNode.Parent.Text, currNode.Text)
                CptNameList.Add(cptspeci)
            Else
                If cptspeci.CPTName.Count = 0 Then cptspeci.CPTName.Add(currNode.Parent.Text)

            End If
        End If

    End Sub
    ''' <summary>
    ''' 改变未分类的显示隐藏
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeUnclassifiedVisible()

        ' Searches only the root's direct children, matching on the NAME column.
        For Each Node As TreeListNode In treeCPT.Nodes.Item(0).Nodes
            Dim nodeText As String = Node.GetValue("NAME").ToString

            If nodeText = "未分类" Then
                Dim elemIdList = New List(Of ElementId)
                Dim allElems = mMateClass.GetAZAllElements


                For Each elem As Element In allElems
                    '获取构件的CPT类型
                    Dim cpt = CommInit.PropertyOperate.GetPropertyValue(elem, "CPT")

                    ' Only elements whose CPT lookup returns Nothing are skipped; all others are
                    ' collected.
                    If cpt Is Nothing Then Continue For
                    elemIdList.Add(elem.Id)
                Next

                ' Appended to the handler's shared list, which is not cleared here.
                ExecuteShowHideHandler.ElemIdList.AddRange(elemIdList)

                ' Stops after the first node named 未分类.
                Exit For

            End If
        Next
    End Sub

    Private Sub GJXYFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Marks the form as stopped when it closes.
        IsStop = True
    End Sub

    Private Sub treeCPT_AfterCheckNode(sender As Object, e As NodeEventArgs) Handles treeCPT.AfterCheckNode


        ' The handler receives this as the show or hide choice for every pair gathered below.
        Me.isShow = e.Node.Checked
        ' "所有类别"中的状态.
        CptNameList.Clear()
        ' Level 0 is the root, 1 a specialty or the unclassified node, 2 a classification.
        Select Case e.Node.Level
            Case 0

                '设置是否修改未分类的显示
                ExecuteShowHideHandler.IsChangeUnClassifiedElelist = True

                '如果是所有类别
                For Each SpecialtyNode As TreeListNode In e.Node.Nodes
                    ' Skips the childless unclassified node; for a specialty A with children X and
                    ' Y the list ends as A:{X,Y}.
                    If Not SpecialtyNode.HasChildren Then Continue For
                    For Each classifyNode As TreeListNode In SpecialtyNode.Nodes
                        Dim speciText = SpecialtyNode.GetValue("NAME").ToString()
                        Dim classText = classifyNode.GetValue("NAME").ToString()
                        Dim cptsp As CPTSpecialty = CptNameList.FirstOrDefault(Function(u) u.SpecialtyName = speciText)

                        If cptsp Is Nothing Then
                            cptsp = New CPTSpecialty(speciText, classText)
                            CptNameList.Add(cptsp)
                        Else
                            cptsp.CPTName.Add(classText)
                        End If

                    Next
                Next

            Case 1

                '设置是否修改未分类的显示
                ExecuteShowHideHandler.IsChangeUnClassifiedElelist = e.Node.GetValue("NAME").ToString = "未分类"
                '如果是专业
                For Each classifyNode As TreeListNode In e.Node.Nodes

                    Dim speciText = e.Node.GetValue("NAME").ToString()
                    Dim classText = classifyNode.GetValue("NAME").ToString()
                    Dim cptsp As CPTSpecialty = CptNameList.FirstOrDefault(Function(u) u.SpecialtyName = speciText)

                    If cptsp Is Nothing Then
                        cptsp = New CPTSpecialty(speciText, classText)
                        CptNameList.Add(cptsp)
                    Else
                        cptsp.CPTName.Add(classText)
                    End If

                Next

            Case 2
                ' A single classification yields one pair, named by its parent specialty.
                Dim speciText = e.Node.ParentNode.GetValue("NAME").ToString()
                Dim classText = e.Node.GetValue("NAME").ToString()
                Dim cptsp As CPTSpecialty = CptNameList.FirstOrDefault(Function(u) u.SpecialtyName = speciText)

                If cptsp Is Nothing Then
                    cptsp = New CPTSpecialty(speciText, classText)
                    CptNameList.Add(cptsp)
                Else
                    cptsp.CPTName.Add(classText)
                End If


        End Select

        For Each cPTshow As CPTSpecialty In CptNameList

            Debug.WriteLine(cPTshow.CPTName)
            For Each cpt As String In cPTshow.CPTName
                ' Each pair is resolved to element ids by specialty and type name, and the ids are
                ' appended to the handler's shared list.
                Dim ids = CommInit.PropertyOperate.GetElementIdListWhereByTypeName(cPTshow.SpecialtyName, cpt)

                ExecuteShowHideHandler.ElemIdList.AddRange(ids)

            Next

        Next


        '转存临时数据数据
        ExecuteShowHideHandler.CptNameList = CptNameList
        ExecuteShowHideHandler.IsShow = Me.isShow
        ' The handler's shared members must be set before this call, because the handler runs only
        ' when Revit services the raised event.
        _exEvent.Raise()


    End Sub


End Class
