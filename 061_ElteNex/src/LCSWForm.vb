' Collects a floor range, a view name and per-discipline type visibility for building a 3D view in
' a Revit document. Init fills the floor checklist from the document's levels. Each check change
' recomputes the bottom and top elevations from the lowest and highest checked level and proposes
' a default name. The offset boxes turn millimetre input into feet, and OK validates the choice,
' applies the offsets and records every unchecked type node. Callers read the public fields after
' the dialog returns OK.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RaldaZa.Az3D.Base

Public Class LCSWForm
    Private m_doc As Document
    Public m_bShowBox As Boolean = True
    Private m_bDefaultName As Boolean = True
    Public m_View3DName As String = ""
    Public m_UpZ As Double = 0
    Public m_DownZ As Double = 0
    Public m_UpOffset As Double = 0
    Public m_DownOffset As Double = 0
    ''' <summary>
    ''' Filled on OK with speciality/type-name pairs whose tree nodes are unchecked; a pair already
    ''' present is not added again.
    ''' </summary>
    Public m_HideNodes As List(Of SpecialityTypeModel) = New List(Of SpecialityTypeModel)
    Public m_HideItems As List(Of Element) = New List(Of Element)

    ''' <summary>
    ''' Must run before the form is shown. FloorList items are added in m_FloorLevels order, so an
    ''' item index equals a level index, which ItemCheck relies on.
    ''' </summary>
    Public Sub Init(ByVal doc As Document)
        m_doc = doc
        AcceptButton = Btn_OK
        '获取数据
        m_FloorLevels = RevitLib.RevitFloorClass.GetFloorLevels(m_doc)
        '初始化控件数据
        m_FloorLevels = RevitLib.RevitFloorClass.GetFloorLevels(m_doc)
        For Each lev In m_FloorLevels
            FloorList.Items.Add(lev.Name, False)
        Next
        TreeView1.Nodes(0).Expand()
    End Sub
    ''' <summary>
    ''' Only read in ItemCheck; while True, check changes are ignored.
    ''' </summary>
    Private bAuto As Boolean = False
    Dim m_FloorLevels As List(Of Level)
    ''' <summary>
    ''' -1 means no selection. A single check sets m_selectLevelIndex, and several checks set only
    ''' the Min/Max pair.
    ''' </summary>
    Dim m_selectLevelIndex As Integer = -1
    Dim m_selectLevelIndexMin As Integer = -1
    Dim m_selectLevelIndexMax As Integer = -1
    Private Sub FloorList_ItemCheck(ByVal sender As Object, 
                                    ByVal e As System.Windows.Forms.ItemCheckEventArgs) _
                                    Handles FloorList.ItemCheck
        If bAuto Then
            Return
        End If
        '当前是全层
        If e.Index = 0 Then
            If e.NewValue = CheckState.Checked Then
                TextBox3.Text = -3000
            ElseIf e.NewValue = CheckState.Unchecked Then
                TextBox3.Text = 0
            End If
        End If
        '在e.NewValue还没有赋值给Item之前，CheckedIndicesCollection不能获取存储的选择项；OnItemCheck()在赋值完成后引发，e.NewValue 为用户设置。
        Dim Indices As List(Of Integer) = New List(Of Integer)
        ' With nothing checked yet, the pending item is the only possible member of the new set.
        If FloorList.CheckedIndices.Count = 0 Then
            If e.NewValue = CheckState.Checked Then
                Indices.Add(e.Index)
            End If
        Else
            For Each i As Integer In FloorList.CheckedIndices
                Indices.Add(i)
            Next
            If e.NewValue = CheckState.Checked Then
                Indices.Add(e.Index) '选定体
            Else
                Indices.Remove(e.Index) '选定体
            End If
        End If
        If Indices.Count = 0 Then
            m_selectLevelIndex = -1
            m_selectLevelIndexMin = -1
            m_selectLevelIndexMax = -1
            TextBox1.Text = ""
            Return
        End If
        If Indices.Count = 1 Then
            m_selectLevelIndex = Indices.Item(0)
            ' The top level has no level above it, so the upper bound is its own elevation plus a
            ' fixed 19.685.
            If m_selectLevelIndex = m_FloorLevels.Count - 1 Then
                m_UpZ = m_FloorLevels.Item(m_selectLevelIndex).Elevation + 19.685
            Else
                m_UpZ = m_FloorLevels.Item(m_selectLevelIndex + 1).Elevation
            End If
            m_DownZ = m_FloorLevels.Item(m_selectLevelIndex).Elevation
            TextBox1.Text = m_FloorLevels.Item(m_selectLevelIndex).Name & "-3DView"
            m_View3DName = TextBox1.Text
        Else
            ' Starting at 900 assumes fewer than 900 levels. Example: checking items 1 and 3 of
            ' five levels gives DownZ from level 1, UpZ from level 4, and the name "<level
            ' 1>-<level 3>-3DView".
            Dim indexmin As Integer = 900
            Dim indexmax As Integer = 0
            For Each ii As Integer In Indices
                indexmin = Math.Min(indexmin, ii)
                indexmax = Math.Max(indexmax, ii)
            Next
            m_selectLevelIndexMin = indexmin
            m_selectLevelIndexMax = indexmax
            If indexmax = m_FloorLevels.Count - 1 Then
                m_UpZ = m_FloorLevels.Item(indexmax).Elevation + 19.685
            Else
                m_UpZ = m_FloorLevels.Item(indexmax + 1).Elevation
            End If
            m_DownZ = m_FloorLevels.Item(indexmin).Elevation
            TextBox1.Text = m_FloorLevels.Item(indexmin).Name & "-" & m_FloorLevels.Item(indexmax).Name & "-3DView"
            m_View3DName = TextBox1.Text
        End If
    End Sub
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        m_bShowBox = CheckBox1.Checked
    End Sub
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        m_bDefaultName = CheckBox2.Checked
        TextBox1.ReadOnly = CheckBox2.Checked
    End Sub
    ''' <summary>
    ''' While the default-name box is checked, the name is set directly by ItemCheck, so typed edits
    ''' are not copied here.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        If m_bDefaultName Then
            Return
        End If
        m_View3DName = TextBox1.Text
    End Sub
    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        m_UpOffset = 0
        Try
            ' CInt rounds numeric text to a whole number ("12.6" gives 13). Empty or non-numeric
            ' text throws and leaves 0.
            m_UpOffset = CInt(TextBox2.Text)
        Catch ex As Exception
            m_UpOffset = 0
        End Try
        ' Divides by 304.8 mm per foot so the offset matches the level elevations, e.g. 3000 gives
        ' about 9.84.
        m_UpOffset = m_UpOffset / 304.8
    End Sub
    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        m_DownOffset = 0
        Try
            m_DownOffset = CInt(TextBox3.Text)
        Catch ex As Exception
            m_DownOffset = 0
        End Try
        m_DownOffset = m_DownOffset / 304.8
    End Sub

    Private Sub Btn_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_OK.Click
        If String.IsNullOrEmpty(TextBox1.Text) Then
            TaskDialog.Show("楼层设置窗体", "三维视图名称为空")
            ' Setting DialogResult on a modal form closes it, so any failed check ends the dialog
            ' with Cancel.
            DialogResult = DialogResult.Cancel
            Return
        End If
        If FloorList.CheckedIndices.Count = 0 Then
            TaskDialog.Show("楼层设置窗体", "请选择楼层")
            DialogResult = DialogResult.Cancel
            Return
        End If
        ' A tolerance of 0.0001 treats a zero-height range as invalid.
        If Double_equals(m_UpZ - m_DownZ, 0) Then
            TaskDialog.Show("楼层设置窗体", "视图范围为无效视图")
            DialogResult = DialogResult.Cancel
            Return
        End If
        ' Offsets are applied only here, after validation, so UpZ and DownZ hold level elevations
        ' until OK.
        m_UpZ += m_UpOffset
        m_DownZ += m_DownOffset
        ' Only second-level type nodes are examined; a speciality node matters only through the
        ' checks it cascades to its children.
        For Each oneNode As TreeNode In Me.TreeView1.Nodes(0).Nodes
            For Each childNode As TreeNode In oneNode.Nodes()
                If Not childNode.Checked Then
                    Dim disNode = m_HideNodes.FirstOrDefault(Function(x) x.Speciality = oneNode.Text AndAlso x.TypeName = childNode.Text)
                    If disNode Is Nothing Then
                        disNode = New SpecialityTypeModel(oneNode.Text, childNode.Text)
                        m_HideNodes.Add(disNode)
                    End If
                End If
            Next
        Next
        DialogResult = DialogResult.OK
    End Sub
    Private Function Double_equals(ByVal a As Double, ByVal b As Double) As Boolean
        Dim m_double As Double = 1 / 10000
        If Math.Abs(a - b) < m_double Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub Btn_Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Cancel.Click
        DialogResult = DialogResult.Cancel
    End Sub
    Private Sub TreeView1_AfterCheck(ByVal sender As Object, 
                                     ByVal e As System.Windows.Forms.TreeViewEventArgs) _
                                     Handles TreeView1.AfterCheck
        Dim i As Int32 = 1
        ' Setting tn.Checked raises AfterCheck again for each child, so the cascade runs down the
        ' tree and stops at leaves.
        If e.Node.Nodes.Count = 0 Then
            Exit Sub
        End If
        For Each tn As TreeNode In e.Node.Nodes
            tn.Checked = e.Node.Checked
        Next
    End Sub
    Private Sub Btn_All1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_All1.Click
        ' SetItemChecked raises ItemCheck for every item, so the range and name are recomputed
        ' item by item, and checking item 0 also sets the -3000 offset.
        For i As Integer = 0 To FloorList.Items.Count - 1
            FloorList.SetItemChecked(i, True)
        Next
    End Sub
    Private Sub Btn_Clear1_Click(ByVal sender As System.Object, 
                                 ByVal e As System.EventArgs) _
                                 Handles Btn_Clear1.Click
        For i As Integer = 0 To FloorList.Items.Count - 1
            FloorList.SetItemChecked(i, False)
        Next
    End Sub

    Private Sub LCSWForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TreeCPTTypeLoad()
    End Sub
    Private Sub TreeCPTTypeLoad()
        Dim root As TreeNode
        Dim newNode As TreeNode
        ' Builds specialities and their classification types under the designer's root node. All
        ' nodes start checked, so nothing is hidden unless the user unchecks it.
        For Each speciality In AZCommInit.CommInit.AzXmlConfig3D().SpecialtysByCptTypeList
            root = New TreeNode(speciality.Name)
            root.Checked = True
            TreeView1.Nodes(0).Nodes.Add(root)
            For Each classificationItem In speciality.ClassificationItemList
                newNode = root.Nodes.Add(classificationItem.Name)
                newNode.Checked = True
            Next
        Next
        TreeView1.Nodes(0).Expand()
    End Sub

End Class
