''' <summary>
''' Dialog that lets the user tick component categories (door, window, opening, column faces,
''' columns, wall faces). On OK it rebuilds the shared CalcCptSameClass.UnionArry list from those
''' ticks. On Cancel it leaves the list as it was, so callers must check DialogResult.
''' </summary>
Public Class JssUnionDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Clearing first drops labels kept from an earlier OK, so the list holds only the boxes
        ' ticked now, in this fixed order.
        CalcCptSameClass.UnionArry.Clear()
        If CheckBoxM.Checked Then CalcCptSameClass.UnionArry.Add("门")
        If CheckBoxC.Checked Then CalcCptSameClass.UnionArry.Add("窗")
        If CheckBoxD.Checked Then CalcCptSameClass.UnionArry.Add("洞")
        If CheckBoxdlzm.Checked Then CalcCptSameClass.UnionArry.Add("独立柱面")
        If CheckBoxgzz.Checked Then CalcCptSameClass.UnionArry.Add("构造柱")
        If CheckBoxnqm.Checked Then CalcCptSameClass.UnionArry.Add("内墙面")
        If CheckBoxwqm.Checked Then CalcCptSameClass.UnionArry.Add("外墙面")
        If CheckBoxkjz.Checked Then CalcCptSameClass.UnionArry.Add("框架柱")
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
