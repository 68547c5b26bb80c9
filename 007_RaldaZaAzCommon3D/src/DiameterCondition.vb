' Lets the user view and edit a pipe diameter standard held in PipeCaliber: a tree lists each
' material by name and a grid shows the diameter rows of the selected material. PipeCaliber must
' be set before the control loads, because Load builds the tree from it once, and every handler
' afterwards casts it to ConduitDiameterManagerB. Selecting a node rebinds the grid. Add, copy and
' rename cache the node's current name in _oldMaterial and start a label edit, and AfterLabelEdit
' writes the result back. Data whose FormatType is not "B" gets no tree; the grid is bound to the
' whole manager instead.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D.CalcParameter
Imports System.Text.RegularExpressions

Public Class DiameterCondition

    ''' <summary>
    ''' 直径标准
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PipeCaliber As ICalcParam
        Get
            If _pipeCaliber IsNot Nothing Then
                Return _pipeCaliber
            End If
            Return Nothing
        End Get

        Set(value As ICalcParam)
            If value Is Nothing Then
                _pipeCaliber = Nothing
            Else
                _pipeCaliber = value
            End If
        End Set
    End Property

    Private _pipeCaliber As ICalcParam

    ''' <summary>
    ''' Name of the material before a label edit starts; AfterLabelEdit looks the material up by
    ''' this name, not by the node's new text.
    ''' </summary>
    Private _oldMaterial As String

    ''' <summary>
    ''' 加载时，初始化管径表
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DiameterCondition_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' Without a standard the tree stays empty and the grid unbound.
        If PipeCaliber IsNot Nothing Then
            LoadConduitDiameterData(PipeCaliber)
        End If
    End Sub

    Private Sub barbtnKeyEdit_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barbtnKeyEdit.ItemClick
        Dim caliberManager As ConduitDiameterManagerB = CType(PipeCaliber, ConduitDiameterManagerB)
        Dim mData As ConduitMaterialDataB = caliberManager.GetMaterial(Me.tvwConduitDiameter.SelectedNode.Text, False)

        ' The "通用" entry keeps its keyword; only other materials open the edit dialog.
        If mData IsNot Nothing AndAlso mData.Material <> "通用" Then
            Dim form As New PipeDiameterKeyEditForm
            form.linLblMaterial.Text = mData.Material
            form.linLblPipeTypeKey.Text = mData.Keyword
            If form.ShowDialog() = DialogResult.OK Then
                ' An empty entry still clears the keyword, but only after the user answers Yes.
                If String.IsNullOrEmpty(form.txtKeyEdit.Text) Then
                    If MessageBox.Show(Me, "当前输入文本为空，是否更改材质关键字?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
                        Exit Sub
                    End If
                End If

                mData.Keyword = form.txtKeyEdit.Text.Trim()
            End If
        ElseIf mData IsNot Nothing AndAlso mData.Material = "通用" Then
            MessageBox.Show(Me, "该项不允许编辑关键字!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub tsrBtnAirDuctThicknessAdd_Click(sender As System.Object, e As System.EventArgs) Handles tsrBtnAirDuctThicknessAdd.Click
        Dim caliberManager As ConduitDiameterManagerB = CType(PipeCaliber, ConduitDiameterManagerB)
        ' For example, existing names 材质2 and 材质7 give the name 材质8 with keyword "材质|".
        Dim tNewName = NewMaterialName(caliberManager)
        Dim material = caliberManager.Add(tNewName.Item1, tNewName.Item2)
        Me.tvwConduitDiameter.Nodes.Add(material.Material)
        ' Selecting the new node raises AfterSelect, which binds the grid to its rows before the
        ' label edit starts.
        Me.tvwConduitDiameter.SelectedNode = Me.tvwConduitDiameter.FindNode(material.Material)
        Me._oldMaterial = tvwConduitDiameter.SelectedNode.Text '缓存改名时的原始名
        Me.tvwConduitDiameter.LabelEdit = True
        Me.tvwConduitDiameter.SelectedNode.BeginEdit()
    End Sub

    Private Sub tsrBtnAirDuctThicknessCopy_Click(sender As System.Object, e As System.EventArgs) Handles tsrBtnAirDuctThicknessCopy.Click
        Dim caliberManager As ConduitDiameterManagerB = CType(PipeCaliber, ConduitDiameterManagerB)
        Dim matM As ConduitMaterialDataB = caliberManager.GetMaterial(tvwConduitDiameter.SelectedNode.Text, True)
        ' The selected material is cloned, so its rows carry over to the copy; only the name and
        ' keyword are replaced, with a fresh non-conflicting pair.
        Dim material As ConduitMaterialDataB = matM.DeepClone()
        Dim tNewName = NewMaterialName(caliberManager)
        material.Material = tNewName.Item1
        material.Keyword = tNewName.Item2
        caliberManager.Add(material)
        Me.tvwConduitDiameter.Nodes.Add(material.Material)
        Me.tvwConduitDiameter.SelectedNode = Me.tvwConduitDiameter.FindNode(material.Material)
        Me._oldMaterial = tvwConduitDiameter.SelectedNode.Text
        Me.tvwConduitDiameter.LabelEdit = True
        Me.tvwConduitDiameter.SelectedNode.BeginEdit()
    End Sub

    Private Sub tsrBtnAirDuctThicknessDelete_Click(sender As System.Object, e As System.EventArgs) Handles tsrBtnAirDuctThicknessDelete.Click
        Dim caliberManager As ConduitDiameterManagerB = CType(PipeCaliber, ConduitDiameterManagerB)

        ' Only the first material whose name matches the node is considered. The node is removed
        ' only when the manager reports success, and the loop is left straight away, so the
        ' collection is not enumerated after a change.
        For Each material As ConduitMaterialDataB In caliberManager.Item
            If material.Material = tvwConduitDiameter.SelectedNode.Text Then
                If caliberManager.Remove(material) Then
                    tvwConduitDiameter.SelectedNode.Remove()
                End If
                Exit Sub
            End If
        Next
    End Sub

    Private Sub tsrBtnAirDuctThicknessRename_Click(sender As System.Object, e As System.EventArgs) Handles tsrBtnAirDuctThicknessRename.Click
        Me._oldMaterial = tvwConduitDiameter.SelectedNode.Text '缓存改名时的原始名
        Me.tvwConduitDiameter.LabelEdit = True
        Me.tvwConduitDiameter.SelectedNode.BeginEdit()
    End Sub

    Private Sub tvwConduitDiameter_AfterSelect(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvwConduitDiameter.AfterSelect
        ' Copy, delete and rename are disabled for the "通用" entry; the key edit handler refuses
        ' that entry separately.
        If e.Node.Text = "通用" Then
            tsrBtnAirDuctThicknessCopy.Enabled = False
            tsrBtnAirDuctThicknessDelete.Enabled = False
            tsrBtnAirDuctThicknessRename.Enabled = False
        Else
            tsrBtnAirDuctThicknessCopy.Enabled = True
            tsrBtnAirDuctThicknessDelete.Enabled = True
            tsrBtnAirDuctThicknessRename.Enabled = True
        End If
        If Me.tvwConduitDiameter.Nodes.Count > 0 Then
            Dim caliberManager As ConduitDiameterManagerB = CType(PipeCaliber, ConduitDiameterManagerB)
            ' Binds the grid to the selected material's own Item list.
            gcConduitDiameter.DataSource = caliberManager.GetMaterial(tvwConduitDiameter.SelectedNode.Text, True).Item
        End If

    End Sub

    Private Sub tvwConduitDiameter_AfterLabelEdit(sender As System.Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvwConduitDiameter.AfterLabelEdit
        Dim caliberManager As ConduitDiameterManagerB = CType(PipeCaliber, ConduitDiameterManagerB)
        ' Label is Nothing when the edit ends without a change, so nothing is written.
        If e.Label Is Nothing Then
            Exit Sub
        End If
        Dim matM As ConduitMaterialDataB = caliberManager.GetMaterial(Me._oldMaterial, False)
        If matM IsNot Nothing AndAlso Not String.IsNullOrEmpty(e.Label) Then
            Try
                ' Any exception from the setter is caught below, which cancels the edit and shows
                ' the message.
                matM.Material = e.Label.Trim()
                ' When the stored name differs from the typed text, for example " PVC " stored as
                ' "PVC", the edit is cancelled and the node shows the stored name, so the tree and
                ' the data match.
                If matM.Material <> e.Label Then
                    e.CancelEdit = True
                    e.Node.Text = matM.Material
                End If
            Catch ex As Exception
                e.CancelEdit = True
                MessageBox.Show(Me, ex.Message, "改名失败", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        ElseIf String.IsNullOrEmpty(e.Label) Then
            e.CancelEdit = True
            MessageBox.Show(Me, "材质名称不允许为空!", "改名失败", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub


    ''' <summary>
    ''' 根据导入的实例化数管径标准化
    ''' </summary>
    ''' <param name="conduitDiameterModel"></param>
    ''' <remarks></remarks>
    Private Sub LoadConduitDiameterData(conduitDiameterModel As ICalcParam)
        tvwConduitDiameter.Nodes.Clear()

        ' Only "B" data is listed per material; any other format is cast to
        ' ConduitDiameterManagerA.
        If conduitDiameterModel.FormatType = "B" Then
            Dim materialData As New Dictionary(Of String, List(Of Tuple(Of Double, Double)))
            Dim pipeCaliberB As ConduitDiameterManagerB = CType(conduitDiameterModel, ConduitDiameterManagerB)

            For Each pTypeB As ConduitMaterialDataB In pipeCaliberB.Item
                Me.tvwConduitDiameter.Nodes.Add(pTypeB.Material)
            Next

            If Me.tvwConduitDiameter.Nodes.Count > 0 Then
                ' Selecting the first node raises AfterSelect, which fills the grid; an empty
                ' manager leaves the grid unbound.
                Me.tvwConduitDiameter.SelectedNode = Me.tvwConduitDiameter.Nodes.Item(0)
            End If
        Else '旧版数据
            ' The material panel is hidden, and the grid shows the manager itself rather than one
            ' material's rows.
            Me.panelPipeMaterial.Hide()
            Me.gcConduitDiameter.DataSource = CType(conduitDiameterModel, ConduitDiameterManagerA)
        End If
    End Sub


    ''' <summary>
    ''' 获取不冲突的名字
    ''' </summary>
    ''' <param name="diameterData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function NewMaterialName(diameterData As ConduitDiameterManagerB) As Tuple(Of String, String)
        ' Starts at 0, so when no name has the form 材质 followed by digits, the result is 材质1.
        Dim maxCode As Integer
        For Each material As ConduitMaterialDataB In diameterData.Item
            ' Only names made entirely of 材质 followed by digits count; names such as 材质3a or 钢材质5
            ' are ignored.
            Dim tm As Match = Regex.Match(material.Material, "^材质(?<A>\d+)$")
            If tm.Success Then
                maxCode = Math.Max(maxCode, CInt(tm.Groups("A").Value))
            End If
        Next

        ' The new number is one above the highest found, so the name cannot equal any existing 材质
        ' plus digits name; + binds tighter than &, so the addition happens before the join.
        Return New Tuple(Of String, String)("材质" & maxCode + 1, "材质|")
    End Function

End Class
