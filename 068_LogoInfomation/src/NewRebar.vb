' Runs a picker dialog for rebar shape templates stored in table pub_cpt_zdygjname, shown two per
' row in a virtual-mode grid of thumbnails with a larger preview panel beside it. The Load handler
' and Loaddgvgjtx2 fill the shared table field and size the grid from it, and CellValueNeeded
' draws each thumbnail on demand and stores the shape id in the cell Tag. Selecting a cell passes
' that id through dgvgjtx_dj and zdytx into the bmp field, which pnlImg_Paint draws. The two combo
' boxes narrow the list by bend group and hook subtype, and the IsUpdate flag makes the next
' render of the first thumbnail refresh the preview.
Imports CadLib
Imports SqlDbOperating
Partial Public Class NewRebar
    ''' <summary>
    ''' Query result shared by the load, filter and cell-rendering code; grid cell (row, column)
    ''' maps to table row row*2+column.
    ''' </summary>
    Dim table As DataTable = Nothing

    Private Sub NewRebar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sql As String = Nothing


        sql = "select * from pub_cpt_zdygjname where id<10000 order by id"
        Dim ds As New DataSet
        g_db.QueryInterfacePara(sql, ds, Nothing)
        table = ds.Tables(0)
        ' Two shapes per grid row, so 5 rows give Ceiling(2.5) = 3 grid rows, with the last
        ' right-hand cell left blank.
        dgvgjtx.RowCount = Math.Ceiling(table.Rows.Count / 2)
        ' The subtype box stays disabled until a bend group is chosen.
        If cbboxwz.Text = "" Then cbboxwg.Enabled = False

    End Sub
    Private Sub dgvgjtx_CellValueNeeded(ByVal sender As Object, ByVal e As _
System.Windows.Forms.DataGridViewCellValueEventArgs) Handles dgvgjtx.CellValueNeeded
        Dim Bitmap1 As Bitmap = Nothing
        ' Example: grid row 1, column 0 maps to table row 2; this branch runs only when that index
        ' lies inside the table.
        If table.Rows.Count > (e.RowIndex * 2 + e.ColumnIndex) Then
            Dim pFont As New System.Drawing.Font("宋体", 12)
            Dim code As Integer = table.Rows(e.RowIndex * 2 + e.ColumnIndex)("id")
            Dim ocadxdata As PointDouble() = Nothing
            Dim angle As Double = 0
            Dim strText() As String = Nothing
            Dim strsize() As String = Nothing
            Dim InsertPt As New PointDouble
            Bitmap1 = New Bitmap(285, 90)
            ' The two drawing calls fill ocadxdata, angle, strText and InsertPt by reference;
            ' those outputs place the caption texts drawn below.
            ImgPublicClass.DrawBitMap1(code, False, Bitmap1, ocadxdata)
            ImgPublicClass.DrawBitMap(code, Bitmap1, False, ocadxdata, angle, strText, strsize, InsertPt)
            Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Bitmap1)
            Dim rectF = New RectangleF(10, 10, 100, 50)
            g.DrawString(table.Rows(e.RowIndex * 2 + e.ColumnIndex)("name").ToString(), pFont, Brushes.Black, rectF)
            If ocadxdata IsNot Nothing Then
                For i As Integer = 0 To ocadxdata.Length - 1
                    ' Each caption point is converted from shape coordinates to bitmap pixels
                    ' using the insert point and angle filled in above, so strText(i) is drawn at
                    ' the position of ocadxdata(i).
                    Dim pt As PointDouble = ImgPublicClass.TransPoint(ocadxdata(i), InsertPt, angle, Bitmap1)
                    rectF = New RectangleF(GraphicsMathLib.ComponentMath.PointDblToPoint(pt).X, GraphicsMathLib.ComponentMath.PointDblToPoint(pt).Y, 100, 50)
                    g.DrawString(strText(i), pFont, Brushes.Black, rectF)
                Next
            End If
            g.Dispose()
            pFont.Dispose()
            e.Value = Bitmap1
            ' The Tag carries the shape id, which CurrentCellChanged reads to build the large
            ' preview.
            dgvgjtx.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag = code


            ' After a filter change IsUpdate is True, so rendering the first thumbnail refreshes
            ' the preview once, then the flag is cleared so later repaints do not repeat it.
            If e.RowIndex * 2 + e.ColumnIndex = 0 Then
                If IsUpdate Then
                    dgvgjtx_CurrentCellChanged(Nothing, Nothing)
                    IsUpdate = False
                End If
            End If
        Else
            ' An odd shape count leaves the right cell of the last row without data; it gets an
            ' empty 285x90 bitmap instead of a missing image.
            If e.ColumnIndex = 1 Then
                Bitmap1 = New Bitmap(285, 90)
                e.Value = Bitmap1
            End If
            ' Calls RemoveAt for row indexes after the current one, trimming rows the table has no
            ' data for.
            For i As Integer = e.RowIndex + 1 To dgvgjtx.RowCount - 1
                dgvgjtx.Rows.RemoveAt(i)
            Next
        End If
    End Sub

    Private Sub dgvgjtx_CurrentCellChanged(sender As Object, e As EventArgs) Handles dgvgjtx.CurrentCellChanged
        ' Cells without a Tag (no shape drawn yet, or the blank filler cell) leave the preview
        ' unchanged.
        If dgvgjtx.CurrentCell Is Nothing Then Exit Sub
        If dgvgjtx.CurrentCell.Tag Is Nothing Then Exit Sub
        Dim tx As String = dgvgjtx.CurrentCell.Tag.ToString
        Call dgvgjtx_dj(tx)
    End Sub
    ''' <summary>
    ''' Controls are cleared before zdytx because Drawcaption receives the panel; Refresh then
    ''' raises pnlImg_Paint, which draws the new bmp.
    ''' </summary>
    Private Sub dgvgjtx_dj(tx As String)
        pnlImg.Controls.Clear()
        bmp = zdytx(tx, pnlImg)
        pnlImg.Refresh()
    End Sub

    ''' <summary>
    ''' The id is re-read from the database; an unknown id returns Nothing, which makes the preview
    ''' paint plain white.
    ''' </summary>
    Private Function zdytx(id As Integer, ByRef panle1 As Panel) As Bitmap
        Dim ds1 = New DataSet
        Dim sql = ""
        Dim k As Integer = 1
        sql = "SELECT * FROM pub_cpt_zdygjname where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.QueryInterfacePara(sql, ds1, "查询数据失败")
        If ds1.Tables(0).Rows.Count = 0 Then
            Return Nothing
        End If

        Dim ocadxdata As PointDouble() = Nothing
        Dim angle As Double = 0
        Dim strText() As String = Nothing
        Dim strsize() As String = Nothing
        Dim InsertPt As New PointDouble
        ' The bitmap matches the panel size, so Paint draws it without scaling until the panel is
        ' resized.
        Dim Bitmap1 As New Bitmap(panle1.Width, panle1.Height)
        Call ImgPublicClass.DrawBitMap(id, Bitmap1, False, ocadxdata, angle, strText, strsize, InsertPt)
        If ocadxdata IsNot Nothing Then
            For i As Integer = 0 To ocadxdata.Length - 1
                Call ImgPublicClass.Drawcaption(ocadxdata(i), strText(i), angle, InsertPt, Bitmap1, panle1, i)

            Next
        End If

        Return Bitmap1
    End Function
    ''' <summary>
    ''' Current bend group code (0 = all) and subtype code (the subtype list index, 0 = all), used
    ''' together as the zs and wg filters.
    ''' </summary>
    Dim wznum As Integer = 0
    Dim wgnum As Integer = 0
    Private Sub cbboxwz_SelectedValueChanged(ByVal sender As Object, _
      ByVal e As System.EventArgs) Handles cbboxwz.SelectedValueChanged
        If cbboxwz.Text <> "" Then
            cbboxwg.Enabled = True
        Else
            cbboxwg.Enabled = False
        End If
        ' Each group name maps to a zs code from 1 to 10 and refills the subtype list; "全部" gives
        ' 0 and leaves the list as it was.
        Select Case cbboxwz.Text
            Case "全部"
                wznum = 0
            Case "没有弯折"
                wznum = 1
                With cbboxwg.Items
                    .Clear()
                    .Add("全部")
                    .Add("不带弯钩")
                    .Add("带弯钩")
                End With
            Case "圆与圆弧"
                wznum = 2
                With cbboxwg.Items
                    .Clear()
                    .Add("全部")
                    .Add("圆弧")
                    .Add("圆弧带直线")
                    .Add("圆弧带折线")
                End With
            Case "箍筋"
                wznum = 3
                With cbboxwg.Items
                    .Clear()
                    .Add("全部")
                    .Add("矩形及四边形")
                    .Add("L和T型")
                    .Add("三角、六边、八边形")
                    .Add("螺旋型")
                    .Add("异型")
                End With
            Case "一个弯折"
                wznum = 4
                With cbboxwg.Items
                    .Clear()
                    .Add("全部")
                    .Add("90°弯折，不带弯钩")
                    .Add("90°弯折，带弯钩")
                    .Add("非90°弯折，不带弯钩")
                    .Add("非90°弯折，带一个弯钩")
                    .Add("非90°弯折，带两个弯钩")

                End With
            Case "两个弯折"
                wznum = 5
                With cbboxwg.Items
                    .Clear()
                    .Add("全部")
                    .Add("90°弯折，不带弯钩")
                    .Add("90°弯折，带一个弯钩")
                    .Add("90°弯折，带两个弯钩")
                    .Add("其中一个90°弯折，不带弯钩")
                    .Add("其中一个90°弯折，带弯钩")
                    .Add("无90°弯折，不带弯钩")
                    .Add("无90°弯折，带一个弯钩")
                    .Add("无90°弯折，带两个弯钩")
                End With
            Case "三个弯折"
                wznum = 6
                With cbboxwg.Items
                    .Clear()
                    .Add("全部")
                    .Add("90°弯折，不带弯钩")
                    .Add("90°弯折，带一个弯钩")
                    .Add("90°弯折，带两个弯钩")
                    .Add("其中一个90°弯折，不带弯钩")
                    .Add("其中一个90°弯折，带弯钩")
                    .Add("无90°弯折，不带弯钩")
                    .Add("无90°弯折，带一个弯钩")
                    .Add("无90°弯折，带两个弯钩")
                End With
            Case "四个弯折"
                wznum = 7
                With cbboxwg.Items
                    .Clear()
                    .Add("全部")
                    .Add("90°弯折，不带弯钩")
                    .Add("90°弯折，带一个弯钩")
                    .Add("90°弯折，带两个弯钩")
                    .Add("其中一个90°弯折，不带弯钩")
                    .Add("其中一个90°弯折，带弯钩")
                    .Add("无90°弯折，不带弯钩")
                    .Add("无90°弯折，带一个弯钩")
                    .Add("无90°弯折，带两个弯钩")
                End With
            Case "五个弯折"
                wznum = 8
                With cbboxwg.Items
                    .Clear()
                    .Add("全部")
                    .Add("90°弯折，不带弯钩")
                    .Add("90°弯折，带弯钩")
                    .Add("含非90°弯折，不带弯钩")
                    .Add("含非90°弯折，带弯钩")
                End With
            Case "六个弯折"
                wznum = 9
                With cbboxwg.Items
                    .Clear()
                    .Add("全部")
                    .Add("90°弯折，不带弯钩")
                    .Add("90°弯折，带弯钩")
                    .Add("含非90°弯折，不带弯钩")
                    .Add("含非90°弯折，带弯钩")
                End With
            Case "七个以上弯折"
                wznum = 10
                With cbboxwg.Items
                    .Clear()
                    .Add("全部")
                    .Add("不带弯钩")
                    .Add("带弯钩")
                End With
        End Select
        ' A new group always restarts with no subtype filter, and IsUpdate lets the next render of
        ' the first thumbnail refresh the preview.
        Call Loaddgvgjtx2(wznum, 0)
        IsUpdate = True
    End Sub
    Private Sub Loaddgvgjtx2(zs As Integer, wg As Integer)
        ' Clearing rows makes the virtual grid request every cell again from the reloaded table.
        dgvgjtx.Rows.Clear()
        Dim sql As String = Nothing
        ' zs 0 lists every row, unlike the Load query, which keeps only ids below 10000.
        If zs = 0 Then
            sql = "select * from pub_cpt_zdygjname order by id"
        Else
            If wg = 0 Then
                sql = "select * from pub_cpt_zdygjname where zs=?  order by id"
                g_db.SqlParameters.Clear()
                ' Parameters are added in the same order as the ? placeholders, zs first and wg
                ' second.
                g_db.SqlParameters.Add(zs, Nothing, Nothing, Nothing)
            Else
                sql = "select * from pub_cpt_zdygjname where zs=? and wg=?  order by id"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(zs, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(wg, Nothing, Nothing, Nothing)
            End If
        End If
        Loaddgvgjtx(0, sql)
        ' Grid height is recomputed from table after the load, as in the Load handler.
        dgvgjtx.RowCount = Math.Ceiling(table.Rows.Count / 2)
    End Sub
    Private bmp As Bitmap = Nothing
    Private Sub pnlImg_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles pnlImg.Paint
        If bmp Is Nothing Then
            pnlImg.Controls.Clear()
            pnlImg.BackColor = Color.White
        Else
            pnlImg.BackColor = Color.White
            ' Stretches bmp over the whole panel, so a resized panel shows a scaled image.
            e.Graphics.DrawImage(bmp, 0, 0, pnlImg.Width, pnlImg.Height)
        End If
    End Sub

    Private Sub cbboxwg_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbboxwg.SelectedValueChanged
        ' The subtype code is the list position, so "全部" at index 0 means no wg filter; choosing
        ' "带弯钩" under "没有弯折" gives zs 1, wg 2.
        wgnum = cbboxwg.SelectedIndex
        Call Loaddgvgjtx2(wznum, wgnum)
        IsUpdate = True
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        ' Setting DialogResult closes a modally shown dialog and reports the choice to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Dim grid As String = ""
    Public IsUpdate As Boolean = True
    ''' <summary>
    ''' Appending "\..\" to the assembly file path names the folder that contains the assembly once
    ''' the path is resolved.
    ''' </summary>
    Dim SysPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location & "\..\"
    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
