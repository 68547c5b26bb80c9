' Edits the plumbing calculation parameters of either a CalculateParameter or a
' PlumbingKindProject through three child editors: pipe diameter, pipe connection and pipe
' insulation thickness, each on its own tab. Assigning either property hands its three sub-models
' to the child editors and then runs LoadCalcParam, which shows only the tabs whose sub-model
' exists. The private ConduitDiameter, ConduitConnect and ConduitInsulateThickness properties read
' from the data source first and fall back to the kind project, so the add and delete buttons act
' on whichever object is set. The buttons choose their action by the caption of the selected tab.
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.AzBase3D.CalcParameter
Imports RaldaZa.AzBase3D
Namespace AzControl
''' <summary>
''' 给排水工程类型参数编辑控件
''' </summary>
Public Class PlumbingParameterEdit
    Private _showFullPipeConnectType As Boolean
    Private _kindProject As PlumbingKindProject
    ''' <summary>
    ''' Declared WithEvents so that its Initialized event reruns LoadCalcParam whenever the assigned
    ''' parameter object raises it.
    ''' </summary>
    Private WithEvents _dataSource As CalculateParameter
    Public Property DataSource() As CalculateParameter
        Get
            Return _dataSource
        End Get
        Set(ByVal value As CalculateParameter)
            ' Clearing unbinds the three child grids but does not call LoadCalcParam, so the tabs
            ' keep their current visibility.
            If value Is Nothing Then
                DiameterCondition.gcConduitDiameter.DataSource = Nothing
                plumConduitConnect.gcConduitConnectType.DataSource = Nothing
                PipeConduitInsulateThickness.gcConduitInsulateThickness.DataSource = Nothing
                _dataSource = Nothing
            Else
                ' Reassigning an equal object returns early, so the child editors are not rebound
                ' and the tabs are not recalculated.
                If _dataSource IsNot Nothing AndAlso value.Equals(_dataSource) Then
                    Return
                End If
                _dataSource = value
                DiameterCondition.PipeCaliber = DataSource.ConduitDiameter
                plumConduitConnect.ConduitConnect = DataSource.ConduitConnect
                plumConduitConnect.SpecialType = AzBase3D.AzSpecialityCategory.水暖工程
                PipeConduitInsulateThickness.PipeInsulateThickness = DataSource.ConduitInsulateThickness
                PipeConduitInsulateThickness.SpecialType = AzBase3D.AzSpecialityCategory.水暖工程
                ' Called directly here as well as through the event, so tab visibility is updated
                ' right after assignment without waiting for Initialized.
                dataSource_Initialized(_dataSource, New EventArgs)
            End If
        End Set
    End Property
    ''' <summary>
    ''' 项目参数类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    Public Property KindProject() As PlumbingKindProject
        Get
            Return _kindProject
        End Get
        Set(ByVal value As PlumbingKindProject)
            ' Same handling as DataSource: Nothing unbinds the grids and leaves the tabs as they
            ' are, and an equal value is ignored.
            If value Is Nothing Then
                DiameterCondition.gcConduitDiameter.DataSource = Nothing
                plumConduitConnect.gcConduitConnectType.DataSource = Nothing
                PipeConduitInsulateThickness.gcConduitInsulateThickness.DataSource = Nothing
                _kindProject = Nothing
            Else
                If _kindProject IsNot Nothing AndAlso value.Equals(_kindProject) Then
                    Return
                End If
                _kindProject = value
                DiameterCondition.PipeCaliber = KindProject.ConduitDiameter
                plumConduitConnect.ConduitConnect = KindProject.ConduitConnect
                plumConduitConnect.SpecialType = AzSpecialityCategory.水暖工程
                PipeConduitInsulateThickness.PipeInsulateThickness = KindProject.ConduitInsulateThickness
                PipeConduitInsulateThickness.SpecialType = AzSpecialityCategory.水暖工程
                ' No event is wired to KindProject, so tab visibility is set by calling
                ' LoadCalcParam directly.
                LoadCalcParam(_kindProject.ConduitDiameter, _kindProject.ConduitConnect, _kindProject.ConduitInsulateThickness)

            End If
        End Set
    End Property
    ''' <summary>
    ''' When both DataSource and KindProject are set, the DataSource value wins; when neither is set
    ''' the result is Nothing, so the TypeOf tests in the button handlers fall through; the two
    ''' properties below follow the same rule.
    ''' </summary>
    Private ReadOnly Property ConduitDiameter() As ICalcParam
        Get
            If _dataSource IsNot Nothing Then
                Return _dataSource.ConduitDiameter
            ElseIf _kindProject IsNot Nothing Then
                Return _kindProject.ConduitDiameter
            Else
                Return Nothing
            End If
        End Get
    End Property
    Private ReadOnly Property ConduitConnect() As AzData.CalcParameter.ConduitConnectModelA
        Get
            If _dataSource IsNot Nothing Then
                Return _dataSource.ConduitConnect
            ElseIf _kindProject IsNot Nothing Then
                Return _kindProject.ConduitConnect
            Else
                Return Nothing
            End If
        End Get
    End Property
    Private ReadOnly Property ConduitInsulateThickness() As AzData.CalcParameter.ConduitInsulateThicknessModelA
        Get
            If _dataSource IsNot Nothing Then
                Return _dataSource.ConduitInsulateThickness
            ElseIf _kindProject IsNot Nothing Then
                Return _kindProject.ConduitInsulateThickness
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Sub New()
        InitializeComponent()
        ' Set after InitializeComponent, so the child editor already exists when the property is
        ' assigned.
        plumConduitConnect.ShowFullPipeConnectType = False
    End Sub

    Private Sub dataSource_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles _dataSource.Initialized
        ' The setter passes _dataSource as sender; a sender of any other type would fail this
        ' implicit conversion.
        Dim tmpData As CalculateParameter = sender
        LoadCalcParam(tmpData.ConduitDiameter, tmpData.ConduitConnect, tmpData.ConduitInsulateThickness)
    End Sub
    ''' <summary>
    ''' 处理添加事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAddParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddParam.Click
        ' The branch is picked by the selected tab's caption, so these strings must match the tab
        ' captions exactly; a tab removed by LoadCalcParam can never be the selected one.
        If tacPlumbingParam.SelectedTab.Text = "管道管径" Then

            If TypeOf ConduitDiameter Is ConduitDiameterManagerA Then
                ' Add returns the new row object, which is then looked up in the refreshed grid so
                ' that the new row gets focus.
                Dim tmpConduitDiameter As ConduitDiameterData = CType(ConduitDiameter, ConduitDiameterManagerA).Add
                DiameterCondition.gvwConduitDiameter.RefreshData()
                DiameterCondition.gvwConduitDiameter.FocusedRowHandle = DiameterCondition.gvwConduitDiameter.FindRow(tmpConduitDiameter)

            ElseIf TypeOf ConduitDiameter Is ConduitDiameterManagerB Then
                Dim tmpManager As ConduitDiameterManagerB = CType(ConduitDiameter, ConduitDiameterManagerB)
                ' For this manager kind the diameter rows are grouped by material, and the
                ' material is the caption of the selected tree node.
                Dim tmpMaterial As String = DiameterCondition.tvwConduitDiameter.SelectedNode.Text
                ' Add reports success as a Boolean; on False the user is warned and the grid is
                ' neither refreshed nor refocused.
                If tmpManager.GetMaterial(tmpMaterial, True).Add(tmpMaterial) Then
                    DiameterCondition.gvwConduitDiameter.RefreshData()
                    '添加一个空白项时定位到最后一行上
                    DiameterCondition.gvwConduitDiameter.FocusedRowHandle = DiameterCondition.gvwConduitDiameter.FindRow(tmpManager.GetMaterial(tmpMaterial, True).Item.LastOrDefault)
                Else
                    MessageBox.Show(Me, "当前类型的管径数据无法添加！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show(Me, "当前类型的管径未支持添加操作！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        ElseIf tacPlumbingParam.SelectedTab.Text = "管道连接" Then
            ' The selected node must be below the root level, because its parent's caption is
            ' parsed as the system type and its own caption is used as the material.
            If plumConduitConnect.tvwConduitConnect.SelectedNode.Level = 0 Then
                MessageBox.Show("请先定义管道材质节点或选择要添加连接方式的管道材质节点。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Dim tmpNode As TreeNode = plumConduitConnect.tvwConduitConnect.SelectedNode
                ' Enum.Parse throws if the parent caption is not an AzSystemType member name.
                Dim tmpConduitType As AzSystemType = [Enum].Parse(GetType(AzSystemType), tmpNode.Parent.Text)
                ' AddConnectType returns the grid row handle of the new entry, which is focused
                ' before the grid refreshes.
                plumConduitConnect.gvwConduitConnectMaterial.FocusedRowHandle = ConduitConnect.AddConnectType(tmpConduitType, tmpNode.Text)
                plumConduitConnect.gvwConduitConnectMaterial.RefreshData()
            End If
        ElseIf tacPlumbingParam.SelectedTab.Text = "管道保温厚度" Then
            ' On this tab the selected node's own caption names the system type, not its parent's.
            Dim tmpConduitType As AzSystemType = [Enum].Parse(GetType(AzSystemType), PipeConduitInsulateThickness.tvwConduitInsulateThickness.SelectedNode.Text)
            PipeConduitInsulateThickness.gvwConduitInsulateThickness.FocusedRowHandle = ConduitInsulateThickness.Add(tmpConduitType)
            PipeConduitInsulateThickness.gvwConduitInsulateThickness.RefreshData()
            ' The grid is rebound to the selected system's thickness list, so it shows the rows of
            ' the system that was just extended.
            PipeConduitInsulateThickness.gcConduitInsulateThickness.DataSource = ConduitInsulateThickness.GetSystemData(tmpConduitType).InsulateThicknessItem
        End If

    End Sub
    ''' <summary>
    ''' 处理删除事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDeleteParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteParam.Click
        ' On the diameter tab, a manager of any other type makes this button do nothing.
        If tacPlumbingParam.SelectedTab.Text = "管道管径" Then
            If TypeOf ConduitDiameter Is ConduitDiameterManagerA Then
                ' For this manager kind the grid deletes from its bound list directly, with no
                ' empty-grid check.
                DiameterCondition.gvwConduitDiameter.DeleteSelectedRows()

            ElseIf TypeOf ConduitDiameter Is ConduitDiameterManagerB Then
                Dim tmpManagerB As ConduitDiameterManagerB = CType(ConduitDiameter, ConduitDiameterManagerB)
                Dim tmpMaterial As String = DiameterCondition.tvwConduitDiameter.SelectedNode.Text
                Dim tmpMaterialData As ConduitMaterialDataB = tmpManagerB.GetMaterial(tmpMaterial, True)
                ' Rows of this manager kind are removed from the material data itself, and the
                ' grid is then refreshed to reflect the removal.
                tmpMaterialData.Remove(DiameterCondition.gvwConduitDiameter.GetFocusedRow)

                DiameterCondition.gvwConduitDiameter.RefreshData()
            End If
        ElseIf tacPlumbingParam.SelectedTab.Text = "管道连接" Then
            ' An empty grid is reported to the user instead of calling DeleteSelectedRows.
            If plumConduitConnect.gvwConduitConnectMaterial.RowCount = 0 Then
                MessageBox.Show(Me, "没有可删除项，删除失败!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                plumConduitConnect.gvwConduitConnectMaterial.DeleteSelectedRows()
            End If
        ElseIf tacPlumbingParam.SelectedTab.Text = "管道保温厚度" Then
            If PipeConduitInsulateThickness.gvwConduitInsulateThickness.RowCount = 0 Then
                MessageBox.Show(Me, "没有可删除项，删除失败!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                PipeConduitInsulateThickness.gvwConduitInsulateThickness.DeleteSelectedRows()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows each tab only when its sub-model is not Nothing, and the Contains checks make repeated
    ''' calls harmless. For example, a parameter with diameter and connection models but no
    ''' insulation model keeps two tabs and removes the insulation tab.
    ''' </summary>
    Private Sub LoadCalcParam(ByVal conduitDiameter As ICalcParam, ByVal conduitConnect As AzData.CalcParameter.ConduitConnectModelA, ByVal conduitInsulateThickness As AzData.CalcParameter.ConduitInsulateThicknessModelA)
        If conduitDiameter Is Nothing Then
            If tacPlumbingParam.TabPages.Contains(tapConduitDiameter) Then
                tacPlumbingParam.TabPages.Remove(tapConduitDiameter)
            End If
        Else
            If Not tacPlumbingParam.TabPages.Contains(tapConduitDiameter) Then
                ' Add appends at the end, so a tab that was hidden and shown again may move after
                ' the others.
                tacPlumbingParam.TabPages.Add(tapConduitDiameter)
            End If
        End If
        If conduitConnect Is Nothing Then
            If tacPlumbingParam.TabPages.Contains(tapConduitConnectType) Then
                tacPlumbingParam.TabPages.Remove(tapConduitConnectType)
            End If
        Else
            If Not tacPlumbingParam.TabPages.Contains(tapConduitConnectType) Then
                tacPlumbingParam.TabPages.Add(tapConduitConnectType)
            End If
        End If
        If conduitInsulateThickness Is Nothing Then
            If tacPlumbingParam.TabPages.Contains(tapConduitInsulation) Then
                tacPlumbingParam.TabPages.Remove(tapConduitInsulation)
            End If
        Else
            If Not tacPlumbingParam.TabPages.Contains(tapConduitInsulation) Then
                tacPlumbingParam.TabPages.Add(tapConduitInsulation)
            End If
        End If
    End Sub
End Class
End Namespace
