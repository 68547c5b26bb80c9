' Prepares the form on load by storing the calculation mode, then running the remaining loading
' steps in a fixed order.
Partial Public Class FormulaForm
    Inherits System.Windows.Forms.Form

    Private Sub FormulaForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The flag is set before any later step in this handler runs.
        CalcModeFlag = GetProInfoCaleMode()

        '设置计算方式
        SetCaleModeForm()

        '公式QD-DE-NEW
        grdQdDe.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True
        '加载工具单位人员公用格式
        loadpub_cpt_gj()
        '加载费表名称
        Load_ComboFb()
        '初始化公式明细
        load_pub_cpt_formula()
    End Sub
End Class
