Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D.CalcParameter
Imports RaldaZa.AzCommon3D.AzData

Namespace AzControl
    ''' <summary>
    ''' 管道支架换算参数编辑器：左侧为管道系统(格式C下再分材质)，右侧为所选节点的支架系数行。
    ''' Edits a deep clone of the kind project's conduit hanger parameter; changes reach the project only through Save.
    ''' (The first commit lacks this control, which PlumSumParamForm and HvacSumParamForm host; written from those
    ''' forms, in the manner of the other parameter editors. The table formats "B" (system → rows) and "C" (system →
    ''' material → rows) are edited; the per-component formula formats show nothing.)
    ''' </summary>
    Public Class ConduitHangerEditor
        Private hangerManager As IConvertParam
        Private _kindProject As PlumbingKindProject

        Public Property KindProject() As PlumbingKindProject
            Get
                Return _kindProject
            End Get
            Set(ByVal value As PlumbingKindProject)
                tvwSystemList.Nodes.Clear()
                gcConduitHanger.DataSource = Nothing
                hangerManager = Nothing
                _kindProject = value
                If value Is Nothing OrElse value.ConduitHanger Is Nothing Then Return
                hangerManager = CType(CType(value.ConduitHanger, ICalcParam).DeepClone, IConvertParam)
                If TypeOf hangerManager Is ConduitHangerManagerB Then
                    For Each systemData As ConduitHangerSystemB In CType(hangerManager, ConduitHangerManagerB).Item
                        tvwSystemList.Nodes.Add(systemData.SystemType.ToString)
                    Next
                ElseIf TypeOf hangerManager Is ConduitHangerManagerC Then
                    For Each systemData As ConduitHangerSystemC In CType(hangerManager, ConduitHangerManagerC).Item
                        Dim systemNode = tvwSystemList.Nodes.Add(systemData.SystemType.ToString)
                        For Each material As ConduitHangerMaterialC In systemData.Item
                            systemNode.Nodes.Add(material.Material)
                        Next
                    Next
                End If
                tvwSystemList.ExpandAll()
                If tvwSystemList.Nodes.Count > 0 Then
                    tvwSystemList.SelectedNode = If(tvwSystemList.Nodes(0).Nodes.Count > 0, tvwSystemList.Nodes(0).Nodes(0), tvwSystemList.Nodes(0))
                End If
            End Set
        End Property

        ''' <summary>
        ''' 所选节点对应的行数据集合(格式B为系统，格式C为材质)，没有则为Nothing
        ''' </summary>
        Private Function GetSelectedRows() As Object
            Dim node = tvwSystemList.SelectedNode
            If node Is Nothing OrElse hangerManager Is Nothing Then Return Nothing
            If TypeOf hangerManager Is ConduitHangerManagerB AndAlso node.Level = 0 Then
                For Each systemData As ConduitHangerSystemB In CType(hangerManager, ConduitHangerManagerB).Item
                    If systemData.SystemType.ToString = node.Text Then Return systemData
                Next
            ElseIf TypeOf hangerManager Is ConduitHangerManagerC AndAlso node.Level = 1 Then
                For Each systemData As ConduitHangerSystemC In CType(hangerManager, ConduitHangerManagerC).Item
                    If systemData.SystemType.ToString <> node.Parent.Text Then Continue For
                    For Each material As ConduitHangerMaterialC In systemData.Item
                        If material.Material = node.Text Then Return material
                    Next
                Next
            End If
            Return Nothing
        End Function

        Private Sub tvwSystemList_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwSystemList.AfterSelect
            gcConduitHanger.DataSource = GetSelectedRows()
        End Sub

        ''' <summary>
        ''' 在所选系统(或材质)下添加一行支架系数
        ''' </summary>
        Public Sub Add()
            Dim rows = GetSelectedRows()
            If rows Is Nothing Then
                MessageBox.Show(Me, "当前未选择管道系统或材质，无法添加，请重新选择", "参数添加", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Dim added As Boolean
            If TypeOf rows Is ConduitHangerSystemB Then
                ' Rows are keyed by diameter: the new row takes the next whole diameter above the largest one.
                Dim systemData = CType(rows, ConduitHangerSystemB)
                added = systemData.Add(New ConduitHangerDataB With {.Diameter = Math.Floor(systemData.GetMaxConduitDiameter()) + 1})
            Else
                added = CType(rows, ConduitHangerMaterialC).Add(New ConduitHangerDataC())
            End If
            If added Then
                gvwConduitHanger.RefreshData()
                gvwConduitHanger.FocusedRowHandle = gvwConduitHanger.RowCount - 1
            End If
        End Sub

        ''' <summary>
        ''' 删除所选的支架系数行
        ''' </summary>
        Public Sub Delete()
            Dim rows = GetSelectedRows()
            Dim selectRows() As Integer = gvwConduitHanger.GetSelectedRows
            If rows Is Nothing OrElse selectRows.Length = 0 Then
                MessageBox.Show(Me, "删除失败，当前未选择任何数据行！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Dim rowData As New List(Of Object)
            For Each rowHandle In selectRows
                rowData.Add(gvwConduitHanger.GetRow(rowHandle))
            Next
            For Each row In rowData
                If TypeOf rows Is ConduitHangerSystemB Then
                    CType(rows, ConduitHangerSystemB).Remove(CType(row, ConduitHangerDataB))
                Else
                    CType(rows, ConduitHangerMaterialC).Remove(CType(row, ConduitHangerDataC))
                End If
            Next
            gvwConduitHanger.RefreshData()
        End Sub

        ''' <summary>
        ''' 将编辑结果写回分项工程的管道支架参数
        ''' </summary>
        Public Sub Save()
            If _kindProject Is Nothing OrElse _kindProject.ConduitHanger Is Nothing OrElse hangerManager Is Nothing Then Return
            CType(_kindProject.ConduitHanger, ICalcParam).CopyFrom(CType(hangerManager, ICalcParam))
        End Sub
    End Class
End Namespace
