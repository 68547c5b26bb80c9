' Event handlers on the project form that edit its grids, refresh elevation labels when tabs
' change, pick database files for three text boxes and toggle a diagram panel. Several grids share
' the floor picker ComboFloor and the per-grid combos gcomboKJZTQD, gcomboTQTQD and gcomboLBTQD.
' Leaving a cell in grdKJZ, grdTQ or grdlb hides the floor picker and the other two grids' combos,
' then passes that grid to OrderPaperFloor. Changing either tab control reruns the same label
' refresh.
Imports CadLib
Imports SolvoTixLib
Imports ComponentLib
Imports ComponentProper
Imports CADIntoLib

Partial Public Class FormProj
    Inherits System.Windows.Forms.Form

    '主要控制是否修改了表格控件信息
#Region " 工程常用构件清单 "
    '控制插入梁属性表gridList，设置基本属性
    Private Sub BtnAddLB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddLB.Click
        If grdlb Is Nothing Then Return
        ' The new row goes to the top, so row 0 is the one filled in below.
        grdlb.Rows.Insert(0)

        Dim minFloor As String = ""
        GetMinFloorNum(grdlb, 0, minFloor)
        ' The start and end floor columns both get the value GetMinFloorNum left in minFloor.
        grdlb.Rows(0).Cells(1).Value = minFloor
        grdlb.Rows(0).Cells(2).Value = minFloor

        ' Focus moves to column 3 so the user can type next in the column the click handler treats
        ' as the name.
        grdlb.CurrentCell = grdlb.Rows(0).Cells(3)
    End Sub

    '控制删除梁属性表设置基本属性
    Private Sub BtnDelLB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelLB.Click
        If grdlb.CurrentRow Is Nothing Then Return
        ' Only the row holding the current cell is removed; with no current row nothing happens.
        grdlb.Rows.RemoveAt(grdlb.CurrentRow.Index)
    End Sub

    ''' <summary>
    ''' 单击显示相关规则
    ''' </summary>
    Private Sub grdLB_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdlb.CellClick
        If grdlb.CurrentRow Is Nothing Then Return
        ' The combo is shown only for the two floor-range columns, placed on the clicked row.
        If e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then   '设置起止标高
            ComboVisible(grdlb, e.RowIndex)
        ElseIf e.ColumnIndex = 3 Then    '设置名称

        End If
    End Sub
#End Region

#Region " 拷贝柱 "
    Private Sub grdKJZ_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdKJZ.CellLeave
        ' Each CellLeave handler hides the floor picker and the combos tied to the other two
        ' grids, but not the one tied to its own grid.
        Me.gcomboTQTQD.Visible = False
        Me.gcomboLBTQD.Visible = False
        Me.ComboFloor.Visible = False

        OrderPaperFloor(Me.grdKJZ)
    End Sub
    Private Sub grdTQ_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdTQ.CellLeave
        gcomboKJZTQD.Visible = False
        gcomboLBTQD.Visible = False
        ComboFloor.Visible = False

        OrderPaperFloor(grdTQ)
    End Sub
#End Region

    Private Sub grdLB_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdlb.CellLeave

        gcomboKJZTQD.Visible = False
        gcomboTQTQD.Visible = False
        ComboFloor.Visible = False

        OrderPaperFloor(grdlb)

    End Sub

    Private Sub tabPaper_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabPaper.SelectedIndexChanged
        '刷新工况梁高
        If tabPaper.SelectedIndex = 2 Then '说明是工况
            If grdpaper2.Rows.Count = 0 Then Exit Sub
            Dim minHeight As Double = GetLdmHeight()
            Dim i As Integer, str1 As String, str2 As String
            For i = 0 To grdpaper2.Rows.Count - 1
                str1 = grdpaper2.Rows(i).Cells(1).Value
                If str1 Is Nothing Or str1 = "" Then Continue For
                ' Each label is cut at its first "(" so the old height is dropped, e.g. "3(9.6m)"
                ' becomes "3". The text must contain "(" and, unless it is a foundation label,
                ' start with text CInt can convert.
                str1 = str1.Substring(0, str1.IndexOf("("c))

                str2 = grdpaper2.Rows(i).Cells(2).Value
                If str2 Is Nothing Or str2 = "" Then Continue For
                str2 = str2.Substring(0, str2.IndexOf("("c))

                If str1.Contains("基础层") Then
                    ' The foundation label has no floor number, so -100 is passed to GetfloorJGBG
                    ' in its place.
                    grdpaper2.Rows(i).Cells(1).Value = "基础层(" & GetfloorJGBG(-100, minHeight) & "m)"
                Else
                    ' The label is rebuilt from the floor number and a freshly computed height,
                    ' with minHeight read once before the loop.
                    grdpaper2.Rows(i).Cells(1).Value = str1 & "(" & GetfloorJGBG(CInt(str1), minHeight) & "m)"
                End If

                If str2.Contains("基础层") Then
                    grdpaper2.Rows(i).Cells(2).Value = "基础层(" & GetfloorJGBG(-100, minHeight) & "m)"
                Else
                    grdpaper2.Rows(i).Cells(2).Value = str2 & "(" & GetfloorJGBG(CInt(str2), minHeight) & "m)"
                End If

            Next
        Else

        End If
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Nothing is passed for sender and e, which the handler never reads.
        tabPaper_SelectedIndexChanged(Nothing, Nothing)
    End Sub

#Region "工程总说明"
    Private Sub Btnqdk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnqdk.Click
        Dim fd2 As New OpenFileDialog()
        Dim initialFolder As String = System.Windows.Forms.Application.StartupPath & "\清单库"
        ' The folder under the startup path is created if it is missing so the dialog can open
        ' there.
        If System.IO.Directory.Exists(initialFolder) = False Then
            System.IO.Directory.CreateDirectory(initialFolder)
        End If
        fd2.Filter = "算量文件(*.mdb)|*.mdb"
        fd2.InitialDirectory = initialFolder
        fd2.DefaultExt = "mdb"
        fd2.Title = "清单库"

        ' On cancel the text box keeps its earlier path.
        If fd2.ShowDialog() = DialogResult.Cancel Then Return
        txtqdk.Text = fd2.FileName
    End Sub

    Private Sub Btndek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btndek.Click
        Dim fd2 As New OpenFileDialog()
        Dim initialFolder As String = System.Windows.Forms.Application.StartupPath & "\定额库"

        If System.IO.Directory.Exists(initialFolder) = False Then
            System.IO.Directory.CreateDirectory(initialFolder)
        End If
        fd2.Filter = "算量文件(*.mdb)|*.mdb"
        fd2.InitialDirectory = initialFolder
        fd2.DefaultExt = "mdb"
        fd2.Title = "定额库"

        If fd2.ShowDialog() = DialogResult.Cancel Then Return
        txtdek.Text = fd2.FileName
    End Sub

    Private Sub Btnqdjsgz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRule.Click
        Dim fd2 As New OpenFileDialog()
        Dim initialFolder As String = System.Windows.Forms.Application.StartupPath & "\计算规则"

        If System.IO.Directory.Exists(initialFolder) = False Then
            System.IO.Directory.CreateDirectory(initialFolder)
        End If
        fd2.Filter = "算量文件(*.mdb)|*.mdb"
        fd2.InitialDirectory = initialFolder
        fd2.DefaultExt = "mdb"
        fd2.Title = "计算规则"

        If fd2.ShowDialog() = DialogResult.Cancel Then Return
        txtRule.Text = fd2.FileName
    End Sub

#End Region

    '将柱转化为砼结构
    Private Sub BtnEquleKJZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEquleKJZ.Click
        ' grdTQ is emptied first, so its rows are replaced by the copy rather than added to.
        grdTQ.Rows.Clear()

        Dim i As Integer
        Dim str1 As String, str2 As String, str3 As String, str4 As String
        For i = 0 To grdKJZ.RowCount - 1
            str1 = grdKJZ.Rows(i).Cells(0).Value
            str2 = grdKJZ.Rows(i).Cells(1).Value
            str3 = grdKJZ.Rows(i).Cells(2).Value
            str4 = grdKJZ.Rows(i).Cells(3).Value
            ' Only the first four columns of each grdKJZ row are copied, in the same order.
            grdTQ.Rows.Add(str1, str2, str3, str4)
        Next

    End Sub

    Private Sub grdQTGJ_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdQTGJ.CellContentClick
        ' Clicks on column 0 or on the header row (index -1) are ignored.
        If e.ColumnIndex <= 0 Or e.RowIndex = -1 Then Return
        ' EditedFormattedValue holds the pending edit and Value the committed one, so a change in
        ' column 1 not yet committed marks the form as updated. IsUpdate is only set here, never
        ' cleared.
        If Not CStr(grdQTGJ.Rows(e.RowIndex).Cells(1).EditedFormattedValue) = CStr(grdQTGJ.Rows(e.RowIndex).Cells(1).Value) Then
            IsUpdate = True
        End If

    End Sub

    Private Sub BtnLB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLB.Click
        ' Exactly one panel of SplitLB stays visible, and the button text names what the next
        ' click will do.
        If SplitLB.Panel2Collapsed Then
            SplitLB.Panel2Collapsed = False
            SplitLB.Panel1Collapsed = True
            BtnLB.Text = "隐藏示意图>>"
        Else
            SplitLB.Panel2Collapsed = True
            SplitLB.Panel1Collapsed = False
            BtnLB.Text = "梁头示意图>>"
        End If
    End Sub

End Class
