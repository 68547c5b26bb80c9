' Shows the indicator types from pub_zb_type in a checked list and exports the checked ones to a
' UTF-8 text file. Load fills the list and idcol together, so Load must run before export. Export
' resolves each checked type to its id, then ZbOut writes that type's indicators from pub_zb_name,
' each followed by its count items from pub_zb_countitem. Every query goes through the shared db
' helper, whose parameter list is cleared before each query.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Text
Imports CadLib

Public Class ZbOutForm
    ''' <summary>
    ''' Maps a type's text to its id. VB Collection keys are case-insensitive, and adding an
    ''' existing key throws.
    ''' </summary>
    Dim idcol As New Collection
    Dim nam As Object

    Private Sub ZbOutForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        idcol.Clear()
        CheckedAimCpt.Items.Clear()
        Dim sql As String
        Dim ds As DataSet
        sql = "select * from pub_zb_type order by orderid "
        ds = Nothing
        db.SqlParameters.Clear()
        If db.QueryInterfacePara(sql, ds, "查询指标项目类型错误") = False Then Return
        If (ds IsNot Nothing) Then
            ' An empty table returns early, which leaves both the list and idcol empty.
            If (ds.Tables(0).Rows.Count = 0) Then Return
            Dim i As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                ' DataRow column lookup ignores case, so "type" and "Type" read the same column.
                ' Each list item's text therefore matches an idcol key.
                idcol.Add(ds.Tables(0).Rows(i)("id"), CStr(ds.Tables(0).Rows(i)("type")))
                CheckedAimCpt.Items.Add(CStr(ds.Tables(0).Rows(i)("Type")))
            Next
        End If

    End Sub

    Private Sub ButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub

    Private Sub ButtonIsAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsAll.Click
        Dim i As Integer
        For i = 0 To CheckedAimCpt.Items.Count - 1
            CheckedAimCpt.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub ButtonIsNot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsNot.Click
        Dim i As Integer
        For i = 0 To CheckedAimCpt.Items.Count - 1
            CheckedAimCpt.SetItemChecked(i, False)
        Next
    End Sub
    Private Sub BtnOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOut.Click
        ' Checking the count first avoids opening a save dialog when there is nothing to write.
        If CheckedAimCpt.CheckedItems.Count = 0 Then
            MsgBox("没有导出项目", MsgBoxStyle.OkOnly, "信息")
            Return
        End If
        Dim dlg As New SaveFileDialog
        dlg.Filter = "计算式(*.txt)|*.txt"
        dlg.DefaultExt = "txt"
        dlg.Title = "导出指标计算项目"
        If dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
        Dim file_name As String
        file_name = dlg.FileName
        Dim file As StreamWriter = Nothing
        Dim item
        Dim id As Integer
        Try

            ' Passing False overwrites an existing file instead of appending to it.
            file = My.Computer.FileSystem.OpenTextFileWriter(file_name, False, Encoding.UTF8)
            For Each item In CheckedAimCpt.CheckedItems
                ' Checked items with no idcol key are skipped silently.
                If idcol.Contains(item.ToString) Then
                    id = CInt(idcol.Item(item.ToString))
                    ZbOut(file, id, item.ToString)
                End If
            Next
            file.Close()
            file.Dispose()
            ' Clearing the variable after closing stops the Finally block from disposing the
            ' writer a second time.
            file = Nothing
            MsgBox("导出成功", MsgBoxStyle.OkOnly, "信息")
        Catch ex As IOException
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "信息")
        Finally
            If file IsNot Nothing Then file.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' For a type "A" whose one indicator "X" has min 1, max 5 and one count item, this writes
    ''' three lines: the type header, the indicator line "X☆1☆5", then the item line.
    ''' </summary>
    Private Sub ZbOut(file As StreamWriter, outid As Integer, name As String)
        file.WriteLine("☆项目类型名称:" & name)
        Dim sql As String
        Dim ds, ds1 As DataSet
        ds = Nothing
        ds1 = Nothing
        sql = "select * from pub_zb_name where pid =? order by orderid "
        db.SqlParameters.Clear()
        db.SqlParameters.Add(outid)
        ' If this query fails, the type header has already been written, so the type appears in
        ' the file with no indicators.
        If db.QueryInterfacePara(sql, ds, "查询指标名称出错") = False Then Return
        If (ds IsNot Nothing) Then
            If (ds.Tables(0).Rows.Count = 0) Then Return
            Dim i, p As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                file.WriteLine("☆指标名称及参考值：" & CStr(ds.Tables(0).Rows(i)("name")) & "☆" & CStr(ds.Tables(0).Rows(i)("min_value")) & "☆" & CStr(ds.Tables(0).Rows(i)("max_value")))
                sql = "select * from pub_zb_countitem where zb_pid=? order by order_id"
                db.SqlParameters.Clear()
                db.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
                ' The indicator line is already written at this point, so a failed or empty item
                ' query leaves that indicator in the file without any item lines. ds1 is reused on
                ' every pass.
                If db.QueryInterfacePara(sql, ds1, "查询指标名称所属项目出错") = False Then Continue For
                If (ds1 IsNot Nothing) Then
                    If (ds1.Tables(0).Rows.Count = 0) Then Continue For
                    For p = 0 To ds1.Tables(0).Rows.Count - 1
                        ' Each item line holds the countitem and gjname values, separated by ☆.
                        file.WriteLine("☆指标计算项目:" & CStr(ds1.Tables(0).Rows(p)("countitem")) & "☆" & CStr(ds1.Tables(0).Rows(p)("gjname")))
                    Next
                End If
            Next
        End If
    End Sub
End Class
