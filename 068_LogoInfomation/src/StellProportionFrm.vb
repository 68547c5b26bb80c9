''' <summary>
''' The 钢筋比重 page of the project settings (ExportInstalFrm, 工程设置): the rebar standard - the weight of a metre
''' of bar by diameter, in the groups of bar kinds - as PublicClass.LoadPrjStellProportionInit reads it (the project's
''' values over the settings file's defaults), one table per group, the values editable. The settings window writes
''' DataTableDic back to the project (ins_cpt_item_rebar_proportion) on 确定. Written from those two callers.
''' </summary>
Public Class StellProportionFrm
    ''' <summary>The standard by group (classify): rows of zj (diameter), bz (weight), id, defalutValue, classify.</summary>
    Public DataTableDic As New Dictionary(Of String, DataTable)

    Private Sub StellProportionFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim reCol As Collection = Nothing
        PublicClass.LoadPrjStellProportionInit(reCol, DataTableDic)
        ListClassify.Items.Clear()
        For Each classify As String In DataTableDic.Keys
            ListClassify.Items.Add(classify)
        Next
        If ListClassify.Items.Count > 0 Then ListClassify.SelectedIndex = 0
    End Sub

    Private Sub ListClassify_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListClassify.SelectedIndexChanged
        If ListClassify.SelectedItem Is Nothing Then Return
        GridProportion.DataSource = DataTableDic(ListClassify.SelectedItem.ToString())
    End Sub
End Class
