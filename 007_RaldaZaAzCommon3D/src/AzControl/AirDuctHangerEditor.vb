Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D.CalcParameter
Imports RaldaZa.AzCommon3D.AzData

Namespace AzControl
    ''' <summary>
    ''' 风管支架换算参数编辑器：左侧为截面类型及其风管材质，右侧为所选材质的支架系数行。
    ''' Edits a deep clone of the project's air duct hanger parameter; changes reach the project only through Save.
    ''' (The first commit lacks this control, which HvacSumParamForm hosts; written from that form, in the manner of
    ''' AirDuctHangerPaintEditor. Only the table format "B" is edited; other formats show nothing.)
    ''' </summary>
    Public Class AirDuctHangerEditor
        Private hangerManager As IConvertParam
        Private _kindProject As HvacKindProject

        Public Property KindProject() As HvacKindProject
            Get
                Return _kindProject
            End Get
            Set(ByVal value As HvacKindProject)
                tvwMaterialList.Nodes.Clear()
                gcAirDuctHanger.DataSource = Nothing
                hangerManager = Nothing
                _kindProject = value
                If value Is Nothing OrElse value.AirDuctHanger Is Nothing Then Return
                hangerManager = CType(CType(value.AirDuctHanger, ICalcParam).DeepClone, IConvertParam)
                If TypeOf hangerManager Is AirDuctHangerManagerB Then LoadHangerParamB(CType(hangerManager, AirDuctHangerManagerB))
            End Set
        End Property

        Private Sub LoadHangerParamB(manager As AirDuctHangerManagerB)
            For Each material As AirDuctHangerMaterialB In manager.Item
                Dim crossSectionText = material.CrossSectionType.ToString
                Dim crossSectionNode As TreeNode = tvwMaterialList.Nodes(crossSectionText)
                If crossSectionNode Is Nothing Then crossSectionNode = tvwMaterialList.Nodes.Add(crossSectionText, crossSectionText)
                crossSectionNode.Nodes.Add(material.Material)
            Next
            tvwMaterialList.ExpandAll()
            If tvwMaterialList.Nodes.Count > 0 AndAlso tvwMaterialList.Nodes(0).Nodes.Count > 0 Then
                tvwMaterialList.SelectedNode = tvwMaterialList.Nodes(0).Nodes(0)
            End If
        End Sub

        ''' <summary>
        ''' 所选材质节点对应的材质数据，未选材质节点时为Nothing
        ''' </summary>
        Private Function GetSelectedMaterial() As AirDuctHangerMaterialB
            Dim node = tvwMaterialList.SelectedNode
            Dim manager = TryCast(hangerManager, AirDuctHangerManagerB)
            If manager Is Nothing OrElse node Is Nothing OrElse node.Level <> 1 Then Return Nothing
            For Each material As AirDuctHangerMaterialB In manager.Item
                If material.Material = node.Text AndAlso material.CrossSectionType.ToString = node.Parent.Text Then Return material
            Next
            Return Nothing
        End Function

        Private Sub tvwMaterialList_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwMaterialList.AfterSelect
            gcAirDuctHanger.DataSource = GetSelectedMaterial()
        End Sub

        ''' <summary>
        ''' 在所选材质下添加一行支架系数
        ''' </summary>
        Public Sub Add()
            Dim material = GetSelectedMaterial()
            If material Is Nothing Then
                MessageBox.Show(Me, "当前选择的风管材质为空，无法生成，请重新选择", "参数添加", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            ' Rectangular ducts are sized by their long side, the others by their diameter.
            Dim hanger As New AirDuctHangerDataB With {
                .SizeType = If(material.CrossSectionType = AirDuctCrossSectionType.矩形, CrossSectionSizType.长边, CrossSectionSizType.直径)
            }
            If material.Add(hanger) Then
                gvwAirDuctHanger.RefreshData()
                gvwAirDuctHanger.FocusedRowHandle = gvwAirDuctHanger.RowCount - 1
            End If
        End Sub

        ''' <summary>
        ''' 删除所选的支架系数行
        ''' </summary>
        Public Sub Delete()
            Dim material = GetSelectedMaterial()
            Dim selectRows() As Integer = gvwAirDuctHanger.GetSelectedRows
            If material Is Nothing OrElse selectRows.Length = 0 Then
                MessageBox.Show(Me, "删除失败，当前未选择任何数据行！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Dim rows As New List(Of AirDuctHangerDataB)
            For Each rowHandle In selectRows
                rows.Add(CType(gvwAirDuctHanger.GetRow(rowHandle), AirDuctHangerDataB))
            Next
            For Each row In rows
                material.Remove(row)
            Next
            gvwAirDuctHanger.RefreshData()
        End Sub

        ''' <summary>
        ''' 将编辑结果写回分项工程的风管支架参数
        ''' </summary>
        Public Sub Save()
            If _kindProject Is Nothing OrElse _kindProject.AirDuctHanger Is Nothing OrElse hangerManager Is Nothing Then Return
            CType(_kindProject.AirDuctHanger, ICalcParam).CopyFrom(CType(hangerManager, ICalcParam))
        End Sub
    End Class
End Namespace
