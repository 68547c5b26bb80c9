' Shows a list of calculation result rows in a grid and helps the user move through it. Init must
' run first: it fills the name-to-order dictionary that the custom sort handler reads, then binds
' the list and expands all groups. Double-clicking a row centres its element in the active Revit
' view. Changing the selection updates a status label, and the buttons expand groups, collapse
' them or close the form.
Imports AZCommInit
Imports RaldaZa.Az3D.Base
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Public Class AZPartElemCalcFrm
    ''' <summary>
    ''' Maps each specialty name to its OrderId, so the custom sort can order values by
    ''' configuration instead of alphabetically.
    ''' </summary>
    Private mDicSortCptGroup As New Dictionary(Of String, Integer)
    Public Sub Init(list As List(Of NewRealityCalculateModel))
        '初始化构件分组 专业排序
        Dim listSpec = AZCommInit.CommInit.AzXmlConfig3D.SpecialtysByCptTypeList.OrderBy(Function(x) x.OrderId)
        For Each spec As SpecialtyItem In listSpec
            If (Not mDicSortCptGroup.ContainsKey(spec.Name)) Then
                mDicSortCptGroup.Add(spec.Name, spec.OrderId)
            End If
        Next
        gcCPTInfo.DataSource = list
        Me.gvCPTInfo.ExpandAllGroups()
        ' BestFit runs after the data is bound, so the column widths fit the loaded values.
        Me.gvCPTInfo.Columns("FamilyName").BestFit()
        Me.gvCPTInfo.Columns("CptcalcTypeName").BestFit()
    End Sub

    Private Sub gvCPTInfo_CustomColumnSort(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventArgs) Handles gvCPTInfo.CustomColumnSort
        If (e.Value1 IsNot Nothing AndAlso e.Value2 IsNot Nothing) Then
            ' This applies only when both values are known names, for example OrderIds 1 and 3
            ' give -1. Otherwise Handled stays False and the grid's default comparison is used.
            If mDicSortCptGroup.ContainsKey(e.Value1.ToString()) AndAlso mDicSortCptGroup.ContainsKey(e.Value2.ToString()) Then
                e.Result = mDicSortCptGroup(e.Value1.ToString()).CompareTo(mDicSortCptGroup(e.Value2.ToString()))
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub sbtnExpand_Click(sender As Object, e As EventArgs) Handles sbtnExpand.Click
        Me.gvCPTInfo.ExpandAllGroups()
    End Sub

    Private Sub sbtnCollapse_Click(sender As Object, e As EventArgs) Handles sbtnCollapse.Click
        Me.gvCPTInfo.CollapseAllGroups()
    End Sub

    Private Sub sbtnColse_Click(sender As Object, e As EventArgs) Handles sbtnColse.Click
        Me.Close()
    End Sub

    Private Sub gvCPTInfo_RowCellClick(sender As Object, e As RowCellClickEventArgs) Handles gvCPTInfo.RowCellClick

    End Sub

    Private Sub gvCPTInfo_DoubleClick(sender As Object, e As EventArgs) Handles gvCPTInfo.DoubleClick
        Dim selectRows = gvCPTInfo.GetSelectedRows()
        ' Only the first selected row is used, and -1 marks an empty selection.
        Dim selectedIndex = If(selectRows.Length > 0, selectRows(0), -1)
        If (selectedIndex > -1) Then
            Dim row = CType(gvCPTInfo.GetRow(selectedIndex), NewRealityCalculateModel)
            '定位
            PeltaTia.RevitCommonClass.CenterInView(PubModule.m_commandData.Application.ActiveUIDocument, PubModule.m_doc.GetElement(CStr(row.CptCalcSingle.Id)), 5)
        End If
    End Sub

    Private Sub gvCPTInfo_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles gvCPTInfo.SelectionChanged
        Dim selectRows = gvCPTInfo.GetSelectedRows()
        Dim sumValue As Double = 0
        Dim item As NewRealityCalculateModel
        For Each row In selectRows
            item = Me.gvCPTInfo.GetRow(row)

        Next
        Me.lbMsg.Text = String.Format("共选中{0}条，{1}", selectRows.Count, sumValue)
    End Sub
End Class
