' Shows the overlapping or nested element pairs held in checkRepeatedForm.m_OverElems in a grid,
' and lets the user choose for each pair whether to delete the first element, delete the second,
' or leave both. InitData must run first, because it creates the DeleteOverElem handler and the
' ExternalEvent. Every button and double-click later fills in that handler and raises the event,
' so model changes go through the event rather than the form. The two apply buttons rebuild
' m_OverElems from the rows not marked for deletion, so the shared list ends up holding only the
' pairs still left to handle.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports Autodesk.Revit.UI.Selection
Public Class CheckOverForm
    '检查重叠、嵌套的窗体
    Private m_Handler As DeleteOverElem
    Private m_ExEvent As ExternalEvent
    Public r As String = Nothing
    Sub New()
        InitializeComponent()
    End Sub
    Public Sub InitData(doc As Document)
        ' A missing or empty list skips all setup, including creation of the handler and the
        ' event.
        If checkRepeatedForm.m_OverElems Is Nothing OrElse checkRepeatedForm.m_OverElems.Count = 0 Then
            Exit Sub
        End If
        m_Handler = New DeleteOverElem
        m_ExEvent = ExternalEvent.Create(m_Handler)
        Me.GridView1.CloseEditor()
        Me.GridView1.UpdateCurrentRow()
        ' Both apply buttons compare the CL column against these three labels, so the text must
        ' match exactly.
        Me.RepositoryItemComboBox1.Items.Add("删除构件1")
        Me.RepositoryItemComboBox1.Items.Add("删除构件2")
        Me.RepositoryItemComboBox1.Items.Add("暂不处理")
        DataInView(checkRepeatedForm.m_OverElems)
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub
    ''' <summary>
    ''' Each array must hold at least six items, in the order id1, id2, name1, name2, type, LX.
    ''' </summary>
    Public Sub DataInView(list As List(Of String()))
        Me.GridControl1.DataSource = Nothing
        Dim dataSourse As New DataTable
        dataSourse.Columns.Add("ElemID1")
        dataSourse.Columns.Add("ElemID2")
        dataSourse.Columns.Add("ElemName1")
        dataSourse.Columns.Add("ElemName2")
        dataSourse.Columns.Add("ElemType")
        ' CL starts empty, so every row begins with no action chosen.
        dataSourse.Columns.Add("CL")
        dataSourse.Columns.Add("LX")
        For Each row As String() In list
            Dim dataRow As DataRow
            dataRow = dataSourse.NewRow
            dataRow("ElemID1") = row(0)
            dataRow("ElemID2") = row(1)
            dataRow("ElemName1") = row(2)
            dataRow("ElemName2") = row(3)
            dataRow("ElemType") = row(4)
            dataRow("CL") = ""
            dataRow("LX") = row(5)
            dataSourse.Rows.Add(dataRow)
        Next
        Me.GridControl1.DataSource = dataSourse
    End Sub
    Private Sub RepositoryItemButtonEdit1_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit1.ButtonClick
        m_Handler.HandleStr = "SW"
        ' Only the first selected row is used, even when several are selected; the ids are parsed
        ' from the cell text with CInt.
        m_Handler.ElemID1 = New ElementId(CInt(Me.GridView1.GetDataRow(Me.GridView1.GetSelectedRows.First).Item("ElemID1").ToString))
        m_Handler.ElemID2 = New ElementId(CInt(Me.GridView1.GetDataRow(Me.GridView1.GetSelectedRows.First).Item("ElemID2").ToString))
        m_ExEvent.Raise()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The shared list is emptied and then refilled in the loop with the unresolved rows only;
        ' for example, three pairs with one marked for deletion leave two pairs.
        checkRepeatedForm.m_OverElems.Clear()
        m_Handler.HandleStr = "Delete"
        m_Handler.DeletElems.Clear()
        For i As Integer = 0 To Me.GridView1.DataRowCount - 1
            If Me.GridView1.GetDataRow(i).Item("CL").ToString = "删除构件1" Then
                ' This check keeps an element that appears in several pairs from being queued
                ' twice.
                If Not m_Handler.DeletElems.Contains(New ElementId(CInt(Me.GridView1.GetDataRow(i)("ElemID1")))) Then
                    m_Handler.DeletElems.Add(New ElementId(CInt(Me.GridView1.GetDataRow(i)("ElemID1"))))
                End If
            ElseIf Me.GridView1.GetDataRow(i).Item("CL").ToString = "删除构件2" Then
                If Not m_Handler.DeletElems.Contains(New ElementId(CInt(Me.GridView1.GetDataRow(i)("ElemID2")))) Then
                    m_Handler.DeletElems.Add(New ElementId(CInt(Me.GridView1.GetDataRow(i)("ElemID2"))))
                End If
            Else
                ' Any other CL value, whether empty or the third label, keeps the row as an
                ' unresolved pair.
                Dim ERS() As String = {Me.GridView1.GetDataRow(i)("ElemID1").ToString, Me.GridView1.GetDataRow(i)("ElemID2").ToString,
                                       Me.GridView1.GetDataRow(i)("ElemName1").ToString, Me.GridView1.GetDataRow(i)("ElemName2").ToString,
                                       Me.GridView1.GetDataRow(i)("ElemType").ToString, Me.GridView1.GetDataRow(i)("LX").ToString}
                checkRepeatedForm.m_OverElems.Add(ERS)
            End If
        Next
        ' Raise only queues the request, and Revit runs the handler later, so the grid refresh
        ' below happens before the deletion.
        If m_Handler.DeletElems IsNot Nothing AndAlso m_Handler.DeletElems.Count <> 0 Then
            m_ExEvent.Raise()
        End If
        ' Reloading from the rebuilt list drops the rows just sent for deletion.
        DataInView(checkRepeatedForm.m_OverElems)
    End Sub
    ''' <summary>
    ''' Does the same work as Button2, but closes the form instead of reloading, which leaves
    ''' m_OverElems holding the kept pairs.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        checkRepeatedForm.m_OverElems.Clear()
        m_Handler.HandleStr = "Delete"
        m_Handler.DeletElems.Clear()
        For i As Integer = 0 To Me.GridView1.DataRowCount - 1
            If Me.GridView1.GetDataRow(i).Item("CL").ToString = "删除构件1" Then
                If Not m_Handler.DeletElems.Contains(New ElementId(CInt(Me.GridView1.GetDataRow(i)("ElemID1")))) Then
                    m_Handler.DeletElems.Add(New ElementId(CInt(Me.GridView1.GetDataRow(i)("ElemID1"))))
                End If
            ElseIf Me.GridView1.GetDataRow(i).Item("CL").ToString = "删除构件2" Then
                If Not m_Handler.DeletElems.Contains(New ElementId(CInt(Me.GridView1.GetDataRow(i)("ElemID2")))) Then
                    m_Handler.DeletElems.Add(New ElementId(CInt(Me.GridView1.GetDataRow(i)("ElemID2"))))
                End If
            Else
                Dim ERS() As String = {Me.GridView1.GetDataRow(i)("ElemID1").ToString, Me.GridView1.GetDataRow(i)("ElemID2").ToString,
                                       Me.GridView1.GetDataRow(i)("ElemName1").ToString, Me.GridView1.GetDataRow(i)("ElemName2").ToString,
                                       Me.GridView1.GetDataRow(i)("ElemType").ToString, Me.GridView1.GetDataRow(i)("LX").ToString}
                checkRepeatedForm.m_OverElems.Add(ERS)
            End If
        Next
        If m_Handler.DeletElems IsNot Nothing AndAlso m_Handler.DeletElems.Count <> 0 Then
            m_ExEvent.Raise()
        End If
        Me.Close()
    End Sub

    Private Sub GridView1_MouseDown(sender As Object, e As MouseEventArgs) Handles GridView1.MouseDown
        ' Any error in this handler is swallowed, for example a cell that does not parse as an
        ' integer.
        Try
            Dim help As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            help = Me.GridView1.CalcHitInfo(New Point(e.X, e.Y))
            ' Only a left-button double-click inside a row acts.
            If e.Button = MouseButtons.Left AndAlso e.Clicks = 2 Then
                If help.InRow Then
                    ' The side is chosen from the focused column's name; either side's id goes
                    ' into ElemID1, and a zero id leaves the previous ElemID1 in place.
                    If Me.GridView1.FocusedColumn.Name.Contains("1") Then
                        If CInt(Me.GridView1.GetRowCellValue(Me.GridView1.FocusedRowHandle, "ElemID1").ToString) <> 0 Then
                            m_Handler.ElemID1 = New ElementId(CInt(Me.GridView1.GetRowCellValue(Me.GridView1.FocusedRowHandle, "ElemID1").ToString))
                        End If
                        m_Handler.HandleStr = "DW"
                        m_ExEvent.Raise()
                    End If
                    If Me.GridView1.FocusedColumn.Name.Contains("2") Then
                        If CInt(Me.GridView1.GetRowCellValue(Me.GridView1.FocusedRowHandle, "ElemID2").ToString) <> 0 Then
                            m_Handler.ElemID1 = New ElementId(CInt(Me.GridView1.GetRowCellValue(Me.GridView1.FocusedRowHandle, "ElemID2").ToString))
                        End If
                        m_Handler.HandleStr = "DW"
                        m_ExEvent.Raise()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim sels As Integer() = Me.GridView1.GetSelectedRows()
        ' At least two rows must be selected for a batch change.
        If sels.Count = 1 Or sels.Count = 0 Then
            MsgBox("请选择构件", MsgBoxStyle.OkOnly, "提示：")
        Else
            Dim form As New LotCheckForm
            form.ComboBox1.Items.Add("删除构件1")
            form.ComboBox1.Items.Add("删除构件2")
            form.ComboBox1.Items.Add("暂不处理")
            Call form.ShowDialog()
            ' OK sets the first label, Yes the second and No the third; any other result leaves
            ' the rows unchanged.
            If form.DialogResult = DialogResult.OK Then
                For Each i As Integer In sels
                    Me.GridView1.SetRowCellValue(i, "CL", "删除构件1")
                Next
            ElseIf form.DialogResult = DialogResult.Yes Then
                For Each i As Integer In sels
                    Me.GridView1.SetRowCellValue(i, "CL", "删除构件2")
                Next
            ElseIf form.DialogResult = DialogResult.No Then
                For Each i As Integer In sels
                    Me.GridView1.SetRowCellValue(i, "CL", "暂不处理")
                Next
            End If
        End If
    End Sub
End Class
