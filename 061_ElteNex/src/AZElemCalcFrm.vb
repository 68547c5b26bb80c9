' Shows RealityCalculateModel rows in a grouped grid where the user can expand or collapse the
' groups, double-click a row to centre its Revit element in the active view, and see the summed
' CalculateResult of the selected rows. Init fills mDicSortCptGroup before it binds the grid, and
' CustomColumnSort then reads that map to order values by the configured OrderId.
Imports AZCommon3D
Imports PeltaTia
Imports PeltaTia.IViewFunc
Imports PeltaTia.RevitCommonClass
Imports RaldaZa.Az3D.Base
Imports AZCommInit

Public Class AZElemCalcFrm

    ''' <summary>
    ''' Maps a configured name to its OrderId. Init fills it and the custom sort compares through
    ''' it.
    ''' </summary>
    Private mDicSortCptGroup As New Dictionary(Of String, Integer)
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub Init(list As List(Of RealityCalculateModel))
        ' Because entries come in ascending OrderId order and a name is added only once, a
        ' duplicate name keeps its lowest OrderId. For example, OrderIds 3 and 1 for one name
        ' store 1.
        For Each item In CommInit.AzXmlConfig3D.SpecialtysByCptTypeList.OrderBy(Function(x) x.OrderId)
            If Not mDicSortCptGroup.ContainsKey(item.Name) Then
                mDicSortCptGroup.Add(item.Name, item.OrderId)
            End If
        Next

        ' Binding happens after the map is filled, so the first sort already uses the configured
        ' order.
        gcCPTInfo.DataSource = list
        gvCPTInfo.ExpandAllGroups()
        gvCPTInfo.Columns("Name").BestFit()
        gvCPTInfo.Columns("SpecialtySub").BestFit()

    End Sub

    Private Sub gvCPTInfo_CustomColumnSort(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventArgs) Handles gvCPTInfo.CustomColumnSort
        If e.Value1 IsNot Nothing AndAlso e.Value2 IsNot Nothing Then
            ' If either value is missing from the map, Handled stays False and the grid's default
            ' comparison applies. For OrderIds 2 and 5, CompareTo gives -1, so the first value
            ' sorts first.
            If mDicSortCptGroup.ContainsKey(e.Value1.ToString) AndAlso mDicSortCptGroup.ContainsKey(e.Value2.ToString) Then
                e.Result = mDicSortCptGroup.Item(e.Value1.ToString).CompareTo(mDicSortCptGroup.Item((e.Value2).ToString))
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub sbtnExpand_Click(sender As Object, e As EventArgs) Handles sbtnExpand.Click
        gvCPTInfo.ExpandAllGroups()
    End Sub

    Private Sub sbtnCollapse_Click(sender As Object, e As EventArgs) Handles sbtnCollapse.Click
        gvCPTInfo.CollapseAllGroups()
    End Sub

    Private Sub sbtnColse_Click(sender As Object, e As EventArgs) Handles sbtnColse.Click
        Me.Close()
    End Sub

    Private Sub gvCPTInfo_RowCellClick(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles gvCPTInfo.RowCellClick
    End Sub

    Private Sub gvCPTInfo_DoubleClick(sender As Object, e As EventArgs) Handles gvCPTInfo.DoubleClick
        Dim selRows As Integer() = gvCPTInfo.GetSelectedRows()
        ' Only the first selected row is used, and negative indexes are skipped.
        If selRows.Length = 0 Then Return
        Dim selIndex As Integer = selRows(0)
        If selIndex > -1 Then
            Dim model As RealityCalculateModel = DirectCast(gvCPTInfo.GetRow(selIndex), RealityCalculateModel)
            CenterInView(m_commandData.Application.ActiveUIDocument, m_doc.GetElement(model.ElemId), 5)
        End If
    End Sub

    Private Sub gvCPTInfo_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles gvCPTInfo.SelectionChanged
        Dim rows As Integer() = gvCPTInfo.GetSelectedRows()
        Dim calcNum As Double = 0.00
        Dim model As RealityCalculateModel
        ' Rows for which GetRow returns Nothing add nothing to the sum, but they still count in
        ' the label's total.
        For Each index In rows
            model = DirectCast(gvCPTInfo.GetRow(index), RealityCalculateModel)
            If model IsNot Nothing Then
                calcNum += model.CalculateResult
            End If
        Next
        lbMsg.Text = $"一共{rows.Count()}条：{calcNum}"
    End Sub
End Class
