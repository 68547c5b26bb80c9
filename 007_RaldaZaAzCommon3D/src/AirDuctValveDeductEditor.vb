' Edits the valve deduction entries of an HVAC project's air-duct manager through a tree of
' cross-section kinds beside a DevExpress grid. Setting KindProject binds the editor. For format
' "B" it builds one tree node per cross-section type and selects the first; the AfterSelect
' handler then fills the grid with the entries of that kind. Add and Delete change the manager
' held in valveDeductManager and refresh the grid for the selected node, and Save copies that
' manager into the project. Add, Delete and AfterSelect read _kindProject without a null check, so
' a project with a manager must be set first.
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.NetExtension.DataEx
Imports RaldaZa.AzBase3D.CalcParameter

Public Class AirDuctValveDeductEditor

#Region "字段"
    ''' <summary>
    ''' Holds the project's own manager object, since TryCast returns the same reference, so Add and
    ''' Delete edit the project's entries directly. It is Nothing after an empty project is set.
    ''' </summary>
    Dim valveDeductManager As IConvertParam

    Dim _kindProject As HvacKindProject

#End Region

#Region "公开属性"

    ''' <summary>
    ''' 编辑的HVAC类型工程。遵循规则：
    ''' 1.如果设置的工程为null或工程的风道节点空，将清空编辑器中的数据缓存
    ''' 2.根据工程的风道节点空的格式，分配数据缓存，打开对应的风道管理编辑器
    ''' 3.如果当前管理器项目节点的数量为零，将不允许打开空的表格。
    ''' </summary>
    Public Property KindProject As HvacKindProject
        Get
            Return _kindProject
        End Get
        Set(value As HvacKindProject)
            '1
            If value Is Nothing OrElse value.AirDuctValveDeduct Is Nothing Then
                ' _kindProject is reset too, so Save writes nothing into the previous project.
                Me.tvwSystemList.Nodes.Clear()
                Me.gcAirDuctValveDeduct.DataSource = Nothing

                Me.tsrSystemList.Enabled = False
                _kindProject = value
                valveDeductManager = Nothing
                Exit Property
            End If
            '2
            _kindProject = value
            ' TryCast gives Nothing when the manager is not of type B, and every later cast
            ' depends on this field.
            valveDeductManager = TryCast(_kindProject.AirDuctValveDeduct, AirDuctValveDeductManagerB)

            ' Only format "B" loads anything. With any other format the tree and grid keep
            ' whatever they showed before.
            Select Case _kindProject.AirDuctValveDeduct.FormatType
                Case "B"
                    Me.tsrSystemList.Visible = False

                    LoadValveDeductParamB(CType(valveDeductManager, AirDuctValveDeductManagerB))
            End Select
        End Set
    End Property

    ''' <summary>
    '''                 编辑器：汇总编辑器的项目是异形阀门、圆形阀门。将所有的局部阻力孔口系数数值整合到树节点下的DataGridview表内。（编辑器B）
    ''' </summary>
    ''' <param name="valveDeductManager">参数模型：局部阻力孔口系数模型</param>
    ''' <remarks></remarks>
    Public Sub LoadValveDeductParamB(valveDeductManager As AirDuctValveDeductManagerB)
        '清除界面显示的系统和新建材质
        Me.tvwSystemList.Nodes.Clear()

        '生成系统节点（圆形和异形两种）
        Dim sysKinds As New HashSet(Of String)
        ' Stays empty. The grid is really filled when the first node is selected below, which
        ' raises AfterSelect and calls RefeshNodeDataB.
        Dim source As New List(Of AirDuctValveDeductDataB)
        'key 为 圆形或异形
        For Each element As AirDuctValveDeductDataB In valveDeductManager.Item
            ' Node texts are the enum names, so RefeshNodeDataB can match entries to a node by
            ' comparing CrossSectionType.ToString with the node text.
            sysKinds.Add(element.CrossSectionType.ToString)
        Next
        '生成节点
        For Each key As String In sysKinds
            Me.tvwSystemList.Nodes.Add(key)
        Next
        '加载数据到dgv
        Me.gcAirDuctValveDeduct.DataSource = source

        '选定第一个节点
        If Me.tvwSystemList.Nodes.Count > 0 Then
            ' After Nodes.Clear no node is selected, so this assignment always raises AfterSelect.
            ' With no entries no node is added and the grid stays empty.
            Me.tvwSystemList.SelectedNode = Me.tvwSystemList.Nodes(0)
        End If
    End Sub

    Public Sub Add()
        '得到Type
        Dim objType As Type = _kindProject.AirDuctValveDeduct.GetType
        ' The check needs the exact type, so a manager derived from AirDuctValveDeductManagerB is
        ' ignored.
        If (objType Is GetType(AirDuctValveDeductManagerB)) Then
            Dim subDuctDeductManager As AirDuctValveDeductManagerB = CType(valveDeductManager, AirDuctValveDeductManagerB)
            Dim selectedNode As TreeNode = Me.tvwSystemList.SelectedNode
            Dim title As String = "新建阀门"

            '应用名称约束，有重复不允许新增
            Dim tableNames As New HashSet(Of String)

            '获取名称集合
            If selectedNode IsNot Nothing AndAlso selectedNode.Text = "圆形" Then
                For Each element In subDuctDeductManager.Item
                    If element.CrossSectionType = AirDuctCrossSectionType.圆形 Then
                        tableNames.Add(element.ValveType)
                    End If
                Next
                Dim iNumber As Integer = 1
                ' Names only need to be unique within one cross-section kind. For example, if
                ' "新建阀门" and "新建阀门1" exist, the loop tries "新建阀门1", then settles on "新建阀门2".
                While tableNames.Contains(title)
                    title = "新建阀门" & iNumber
                    iNumber += 1
                End While

                Dim nDa As New AirDuctValveDeductDataB(AirDuctCrossSectionType.圆形, title)
                nDa.Formula = "0.23"
                subDuctDeductManager.Add(nDa)
            Else
                For Each element In subDuctDeductManager.Item
                    If element.CrossSectionType = AirDuctCrossSectionType.矩形 Then
                        tableNames.Add(element.ValveType)
                    End If
                Next

                Dim iNumber As Integer = 1
                While tableNames.Contains(title)
                    title = "新建阀门" & iNumber
                    iNumber += 1
                End While

                Dim nDa As New AirDuctValveDeductDataB(AirDuctCrossSectionType.矩形, title)
                nDa.Formula = "0.23"
                subDuctDeductManager.Add(nDa)
            End If
            '操作后
            Dim rowHandle As Integer = Me.gvwAirDuctValveDeduct.RowCount
            If selectedNode Is Nothing Then
                ' Without a selection the tree is rebuilt, so the first valve added to an empty
                ' manager also creates its node.
                LoadValveDeductParamB(subDuctDeductManager)
            Else
                RefeshNodeDataB()
            End If
            Me.gvwAirDuctValveDeduct.FocusedRowHandle = rowHandle
        End If
    End Sub

    Public Sub Delete()
        '得到Type
        Dim objType As Type = _kindProject.AirDuctValveDeduct.GetType
        If (objType Is GetType(AirDuctValveDeductManagerB)) Then
            Dim subValveDeductManager As AirDuctValveDeductManagerB = CType(valveDeductManager, AirDuctValveDeductManagerB)
            '获得过滤行之前的同名排序的另一个索引
            Dim realIndex As Integer = Me.gvwAirDuctValveDeduct.FocusedRowHandle
            '获得选定节点的数据源
            Dim nDa As AirDuctValveDeductDataB = CType(Me.gvwAirDuctValveDeduct.GetRow(realIndex), AirDuctValveDeductDataB)
            Dim isRemove As Boolean = False
            If (subValveDeductManager.Remove(nDa)) Then
                isRemove = True
            End If
            RefeshNodeDataB()
            If (isRemove) Then
                ' Focus moves to the row above the deleted one, and only when the manager reports
                ' a removal.
                Me.gvwAirDuctValveDeduct.FocusedRowHandle = realIndex - 1
            End If
        End If
    End Sub

    Public Sub Save()
        If KindProject Is Nothing OrElse KindProject.AirDuctValveDeduct Is Nothing Then Exit Sub

        Dim objType As Type = KindProject.AirDuctValveDeduct.GetType
        If (objType Is GetType(AirDuctValveDeductManagerB)) Then
            ' Copies the edited manager back into the project's manager of the same type.
            KindProject.AirDuctValveDeduct.CopyFrom(CType(valveDeductManager, ICalcParam))
        End If
    End Sub

#End Region

#Region "私有方法"

    ''' <summary>
    ''' Needs a selected node, because SelectedNode.Text is read for every entry. A new list is
    ''' built on each call, so the grid rebinds instead of editing the old list in place.
    ''' </summary>
    Private Sub RefeshNodeDataB()
        Dim subValveDeductManager As AirDuctValveDeductManagerB = CType(valveDeductManager, AirDuctValveDeductManagerB)

        Dim tableNames As New HashSet(Of String)
        Dim source As New List(Of AirDuctValveDeductDataB)
        '创建临时缓存
        For Each classify As AirDuctValveDeductDataB In subValveDeductManager.Item
            If classify.CrossSectionType.ToString = Me.tvwSystemList.SelectedNode.Text Then
                source.Add(classify)
            End If
        Next
        '加载数据到dgv
        Me.gcAirDuctValveDeduct.DataSource = source
    End Sub

#End Region

#Region "命令"

    Private Sub tsrBtnAddMaterial_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub tsrBtnDeleteMaterial_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub tsrBtnModifyMaterial_Click(sender As Object, e As EventArgs)

    End Sub


    Private Sub tvwSystemList_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles tvwSystemList.AfterLabelEdit
    End Sub

    Private Sub tvwSystemList_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwSystemList.AfterSelect
        ' Unbinding first means a format other than "B" leaves the grid empty rather than stale.
        Me.gcAirDuctValveDeduct.DataSource = Nothing

        Select Case _kindProject.AirDuctValveDeduct.FormatType
            Case "B"
                RefeshNodeDataB()
        End Select
    End Sub

    Private Sub tvwSystemList_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs)

    End Sub

#End Region

    Private Sub gvwAirDuctValveDeduct_CustomDrawRowIndicator(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowIndicatorCustomDrawEventArgs) Handles gvwAirDuctValveDeduct.CustomDrawRowIndicator
        ' Negative handles belong to non-data rows such as group rows, so only data rows get a
        ' number. The indicator is 1-based: handle 0 shows "1".
        If e.RowHandle >= 0 Then
            If e.Info.IsRowIndicator Then
                e.Info.DisplayText = (e.RowHandle + 1).ToString()
            End If
        End If
    End Sub
End Class
