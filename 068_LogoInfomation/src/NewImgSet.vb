' Shows a rebar shape image for the record in objData, overlays editable value boxes on it, and
' keeps those values in the gj_dg_item_param table. On load, LoadZdyTx draws the bitmap for
' objData.ThNumber, reads the stored values for objData.TableId and places one caption per shape
' point, and the paint handler then draws that bitmap. Save replaces the stored rows with the
' current box values and fills col for the caller. Button1 swaps in a newly chosen shape and
' reloads. Callers must set objData before the form loads.
Imports System
Imports CADLib
Imports SqlDbOperating

Public Class NewImgSet
    Private pnl As Control.ControlCollection
    ''' <summary>
    ''' Holds the drawn shape. Nothing means no shape, which the paint handler shows as prompt text
    ''' instead.
    ''' </summary>
    Dim bmp As Bitmap = Nothing
    Public graphyName As String = ""
    Public temzj As Double = 0
    Public temlb As String = ""
    ''' <summary>
    ''' TableId is the pid of the parameter rows and the id in pub_Rebar_Info. ThNumber selects the
    ''' shape to draw.
    ''' </summary>
    Public objData As New RebarDataClass
    ''' <summary>
    ''' Only save fills this. Values are keyed by the tag text before "~". A VB Collection throws on
    ''' a duplicate key, so two boxes with the same tag prefix would make save fail.
    ''' </summary>
    Public col As New Collection
    Private Sub ImgSet_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadZdyTx()
    End Sub
    ''' <summary>
    ''' 加载自定义图形
    ''' </summary>
    Private Sub LoadZdyTx()
        ' Disposing a child removes it from Controls, so the loop walks backwards to avoid
        ' skipping items.
        For i = pnlImg.Controls.Count - 1 To 0 Step -1
            pnlImg.Controls(i).Dispose()
        Next
        pnlImg.Controls.Clear()
        Dim pts As PointDouble() = Nothing
        Dim Data1 As Double = 0
        Dim Data2() As String = Nothing
        Dim Data3() As String = Nothing
        Dim Data4 As New PointDouble

        ' Empty or "0" shape numbers draw nothing. In that case pts stays Nothing, so no captions
        ' are placed.
        If objData.ThNumber <> "" AndAlso objData.ThNumber <> "0" Then
            If bmp IsNot Nothing Then bmp.Dispose()
            bmp = New Bitmap(pnlImg.Width, pnlImg.Height)
            ImgPublicClass.DrawBitMap(objData.ThNumber, bmp, False, pts, Data1, Data2, Data3, Data4)
        End If
        ' Whatever DrawBitMap returned in Data3 is dropped, so caption values always come from the
        ' database rows.
        Data3 = Nothing
        If Data3 Is Nothing OrElse Data3.Count = 0 Then
            Dim ds = New DataSet()
            Dim sql As String = "select * from gj_dg_item_param where pid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(objData.TableId)
            g_db.QueryInterfacePara(sql, ds, "")
            For i = 0 To ds.Tables(0).Rows.Count - 1
                Dim lb As String = ds.Tables(0).Rows(i)("value")
                If i = 0 Then
                    ReDim Data3(0)
                Else
                    ' Grows the array by one slot per row. Three rows give a Data3 of length 3 in
                    ' query order.
                    ReDim Preserve Data3(Data3.Length)
                End If
                Data3(Data3.Length - 1) = lb
            Next
        End If
        If pts IsNot Nothing Then
            For i = 0 To pts.Length - 1
                Dim th As String = ""
                ' Points without a stored value show "0". For example, 4 points and 2 rows give
                ' "0" at indexes 2 and 3. Data2 is read at the same index, so it must be at least
                ' as long as pts.
                If Data3 IsNot Nothing AndAlso i <= Data3.Length - 1 Then
                    th = Data3(i)
                Else
                    th = "0"
                End If
                ImgPublicClass.Drawcaption(pts(i), Data2(i), Data1, Data4, th, bmp, i, pnlImg)
            Next
        End If
        pnlImg.Refresh()
    End Sub
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Deleting first and then inserting one row per text box leaves the table mirroring
        ' exactly the boxes now shown.
        Dim sql As String = "delete from gj_dg_item_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(objData.TableId)
        g_db.ExecSQLPara(sql, True, "删除数据失败", CommandType.Text)

        col = New Collection
        For Each item As Control In pnlImg.Controls
            If TypeOf item Is TextBox Then
                Dim tex = item.Text.Replace(" ", "")
                Dim tag1 = item.Tag.ToString.Split("~")(0).Trim
                ' A blank entry (after removing spaces) or non-numeric text is stored as "0", both
                ' in the database and in col.
                If String.IsNullOrEmpty(tex) OrElse Not IsNumeric(item.Text) Then
                    tex = "0"
                    col.Add(0,
                            tag1)
                Else
                    col.Add(tex,
                            tag1)
                End If
                ' Each inserted row asks for a fresh id, one call per box.
                Dim interId As Integer = DBOperationClass.GetTableNextID("gj_dg_item_param")
                sql = "insert into gj_dg_item_param values(?,?,?,?)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(objData.TableId)
                g_db.SqlParameters.Add(interId)
                g_db.SqlParameters.Add(tex)
                g_db.SqlParameters.Add(tag1)
                g_db.ExecSQLPara(sql, True, Nothing, CommandType.Text)
            End If
        Next
        ' The caller reads temzj under key "D". A box tagged "D" would make this Add throw.
        col.Add(temzj, "D")
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub pnlImg_Paint(sender As Object, e As PaintEventArgs) Handles pnlImg.Paint

        ' Removes any leftover value boxes so only the prompt shows.
        If bmp Is Nothing Then '加载不出来图形则显示文字
            pnlImg.Controls.Clear()
            pnlImg.BackColor = Color.White
            Using f As New Font("宋体", 15)
                e.Graphics.DrawString("请选择图片！", f, Brushes.Black, New PointF(pnlImg.Width / 2 - 30, pnlImg.Height / 2))
            End Using
            Return
        End If
        ' Draws at a fixed 520 by 180, whatever the panel size was when the bitmap was created.
        e.Graphics.DrawImage(bmp, 0, 0, 520, 180)

    End Sub

    Public Sub LoadGJTypeData(ByRef GJType As Collection)

        ' Because the parameter is ByRef, the caller's variable is replaced rather than filled.
        GJType = RebarFunc.RebarDbClass.LoadPrjNewGetGJTypeCol

    End Sub

    Public Sub LaodGJBZData(ByRef GJBZCol As Collection)
    End Sub

    Private Sub ImgSet_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub
    Private Sub formtest2()
    End Sub
    ''' <summary>
    ''' 绘制筋网符号
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Using frm As New NewRebar
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim sql As String = "delete from gj_dg_item_param where pid=?" '删除
            ' The new shape number is the Tag of the selected grid cell. CInt throws if that Tag
            ' is not numeric.
            Dim newth As Integer = CInt(frm.dgvgjtx.CurrentCell.Tag)
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(objData.TableId)
            g_db.ExecSQLPara(sql, True, "", CommandType.Text)

            ' The shape number is stored as text, matching how ThNumber is compared in LoadZdyTx.
            sql = "update pub_Rebar_Info set th=? where id=?"
            objData.ThNumber = newth
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CStr(newth))
            g_db.SqlParameters.Add(objData.TableId)
            g_db.ExecSQLPara(sql, True, "", CommandType.Text)

            Dim newCol As New Collection
            For Each item As Control In frm.pnlImg.Controls
                If TypeOf item Is TextBox Then
                    Dim tem1 = "0"
                    ' Uses the same rule as save: missing or non-numeric text is stored as "0".
                    If item.Text IsNot Nothing AndAlso item.Text <> "" AndAlso IsNumeric(item.Text) Then
                        newCol.Add(item.Text, item.Tag.ToString.Split("~")(0).ToUpper.Trim)
                        tem1 = item.Text
                    Else
                        newCol.Add(0, item.Tag.ToString.Split("~")(0).ToUpper.Trim)
                    End If

                    Dim interId As Integer = DBOperationClass.GetTableNextID("gj_dg_item_param")
                    sql = "insert into gj_dg_item_param values(?,?,?,?)"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(objData.TableId)
                    g_db.SqlParameters.Add(interId)
                    g_db.SqlParameters.Add(tem1)
                    g_db.SqlParameters.Add(item.Tag.ToString.Split("~")(0).Trim)
                    g_db.ExecSQLPara(sql, True, Nothing, CommandType.Text)


                End If

            Next
            Dim str = CStr(newth)
            ImgPublicClass.DrawBitMapValue(str, objData.TableId, objData.Tx)
            ' Redraws from the new ThNumber and the rows just inserted, so the form reflects the
            ' chosen shape without reopening.
            LoadZdyTx()
        End If
        End Using
    End Sub

    ''' <summary>
    ''' 清空图形
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BtnImgClear_Click(sender As Object, e As EventArgs) Handles BtnImgClear.Click
        ' Removes every parameter row and blanks the shape number. Closing a modal form without
        ' setting DialogResult returns Cancel to the caller.
        Dim sql As String = "delete from gj_dg_item_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(objData.TableId)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        sql = "update pub_Rebar_Info set th='' where id=?"
        objData.ThNumber = ""
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(objData.TableId)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        Me.Close()
    End Sub

End Class
