' Edits a plumbing project's conduit insulation table in a material tree and a row grid. Setting
' KindProject with FormatType "B" deep-clones the project's ConduitInsulate into insulationManager
' and builds one tree node per material. Selecting a node binds the grid to that material's rows.
' Add, Delete and the toolbar and tree handlers change only that clone, and Save copies it back
' into the project. KindProject must hold a "B" project before Add, Delete or the material buttons
' run, since they read _kindProject.ConduitInsulate directly.
Imports RaldaZa.NetExtension.DataEx
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D.CalcParameter
Public Class ConduitInsulationEditor
	''' <summary>
	''' Working copy of the project's insulation data that every edit goes to. It is Nothing when no
	''' project is loaded, which the TypeOf guards in the handlers rely on.
	''' </summary>
	Private insulationManager As IConvertParam
	Private _kindProject As AzData.PlumbingKindProject

	Public Property KindProject() As AzData.PlumbingKindProject
		Get
			Return _kindProject
		End Get
		Set(value As AzData.PlumbingKindProject)
			' On a null project or one without ConduitInsulate, the panel is cleared and hidden,
			' and _kindProject is reset too, so Save writes nothing into the earlier project.
			If value Is Nothing OrElse value.ConduitInsulate Is Nothing Then
				Me.tvwSystemList.Nodes.Clear()
				Me.gcConduitInsulation.DataSource = Nothing
				Me.Visible = False
				_kindProject = value
				insulationManager = Nothing
			Else
				_kindProject = value
				' Only format "B" is loaded. Because it is a deep clone, edits leave the project
				' untouched until Save, so dropping the panel discards them.
				If Me._kindProject.ConduitInsulate.FormatType = "B" Then
					Me.Visible = True
					insulationManager = DirectCast(_kindProject.ConduitInsulate.DeepClone(), IConvertParam)
					LoadInsulationParameB(DirectCast(insulationManager, ConduitInsulationManagerB))

				End If
			End If

		End Set
	End Property

	Public Sub Add()
		' GetType compares the exact runtime type, so a subclass of ConduitInsulationManagerB
		' would not take this branch.
		Dim dataType As Type = _kindProject.ConduitInsulate.[GetType]()
		If dataType = GetType(ConduitInsulationManagerB) Then
			Dim insulationManager As ConduitInsulationManagerB = DirectCast(Me.insulationManager, ConduitInsulationManagerB)
			Dim addMaterial As ConduitInsulationMaterialB = Nothing
			' Materials are matched by the selected node's text, so a node must be selected here.
			Dim materialName As String = Me.tvwSystemList.SelectedNode.Text
			' When no table is bound, the row goes into the node's material, which is made and
			' added to the manager when it is missing, and the grid is bound to it.
			If Me.gcConduitInsulation.DataSource Is Nothing Then
				addMaterial = New ConduitInsulationMaterialB(materialName, materialName)
				' When Add returns False, the material already held under that name is used
				' instead, so the grid binds to the manager's own instance.
				If Not insulationManager.Add(addMaterial) Then addMaterial = insulationManager.GetData(materialName)
				Me.gcConduitInsulation.DataSource = addMaterial
			Else
				'当前是哪个材质
				For Each itemMaterial As ConduitInsulationMaterialB In insulationManager.Item
					If itemMaterial.Material = materialName Then
						addMaterial = itemMaterial
						Exit For
					End If
				Next
			End If
			Dim dt As New ConduitInsulateDataB()
			Dim maxDiameter As Double = addMaterial.GetMaxConduitDiameter()
			Dim maxThickness As Double = addMaterial.GetMaxConduitThickness()
			' Each new row starts at Value 0 for the user to type over.
			dt.Value = 0.0R

			' Focus moves only when the row was accepted. For example, with 3 rows the count
			' becomes 4 and focus goes to handle 3 with its editor open.
			If addMaterial.Add(dt) Then
				Me.gvwConduitInsulation.RefreshData()
				Me.gvwConduitInsulation.FocusedRowHandle = gvwConduitInsulation.RowCount - 1
				gvwConduitInsulation.ShowEditor()
			End If
		End If
	End Sub

	Public Sub Delete()
		Dim selectedRows() As Integer = Me.gvwConduitInsulation.GetSelectedRows()
		If Me.gcConduitInsulation.DataSource Is Nothing OrElse selectedRows.Length = 0 Then
			MessageBox.Show(Me, "删除失败，当前未选择任何数据行！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Return
		End If
		' The first selected handle is kept so focus can land near the removed rows after the
		' refresh.
		Dim firstRow As Integer = selectedRows(0)
		Dim dataType As Type = _kindProject.ConduitInsulate.[GetType]()

		If dataType = GetType(ConduitInsulationManagerB) Then
			Dim insulationManager As ConduitInsulationManagerB = DirectCast(Me.insulationManager, ConduitInsulationManagerB)
			For Each itemMaterial As ConduitInsulationMaterialB In insulationManager.Item
				If Me.tvwSystemList.SelectedNode.Text = itemMaterial.Material Then
					Dim items As New List(Of ConduitInsulateDataB)()
					For Each Index As Integer In selectedRows
						' Rows are read by handle before any removal; the grid is refreshed only
						' after the removals.
						items.Add(DirectCast(Me.gvwConduitInsulation.GetRow(Index), ConduitInsulateDataB))
					Next
					For Each item As ConduitInsulateDataB In items
						itemMaterial.Remove(item)
					Next
				End If
			Next
		End If
		Me.gvwConduitInsulation.RefreshData()
		' Worked example: removing handles 2 and 3 of 6 leaves 4 rows, and 4 > 3, so focus stays
		' at handle 2, now the next row. Removing handles 4 and 5 leaves 4 rows, and 4 > 5 is
		' false, so focus goes to the last row, handle 3.
		If gvwConduitInsulation.RowCount > firstRow + 1 Then
			Me.gvwConduitInsulation.FocusedRowHandle = firstRow
		Else
			Me.gvwConduitInsulation.FocusedRowHandle = gvwConduitInsulation.RowCount - 1
		End If
	End Sub

	Public Sub Save()
		If Me.KindProject Is Nothing OrElse Me.KindProject.ConduitInsulate Is Nothing Then
			Return
		End If
		Dim dataType As Type = _kindProject.ConduitInsulate.[GetType]()

		If dataType = GetType(ConduitInsulationManagerB) Then
			' CopyFrom writes the clone into the project's existing object, so its identity is
			' kept. For any other type nothing is copied.
			Me.KindProject.ConduitInsulate.CopyFrom(DirectCast(insulationManager, ICalcParam))
		End If

	End Sub
	''' <summary>
	''' Rebuilds the tree in the manager's order. Selecting the first node raises AfterSelect, which
	''' binds the grid.
	''' </summary>
	Private Sub LoadInsulationParameB(insulationManager As ConduitInsulationManagerB)
		Me.tvwSystemList.Nodes.Clear()
		Dim dataType As Type = _kindProject.ConduitInsulate.[GetType]()
		If dataType = GetType(ConduitInsulationManagerB) Then
			For Each material As ConduitInsulationMaterialB In insulationManager.Item
				Dim node As TreeNode = Me.tvwSystemList.Nodes.Add(material.Material)
			Next
			If Me.tvwSystemList.Nodes.Count > 0 Then
				Me.tvwSystemList.SelectedNode = Me.tvwSystemList.Nodes(0)
			End If
		End If
	End Sub

	''' <summary>
	''' 自定义绘制单元格行编号
	''' </summary>
	Private Sub gvwConduitInsulation_CustomDrawRowIndicator(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowIndicatorCustomDrawEventArgs) Handles gvwConduitInsulation.CustomDrawRowIndicator
		' Only data rows (handle 0 and up) are numbered, 1-based, so handle 0 shows "1".
		If e.RowHandle >= 0 AndAlso e.Info.IsRowIndicator Then
			e.Info.DisplayText = (e.RowHandle + 1).ToString()
		End If
	End Sub

	Private Sub tsrBtnAddMaterial_Click(sender As Object, e As EventArgs) Handles tsrBtnAddMaterial.Click

		Dim dataType As Type = _kindProject.ConduitInsulate.[GetType]()

		If dataType = GetType(ConduitInsulationManagerB) Then
			Dim insulationManager As ConduitInsulationManagerB = DirectCast(Me.insulationManager, ConduitInsulationManagerB)
			'新增一个整体材质
			Dim starSet As New HashSet(Of String)()
			For Each itemMaterial As ConduitInsulationMaterialB In insulationManager.Item
				starSet.Add(itemMaterial.Material)
			Next
			' Picks the lowest free number. With "材质1" and "材质3" present, the count stops at 2 and
			' gives "材质2".
			Dim materialNameCount As Integer = 1
			While starSet.Contains("材质" & materialNameCount.ToString())
				materialNameCount += 1
			End While
			Dim material As New ConduitInsulationMaterialB("材质" & materialNameCount, "材质" & materialNameCount)
			Dim dt As New ConduitInsulateDataB()
			dt.Value = 0.0R
			' The new material gets one zero row so the grid is not empty when it is bound.
			material.Add(dt)
			If insulationManager.Add(material) Then
				Me.gcConduitInsulation.DataSource = material
				' Selecting the new node raises AfterSelect, which rebinds the grid by name.
				' Rename is then started at once and goes through AfterLabelEdit.
				Me.tvwSystemList.SelectedNode = Me.tvwSystemList.Nodes.Add(material.Material)
				Me.tvwSystemList.LabelEdit = True
				Me.tvwSystemList.SelectedNode.BeginEdit()
			Else
				MessageBox.Show(Me, "添加失败，已经包含该材质名称！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			End If
		End If

	End Sub

	Private Sub tsrBtnDeleteMaterial_Click(sender As Object, e As EventArgs) Handles tsrBtnDeleteMaterial.Click
		' Testing the manager rather than KindProject also returns when no project is loaded,
		' because TypeOf Nothing is False.
		If TypeOf insulationManager IsNot ConduitInsulationManagerB OrElse tvwSystemList.SelectedNode Is Nothing Then
			Return
		End If

		Dim cm As ConduitInsulationManagerB = DirectCast(insulationManager, ConduitInsulationManagerB)
		Dim value As ConduitInsulationMaterialB = cm.GetData(Me.tvwSystemList.SelectedNode.Text)

		' The grid and node are cleared only when the manager actually removed the material.
		If cm.Remove(value) Then
			Me.gcConduitInsulation.DataSource = Nothing
			Me.tvwSystemList.SelectedNode.Remove()
		End If
	End Sub

	Private Sub tsrBtnModifyMaterial_Click(sender As Object, e As EventArgs) Handles tsrBtnModifyMaterial.Click
		Dim node As TreeNode = Me.tvwSystemList.SelectedNode
		If node Is Nothing Then
			Return
		End If
		Me.tvwSystemList.LabelEdit = True
		node.BeginEdit()
	End Sub

	Private Sub tvwSystemList_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles tvwSystemList.AfterLabelEdit
		' The tree never applies the typed label itself. The node text changes only after every
		' check passes, so each early return keeps the old name.
		e.CancelEdit = True
		' WinForms passes a Nothing label when the edit is cancelled or left unchanged.
		If e.Label Is Nothing Then
			Return
		End If
		Dim newName As String = e.Label.Trim()
		If newName.Length = 0 Then
			MessageBox.Show(Me, "材质不能为空！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Return
		End If
		'判读系统名称是否存在---并且不能是自己
		Dim isExistNode As Boolean = False
		Dim set1 As New HashSet(Of String)()
		' The edited node is skipped, so renaming a material to its current name is not reported
		' as a duplicate.
		For Each node As TreeNode In Me.tvwSystemList.Nodes
			If node.Equals(e.Node) Then
				Continue For
			End If
			If node.Text = newName Then
				isExistNode = True
				Exit For
			End If

		Next
		If isExistNode Then
			MessageBox.Show(Me, "当前系统已存在名为" & newName & "的材质", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Return
		End If
		Dim insulationManager As ConduitInsulationManagerB = DirectCast(Me.insulationManager, ConduitInsulationManagerB)
		' The lookup uses the selected node's old text, so the edited node is assumed to be the
		' selected one. Removing and re-adding the material lets the manager hold it under the new
		' name.
		Dim value As ConduitInsulationMaterialB = insulationManager.GetData(Me.tvwSystemList.SelectedNode.Text)

		If (insulationManager.Remove(value)) Then
			value.Material = newName
			value.Keyword = newName
			e.Node.Text = value.Material

			insulationManager.Add(value)
		End If
	End Sub

	Private Sub tvwSystemList_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwSystemList.AfterSelect
		' The grid is unbound first, so a node with no matching material shows an empty grid.
		Me.gcConduitInsulation.DataSource = Nothing

		If TypeOf Me.insulationManager Is ConduitInsulationManagerB Then
			Dim cm As ConduitInsulationManagerB = DirectCast(Me.insulationManager, ConduitInsulationManagerB)

			For Each material As ConduitInsulationMaterialB In cm.Item
				If material.Material <> Me.tvwSystemList.SelectedNode.Text Then
					Continue For
				End If
				Me.gcConduitInsulation.DataSource = material
				' The first column's caption depends on the material: "无缝钢管" shows outer diameter,
				' and every other material shows nominal diameter.
				If material.Material = "无缝钢管" Then
					Me.gvwConduitInsulation.Columns.Item(0).Caption = "管道外径(mm)"
				Else
					Me.gvwConduitInsulation.Columns.Item(0).Caption = "公称直径(mm)"
				End If
				Exit For
			Next
		End If


	End Sub

	Private Sub tvwSystemList_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvwSystemList.NodeMouseDoubleClick
		If Me.tvwSystemList.SelectedNode Is Nothing Then
			Return
		End If
		' A double-click starts the same rename as the modify button.
		Me.tvwSystemList.LabelEdit = True
		Me.tvwSystemList.SelectedNode.BeginEdit()
	End Sub

End Class
