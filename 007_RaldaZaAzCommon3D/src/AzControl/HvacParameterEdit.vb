' Edits the HVAC calculation parameters held by either a CalculateParameter or an HvacKindProject
' in a tabbed control. Assigning DataSource or KindProject passes the pipe-diameter,
' pipe-connection and pipe-insulation models to child editors, binds the air-duct insulation text
' box, and then LoadCalcParam shows only the tabs whose model exists. The private accessors read
' each model from _dataSource first and fall back to _kindProject, so when both are set the
' CalculateParameter wins. The shared Add and Delete buttons dispatch on the selected tab's
' caption. The air-duct thickness tab keeps a material/pressure-level tree in step with the
' AirDuctThickness model through its own toolbar and label-edit handlers.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.AzCommon3D.AzData.CalcParameter
Imports DevExpress.XtraGrid.Views.Base
Imports RaldaZa.AzBase3D.CalcParameter
Imports System.Text.RegularExpressions

Namespace AzControl
Public Class HvacParameterEdit
    ''' <summary>
    ''' Declared WithEvents so the parameter's events can be handled here; it is the first source
    ''' every private model accessor below consults.
    ''' </summary>
    Private WithEvents _dataSource As CalculateParameter
    <ComponentModel.Browsable(False)>
    Public Property DataSource As CalculateParameter
        Get
            Return _dataSource
        End Get
        Set
            ' Bindings are cleared on every assignment so the text box never holds two bindings to
            ' AirDuctInsulateThickness; each exit path below re-adds at most one.
            With txtAirDuctInsulateThickness
                .DataBindings.Clear()

                ' Nothing unbinds the three grids and clears the field, but leaves the tab pages
                ' and tree views as they were, and the insulation text box stays unbound.
                If Value Is Nothing Then
                    gcAirDuctThickness.DataSource = Nothing
                    gcAirConditionPipeDiameter.DataSource = Nothing
                    havcConduitInsulateThickness.gcConduitInsulateThickness.DataSource = Nothing
                    _dataSource = Nothing
                    Exit Property
                End If
                ' Assigning an equal object only rebinds the text box; the child editors and tabs
                ' are not reloaded.
                If _dataSource IsNot Nothing AndAlso Value.Equals(_dataSource) Then
                    .DataBindings.Add("Text", _dataSource, "AirDuctInsulateThickness", False, DataSourceUpdateMode.OnPropertyChanged)
                    Exit Property
                End If
                _dataSource = Value

                ' The field is assigned before these reads because the DataSource getter returns
                ' _dataSource. The child editors are given their models before LoadCalcParam
                ' decides which tabs to show.
                DiameterCondition.PipeCaliber = DataSource.ConduitDiameter
                hvacConduitConnect.SpecialType = AzSpecialityCategory.通风空调
                hvacConduitConnect.ConduitConnect = _dataSource.ConduitConnect
                havcConduitInsulateThickness.SpecialType = AzSpecialityCategory.通风空调
                havcConduitInsulateThickness.PipeInsulateThickness = _dataSource.ConduitInsulateThickness

                ' OnPropertyChanged writes each change of the text back to the source property at
                ' once, not only on validation.
                .DataBindings.Add("Text", _dataSource, "AirDuctInsulateThickness", False, DataSourceUpdateMode.OnPropertyChanged)
                LoadCalcParam()
            End With
        End Set
    End Property

    ''' <summary>
    ''' Second model source, read by the accessors only when _dataSource is Nothing.
    ''' </summary>
    Private _kindProject As HvacKindProject
    <ComponentModel.Browsable(False)>
    Public Property KindProject As HvacKindProject
        Get
            Return _kindProject
        End Get
        Set
            ' Mirrors the DataSource setter step for step but stores and binds _kindProject. It
            ' does not clear _dataSource, so if one was set earlier, the accessors and
            ' LoadCalcParam still read the models from it while the child editors get this
            ' project's.
            With txtAirDuctInsulateThickness
                .DataBindings.Clear()

                If Value Is Nothing Then
                    gcAirDuctThickness.DataSource = Nothing
                    gcAirConditionPipeDiameter.DataSource = Nothing
                    havcConduitInsulateThickness.gcConduitInsulateThickness.DataSource = Nothing
                    _kindProject = Nothing
                    Exit Property
                End If
                If _kindProject IsNot Nothing AndAlso Value.Equals(_kindProject) Then
                    .DataBindings.Add("Text", _kindProject, "AirDuctInsulateThickness", False, DataSourceUpdateMode.OnPropertyChanged)
                    Exit Property
                End If
                _kindProject = Value

                DiameterCondition.PipeCaliber = KindProject.ConduitDiameter
                hvacConduitConnect.SpecialType = AzSpecialityCategory.通风空调
                hvacConduitConnect.ConduitConnect = _kindProject.ConduitConnect
                havcConduitInsulateThickness.SpecialType = AzSpecialityCategory.通风空调
                havcConduitInsulateThickness.PipeInsulateThickness = KindProject.ConduitInsulateThickness

                .DataBindings.Add("Text", _kindProject, "AirDuctInsulateThickness", False, DataSourceUpdateMode.OnPropertyChanged)
                LoadCalcParam()
            End With
        End Set
    End Property

    ''' <summary>
    ''' This and the next four accessors return the model from _dataSource when present, else from
    ''' _kindProject, else Nothing; a Nothing result is what LoadCalcParam uses to hide the matching
    ''' tab.
    ''' </summary>
    Private ReadOnly Property AirDuctThickness As AirDuctThicknessModelA
        Get
            If _dataSource IsNot Nothing Then
                Return _dataSource.AirDuctThickness
            ElseIf _kindProject IsNot Nothing Then
                Return _kindProject.AirDuctThickness
            End If

            Return Nothing
        End Get
    End Property

    Private ReadOnly Property AirConditionPipe As AirConditionPipeModelA
        Get
            If _dataSource IsNot Nothing Then
                Return _dataSource.AirConditionPipe
            ElseIf _kindProject IsNot Nothing Then
                Return _kindProject.AirConditionPipe
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Typed as ICalcParam because the diameter data may be a ConduitDiameterManagerA or a
    ''' ConduitDiameterManagerB, which the add and delete handlers tell apart with TypeOf.
    ''' </summary>
    Private ReadOnly Property PipeCaliber As ICalcParam
        Get
            If _dataSource IsNot Nothing Then
                Return _dataSource.ConduitDiameter
            ElseIf _kindProject IsNot Nothing Then
                Return _kindProject.ConduitDiameter
            End If

            Return Nothing
        End Get
    End Property

    Private ReadOnly Property PipeConnect As ConduitConnectModelA
        Get
            If _dataSource IsNot Nothing Then
                Return _dataSource.ConduitConnect
            ElseIf _kindProject IsNot Nothing Then
                Return _kindProject.ConduitConnect
            End If

            Return Nothing
        End Get
    End Property

    Private ReadOnly Property PipeInsulateThickness As ConduitInsulateThicknessModelA
        Get
            If _dataSource IsNot Nothing Then
                Return _dataSource.ConduitInsulateThickness
            ElseIf _kindProject IsNot Nothing Then
                Return _kindProject.ConduitInsulateThickness
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Switches the connection editor to its reduced list of connection types for this HVAC view.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        hvacConduitConnect.ShowFullPipeConnectType = False
    End Sub

    ''' <summary>
    ''' Branches on the selected tab's caption text, so a tab whose caption differs from these
    ''' literals gets no action. Each branch adds a row to the matching model and focuses it in the
    ''' grid.
    ''' </summary>
    Private Sub btnAddParam_Click(sender As Object, e As EventArgs) Handles btnAddParam.Click
        Select Case tacHvacParam.SelectedTab.Text
            Case "风管厚度"
                Dim airDuctNode As TreeNode = tvwAirDuctThickness.SelectedNode
                ' Level 0 nodes are materials. Rows belong to a pressure-level child, whose text
                ' is an AirDuctPressureLevel name and whose parent text is the material name.
                If airDuctNode Is Nothing OrElse airDuctNode.Level = 0 Then
                    MessageBox.Show("请选择要添加风管厚度数据的风管压力级别节点。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' The child node texts come from Enum.GetNames, so they parse back to
                ' AirDuctPressureLevel members.
                Dim pressureLevel As AirDuctPressureLevel = [Enum].Parse(GetType(AirDuctPressureLevel), airDuctNode.Text)
                ' With no grid source yet (AfterSelect unbinds the grid when the level has no
                ' data), the thickness is added first and the grid is then bound to that level's
                ' ThicknessItem list. Otherwise the value AddThickness returns becomes the focused
                ' row handle and the grid is refreshed.
                If gcAirDuctThickness.DataSource Is Nothing Then
                    AirDuctThickness.AddThickness(airDuctNode.Parent.Text, pressureLevel)
                    gcAirDuctThickness.DataSource = AirDuctThickness.GetPressureData(airDuctNode.Parent.Text, pressureLevel).ThicknessItem
                Else
                    gvwAirDuctThickness.FocusedRowHandle = AirDuctThickness.AddThickness(airDuctNode.Parent.Text, pressureLevel)
                    gvwAirDuctThickness.RefreshData()
                End If
            Case "冷媒管径"
                ' AirConditionPipe is itself the grid's data source (see LoadCalcParam), so the
                ' value returned by Add is focused directly.
                gvwAirConditionPipeDiameter.FocusedRowHandle = AirConditionPipe.Add()
                gvwAirConditionPipeDiameter.RefreshData()
            Case "管道管径"
                If TypeOf PipeCaliber Is ConduitDiameterManagerA Then '单一管径数据类型，编辑DataGridView
                    Dim diameterData As ConduitDiameterData = DirectCast(PipeCaliber, ConduitDiameterManagerA).Add()
                    With DiameterCondition.gvwConduitDiameter
                        .RefreshData()
                        ' FindRow turns the returned data object into its grid row handle after
                        ' the refresh.
                        .FocusedRowHandle = .FindRow(diameterData)
                    End With
                ElseIf TypeOf PipeCaliber Is ConduitDiameterManagerB Then '按材质不同的管径数据类型，编辑TreeView，给指定材质节点添加子管径节点
                    With DirectCast(PipeCaliber, ConduitDiameterManagerB)
                        If DiameterCondition.tvwConduitDiameter.SelectedNode Is Nothing Then
                            MessageBox.Show(Me, "当前类型的管径数据无法添加！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        Dim type As String = DiameterCondition.tvwConduitDiameter.SelectedNode.Text
                        ' GetMaterial(type, True) is called with the selected tree node's text.
                        ' When Add returns False, the same warning as the other failure paths
                        ' appears. On success, the last item of that material is taken as the new
                        ' row to focus.
                        If .GetMaterial(type, True).Add(type) Then
                            DiameterCondition.gvwConduitDiameter.RefreshData()
                            DiameterCondition.gvwConduitDiameter.FocusedRowHandle = DiameterCondition.gvwConduitDiameter.FindRow(.GetMaterial(type, True).Item.LastOrDefault())
                        Else
                            MessageBox.Show(Me, "当前类型的管径数据无法添加！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End With
                Else
                    MessageBox.Show(Me, "当前类型的管径数据无法添加！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Case "管道连接"
                ' In the connection tree, level 0 nodes are system types and their children are
                ' materials. The parent text therefore parses to AzSystemType, and the child text
                ' is passed to AddConnectType as the material.
                If hvacConduitConnect.tvwConduitConnect.SelectedNode Is Nothing OrElse hvacConduitConnect.tvwConduitConnect.SelectedNode.Level = 0 Then
                    MessageBox.Show("请先定义管道材质节点或选择要添加连接方式的管道材质节点。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Dim connectNode As TreeNode = hvacConduitConnect.tvwConduitConnect.SelectedNode
                Dim pipeType As AzSystemType = [Enum].Parse(GetType(AzSystemType), connectNode.Parent.Text)
                hvacConduitConnect.gvwConduitConnectMaterial.FocusedRowHandle = PipeConnect.AddConnectType(pipeType, connectNode.Text)
                hvacConduitConnect.gvwConduitConnectMaterial.RefreshData()
            Case "管道保温厚度"
                ' In the insulation tree the selected node itself names the system type, so no
                ' level check is made; with no selection the click does nothing.
                If havcConduitInsulateThickness.tvwConduitInsulateThickness.SelectedNode Is Nothing Then Exit Sub
                Dim pipeType As AzSystemType = [Enum].Parse(GetType(AzSystemType), havcConduitInsulateThickness.tvwConduitInsulateThickness.SelectedNode.Text)
                ' The row handle is set before the grid may be bound below.
                havcConduitInsulateThickness.gvwConduitInsulateThickness.FocusedRowHandle = PipeInsulateThickness.Add(pipeType)
                ' Same pattern as the air-duct branch: if the grid has no source, it is bound to
                ' the system's InsulateThicknessItem list after the add, otherwise refreshed.
                If havcConduitInsulateThickness.gcConduitInsulateThickness.DataSource Is Nothing Then
                    havcConduitInsulateThickness.gcConduitInsulateThickness.DataSource = PipeInsulateThickness.GetSystemData(pipeType).InsulateThicknessItem
                Else
                    havcConduitInsulateThickness.gvwConduitInsulateThickness.RefreshData()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Removes the selected rows on the current tab. The grid-only branches leave the removal from
    ''' the bound list to DeleteSelectedRows.
    ''' </summary>
    Private Sub btnDeleteParam_Click(sender As Object, e As EventArgs) Handles btnDeleteParam.Click
        Select Case tacHvacParam.SelectedTab.Text
            Case "风管厚度"
                gvwAirDuctThickness.DeleteSelectedRows()
            Case "冷媒管径"
                gvwAirConditionPipeDiameter.DeleteSelectedRows()
            Case "管道管径"
                If TypeOf PipeCaliber Is ConduitDiameterManagerA Then
                    DiameterCondition.gvwConduitDiameter.DeleteSelectedRows()
                ElseIf TypeOf PipeCaliber Is ConduitDiameterManagerB Then
                    ' Manager B rows live in per-material lists. The focused row object is
                    ' therefore removed from the material named by the selected tree node, and the
                    ' grid is refreshed.
                    With DirectCast(PipeCaliber, ConduitDiameterManagerB)
                        Dim type As String = DiameterCondition.tvwConduitDiameter.SelectedNode.Text
                        Dim connect As ConduitMaterialDataB = .GetMaterial(type, True)
                        connect.Remove(DiameterCondition.gvwConduitDiameter.GetFocusedRow())
                        DiameterCondition.gvwConduitDiameter.RefreshData()
                    End With
                End If
            Case "管道连接"
                hvacConduitConnect.gvwConduitConnectMaterial.DeleteSelectedRows()
            Case "管道保温厚度"
                havcConduitInsulateThickness.gvwConduitInsulateThickness.DeleteSelectedRows()
        End Select
    End Sub

    ''' <summary>
    ''' Adds a material to the model and mirrors it as a root node with one child per
    ''' AirDuctPressureLevel name. It then starts a label edit so the user can name it at once;
    ''' AfterLabelEdit sends the name back through ModifyMaterial.
    ''' </summary>
    Private Sub tsrBtnAirDuctThicknessAdd_Click(sender As Object, e As EventArgs) Handles tsrBtnAirDuctThicknessAdd.Click
        Dim airDuMaterial As AirDuctThicknessMaterialA = AirDuctThickness.AddMaterial
        Dim materialNode As TreeNode = tvwAirDuctThickness.Nodes.Add(airDuMaterial.Material)

        For Each pressureLevel In [Enum].GetNames(GetType(AirDuctPressureLevel))
            materialNode.Nodes.Add(pressureLevel)
        Next

        materialNode.Expand()
        tvwAirDuctThickness.SelectedNode = materialNode
        tvwAirDuctThickness.LabelEdit = True
        tvwAirDuctThickness.SelectedNode.BeginEdit()
    End Sub

    ''' <summary>
    ''' The tree node is removed only when RemoveMaterial reports success, keeping tree and model in
    ''' step. AfterSelect enables this button only for root nodes.
    ''' </summary>
    Private Sub tsrBtnAirDuctThicknessDelete_Click(sender As Object, e As EventArgs) Handles tsrBtnAirDuctThicknessDelete.Click
        If tvwAirDuctThickness.SelectedNode Is Nothing Then
            Exit Sub
        End If

        If AirDuctThickness.RemoveMaterial(tvwAirDuctThickness.SelectedNode.Text) Then
            tvwAirDuctThickness.SelectedNode.Remove()
        End If
    End Sub

    ''' <summary>
    ''' Duplicates the selected material under an unused name, with new pressure and thickness
    ''' objects. Both the model entry and the tree node go right after the source.
    ''' </summary>
    Private Sub tsrBtnAirDuctThicknessCopy_Click(sender As Object, e As EventArgs) Handles tsrBtnAirDuctThicknessCopy.Click
        ' Only root material nodes can be copied.
        If tvwAirDuctThickness.SelectedNode Is Nothing OrElse tvwAirDuctThickness.SelectedNode.Level <> 0 Then
            Exit Sub
        End If
        Dim sourceThicknessMaterial As AirDuctThicknessMaterialA = AirDuctThickness.GetMaterialData(tvwAirDuctThickness.SelectedNode.Text)
        Dim materialName As String = tvwAirDuctThickness.SelectedNode.Text

        ' Increments a trailing number until the name is free. With STEEL and STEEL1 present,
        ' copying STEEL tries STEEL1 and then STEEL2. Copying STEEL9 (with no STEEL10) replaces
        ' the digits 9 from their index and yields STEEL10.
        While AirDuctThickness.IsExitMaterial(materialName)
            Dim match As Match = Regex.Match(materialName, "\d{1,}$")

            If match.Success Then
                Dim nameIndex As Integer = Integer.Parse(match.Groups(0).Value) + 1
                materialName = materialName.Remove(match.Index) & nameIndex.ToString()
            Else
                materialName &= "1"
            End If
        End While

        ' The new entry is inserted into the model before it is filled. The loops below build
        ' fresh pressure and thickness objects filled by CopyFrom, so the copy does not share row
        ' objects with the source.
        Dim destThicknessMaterial As New AirDuctThicknessMaterialA
        destThicknessMaterial.Material = materialName
        AirDuctThickness.Insert(sourceThicknessMaterial, destThicknessMaterial)

        For Each pressureData As AirDuctThicknessPressureA In sourceThicknessMaterial.PressureItems
            Dim destPressureData As New AirDuctThicknessPressureA
            destPressureData.PressureLevel = pressureData.PressureLevel

            For Each airDuctSize As AirDuctThicknessDataA In pressureData.ThicknessItem
                Dim destAirDuctSize As New AirDuctThicknessDataA

                destAirDuctSize.CopyFrom(airDuctSize)
                destPressureData.ThicknessItem.Add(destAirDuctSize)
            Next

            destThicknessMaterial.PressureItems.Add(destPressureData)
        Next

        ' SelectedNode is still the source node here, so Index + 1 places the copy's node directly
        ' after it, matching the model insert.
        Dim materialNode As TreeNode = tvwAirDuctThickness.Nodes.Insert(Me.tvwAirDuctThickness.SelectedNode.Index + 1, destThicknessMaterial.Material)

        For Each pressureLevel In [Enum].GetNames(GetType(AirDuctPressureLevel))
            materialNode.Nodes.Add(pressureLevel)
        Next

        materialNode.Expand()
        tvwAirDuctThickness.SelectedNode = materialNode
        tvwAirDuctThickness.LabelEdit = True
        tvwAirDuctThickness.SelectedNode.BeginEdit()
    End Sub

    Private Sub tsrBtnAirDuctThicknessRename_Click(sender As Object, e As EventArgs) Handles tsrBtnAirDuctThicknessRename.Click
        If tvwAirDuctThickness.SelectedNode Is Nothing Then
            Exit Sub
        End If
        tvwAirDuctThickness.LabelEdit = True
        tvwAirDuctThickness.SelectedNode.BeginEdit()
    End Sub

    ''' <summary>
    ''' e.Label is Nothing when the edit is cancelled; a blank or duplicate name is rejected with a
    ''' message and the node keeps its text.
    ''' </summary>
    Private Sub tvwAirDuctThickness_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles tvwAirDuctThickness.AfterLabelEdit
        If e.Label Is Nothing Then
        ElseIf e.Label.Trim.Length = 0 Then
            MessageBox.Show("风管材质名称不能为空。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim exitMaterial As Boolean = False
            ' The duplicate check compares the upper-cased label with root texts as they stand,
            ' including the node being edited. Typing "steel" is therefore reported as a duplicate
            ' of "STEEL" but not of "Steel". The stored and displayed name is the trimmed label in
            ' its typed case.
            Dim materialName As String = UCase(e.Label.Trim)

            For Each materialData As TreeNode In e.Node.TreeView.Nodes
                If materialData.Text = materialName Then
                    exitMaterial = True
                    Exit For
                End If
            Next

            If exitMaterial Then
                MessageBox.Show("风管材质""" & materialName & """已存在。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If AirDuctThickness.ModifyMaterial(e.Node.Text, e.Label.Trim) Then
                    e.Node.Text = e.Label.Trim
                End If
            End If
        End If

        ' CancelEdit is set on every path, so the tree never applies the typed label itself; the
        ' node text changes only through the assignment above after ModifyMaterial succeeds.
        ' LabelEdit is switched off until a toolbar button enables it again.
        e.CancelEdit = True
        tvwAirDuctThickness.LabelEdit = False
    End Sub

    ''' <summary>
    ''' Material nodes enable delete, rename and copy and unbind the grid. Pressure-level nodes
    ''' disable those buttons and bind the grid to that level's ThicknessItem list, or unbind it
    ''' when GetPressureData returns Nothing.
    ''' </summary>
    Private Sub tvwAirDuctThickness_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwAirDuctThickness.AfterSelect
        If e.Node.Level = 0 Then
            tsrBtnAirDuctThicknessDelete.Enabled = True
            tsrBtnAirDuctThicknessRename.Enabled = True
            tsrBtnAirDuctThicknessCopy.Enabled = True
            gcAirDuctThickness.DataSource = Nothing
        Else
            tsrBtnAirDuctThicknessDelete.Enabled = False
            tsrBtnAirDuctThicknessRename.Enabled = False
            tsrBtnAirDuctThicknessCopy.Enabled = False
            Dim pressureLevel As AirDuctPressureLevel = [Enum].Parse(GetType(AirDuctPressureLevel), e.Node.Text)
            Dim pressureData As AirDuctThicknessPressureA = AirDuctThickness.GetPressureData(e.Node.Parent.Text, pressureLevel)

            If pressureData Is Nothing Then
                gcAirDuctThickness.DataSource = Nothing
            Else
                gcAirDuctThickness.DataSource = pressureData.ThicknessItem
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the model, clearing any previous material's nodes first.
    ''' </summary>
    Private Sub LoadAirDuctThickness(airDuctThicknessModel As AirDuctThicknessModelA)
        tvwAirDuctThickness.Nodes.Clear()
        Dim airDuctPressureNames As String() = [Enum].GetNames(GetType(AirDuctPressureLevel))

        ' Every material gets a child for each AirDuctPressureLevel name, whether or not the model
        ' holds data for that level.
        For Each airDuctMaterialData As AirDuctThicknessMaterialA In airDuctThicknessModel.Items
            Dim materialNode As New TreeNode(airDuctMaterialData.Material)

            For Each pressureLevel In airDuctPressureNames
                materialNode.Nodes.Add(pressureLevel)
            Next

            tvwAirDuctThickness.Nodes.Add(materialNode)
        Next

        ' Selecting the first material's first pressure level lets AfterSelect bind the grid to
        ' its rows; an empty model leaves nothing selected.
        If tvwAirDuctThickness.Nodes.Count > 0 Then
            tvwAirDuctThickness.SelectedNode = tvwAirDuctThickness.Nodes(0).Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Adds or removes each tab page according to whether its accessor returns Nothing, and the
    ''' Contains checks keep a page from being added twice. A re-added page goes to the end of the
    ''' tab list. Only the air-duct tree and the refrigerant grid are loaded here; the other three
    ''' tabs' editors were given their models by the property setters.
    ''' </summary>
    Private Sub LoadCalcParam()
        If AirDuctThickness Is Nothing Then
            If tacHvacParam.TabPages.Contains(Me.tapAirDuctThickness) Then
                tacHvacParam.TabPages.Remove(Me.tapAirDuctThickness)
            End If
        Else
            If Not tacHvacParam.TabPages.Contains(Me.tapAirDuctThickness) Then
                tacHvacParam.TabPages.Add(Me.tapAirDuctThickness)
            End If

            LoadAirDuctThickness(AirDuctThickness)
        End If

        If AirConditionPipe Is Nothing Then
            If tacHvacParam.TabPages.Contains(Me.tapAirConditionPipeDiameter) Then
                tacHvacParam.TabPages.Remove(Me.tapAirConditionPipeDiameter)
            End If
        Else
            If Not tacHvacParam.TabPages.Contains(Me.tapAirConditionPipeDiameter) Then
                tacHvacParam.TabPages.Add(Me.tapAirConditionPipeDiameter)
            End If

            gcAirConditionPipeDiameter.DataSource = AirConditionPipe
        End If

        If PipeCaliber Is Nothing Then
            If tacHvacParam.TabPages.Contains(Me.tapPipeCaliber) Then
                tacHvacParam.TabPages.Remove(Me.tapPipeCaliber)
            End If
        Else
            If Not tacHvacParam.TabPages.Contains(Me.tapPipeCaliber) Then
                tacHvacParam.TabPages.Add(Me.tapPipeCaliber)
            End If
        End If

        If PipeConnect Is Nothing Then
            If tacHvacParam.TabPages.Contains(Me.tapPipeConnect) Then
                tacHvacParam.TabPages.Remove(Me.tapPipeConnect)
            End If
        Else
            If Not tacHvacParam.TabPages.Contains(Me.tapPipeConnect) Then
                tacHvacParam.TabPages.Add(Me.tapPipeConnect)
            End If
        End If

        If PipeInsulateThickness Is Nothing Then
            If tacHvacParam.TabPages.Contains(Me.tapPipeInsulateThickness) Then
                tacHvacParam.TabPages.Remove(Me.tapPipeInsulateThickness)
            End If
        Else
            If Not tacHvacParam.TabPages.Contains(Me.tapPipeInsulateThickness) Then
                tacHvacParam.TabPages.Add(Me.tapPipeInsulateThickness)
            End If
        End If
    End Sub

    Private _showFullPipeConnectType As Boolean

    ''' <summary>
    ''' Hides the shared Add and Delete buttons on the "风口计算方式" tab, for which neither click handler
    ''' has a branch; every other tab shows them.
    ''' </summary>
    Private Sub tacHvacParam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tacHvacParam.SelectedIndexChanged
        If tacHvacParam.SelectedTab.Text = "风口计算方式" Then
            btnAddParam.Visible = False
            btnDeleteParam.Visible = False
        Else
            btnAddParam.Visible = True
            btnDeleteParam.Visible = True
        End If
    End Sub


End Class

End Namespace
