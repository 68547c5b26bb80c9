' Exports indicator definitions to a UTF-8 text file chosen by the user. On load, a checked list
' is filled with project types from pub_zb_type, and idcol maps each type name to its id. Export
' looks up the id of each checked name in idcol and passes it to ZbOut, which writes a header
' line, then each indicator with its min and max values, then that indicator's calculation items,
' with fields separated by '☆'. Export relies on Load having filled idcol with the same names
' shown in the list.
Imports System.IO
''' <summary>
''' 指标导出窗体
''' </summary>
Public Class ZbOutForm
    ''' <summary>
    ''' Keyed by type name with the id as value; a duplicate type name makes Collection.Add throw
    ''' during load.
    ''' </summary>
    Dim idcol As New Collection  '保存有主键id
  
    Dim nam
    Private Sub ZbOutForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clearing both keeps keys unique and the list in step with idcol if the form is loaded
        ' again.
        idcol.Clear()
        CheckedAimCpt.Items.Clear()   '项目类型

        Dim sql As String
        Dim tempds As DataSet = Nothing

        sql = "select * from pub_zb_type order by orderid "
        db.SqlParameters.Clear()
        If db.QueryInterfacePara(sql, tempds, "查询指标项目类型错误") = False Then
            Exit Sub
        End If
        ' An empty type table leaves the list empty, so export later stops at the "nothing to
        ' export" check.
        If tempds Is Nothing OrElse tempds.Tables(0).Rows.Count = 0 Then Exit Sub

        For i As Integer = 0 To tempds.Tables(0).Rows.Count - 1
            idcol.Add(tempds.Tables(0).Rows(i).Item("id"), tempds.Tables(0).Rows(i).Item("type"))
            Me.CheckedAimCpt.Items.Add(CStr(tempds.Tables(0).Rows(i).Item("Type")))
        Next
    End Sub

    Private Sub ButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub

    Private Sub ButtonIsAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsAll.Click
        For i As Integer = 0 To Me.CheckedAimCpt.Items.Count - 1
            Me.CheckedAimCpt.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub ButtonIsNot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsNot.Click
        For i As Integer = 0 To Me.CheckedAimCpt.Items.Count - 1
            Me.CheckedAimCpt.SetItemChecked(i, False)
        Next
    End Sub

    Private Sub BtnOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOut.Click

        If Me.CheckedAimCpt.CheckedItems.Count = 0 Then
            MsgBox("没有导出项目", MsgBoxStyle.OkOnly, "信息")
            Exit Sub
        End If

        Dim fileDig As New SaveFileDialog
        fileDig.Filter = "计算式(*.txt)|*.txt"
        fileDig.DefaultExt = "txt"
        fileDig.Title = "导出指标计算项目"
        ' Only Cancel aborts; any other dialog result goes on to write the file.
        If fileDig.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

        Dim filepath As String = fileDig.FileName

        Dim objfilewrite As StreamWriter = Nothing   '写入按列表文件
        Try
            ' False overwrites an existing file instead of appending.
            objfilewrite = My.Computer.FileSystem.OpenTextFileWriter(filepath, False, System.Text.Encoding.UTF8)
            Dim id As Integer
            For Each nam In Me.CheckedAimCpt.CheckedItems
                ' Checked names with no matching key in idcol are skipped without any output.
                If idcol.Contains(nam.ToString) = True Then
                    id = idcol(nam.ToString)
                Else
                    Continue For
                End If
                ZbOut(objfilewrite, id, nam.ToString)
            Next
            ' Closing before the success message flushes the file; setting the variable to Nothing
            ' keeps the Finally block from closing it twice.
            objfilewrite.Close()
            objfilewrite.Dispose()
            objfilewrite = Nothing
            MsgBox("导出成功", MsgBoxStyle.OkOnly, "信息")
        Catch ex As IOException
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "信息")
        Finally
            If objfilewrite IsNot Nothing Then
                objfilewrite.Close()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' 导出指标
    ''' </summary>
    ''' <param name="file"></param>
    ''' <param name="outid"></param>
    ''' <param name="name"></param>
    Private Sub ZbOut(ByVal file As StreamWriter, ByVal outid As Integer, ByVal name As String)
        ' The header is written before querying, so a type with no indicators still gets its own
        ' line.
        file.WriteLine("☆项目类型名称:" & name)

        Dim sql As String
        Dim tempds As DataSet = Nothing
        Dim tempds2 As DataSet = Nothing
        sql = "select * from pub_zb_name where pid =? order by orderid "
        db.SqlParameters.Clear()
        db.SqlParameters.Add(outid)
        If db.QueryInterfacePara(sql, tempds, "查询指标名称出错") = False Then
            Exit Sub
        End If
        If tempds Is Nothing OrElse tempds.Tables(0).Rows.Count = 0 Then Exit Sub
        For i As Integer = 0 To tempds.Tables(0).Rows.Count - 1
            ' For example, indicator A with min 1 and max 5 gives "☆指标名称及参考值：A☆1☆5".
            file.WriteLine("☆指标名称及参考值：" & tempds.Tables(0).Rows(i).Item("name") & "☆" & tempds.Tables(0).Rows(i).Item("min_value") & "☆" & tempds.Tables(0).Rows(i).Item("max_value"))
            ' Placeholders are positional: the indicator id must be added before the type id.
            sql = "select * from pub_zb_countitem where zb_pid=? and pid=? order by order_id"
            db.SqlParameters.Clear()
            db.SqlParameters.Add(tempds.Tables(0).Rows(i).Item("id"))
            db.SqlParameters.Add(outid)
            ' A failed query skips only this indicator's items; the remaining indicators are still
            ' written.
            If db.QueryInterfacePara(sql, tempds2, "查询指标名称所属项目出错") = False Then
                Continue For
            End If
            If tempds2 Is Nothing OrElse tempds2.Tables(0).Rows.Count = 0 Then
                Continue For
            End If
            For j As Integer = 0 To tempds2.Tables(0).Rows.Count - 1
                file.WriteLine("☆指标计算项目:" & tempds2.Tables(0).Rows(j).Item("countitem") & "☆" & tempds2.Tables(0).Rows(j).Item("gjname"))
            Next
        Next
    End Sub

End Class
