' Edits an HVAC kind project's hanger paint parameters through a two-level tree and a grid.
' Cross-sections form the tree's roots, their materials sit below, and the grid shows the selected
' material's hanger rows. Setting KindProject deep-clones the project's parameter object into a
' working copy, and every add, delete and rename changes only that copy until Save copies it back.
' Handlers link view and model by text: they find the cross-section whose name equals the parent
' node text, then the material whose name equals the node text. Only format type B is loaded into
' the tree.
Imports System.Windows.Forms
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.CalcParameter
Imports RaldaZa.NetExtension.DataEx
Imports RaldaZa.AzCommon3D.AzData
Imports DevExpress.XtraGrid.Views.Grid
Imports RaldaZa.AzBase3D.BaseData

Public Class AirDuctHangerPaintEditor
    ''' <summary>
    ''' Working copy of the project's parameter object; all edits go here and reach the project only
    ''' through Save.
    ''' </summary>
    Private hangerPaintManager As IConvertParam
    Private _kindProject As HvacKindProject
    Public Property KindProject() As HvacKindProject
        Get
            Return _kindProject
        End Get
        Set(ByVal value As HvacKindProject)
            ' With no project or no parameter object, the tree, grid and toolbar are reset so no
            ' handler works on stale data.
            If value Is Nothing OrElse value.AirDuctHangerPaint Is Nothing Then
                tvwSystemList.Nodes.Clear()
                gcAirDuctHangerPaint.DataSource = Nothing
                tsrSystemList.Enabled = False
                _kindProject = value
                Me.hangerPaintManager = Nothing
            Else
                _kindProject = value
                ' The deep clone lets the user abandon changes: the project's own object stays
                ' untouched until Save calls CopyFrom.
                Me.hangerPaintManager = CType(_kindProject.AirDuctHangerPaint, ICalcParam).DeepClone
                Dim formatType As String = CType(_kindProject.AirDuctHangerPaint, ICalcParam).FormatType
                ' Other format types leave the tree empty and the toolbar unchanged.
                Select Case formatType
                    Case "B"
                        tsrSystemList.Visible = True
                        tsrSystemList.Enabled = True
                        LoadHangerPaintParamB(hangerPaintManager)
                End Select
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the tree from the manager: one root per cross-section, labelled with its enum name,
    ''' and one child per material name.
    ''' </summary>
    Private Sub LoadHangerPaintParamB(ByVal hangerPaintManager As AirDuctHangerPaintManagerB)
        tvwSystemList.Nodes.Clear()
        Dim newHangerPaints As New List(Of AirDuctHangerPaintB)
        Dim newHangerPaintManager As AirDuctHangerPaintManagerB = hangerPaintManager.DeepClone()

        For Each crossSection As AirDuctHangerPaintCrossSectionB In newHangerPaintManager.Item
            Dim crossSectionNoed As TreeNode = tvwSystemList.Nodes.Add(crossSection.CrossSection.ToString)
            For Each material As AirDuctHangerPaintMaterialB In crossSection.Item
                crossSectionNoed.Nodes.Add(material.Material)
            Next
            crossSectionNoed.ExpandAll()
        Next
        ' Selecting the first material raises AfterSelect, which binds the grid to that material's
        ' hangers. The tree must hold at least one cross-section with one material here.
        tvwSystemList.SelectedNode = tvwSystemList.Nodes(0).Nodes(0)
    End Sub

    ''' <summary>
    ''' Appends a blank hanger row to the material selected in the tree and opens it for editing; a
    ''' cross-section node (level 0) is refused with a warning.
    ''' </summary>
    Public Sub Add()
        Dim objType As Type = _kindProject.AirDuctHangerPaint.GetType
        If objType Is GetType(AirDuctHangerPaintManagerB) Then
            If tvwSystemList.SelectedNode.Level <> 1 Then
                MessageBox.Show(Me, "当前选择的风管材质为空，无法生成，请重新选择", "参数添加", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Dim hangerPaintManager As AirDuctHangerPaintManagerB = CType(Me.hangerPaintManager, AirDuctHangerPaintManagerB)
            Dim material As String = tvwSystemList.SelectedNode.Text
            Dim sizeType As CrossSectionSizType
            ' The size type follows the parent node text: a rectangular cross-section is sized by
            ' its long side, any other by diameter.
            If tvwSystemList.SelectedNode.Parent.Text = "矩形" Then
                sizeType = CrossSectionSizType.长边
            Else
                sizeType = CrossSectionSizType.直径
            End If
            For Each crossSection As AirDuctHangerPaintCrossSectionB In hangerPaintManager.Item
                If crossSection.CrossSection.ToString <> tvwSystemList.SelectedNode.Parent.Text Then
                    Continue For
                End If
                For Each materialR As AirDuctHangerPaintMaterialB In crossSection.Item
                    If materialR.Material <> material Then
                        Continue For
                    End If
                    Dim hanger As New AirDuctHangerPaintB
                    ' The new row starts at value 0 and the user fills it in through the editor
                    ' opened below.
                    hanger.Value = 0
                    hanger.SizeType = sizeType
                    ' When Add accepts the row, the grid is refreshed and focus moves to the last
                    ' row, where the new hanger appears.
                    If materialR.Add(hanger) Then
                        gvwAirDuctHangerPaint.RefreshData()
                        gvwAirDuctHangerPaint.FocusedRowHandle = gvwAirDuctHangerPaint.RowCount - 1
                        gvwAirDuctHangerPaint.ShowEditor()
                    End If
                    Exit For
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Removes the grid's selected hanger rows from the material selected in the tree, then
    ''' restores focus near the first removed row.
    ''' </summary>
    Public Sub Delete()
        Dim selectRows() As Integer = gvwAirDuctHangerPaint.GetSelectedRows
        If gvwAirDuctHangerPaint.DataSource Is Nothing OrElse
            selectRows.Length = 0 Then
            MessageBox.Show(Me, "删除失败，当前未选择任何数据行！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        ' The first selected row handle is kept so focus can return to the same position after the
        ' rows are removed.
        Dim lastRow As Integer = selectRows(0)
        Dim objType As Type = _kindProject.AirDuctHangerPaint.GetType
        If objType Is GetType(AirDuctHangerPaintManagerB) Then
            Dim hangerPaintManager As AirDuctHangerPaintManagerB = CType(Me.hangerPaintManager, AirDuctHangerPaintManagerB)
            For Each crossSection As AirDuctHangerPaintCrossSectionB In hangerPaintManager.Item
                If tvwSystemList.SelectedNode.Parent.Text <> crossSection.CrossSection.ToString Then
                    Continue For
                End If
                For Each materialR As AirDuctHangerPaintMaterialB In crossSection.Item
                    If tvwSystemList.SelectedNode.Text <> materialR.Material Then
                        Continue For
                    End If
                    ' Row handles are turned into hanger objects before any removal, so every
                    ' selected handle still maps to its own row.
                    Dim hangers As New List(Of AirDuctHangerPaintB)
                    For Each rowID As Integer In selectRows
                        Dim hanger As AirDuctHangerPaintB = gvwAirDuctHangerPaint.GetRow(rowID)
                        hangers.Add(hanger)
                    Next
                    For Each hanger As AirDuctHangerPaintB In hangers
                        materialR.Remove(hanger)
                    Next
                    Exit For
                Next
            Next
        End If

        gvwAirDuctHangerPaint.RefreshData()
        ' Example: rows 2 and 3 of 7 are removed, leaving 5 rows; 5 > 3, so focus goes to row 2.
        ' If only 2 rows were left, focus would go to row 1, the last one.
        If gvwAirDuctHangerPaint.RowCount > lastRow + 1 Then
            gvwAirDuctHangerPaint.FocusedRowHandle = lastRow
        Else
            gvwAirDuctHangerPaint.FocusedRowHandle = gvwAirDuctHangerPaint.RowCount - 1
        End If
    End Sub

    ''' <summary>
    ''' Writes the working copy back into the project's parameter object; without a project nothing
    ''' is saved.
    ''' </summary>
    Public Sub Save()
        If KindProject Is Nothing OrElse
            KindProject.AirDuctHangerPaint Is Nothing Then Return
        CType(KindProject.AirDuctHangerPaint, ICalcParam).CopyFrom(CType(hangerPaintManager, ICalcParam))
    End Sub

#Region "材质操作"
    ''' <summary>
    ''' Adds a material with a generated unique name under the selected cross-section, or under the
    ''' parent of the selected material, and starts renaming it at once.
    ''' </summary>
    Private Sub tsrBtnAddMaterial_Click(sender As Object, e As EventArgs) Handles tsrBtnAddMaterial.Click
        If Not TypeOf Me.hangerPaintManager Is AirDuctHangerPaintManagerB Then
            Return
        End If
        Dim hangerPaintManager As AirDuctHangerPaintManagerB = CType(Me.hangerPaintManager, AirDuctHangerPaintManagerB)
        Dim crossSectionNode As TreeNode
        If tvwSystemList.SelectedNode.Level = 0 Then
            crossSectionNode = tvwSystemList.SelectedNode
        Else
            crossSectionNode = tvwSystemList.SelectedNode.Parent
        End If
        Dim crossSectionType As AirDuctCrossSectionType = CType([Enum].Parse(GetType(AirDuctCrossSectionType), crossSectionNode.Text), AirDuctCrossSectionType)
        Dim materialSet As New HashSet(Of String)
        Dim newTreeNode As AirDuctHangerPaintCrossSectionB = Nothing
        For Each crossSection As AirDuctHangerPaintCrossSectionB In hangerPaintManager.Item
            If crossSection.CrossSection.ToString <> crossSectionNode.Text Then Continue For
            newTreeNode = crossSection
            For Each material As AirDuctHangerPaintMaterialB In crossSection.Item
                materialSet.Add(material.Material)
            Next
            ' Finds the lowest free default name. Example: with 材质1 and 材质3 present, 材质1 is taken
            ' and 材质2 is free.
            Dim index As Integer = 1
            While materialSet.Contains("材质" & index.ToString)
                index = index + 1
            End While
            Dim newHangerPaintMaterial As AirDuctHangerPaintMaterialB = New AirDuctHangerPaintMaterialB("材质" & index)
            ' A False result from Add is reported as a duplicate material name.
            If newTreeNode.Add(newHangerPaintMaterial) Then
                gcAirDuctHangerPaint.DataSource = newHangerPaintMaterial
                ' Selecting the new node raises AfterSelect, which rebinds the grid to the new
                ' material's hanger list.
                tvwSystemList.SelectedNode = crossSectionNode.Nodes.Add(newHangerPaintMaterial.Material)
                tvwSystemList.LabelEdit = True
                tvwSystemList.SelectedNode.BeginEdit()
            Else
                MessageBox.Show(Me, "添加失败，已经包含该材质名称！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Deletes the selected material and its hangers from the working copy; only a material node
    ''' (level 1) can be deleted.
    ''' </summary>
    Private Sub tsrBtnDeleteMaterial_Click(sender As Object, e As EventArgs) Handles tsrBtnDeleteMaterial.Click
        If Not TypeOf Me.hangerPaintManager Is AirDuctHangerPaintManagerB Then
            Return
        ElseIf tvwSystemList.SelectedNode.Level <> 1 Then
            Return
        End If
        Dim hangerPaintManager As AirDuctHangerPaintManagerB = CType(Me.hangerPaintManager, AirDuctHangerPaintManagerB)
        Dim crossSectionType As AirDuctCrossSectionType = CType([Enum].Parse(GetType(AirDuctCrossSectionType), tvwSystemList.SelectedNode.Parent.Text), AirDuctCrossSectionType)
        For Each crossSection As AirDuctHangerPaintCrossSectionB In hangerPaintManager.Item
            If crossSection.CrossSection.ToString <> tvwSystemList.SelectedNode.Parent.Text Then Continue For

            For Each material As AirDuctHangerPaintMaterialB In crossSection.Item
                If material.Material <> tvwSystemList.SelectedNode.Text Then Continue For
                ' The tree node is removed only after the model removal succeeds, so the tree and
                ' the model stay in step.
                If crossSection.Remove(material) Then
                    gcAirDuctHangerPaint.DataSource = Nothing
                    tvwSystemList.SelectedNode.Remove()
                    Exit For
                End If
            Next
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Starts an in-place rename of the selected material; the new name is checked in
    ''' AfterLabelEdit.
    ''' </summary>
    Private Sub tsrBtnModifyMaterial_Click(sender As Object, e As EventArgs) Handles tsrBtnModifyMaterial.Click
        Dim selNode As TreeNode = tvwSystemList.SelectedNode
        If selNode Is Nothing OrElse selNode.Level = 0 Then Return
        tvwSystemList.LabelEdit = True
        selNode.BeginEdit()
    End Sub

    Private Sub tvwSystemList_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles tvwSystemList.AfterLabelEdit
        ' The edit is always cancelled, so the node text changes only when the model rename below
        ' succeeds.
        e.CancelEdit = True
        tvwSystemList.LabelEdit = False
        ' A Nothing label means the edit ended without a new text, so nothing changes.
        If e.Label Is Nothing Then Return

        Dim materialName As String = e.Label.Trim
        If materialName.Length = 0 Then
            MessageBox.Show(Me, "材质名称不能为空！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        ElseIf materialName = "通用" Then
            MessageBox.Show(Me, "材质名称不能为""通用""，该名称为预定义材质名称，表示该节点所辖的支吊架" &
                            "适用与任何材质的管道！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Dim sameMaterial As Boolean = False
        Dim removeStack As New HashSet(Of String)
        Dim addStack As New HashSet(Of String)
        ' Checks the names of the node's siblings, skipping the node itself, so keeping the same
        ' name is not counted as a duplicate.
        For Each materialNode As TreeNode In e.Node.Parent.Nodes
            If materialNode.Equals(e.Node) Then
            ElseIf materialNode.Text = materialName Then
                sameMaterial = True
                Exit For
            End If
        Next

        If sameMaterial Then
            MessageBox.Show(Me, "当前系统以存在名为""" & materialName & """的材质！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            Dim hangerPaintManager As AirDuctHangerPaintManagerB = CType(Me.hangerPaintManager, AirDuctHangerPaintManagerB)
            Dim crossSectionType As AirDuctCrossSectionType = CType([Enum].Parse(GetType(AirDuctCrossSectionType), e.Node.Parent.Text), AirDuctCrossSectionType)
            For Each crossSection As AirDuctHangerPaintCrossSectionB In hangerPaintManager.Item
                If crossSection.CrossSection.ToString <> e.Node.Parent.Text Then Continue For
                For Each material As AirDuctHangerPaintMaterialB In crossSection.Item
                    If material.Material <> e.Node.Text Then Continue For
                    ' The material is removed, renamed and added back, so the cross-section's
                    ' collection sees it under its new name.
                    If crossSection.Remove(material) Then
                        material.Material = materialName
                        crossSection.Add(material)
                        e.Node.Text = material.Material
                        Exit For
                    End If
                Next
            Next
        End If
    End Sub
#End Region

#Region "刷油数据编辑"
    ''' <summary>
    ''' Clears the grid, then binds it to the hanger list of the selected material; a cross-section
    ''' node leaves the grid empty.
    ''' </summary>
    Private Sub tvwSystemList_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwSystemList.AfterSelect
        gcAirDuctHangerPaint.DataSource = Nothing
        If tvwSystemList.SelectedNode.Level = 1 AndAlso
            TypeOf hangerPaintManager Is AirDuctHangerPaintManagerB Then
            Dim hangerPaintManager As AirDuctHangerPaintManagerB = CType(Me.hangerPaintManager, AirDuctHangerPaintManagerB)
            For Each crossSection As AirDuctHangerPaintCrossSectionB In hangerPaintManager.Item
                If crossSection.CrossSection.ToString <> tvwSystemList.SelectedNode.Parent.Text Then
                    Continue For
                End If
                For Each material As AirDuctHangerPaintMaterialB In crossSection.Item
                    If material.Material <> tvwSystemList.SelectedNode.Text Then
                        Continue For
                    End If
                    gcAirDuctHangerPaint.DataSource = material.Item
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a material node starts the same rename as the modify button; cross-section
    ''' nodes are ignored.
    ''' </summary>
    Private Sub tvwSystemList_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvwSystemList.NodeMouseDoubleClick
        If ((TypeOf KindProject.AirDuctHangerPaint Is AirDuctHangerPaintManagerB) And
            e.Node.Level = 1) = False Then Return

        tvwSystemList.LabelEdit = True
        tvwSystemList.SelectedNode.BeginEdit()
    End Sub

    Private Sub gvwAirDuctHanger_CustomDrawRowIndicator(sender As Object, e As RowIndicatorCustomDrawEventArgs) Handles gvwAirDuctHangerPaint.CustomDrawRowIndicator
        ' Shows 1-based row numbers in the row indicator; negative handles, which are not data
        ' rows, are skipped.
        If e.RowHandle >= 0 AndAlso e.Info.IsRowIndicator Then e.Info.DisplayText = (e.RowHandle + 1).ToString
    End Sub
#End Region

End Class
