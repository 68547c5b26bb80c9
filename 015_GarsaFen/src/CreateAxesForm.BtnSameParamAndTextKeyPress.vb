' Handles input events on this form. A button copies five columns from one DataGridView into its
' opposite grid, with the direction set by the selected tab. It then passes the up/down and
' left/right grid pairs to AxesOrder and calls GeneralPic. Three text boxes drop every typed key
' except numeric characters and Backspace. Starting to close the form calls RestoreData on the
' handler held in PubModule.
Imports System.Windows
Imports DevExpress.XtraGrid.Views.Grid
Imports GeometryGongJu




Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form

    ''**********************************************************************
    ''函 数 名 : BtnSameParam_Click
    ''功能描述 :标注与定位轴网参数相同按钮事件
    ''输入参数 :无
    ''全局变量 :无
    ''输出结果 :无
    ''**********************************************************************
    ''' <summary>
    ''' 标注与定位轴网参数相同按钮事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnSameParam_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSameParam.Click
        Dim i As Integer
        ' The selected tab sets the copy direction: 0 copies grdUp into grdDown, 1 copies grdRight
        ' into grdLeft, 2 copies grdDown into grdUp and 3 copies grdLeft into grdRight. Any other
        ' index leaves at once, with no grid changed and no AxesOrder or GeneralPic call.
        Select Case TabCtr.SelectedIndex
            Case 0
                ' The target is cleared first, so its old rows are replaced rather than merged.
                ' Rows are then added one per pass, so row i is the one just added.
                grdDown.Rows.Clear()
                ' The upper bound Count - 2 leaves out the source's last row, which is the
                ' trailing new-row entry when users may add rows. With 4 source rows, i runs 0 to
                ' 2 and three rows are copied; with 0 or 1 rows the loop never runs and the target
                ' stays empty. Only cells 0 to 4 are copied, so both grids need at least five
                ' columns.
                For i = 0 To grdUp.Rows.Count - 2
                    grdDown.Rows.Add()
                    grdDown.Rows(i).Cells(0).Value = grdUp.Rows(i).Cells(0).Value
                    grdDown.Rows(i).Cells(1).Value = grdUp.Rows(i).Cells(1).Value
                    grdDown.Rows(i).Cells(2).Value = grdUp.Rows(i).Cells(2).Value
                    grdDown.Rows(i).Cells(3).Value = grdUp.Rows(i).Cells(3).Value
                    grdDown.Rows(i).Cells(4).Value = grdUp.Rows(i).Cells(4).Value
                Next

            Case 1
                grdLeft.Rows.Clear()
                For i = 0 To grdRight.Rows.Count - 2
                    grdLeft.Rows.Add()
                    grdLeft.Rows(i).Cells(0).Value = grdRight.Rows(i).Cells(0).Value
                    grdLeft.Rows(i).Cells(1).Value = grdRight.Rows(i).Cells(1).Value
                    grdLeft.Rows(i).Cells(2).Value = grdRight.Rows(i).Cells(2).Value
                    grdLeft.Rows(i).Cells(3).Value = grdRight.Rows(i).Cells(3).Value
                    grdLeft.Rows(i).Cells(4).Value = grdRight.Rows(i).Cells(4).Value
                Next
            Case 2
                grdUp.Rows.Clear()
                For i = 0 To grdDown.Rows.Count - 2
                    grdUp.Rows.Add()
                    grdUp.Rows(i).Cells(0).Value = grdDown.Rows(i).Cells(0).Value
                    grdUp.Rows(i).Cells(1).Value = grdDown.Rows(i).Cells(1).Value
                    grdUp.Rows(i).Cells(2).Value = grdDown.Rows(i).Cells(2).Value
                    grdUp.Rows(i).Cells(3).Value = grdDown.Rows(i).Cells(3).Value
                    grdUp.Rows(i).Cells(4).Value = grdDown.Rows(i).Cells(4).Value
                Next
            Case 3
                grdRight.Rows.Clear()
                For i = 0 To grdLeft.Rows.Count - 2
                    grdRight.Rows.Add()
                    grdRight.Rows(i).Cells(0).Value = grdLeft.Rows(i).Cells(0).Value
                    grdRight.Rows(i).Cells(1).Value = grdLeft.Rows(i).Cells(1).Value
                    grdRight.Rows(i).Cells(2).Value = grdLeft.Rows(i).Cells(2).Value
                    grdRight.Rows(i).Cells(3).Value = grdLeft.Rows(i).Cells(3).Value
                    grdRight.Rows(i).Cells(4).Value = grdLeft.Rows(i).Cells(4).Value
                Next
            Case Else

                Exit Sub
        End Select
        ' After any of the four copies, both grid pairs are passed on, not just the pair that
        ' changed, and GeneralPic runs last so it sees the copied rows.
        AxesOrder.UD_AxesOrder(grdDown, grdUp)
        AxesOrder.LR_AxesOrder(grdLeft, grdRight)
		GeneralPic()

	End Sub

    Private Sub txtAngle_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAngle.Leave


    End Sub
    Private Sub txtEddy_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEddy.Leave


    End Sub
    ''**********************************************************************
    ''函 数 名 : txtAngle_KeyPress
    ''功能描述 : 角度编辑框只能输入数字和删除键
    ''输入参数 :无
    ''全局变量 :无
    ''输出结果 :无
    ''**********************************************************************
    ''' <summary>
    ''' 角度编辑框只能输入数字和删除键
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtAngle_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAngle.KeyPress
        ' Setting Handled stops the character from reaching the box, so only characters that
        ' Char.IsNumber accepts, plus Backspace, get through. A decimal point or a minus sign
        ' cannot be typed.
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    ''**********************************************************************
    ''函 数 名 : txtEddy_KeyPress
    ''功能描述 : 偏移量编辑框只能输入数字和删除键
    ''输入参数 :无
    ''全局变量 :无
    ''输出结果 :无
    ''**********************************************************************
    ''' <summary>
    ''' 偏移量编辑框只能输入数字和删除键
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtEddy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEddy.KeyPress
        ' Same rule as txtAngle_KeyPress: a rejected character is marked handled and never appears
        ' in the box.
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    ''**********************************************************************
    ''函 数 名 : txtRadius_KeyPress
    ''功能描述 :弧半径编辑框只能输入数字和删除键
    ''输入参数 :无
    ''全局变量 :无
    ''输出结果 :无
    ''**********************************************************************
    ''' <summary>
    ''' 弧半径编辑框只能输入数字和删除键
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtRadius_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRadius.KeyPress
        ' Same filter as the other two boxes, so the radius can hold no decimal point or sign when
        ' typed.
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    Private Sub CreateAxesForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Runs from the Closing event each time the form starts to close, before it is gone.
        Call FuncIxreVik.PubModule.m_Handler.RestoreData()
    End Sub

    Private Sub grdUp_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdUp.CellDoubleClick

    End Sub
End Class
