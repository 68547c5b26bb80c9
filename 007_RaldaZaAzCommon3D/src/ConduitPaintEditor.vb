' A user control for editing conduit paint parameters. It edits a deep copy of the project's paint
' manager and writes that copy back only when Save is called. A tree lists the manager's
' materials. Selecting a node binds the grid to that material's diameter rows. Add and Delete
' change those rows. The toolbar buttons and label editing add, remove and rename materials in the
' copy, keeping tree node text equal to each material's Material name, which is how every handler
' finds its data.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D.CalcParameter
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.NetExtension
Imports RaldaZa.NetExtension.DataEx
Imports DevExpress.XtraGrid.Views.Grid

Public Class ConduitPaintEditor

    ''' <summary>
    ''' Working copy taken from KindProject.ConduitPaint when the project is assigned. It is Nothing
    ''' when the project has no paint data.
    ''' </summary>
    Private paintManager As IConvertParam

    Private _kindProject As PlumbingKindProject

    ''' <summary>
    ''' Assigning a project with no paint data clears and hides the control. Otherwise the manager
    ''' is deep-cloned so that edits stay off the project until Save. Only FormatType "B" makes the
    ''' control visible and loads the tree; other formats leave the display as it was.
    ''' </summary>
    Public Property KindProject As PlumbingKindProject
        Get
            Return _kindProject
        End Get
        Set(value As PlumbingKindProject)
            If value Is Nothing OrElse value.ConduitPaint Is Nothing Then
                Me.tvwSystemList.Nodes.Clear()
                Me.gcConduitPaint.DataSource = Nothing
                Me.Visible = False
                _kindProject = value
                paintManager = Nothing
            Else
                _kindProject = value
                paintManager = DirectCast(_kindProject.ConduitPaint, ICalcParam).DeepClone()

                Select Case DirectCast(_kindProject.ConduitPaint, ICalcParam).FormatType
                    Case "B"
                        Me.Visible = True
                        Call LoadPaintParamB(DirectCast(paintManager, ConduitPaintManagerB))
                End Select
            End If

        End Set
    End Property

    ''' <summary>
    ''' Appends a row to the selected material. Its diameter is 50 above the largest existing one,
    ''' so rows of 100 and 150 give a new row of 200. With no rows, or only zero diameters, the
    ''' diameter keeps its default.
    ''' </summary>
    Public Sub Add()
        Select Case _kindProject.ConduitPaint.GetType()
            Case GetType(ConduitPaintManagerB)
                Dim paintManagerB As ConduitPaintManagerB = paintManager
                Dim paintSystemData As ConduitPaintMaterialB = Nothing
                '新增
                Dim systemName As String = Me.tvwSystemList.SelectedNode.Text

                ' With no grid source, a material named after the selected node is created. If the
                ' manager rejects it, the existing entry of that name is fetched and its rows are
                ' bound.
                If Me.gcConduitPaint.DataSource Is Nothing Then
                    paintSystemData = New ConduitPaintMaterialB(systemName, systemName)
                    If Not paintManagerB.Add(paintSystemData) Then paintSystemData = paintManagerB.GetData(systemName)
                    Me.gcConduitPaint.DataSource = paintSystemData.Item
                Else
                    For Each paintMaterialData As ConduitPaintMaterialB In paintManagerB.Item
                        If paintMaterialData.Material = systemName Then
                            paintSystemData = paintMaterialData
                            Exit For
                        End If
                    Next
                End If

                Dim data As New ConduitPaintDataB
                Dim maxDiameter As Double = 0

                For Each tempData As ConduitPaintDataB In paintSystemData.Item
                    If tempData.Diameter > maxDiameter Then
                        maxDiameter = tempData.Diameter
                    End If
                Next
                If maxDiameter <> 0 Then
                    data.Diameter = maxDiameter + 50
                End If

                '默认系数取0，结果取整
                data.Factor = 0

                ' After a successful add, the new row becomes the last row, so focusing RowCount -
                ' 1 and opening the editor lets the user type its values at once.
                If paintSystemData.Add(data) Then
                    Me.gvwConduitPaint.RefreshData()
                    Me.gvwConduitPaint.FocusedRowHandle = Me.gvwConduitPaint.RowCount - 1

                    Me.gvwConduitPaint.ShowEditor()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Removes every selected grid row from the material that matches the selected tree node, then
    ''' refocuses near the first removed row.
    ''' </summary>
    Public Sub Delete()
        Dim selectRows As Integer() = Me.gvwConduitPaint.GetSelectedRows()

        If Me.gcConduitPaint.DataSource Is Nothing OrElse selectRows.Length = 0 Then
            MessageBox.Show(Me, "删除失败，当前为选择任何数据行！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            Dim rowIndex As Integer = selectRows(0)

            Select Case _kindProject.ConduitPaint.GetType()
                Case GetType(ConduitPaintManagerB)
                    '删除
                    Dim paintManagerB As ConduitPaintManagerB = paintManager
                    For Each paintMaterialData As ConduitPaintMaterialB In paintManagerB.Item
                        If Me.tvwSystemList.SelectedNode.Text = paintMaterialData.Material Then
                            ' Rows are collected before anything is removed, because removing
                            ' items shifts the grid's row handles. Calling GetRow during removal
                            ' would then return the wrong rows.
                            Dim paintDataList As New List(Of ConduitPaintDataB)
                            For Each rowNO As Integer In selectRows
                                paintDataList.Add(DirectCast(Me.gvwConduitPaint.GetRow(rowNO), ConduitPaintDataB))
                            Next
                            For Each paintData As ConduitPaintDataB In paintDataList
                                paintMaterialData.Remove(paintData)
                            Next

                            Exit For
                        End If
                    Next
            End Select

            Me.gvwConduitPaint.RefreshData()

            ' This keeps focus at the old index while rows remain beyond it, otherwise it moves to
            ' the new last row. With rowIndex 2 and 5 rows left, focus stays on 2. With 2 rows
            ' left, focus goes to 1.
            If Me.gvwConduitPaint.RowCount > rowIndex + 1 Then
                Me.gvwConduitPaint.FocusedRowHandle = rowIndex
            Else
                Me.gvwConduitPaint.FocusedRowHandle = Me.gvwConduitPaint.RowCount - 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the edited clone back into the project's own manager object. Until this runs, every
    ''' edit lives only in paintManager.
    ''' </summary>
    Public Sub Save()
        If Me.KindProject Is Nothing OrElse Me.KindProject.ConduitPaint Is Nothing Then Return

        Select Case _kindProject.ConduitPaint.GetType()
            Case GetType(ConduitPaintManagerB)
                DirectCast(Me.KindProject.ConduitPaint, ICalcParam).CopyFrom(DirectCast(paintManager, ICalcParam))
        End Select
    End Sub

    '========================================================================================================
    Private Sub LoadPaintParamB(paintManager As ConduitPaintManagerB)
        Me.tvwSystemList.Nodes.Clear()
        For Each paintMaterialData As ConduitPaintMaterialB In paintManager.Item
            Me.tvwSystemList.Nodes.Add(paintMaterialData.Material.ToString())
        Next

        Me.tvwSystemList.SelectedNode = Me.tvwSystemList.Nodes(0)
    End Sub

    '========================================================================================================
    Private Sub gvwConduitHanger_CustomDrawRowIndicator(sender As Object, e As RowIndicatorCustomDrawEventArgs) Handles gvwConduitPaint.CustomDrawRowIndicator
        ' Numbers the data rows from 1, so row handle 0 shows "1". Negative handles are left as
        ' drawn.
        If e.RowHandle >= 0 AndAlso e.Info.IsRowIndicator Then
            e.Info.DisplayText = (e.RowHandle + 1).ToString()
        End If
    End Sub

    ''' <summary>
    ''' Adds a material named "材质" plus the smallest unused number, then starts renaming it in
    ''' place.
    ''' </summary>
    Private Sub tsrBtnAddMaterial_Click(sender As Object, e As EventArgs) Handles tsrBtnAddMaterial.Click
        If Not TypeOf paintManager Is ConduitPaintManagerB Then Return

        Dim paintManagerB As ConduitPaintManagerB = paintManager

        Dim usedNames As New HashSet(Of String)

        For Each data As ConduitPaintMaterialB In paintManagerB.Item
            usedNames.Add(data.Material)
        Next
        ' The counter climbs until a free name is found, so existing 材质1 and 材质3 yield 材质2.
        Dim num As Integer = 1
        While usedNames.Contains("材质" & num.ToString())
            num += 1
        End While

        Dim curData As New ConduitPaintMaterialB("材质" & num, "材质" & num)
        ' A False result from the manager's Add is reported to the user as a duplicate name.
        If paintManagerB.Add(curData) Then
            Me.gcConduitPaint.DataSource = curData
            Me.tvwSystemList.SelectedNode = Me.tvwSystemList.Nodes.Add(curData.Material)
            Me.tvwSystemList.LabelEdit = True
            Me.tvwSystemList.SelectedNode.BeginEdit()
        Else
            MessageBox.Show(Me, "添加失败，已经包含该材质名称！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Removes the material whose name matches the selected node. The grid and the node are cleared
    ''' only if the manager confirms the removal.
    ''' </summary>
    Private Sub tsrBtnDeleteMaterial_Click(sender As Object, e As EventArgs) Handles tsrBtnDeleteMaterial.Click
        If Not TypeOf paintManager Is ConduitPaintManagerB Then Return
        If Me.tvwSystemList.SelectedNode Is Nothing Then Return

        Dim paintManagerB As ConduitPaintManagerB = paintManager

        For Each data As ConduitPaintMaterialB In paintManagerB.Item
            If data.Material = Me.tvwSystemList.SelectedNode.Text Then
                If paintManagerB.Remove(data) Then
                    Me.gcConduitPaint.DataSource = Nothing
                    Me.tvwSystemList.SelectedNode.Remove()
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns on label editing for the selected node, so that AfterLabelEdit handles the new name.
    ''' </summary>
    Private Sub tsrBtnModifyMaterial_Click(sender As Object, e As EventArgs) Handles tsrBtnModifyMaterial.Click
        Dim tvwSelectedNode As TreeNode = Me.tvwSystemList.SelectedNode

        If tvwSelectedNode Is Nothing Then Return

        Me.tvwSystemList.LabelEdit = True
        tvwSelectedNode.BeginEdit()
    End Sub

    Private Sub tvwSystemList_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles tvwSystemList.AfterLabelEdit
        ' The edit is always cancelled so that the tree never applies the raw label. Node text is
        ' set explicitly below, only after the trimmed name passes the checks.
        e.CancelEdit = True

        If e.Label Is Nothing Then Return

        Dim inputStr As String = e.Label.Trim()

        If inputStr.Length = 0 Then
            MessageBox.Show(Me, "材质不能为空！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        '检查逻辑性
        Dim bExist As Boolean = False
        Dim nodeList As New HashSet(Of String)
        ' The edited node itself is skipped, so keeping a name unchanged does not count as a
        ' duplicate.
        For Each cnode As TreeNode In Me.tvwSystemList.Nodes
            If cnode.Equals(e.Node) Then Continue For
            If cnode.Text = inputStr Then
                bExist = True
                Exit For
            End If
        Next
        If bExist Then
            MessageBox.Show(Me, "当前系统已存在名为" & inputStr & "的材质", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Dim paintManagerB As ConduitPaintManagerB = paintManager
        ' The label is not applied yet, so SelectedNode.Text still holds the old name used to find
        ' the entry. The entry is removed, renamed in both Material and Keyword, then added back.
        Dim paintMaterialData As ConduitPaintMaterialB = paintManagerB.GetData(Me.tvwSystemList.SelectedNode.Text)
        If paintManagerB.Remove(paintMaterialData) Then
            paintMaterialData.Material = inputStr
            paintMaterialData.Keyword = inputStr
            e.Node.Text = paintMaterialData.Material
            paintManagerB.Add(paintMaterialData)
        End If
    End Sub

    ''' <summary>
    ''' Binds the grid to the rows of the material named by the new node, or leaves it empty if none
    ''' matches.
    ''' </summary>
    Private Sub tvwSystemList_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwSystemList.AfterSelect
        '默认清空
        Me.gcConduitPaint.DataSource = Nothing

        If TypeOf paintManager Is ConduitPaintManagerB Then
            Dim conduitPaint As ConduitPaintManagerB = paintManager
            Dim temp As String = Me.tvwSystemList.SelectedNode.Text
            For Each paintMaterialData As ConduitPaintMaterialB In conduitPaint.Item
                If temp = paintMaterialData.Material Then
                    Me.gcConduitPaint.DataSource = paintMaterialData.Item
                    ' For 无缝钢管 the first column is captioned as outside diameter; every other
                    ' material shows nominal diameter.
                    If temp = "无缝钢管" Then
                        Me.gvwConduitPaint.Columns(0).Caption = "管道外径(mm)"
                    Else
                        Me.gvwConduitPaint.Columns(0).Caption = "公称直径(mm)"
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a node starts an in-place rename, but only for "B"-type paint managers.
    ''' </summary>
    Private Sub tvwSystemList_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvwSystemList.NodeMouseDoubleClick
        If Me.tvwSystemList.SelectedNode Is Nothing Then Return

        If Not TypeOf KindProject.ConduitPaint Is ConduitPaintManagerB Then
            Return
        End If

        Me.tvwSystemList.LabelEdit = True

        Me.tvwSystemList.SelectedNode.BeginEdit()
    End Sub
End Class
