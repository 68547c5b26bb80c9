' A form for choosing floor numbers and component types grouped by speciality in two DevExpress
' tree lists, then running one bulk calculation over the chosen items. On load, the floor tree is
' filled from BaseProperty's level list and the type tree is filled from the XML configuration. A
' calculate click resets the shared success and error tallies and copies the capture option into
' BaseProperty. It then passes the checked floors and the types grouped by speciality to
' CommonCalculate.CalcAllCPT_4_6. When the shared times value is not empty afterwards, the error
' log is written to a file and a CalcResultShow window opens.
Imports System.Windows.Forms
Imports AZCommInit
Imports PeltaTia
Imports AZPropertyOperation
Public Class AZAllElemCalcFrm
    ''' <summary>
    ''' Public so the code that opens the form can set it; CalcFun copies it into a local and hands
    ''' it unchanged to CalcAllCPT_4_6.
    ''' </summary>
    Public IsSingleDog As Boolean = False
    ''' <summary>
    ''' Handed to the CommonCalculate constructor together with the shared BaseProperty and the 3D
    ''' document manager.
    ''' </summary>
    Public Property RevitLinkDoc As RevitLinkDocument
#Region "方法"
    Private Sub btnCalc_Click(sender As Object, e As EventArgs) Handles btnCalc.Click
        CalcFun()
    End Sub
    ''' <summary>
    ''' The counters and error list are cleared first so that a second click does not add to the
    ''' previous run's results.
    ''' </summary>
    Private Sub CalcFun()
        Dim isSingleDog As Boolean = Me.IsSingleDog
        Dim fp As New FormProgress
        Try
            sucCount = 0
            errCount = 0
            errElemList.Clear()
            ' Written into the shared BaseProperty before the calculator is built, so the
            ' calculator sees the checkbox state at the moment of the click.
            CommInit.BaseProperty.IsCaptureRevit = Me.chkCaptureRevit.Checked
            Dim cc As New CommonCalculate(CommInit.BaseProperty, CommInit.ProjectDocment3DManager, Me.RevitLinkDoc)
            cc.CalcAllCPT_4_6(Me.GetCheckedTreeFloorNumber(), GetCheckedTreeCPTSpecTypeListNode(), isSingleDog, Me.chkAccessories.Checked)
        Catch ex As Exception
            ' After the message is shown, the Finally block still runs, so the log and result
            ' window appear for whatever the run recorded before it failed.
            MessageBox.Show("程序出错" + ex.ToString, "提示")
        Finally
            ' The log and result window are produced only when times holds text; an empty or
            ' Nothing value skips both.
            If Not String.IsNullOrEmpty(times) Then
                ' Prefixes the accumulated error text with the current document's path.
                errInfoLog = m_doc.PathName.ToString() & "_t_u4eb6_u6c5f_u6743_u94fe_u8ba1_u91cf_u8d85_u9650errInfoLog" & errInfoLog
                Dim locationPath As String = Reflection.Assembly.GetExecutingAssembly().Location
                ' Cuts the assembly path at the last occurrence of a marker and appends a log file
                ' name; the marker must occur in the path, because LastIndexOf gives -1 otherwise
                ' and Substring then throws.
                locationPath = locationPath.Substring(0, locationPath.LastIndexOf("_t_u005c_revit_u7528_u6237_u4f53_u6027_dll")) + "_t_u005c_calc_u65e5_u5fd7_txt"

                FileHelpClass.FileWrite(locationPath, errInfoLog)
                Dim calcResult As New CalcResultShow
                calcResult.Init(times, errElemList, sucCount)
                calcResult.Show()
            End If
        End Try
    End Sub
    Private Sub btnColse_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Reads only the direct children of the first root node; column 0 holds the floor number
    ''' written by TreeFloorLoad, so checking floors 5 and 2 returns {5, 2} in tree order.
    ''' </summary>
    Private Function GetCheckedTreeFloorNumber() As List(Of Integer)
        Dim floorNumberList As New List(Of Integer)
        For Each chileNode As DevExpress.XtraTreeList.Nodes.TreeListNode In trvFloor.Nodes.Item(0).Nodes
            If chileNode.Checked = True Then
                floorNumberList.Add(chileNode.GetValue(0))
            End If
        Next
        Return floorNumberList
    End Function
#Region "获取下方树形选中judgeResultList判定结果List"
    ''' <summary>
    ''' Groups checked type nodes by type name and collects each node's parent speciality, so a type
    ''' checked under two specialities becomes one entry with two specialities.
    ''' </summary>
    Private Function GetCheckedTreeCPTTypeNode() As List(Of CPTTypeSpecialityList)
        Dim judgeResultList As New List(Of CPTTypeSpecialityList)
        Dim jRItem As CPTTypeSpecialityList = Nothing
        For Each nodeSP_CPT As DevExpress.XtraTreeList.Nodes.TreeListNode In trvCPTType.Nodes.Item(0).Nodes
            For Each nodeCPT As DevExpress.XtraTreeList.Nodes.TreeListNode In nodeSP_CPT.Nodes
                If nodeCPT.Checked = True Then
                    jRItem = judgeResultList.Where(Function(x) x.TypeName = nodeCPT.GetValue(0)).FirstOrDefault
                    If jRItem Is Nothing Then
                        jRItem = New CPTTypeSpecialityList
                        jRItem.TypeName = nodeCPT.GetValue(0)
                        jRItem.SpecialityList.Add(nodeCPT.ParentNode.GetValue(0))
                        judgeResultList.Add(jRItem)
                    Else
                        jRItem.SpecialityList.Add(nodeCPT.ParentNode.GetValue(0))
                    End If

                End If

            Next
        Next
        Return judgeResultList
    End Function
    ''' <summary>
    ''' Groups checked type nodes by their parent speciality; checking types A and B under
    ''' speciality S gives a single entry S with [A, B].
    ''' </summary>
    Private Function GetCheckedTreeCPTSpecTypeListNode() As List(Of CPTSpecialityTypeList)
        Dim judgeResultList As New List(Of CPTSpecialityTypeList)
        Dim jRItem As CPTSpecialityTypeList = Nothing
        For Each nodeSP_CPT As DevExpress.XtraTreeList.Nodes.TreeListNode In trvCPTType.Nodes.Item(0).Nodes
            For Each nodeCPT As DevExpress.XtraTreeList.Nodes.TreeListNode In nodeSP_CPT.Nodes
                If nodeCPT.Checked = True Then
                    jRItem = judgeResultList.FirstOrDefault(Function(x) x.Speciality = nodeCPT.ParentNode.GetValue(0))
                    If jRItem Is Nothing Then
                        jRItem = New CPTSpecialityTypeList
                        jRItem.Speciality = nodeCPT.ParentNode.GetValue(0)
                        jRItem.TypeNameList.Add(nodeCPT.GetValue(0))
                        judgeResultList.Add(jRItem)
                    Else
                        jRItem.TypeNameList.Add(nodeCPT.GetValue(0))
                    End If

                End If

            Next
        Next
        Return judgeResultList
    End Function
#End Region
#End Region

#Region "加载楼层信息"
    Private Sub TreeFloorLoad()
        Dim baseProperty As AZPropertyOperation.BaseProperty = CommInit.BaseProperty
        ' Rebuilds the level sort data before the level list is read from it.
        baseProperty.AnewInitAllLevelSortDic()
        '获取数据库数据
        Dim floorNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.trvFloor.AppendNode(New Object() {"_t_g4f7_u6bb5_u9009_u62e9_"}, 0)
        ' Descending order puts the highest floor number at the top of the tree.
        For Each item In (baseProperty.GetLevelListInfo).OrderByDescending(Function(x) x.Number)
            Me.trvFloor.AppendNode(New Object() {item.Number}, floorNode)
        Next
        trvFloor.ExpandAll()
    End Sub
#End Region

#Region "加载CPTTypeSpecialityList信息"
    Private Sub TreeCPTTypeLoad()
        Dim CPTNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.trvCPTType.AppendNode(New Object() {"_t_u00fb_u5e8f_u9009_u62e9_"}, 0)
        Dim specNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        For Each itemSpec In CommInit.AzXmlConfig3D().SpecialtysByCptTypeList
            ' This one speciality is left out of the tree, so its types can never be selected.
            If itemSpec.Name = "_t_u901a_u5e38" Then
                Continue For
            End If
            specNode = trvCPTType.AppendNode(New Object() {itemSpec.Name}, CPTNode)
            For Each itemCPT In itemSpec.ClassificationItemList
                ' The tree is two levels deep, speciality above type, which is what both getters
                ' walk.
                trvCPTType.AppendNode(New Object() {itemCPT.Name}, specNode)
            Next
        Next
        CPTNode.Expand()
    End Sub
#End Region

#Region "加载"
    Private Sub AZAllElemCalcFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TreeFloorLoad()
        TreeCPTTypeLoad()

    End Sub
#End Region

#Region "勾选中树节点的事件"
    ''' <summary>
    ''' 设置父节点
    ''' </summary>
    ''' <param name="currNode">当前节点</param>
    ''' <param name="state">false不勾选/true勾选</param>
    ''' <remarks></remarks>
    Private Sub setParentNodeCheckedState(ByVal currNode As TreeNode, ByVal state As Boolean)
        ' Sets the parent, then recurses while a grandparent exists, so every ancestor up to the
        ' root is set; callers must ensure currNode has a parent.
        Dim parentNode As TreeNode = currNode.Parent
        parentNode.Checked = state
        If (currNode.Parent.Parent IsNot Nothing) Then
            setParentNodeCheckedState(currNode.Parent, state)
        End If
    End Sub

    ''' <summary>
    ''' 设置子节点
    ''' </summary>
    ''' <param name="currNode">当前节点</param>
    ''' <param name="state">false不勾选/true勾选</param>
    ''' <remarks></remarks>
    Private Sub setChildNodeCheckedState(ByVal currNode As TreeNode, ByVal state As Boolean)
        ' Depth-first over all descendants, giving each one the same state.
        Dim nodes As TreeNodeCollection = currNode.Nodes
        If nodes.Count > 0 Then
            For Each tn1 As TreeNode In nodes
                tn1.Checked = state
                setChildNodeCheckedState(tn1, state)
            Next
        End If
    End Sub

    Private Sub trvFloor_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        ' Only mouse clicks propagate; the helpers set Checked in code, which raises AfterCheck
        ' with a non-mouse action, so the handler does not re-enter itself.
        If (e.Action = TreeViewAction.ByMouse) Then
            ' Checking cascades down only; unchecking cascades down and also clears every
            ' ancestor, and a parent is never checked automatically when all its children are.
            If (e.Node.Checked) Then
                setChildNodeCheckedState(e.Node, True)
            Else
                If (Not e.Node.Checked) Then
                    setChildNodeCheckedState(e.Node, False)
                    If (e.Node.Parent IsNot Nothing) Then
                        setParentNodeCheckedState(e.Node, False)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same propagation rules as the floor handler to the type tree.
    ''' </summary>
    Private Sub trvCPTType_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        If (e.Action = TreeViewAction.ByMouse) Then
            If (e.Node.Checked) Then
                setChildNodeCheckedState(e.Node, True)
            Else
                If (Not e.Node.Checked) Then
                    setChildNodeCheckedState(e.Node, False)
                    If (e.Node.Parent IsNot Nothing) Then
                        setParentNodeCheckedState(e.Node, False)
                    End If
                End If
            End If
        End If
    End Sub
#End Region

End Class
