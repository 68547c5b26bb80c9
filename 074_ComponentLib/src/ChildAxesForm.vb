' Shows the axis grids stored in the prj_axes and prj_axes_line tables as a preview, and copies
' the chosen grid into another CreateAxesForm. On load, the tree lists every stored grid id.
' Selecting a node builds a fresh CreateAxesForm in af and fills its checkboxes, text boxes and
' six grids from the database. It then renders either an orthogonal grid (GeneralPic, through
' CalParam and the Draw methods) or an arc grid (GeneralPicAcr) into the bmp buffer, which the
' panel's Paint handler copies to screen. CalParam writes the scale and margin fields and the Draw
' methods read them, so CalParam must run first; OK copies af's settings into ReAf and closes.
Imports System.Drawing.Drawing2D

Public Class ChildAxesForm
    ''' <summary>
    ''' Off-screen buffer sized to Pnlshow. It is rebuilt on each tree selection and copied by the
    ''' Paint handler, so repaints do not redraw the axes.
    ''' </summary>
    Dim bmp As Bitmap
    Dim CellValue As String
    ''' <summary>
    ''' InsertX and InsertY pick the corner that DrawInsertLab marks: (0,1) is bottom-left, (0,0)
    ''' top-left, (-1,1) top-right, and any other pair bottom-right.
    ''' </summary>
    Dim InsertX As Integer = 0
    Dim InsertY As Integer = 1
    Public InsertPoint As Integer = 0
    Dim IsOK As Boolean = True
    ''' <summary>
    ''' XMax and YMax first hold the largest total span of the bottom/top and left/right grids in
    ''' drawing units; CalParam then rescales them to pixels.
    ''' </summary>
    Dim XMax As Single = 0
    Dim YMax As Single = 0
    ''' <summary>
    ''' Drawing units per pixel. Every distance is divided by it before drawing; when it is 0 the
    ''' drawing routines only clear the buffer.
    ''' </summary>
    Dim Rate As Double = 0
    ''' <summary>
    ''' Margins in pixels that centre the scaled grid inside Pnlshow, set by CalParam.
    ''' </summary>
    Dim XSpace As Single = 0
    Dim YSpace As Single = 0
    ''' <summary>
    ''' OffsetValue is the horizontal pixel shift of the top end of each vertical axis. OffsetRate
    ''' is the cosine of the axis angle, used to shear horizontal axes by their height.
    ''' </summary>
    Dim OffsetValue As Single = 0
    Dim OffsetRate As Double = 0
    Public AxesOrder As AxesOrderClass = Nothing
    ''' <summary>
    ''' A value of 1 selects the orthogonal line layout; any other axestype value selects the arc
    ''' layout.
    ''' </summary>
    Dim AxesType As Integer
    ''' <summary>
    ''' ReAf receives the selection on OK. af is rebuilt from the database on each selection and
    ''' serves as the data holder for drawing and copying.
    ''' </summary>
    Public ReAf As CreateAxesForm
    Public af As CreateAxesForm = Nothing
    ''' <summary>
    ''' Clears refgrd, then copies the data rows of grd into it. The loop stops at Count - 2 to skip
    ''' the blank trailing row that Getprj_axes_line appends. Column 0 is left blank; columns 1 to 4
    ''' (distance, count, start label, end label) are copied.
    ''' </summary>
    Private Sub FillGrd(ByVal grd As DataGridView, ByRef refgrd As DataGridView)
        refgrd.Rows.Clear()
        For i As Integer = 0 To grd.Rows.Count - 2
            refgrd.Rows.Add("", grd.Rows(i).Cells(1).Value, grd.Rows(i).Cells(2).Value, grd.Rows(i).Cells(3).Value, grd.Rows(i).Cells(4).Value)
        Next
    End Sub
    ''' <summary>
    ''' Copies the grid loaded from the last tree selection from af into ReAf. It uses the line
    ''' controls when AxesType is 1 and the arc controls otherwise, then closes with OK. af is
    ''' assigned only in TreeView1_AfterSelect.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        If AxesType = 1 Then
            ReAf.RadioLine.Checked = True
            ReAf.LineAutoOrder.Checked = af.LineAutoOrder.Checked
            ReAf.CheckBoxDown.Checked = af.CheckBoxDown.Checked
            ReAf.CheckBoxUp.Checked = af.CheckBoxUp.Checked
            ReAf.CheckboxLeft.Checked = af.CheckboxLeft.Checked
            ReAf.CheckBoxRight.Checked = af.CheckBoxRight.Checked
            ReAf.txtAngle.Text = af.txtAngle.Text
            ReAf.txtEddy.Text = af.txtEddy.Text
            ReAf.RadioZX.Checked = af.RadioZX.Checked
            FillGrd(af.grdDown, ReAf.grdDown)
            FillGrd(af.grdUp, ReAf.grdUp)
            FillGrd(af.grdLeft, ReAf.grdLeft)
            FillGrd(af.grdRight, ReAf.grdRight)
        Else
            ReAf.RadioAcr.Checked = True
            ReAf.ArcAutoOrder.Checked = af.ArcAutoOrder.Checked
            ReAf.CheckBoxAngle.Checked = af.CheckBoxAngle.Checked
            ReAf.CheckBoxLength.Checked = af.CheckBoxLength.Checked
            ReAf.RadioStar.Checked = af.RadioStar.Checked
            ' RadioEnd is set to the opposite of RadioStar, so ReAf ends with exactly one of the
            ' pair checked whatever its previous state.
            If af.RadioStar.Checked Then
                ReAf.RadioEnd.Checked = False
            Else
                ReAf.RadioEnd.Checked = True
            End If
            ReAf.txtRadius.Text = af.txtRadius.Text
            ReAf.ArcRadioZx.Checked = af.ArcRadioZx.Checked
            ' The snap setting is the X radio, the Y radio, or a free angle in txtAngleArc; only
            ' the one that applies is copied.
            If af.RadioX.Checked Then
                ReAf.RadioX.Checked = True
            ElseIf af.RadioY.Checked Then
                ReAf.RadioY.Checked = af.RadioY.Checked
            Else
                ReAf.txtAngleArc.Text = af.txtAngleArc.Text
            End If
            FillGrd(af.grdAngle, ReAf.grdAngle)
            FillGrd(af.grdLength, ReAf.grdLength)
        End If
        DialogResult = DialogResult.OK
        Close()
    End Sub
    ''' <summary>
    ''' Closes without changing ReAf.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
    ''' <summary>
    ''' 读取数据库获取所有轴网编号
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ChildAxesFrom_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sql As String = Nothing
        Dim ds As DataSet = Nothing

        ' Fills the tree with one node per stored grid, in id order. The node text is a running
        ' number ("轴网1", "轴网2", ...) while the node Name holds the database id, which AfterSelect
        ' passes to the loaders. If the query fails or returns no rows, the tree stays empty.
        sql = "select id from prj_axes order by id"
        ' The query takes no parameters, so anything left in g_db.SqlParameters from an earlier
        ' call is cleared first.
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds, "查询轴网信息表不成功！") = False Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            TreeView1.Nodes.Add("轴网" & (i + 1).ToString())
            ' Name is a String, so the id is converted implicitly here. It is converted back to
            ' Integer when passed to Getprj_axes and Getprj_axes_line.
            TreeView1.Nodes(i).Name = ds.Tables(0).Rows(i)("id")
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the preview for the selected grid. A new CreateAxesForm is made each time, so the
    ''' columns and rows added in Getprj_axes_line go onto a form no earlier selection has touched.
    ''' Getprj_axes must run first because it sets AxesType, which picks the drawing routine at the
    ''' end.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        af = New CreateAxesForm
        Getprj_axes(TreeView1.SelectedNode.Name)
        Getprj_axes_line(TreeView1.SelectedNode.Name)

        ' The old buffer is disposed before a new one is made at the panel's current size, so a
        ' resized panel gets a matching buffer.
        If bmp IsNot Nothing Then
            bmp.Dispose()
        End If
        bmp = New Bitmap(Pnlshow.Width, Pnlshow.Height)
        Dim gtp As Graphics = Graphics.FromImage(bmp)
        gtp.Clear(Color.Black)
        gtp.Dispose()
        AxesOrder = New AxesOrderClass()
        AxesOrder.Af = af
        ' If the grid has no prj_axes_line rows, Getprj_axes_line exits before adding columns or
        ' rows, so these counts are 0 and the preview stays black. An arc grid with data still has
        ' the blank trailing row in its left and bottom grids, so it passes this check.
        If af.grdLeft.Rows.Count = 0 OrElse af.grdDown.Rows.Count = 0 Then
            Pnlshow.Refresh()
            Exit Sub
        End If
        ' Passes the first start label (column 3) of the left and bottom grids to
        ' ReAf.GetPreValue, together with AxesOrder's pre and initial value fields for each
        ' direction. The UnOrder calls that follow are given the grids loaded into af.
        ReAf.GetPreValue(af.grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue)
        ReAf.GetPreValue(af.grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue)
        AxesOrder.UnOrderLR(af.grdLeft, af.grdRight)
        AxesOrder.UnOrderUD(af.grdDown, af.grdUp)
        AxesOrder.UnOrderAngle(af.grdAngle)
        AxesOrder.UnOrderLength(af.grdLength)
        ' AxesType was set by Getprj_axes during this selection.
        If AxesType = 1 Then
            GeneralPic()
        Else
            GeneralPicAcr()
        End If
        Pnlshow.Refresh()
    End Sub

    ''' <summary>
    ''' Copies the buffer to the panel at its origin without scaling. Before the first selection bmp
    ''' is Nothing, and nothing is drawn.
    ''' </summary>
    Private Sub ChildAxesPnlshow_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pnlshow.Paint
        If bmp Is Nothing Then
            Exit Sub
        End If
        e.Graphics.DrawImageUnscaled(bmp, 0, 0)

    End Sub
    ''' <summary>
    ''' 获取轴网基本信息表的数据
    ''' </summary>
    ''' <param name="id"></param>
    ''' <remarks></remarks>
    Private Sub Getprj_axes(ByVal id As Integer)
        ' Loads the single prj_axes row for id into af's option controls and sets AxesType. If the
        ' query fails or finds no row, af keeps its defaults and AxesType keeps its previous
        ' value.
        Dim sql As String = Nothing
        Dim dr As DataRow
        Dim ds As DataSet = Nothing
        sql = "select * from prj_axes where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sql, ds, "查询轴网信息表不成功！") = False Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        dr = Nothing
        dr = ds.Tables(0).Rows(0)
        AxesType = dr("axestype")
        If AxesType = 1 Then
            ' axeslabel holds one character per flag, and VB's string conversion turns each
            ' Substring into a Boolean, so "1" checks and "0" unchecks. Line grids use four
            ' characters: down, up, left, right. An empty string exits at once, leaving order,
            ' angle, radius and snap unset as well.
            Dim asl As String = dr("axeslabel")
            If asl = "" Then
                Exit Sub
            End If
            af.CheckBoxDown.Checked = asl.Substring(0, 1)
            af.CheckBoxUp.Checked = asl.Substring(1, 1)
            af.CheckboxLeft.Checked = asl.Substring(2, 1)
            af.CheckBoxRight.Checked = asl.Substring(3, 1)
        Else
            ' Arc grids use three characters: angle labels, length labels, and whether length
            ' labels sit on the start edge (RadioStar).
            Dim asl As String = dr("axeslabel")
            If asl = "" Then
                Exit Sub
            End If
            af.CheckBoxAngle.Checked = asl.Substring(0, 1)
            af.CheckBoxLength.Checked = asl.Substring(1, 1)
            af.RadioStar.Checked = asl.Substring(2, 1)
        End If
        ' In axesorder, the first character sets forward numbering (RadioZX) and the second sets
        ' auto ordering for the current layout. An empty value checks both.
        Dim ZXStr As String = dr("axesorder")
        If ZXStr = "" Then
            af.RadioZX.Checked = True
        Else
            af.RadioZX.Checked = ZXStr.Substring(0, 1)
        End If
        If AxesType = 1 Then
            If ZXStr = "" Then
                af.LineAutoOrder.Checked = True
            Else
                af.LineAutoOrder.Checked = ZXStr.Substring(1, 1)
            End If
        Else
            If ZXStr = "" Then
                af.ArcAutoOrder.Checked = True
            Else
                af.ArcAutoOrder.Checked = ZXStr.Substring(1, 1)
            End If
        End If
        ' The arc layout takes the same forward-numbering choice as the line layout.
        af.ArcRadioZx.Checked = af.RadioZX.Checked
        af.txtAngle.Text = dr("angle")
        af.txtEddy.Text = dr("eddy")
        af.txtRadius.Text = dr("radius")
        ' axessnap holds "X", "Y", or otherwise a rotation angle, which goes into txtAngleArc.
        Dim AxesSnap As String = dr("axessnap")
        If (AxesSnap = "X") Then
            af.RadioX.Checked = True
        ElseIf (AxesSnap = "Y") Then
            af.RadioY.Checked = True

        Else
            af.txtAngleArc.Text = AxesSnap
        End If

    End Sub
    ''' <summary>
    ''' Loads the prj_axes_line rows of grid id into af's six grids. Each row is routed by its type
    ''' column: Down, Up, Left, Right and Length go to their grids, and any other value goes to
    ''' grdAngle. Rows keep database id order, which is the order the drawing code lays out axes.
    ''' </summary>
    Private Sub Getprj_axes_line(ByVal id As Integer)
        Dim sql As String = Nothing
        Dim dr As DataRow
        Dim ds As DataSet = Nothing
        sql = "select * from prj_axes_line where pid=? order by id "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sql, ds, "查询轴网信息表不成功！") = False Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        dr = Nothing
        '如果以后允许修改行数，完全不检查最后一行，则在这里要进行如下若干行添加
        '如果没有数据可能性？没有数据的情况下，至少获得行数，则仍然加一行
        af.grdDown.Columns.Add("1", "")
        ' Each grid gets five unnamed columns to match the five values added per row. These are a
        ' blank column 0, then distance (1), cross count (2), start label (3) and end label (4),
        ' the indices every other method here reads.
        af.grdDown.Columns.Add("1", "")
        af.grdDown.Columns.Add("1", "")
        af.grdDown.Columns.Add("1", "")
        af.grdDown.Columns.Add("1", "")
        af.grdUp.Columns.Add("1", "")
        af.grdUp.Columns.Add("1", "")
        af.grdUp.Columns.Add("1", "")
        af.grdUp.Columns.Add("1", "")
        af.grdUp.Columns.Add("1", "")
        af.grdLeft.Columns.Add("1", "")
        af.grdLeft.Columns.Add("1", "")
        af.grdLeft.Columns.Add("1", "")
        af.grdLeft.Columns.Add("1", "")
        af.grdLeft.Columns.Add("1", "")
        af.grdRight.Columns.Add("1", "")
        af.grdRight.Columns.Add("1", "")
        af.grdRight.Columns.Add("1", "")
        af.grdRight.Columns.Add("1", "")
        af.grdRight.Columns.Add("1", "")
        af.grdLength.Columns.Add("1", "")
        af.grdLength.Columns.Add("1", "")
        af.grdLength.Columns.Add("1", "")
        af.grdLength.Columns.Add("1", "")
        af.grdLength.Columns.Add("1", "")
        af.grdAngle.Columns.Add("1", "")
        af.grdAngle.Columns.Add("1", "")
        af.grdAngle.Columns.Add("1", "")
        af.grdAngle.Columns.Add("1", "")
        af.grdAngle.Columns.Add("1", "")
        '允许用户双击添加行，给可能带来麻烦，则设置它不允许添加行
        af.grdDown.AllowUserToAddRows = False
        ' With AllowUserToAddRows off, the grid has no built-in new-row line, so the only trailing
        ' row is the one added explicitly below.
        af.grdUp.AllowUserToAddRows = False
        af.grdLeft.AllowUserToAddRows = False
        af.grdRight.AllowUserToAddRows = False
        af.grdLength.AllowUserToAddRows = False
        af.grdAngle.AllowUserToAddRows = False
        ' The grids are emptied before filling, so row counts start at zero.
        af.grdDown.Rows.Clear()
        af.grdUp.Rows.Clear()
        af.grdLeft.Rows.Clear()
        af.grdRight.Rows.Clear()
        af.grdAngle.Rows.Clear()
        af.grdLength.Rows.Clear()
        For Each dr In ds.Tables(0).Rows
            If "Down" = CStr(dr("type")) Then
                af.grdDown.Rows.Add("", dr("distance"), dr("crosscount"), dr("startlabel"), dr("endlabel"))
            ElseIf "Up" = CStr(dr("type")) Then
                af.grdUp.Rows.Add("", dr("distance"), dr("crosscount"), dr("startlabel"), dr("endlabel"))
            ElseIf "Left" = CStr(dr("type")) Then
                af.grdLeft.Rows.Add("", dr("distance"), dr("crosscount"), dr("startlabel"), dr("endlabel"))
            ElseIf "Right" = CStr(dr("type")) Then
                af.grdRight.Rows.Add("", dr("distance"), dr("crosscount"), dr("startlabel"), dr("endlabel"))
            ElseIf "Length" = CStr(dr("type")) Then
                af.grdLength.Rows.Add("", dr("distance"), dr("crosscount"), dr("startlabel"), dr("endlabel"))
            Else
                af.grdAngle.Rows.Add("", dr("distance"), dr("crosscount"), dr("startlabel"), dr("endlabel"))
            End If
        Next
        ' One blank row is appended to every grid, even grids that received no data. Every loop in
        ' this form runs to RowCount - 2 to skip it, so a grid holding only this row counts as
        ' empty (RowCount <= 1 in the Draw methods).
        af.grdDown.Rows.Add()
        af.grdUp.Rows.Add()
        af.grdLeft.Rows.Add()
        af.grdRight.Rows.Add()
        af.grdAngle.Rows.Add()
        af.grdLength.Rows.Add()
    End Sub
    ''' <summary>
    ''' 生成正交轴网图像
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GeneralPic()
        ' Renders the orthogonal grid into bmp. If the rotation (txtEddy) or angle (txtAngle) text
        ' is not numeric, it is reset to 0 or 90 with a message and nothing is drawn. Otherwise
        ' CalParam sets scale and margins, the drawing is rotated by the eddy degrees about the
        ' panel centre, and the four sides and the insertion mark are drawn.
        If Not IsNumeric(af.txtEddy.Text) Then
            MsgBox("输入不符合规则，请输入数字！")
            af.txtEddy.Text = "0"
            Exit Sub
        End If
        If Not IsNumeric(af.txtAngle.Text) Then
            MsgBox("输入不符合规则，请输入数字！")
            af.txtAngle.Text = "90"
            Exit Sub
        End If

        CalParam()
        If bmp Is Nothing Then
            Exit Sub
        End If
        Dim gtp As Graphics = Graphics.FromImage(bmp)
        ' Rate is 0 when both direction totals are 0, and the buffer is left black.
        If Rate = 0 Then
            gtp.Clear(Color.Black)
            Pnlshow.Refresh()
            gtp.Dispose()
            Exit Sub
        End If
        Dim martix As New Matrix '创建一个矩阵对象，该矩阵用来定义旋转使用  
        ' CInt rounds the eddy text to whole degrees. In GDI+'s y-down coordinates a positive
        ' angle turns clockwise on screen.
        martix.RotateAt(CInt(af.txtEddy.Text), New PointF(Pnlshow.Width / 2, Pnlshow.Height / 2))  '围绕窗体中心点旋转  
        gtp.Transform = martix
        gtp.Clear(Color.Black)
        Try
            DrawDown(gtp)
            DrawUp(gtp)
            DrawLeft(gtp)
            DrawRight(gtp)

            DrawInsertLab(gtp)
            Pnlshow.Refresh()
        Finally
            martix.Dispose()
            martix = Nothing
            gtp.Dispose()
            gtp = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns the larger of the bottom and top spans, each being the sum of distance × count over
    ''' the data rows. Example: bottom rows (3000, 2) and (6000, 1) total 12000; a top total of 9000
    ''' leaves 12000. A grid with only its trailing row adds 0.
    ''' </summary>
    Private Function GetXMax() As Single
        Dim i As Integer
        Dim value1 As Single
        Dim value2 As Single
        value1 = 0
        value2 = 0
        For i = 0 To af.grdDown.RowCount - 2
            value1 = value1 + CInt(af.grdDown.Rows(i).Cells(1).Value) * CInt(af.grdDown.Rows(i).Cells(2).Value)
        Next
        value2 = 0
        For i = 0 To af.grdUp.RowCount - 2
            value2 = value2 + CSng(af.grdUp.Rows(i).Cells(1).Value) * CInt(af.grdUp.Rows(i).Cells(2).Value)
        Next
        If value2 > value1 Then
            value1 = value2
        End If
        Return (value1)
    End Function
    ''' <summary>
    ''' Same as GetXMax for the left and right grids, giving the vertical span.
    ''' </summary>
    Private Function GetYMax() As Single
        Dim i As Integer
        Dim value1 As Single
        Dim value2 As Single
        value1 = 0
        value2 = 0
        For i = 0 To af.grdLeft.RowCount - 2
            value1 = value1 + CSng(af.grdLeft.Rows(i).Cells(1).Value) * CInt(af.grdLeft.Rows(i).Cells(2).Value)
        Next
        value2 = 0
        For i = 0 To af.grdRight.RowCount - 2
            value2 = value2 + CSng(af.grdRight.Rows(i).Cells(1).Value) * CInt(af.grdRight.Rows(i).Cells(2).Value)
        Next
        If value2 > value1 Then
            value1 = value2
        End If
        Return (value1)
    End Function
    ''' <summary>
    ''' Returns the scale in units per pixel, allowing 200 pixels on each axis (100 per side). The X
    ''' span is weighted by the cosine and the Y span by the sine of the eddy angle, and the larger
    ''' ratio wins. Example: an 800×600 panel with XMax 12000, YMax 8000 and eddy 0 gives
    ''' 12000·1/600 = 20 and 8000·0/400 = 0, so Rate is 20.
    ''' </summary>
    Private Function GetRate(ByVal XMax As Single, ByVal YMax As Single) As Double
        Dim IntAng As Double
        Dim tempValue As Single
        Dim tempValue2 As Single
        IntAng = af.txtEddy.Text * Math.PI / 180
        tempValue = XMax * Math.Cos(IntAng) / (Pnlshow.Width - 200)
        tempValue2 = YMax * Math.Sin(IntAng) / (Pnlshow.Height - 200)
        If tempValue2 > tempValue Then
            tempValue = tempValue2
        End If
        Return (tempValue)
    End Function
    ''' <summary>
    ''' Totals distance × count over the data rows, with each cell rounded by CInt. Example: rows
    ''' (3000, 2) and (6000, 1) give 12000. It labels the dimension lines, and for arcs it gives the
    ''' total sweep angle and radial length.
    ''' </summary>
    Private Function GetMax(ByVal grd As DataGridView) As Integer
        Dim tempValue As Integer
        For i As Integer = 0 To grd.RowCount - 2
            tempValue += CInt(grd.Rows(i).Cells(1).Value) * CInt(grd.Rows(i).Cells(2).Value)
        Next
        Return (tempValue)
    End Function
    ''' <summary>
    ''' Draws a red circle of radius 10 centred on the grid corner selected by InsertX and InsertY.
    ''' </summary>
    Private Sub DrawInsertLab(ByVal g As Graphics)
        If InsertX = 0 And InsertY = 1 Then
            g.DrawArc(Pens.Red, (XSpace - 10), (Pnlshow.Height - YSpace - 10), 20, 20, 0, 360)

        ElseIf InsertX = 0 And InsertY = 0 Then
            g.DrawArc(Pens.Red, (XSpace - 10), (YSpace - 10), 20, 20, 0, 360)

        ElseIf InsertX = -1 And InsertY = 1 Then
            g.DrawArc(Pens.Red, (Pnlshow.Width - XSpace) - 10, (YSpace - 10), 20, 20, 0, 360)

        Else
            g.DrawArc(Pens.Red, (Pnlshow.Width - XSpace) - 10, (Pnlshow.Height - YSpace - 10), 20, 20, 0, 360)

        End If
    End Sub
    ''' <summary>
    ''' Draws the vertical axes with labels along the bottom. x1 starts at the left margin and
    ''' advances by distance / Rate once per count. Example: rows (3000, 2) and (6000, 1) at Rate 20
    ''' place axes 150, 300 and 600 pixels right of the first. Each line runs from x1 at the bottom
    ''' to x1 + OffsetValue at the top, slanting with the axis angle.
    ''' </summary>
    Private Sub DrawDown(ByVal g As Graphics)
        If af.grdDown.RowCount <= 1 Then
            Exit Sub
        End If
        Dim StringFmt As StringFormat = New StringFormat()
        Dim f As Font
        Dim x1 As Single = XSpace
        Dim i As Integer
        Dim j As Integer
        f = New Font("arial", 10)
        Dim TempValue As Integer = 0

        ' The first axis takes the grid's own start label. Later axes take labels from AxesOrder
        ' by running index: Down when RadioZX is checked, otherwise FxDown.
        g.DrawLine(Pens.Yellow, (x1 + OffsetValue), YSpace, x1, Pnlshow.Height - YSpace)
        StringFmt.LineAlignment = StringAlignment.Near
        StringFmt.Alignment = StringAlignment.Center
        g.DrawString(af.grdDown.Rows(0).Cells(3).Value, f, Brushes.Yellow, (x1), (Pnlshow.Height - YSpace), StringFmt)
        For i = 0 To af.grdDown.RowCount - 2
            ' TempValue counts axes across all rows, not per row, so it indexes AxesOrder's labels
            ' continuously.
            For j = 0 To CInt(af.grdDown.Rows(i).Cells(2).Value) - 1
                x1 = x1 + (CSng(af.grdDown.Rows(i).Cells(1).Value) / Rate)
                g.DrawLine(Pens.Yellow, (x1 + OffsetValue), YSpace, x1, Pnlshow.Height - YSpace)
                If af.RadioZX.Checked Then
                    g.DrawString(AxesOrder.Down(TempValue), f, Brushes.Yellow, (x1), (Pnlshow.Height - YSpace), StringFmt)
                Else
                    g.DrawString(AxesOrder.FxDown(TempValue), f, Brushes.Yellow, (x1), (Pnlshow.Height - YSpace), StringFmt)
                End If
                TempValue += 1
            Next
        Next
        ' The optional total dimension sits halfway between the bottom edge and the grid. It has
        ' 5-pixel ticks at both ends and GetMax's total centred on it.
        If af.CheckBoxDown.Checked Then
            g.DrawLine(Pens.Yellow, XSpace, (Pnlshow.Height) - (YSpace / 2), x1, (Pnlshow.Height - (YSpace / 2)))
            g.DrawLine(Pens.Yellow, (XSpace), (Pnlshow.Height) - (YSpace / 2) - 5, (XSpace), (Pnlshow.Height - (YSpace / 2)) + 5)
            g.DrawLine(Pens.Yellow, (x1), (Pnlshow.Height - (YSpace / 2) - 5), (x1), (Pnlshow.Height - (YSpace / 2)) + 5)
            StringFmt.LineAlignment = StringAlignment.Center
            g.DrawString(GetMax(af.grdDown), f, Brushes.Yellow, (XSpace + (x1 - XSpace) / 2), (Pnlshow.Height) - (YSpace / 2), StringFmt)
        End If

        StringFmt.Dispose()
        f.Dispose()
    End Sub
    ''' <summary>
    ''' Uses the same layout as DrawDown with the top grid's spacings. Labels and the dimension go
    ''' along the top edge, shifted by OffsetValue to follow the slanted upper ends. Far line
    ''' alignment puts the text above YSpace.
    ''' </summary>
    Private Sub DrawUp(ByVal g As Graphics)
        If af.grdUp.RowCount <= 1 Then
            Exit Sub
        End If
        Dim StringFmt As StringFormat = New StringFormat()
        Dim f As Font
        Dim x1 As Single = XSpace

        Dim i As Integer
        Dim j As Integer
        f = New Font("arial", 10)
        Dim TempValue As Integer = 0

        x1 = XSpace
        StringFmt.LineAlignment = StringAlignment.Far
        StringFmt.Alignment = StringAlignment.Center
        g.DrawLine(Pens.Yellow, (x1 + OffsetValue), YSpace, (x1), (Pnlshow.Height - YSpace))
        g.DrawString(af.grdUp.Rows(0).Cells(3).Value, f, Brushes.Yellow, (x1 + OffsetValue), (YSpace), StringFmt)
        For i = 0 To af.grdUp.RowCount - 2
            For j = 0 To CInt(af.grdUp.Rows(i).Cells(2).Value) - 1
                x1 = x1 + (CSng(af.grdUp.Rows(i).Cells(1).Value) / Rate)
                g.DrawLine(Pens.Yellow, (x1 + OffsetValue), YSpace, (x1), (Pnlshow.Height - YSpace))
                If af.RadioZX.Checked Then
                    g.DrawString(AxesOrder.Up(TempValue), f, Brushes.Yellow, (x1 + OffsetValue), (YSpace), StringFmt)
                Else
                    g.DrawString(AxesOrder.FxUp(TempValue), f, Brushes.Yellow, (x1 + OffsetValue), (YSpace), StringFmt)
                End If
                TempValue += 1
            Next
        Next
        If af.CheckBoxUp.Checked Then
            g.DrawLine(Pens.Yellow, XSpace + OffsetValue, (YSpace / 2), x1 + OffsetValue, (YSpace / 2))
            g.DrawLine(Pens.Yellow, (XSpace + OffsetValue), (YSpace / 2) - 5, (XSpace + OffsetValue), (YSpace / 2) + 5)
            g.DrawLine(Pens.Yellow, (x1 + OffsetValue), (YSpace / 2) - 5, (x1 + OffsetValue), (YSpace / 2) + 5)
            StringFmt.LineAlignment = StringAlignment.Center
            g.DrawString(GetMax(af.grdUp), f, Brushes.Yellow, (XSpace + (x1 - XSpace) / 2 + OffsetValue), (YSpace / 2), StringFmt)
        End If
        StringFmt.Dispose()
        f.Dispose()
    End Sub
    ''' <summary>
    ''' Draws horizontal axes upward from the bottom margin. y1 drops by distance / Rate per step
    ''' while y2 adds up the height climbed. Each line is shifted right by OffsetRate × y2, so the
    ''' grid shears with the axis angle; at 90° the shift is practically none. Labels are
    ''' right-aligned at each line's left end.
    ''' </summary>
    Private Sub DrawLeft(ByVal g As Graphics)
        If af.grdLeft.RowCount <= 1 Then
            Exit Sub
        End If
        Dim StringFmt As StringFormat = New StringFormat()
        Dim f As Font
        Dim y1 As Single = XSpace
        Dim y2 As Single
        Dim i As Integer
        Dim j As Integer
        f = New Font("arial", 10)
        Dim TempValue As Integer = 0

        y1 = Pnlshow.Height - YSpace
        StringFmt.Alignment = StringAlignment.Far
        StringFmt.LineAlignment = StringAlignment.Center
        g.DrawLine(Pens.LightGreen, (XSpace), y1, Pnlshow.Width - XSpace, y1)
        g.DrawString(af.grdLeft.Rows(0).Cells(3).Value, f, Brushes.LightGreen, (XSpace), (Pnlshow.Height - YSpace), StringFmt)

        y2 = 0
        For i = 0 To af.grdLeft.RowCount - 2
            For j = 0 To CInt(af.grdLeft.Rows(i).Cells(2).Value) - 1
                y1 = y1 - (CSng(af.grdLeft.Rows(i).Cells(1).Value) / Rate)
                y2 = y2 + (CSng(af.grdLeft.Rows(i).Cells(1).Value) / Rate)
                g.DrawLine(Pens.LightGreen, CSng(XSpace + OffsetRate * y2), y1, CSng(Pnlshow.Width - XSpace + OffsetRate * y2), y1)
                If af.RadioZX.Checked Then
                    g.DrawString(AxesOrder.AxesLeft(TempValue), f, Brushes.LightGreen, (XSpace + OffsetRate * y2), y1, StringFmt)
                Else
                    g.DrawString(AxesOrder.FxAxesLeft(TempValue), f, Brushes.LightGreen, (XSpace + OffsetRate * y2), y1, StringFmt)
                End If
                TempValue += 1
            Next
        Next
        ' The optional dimension runs at half the left margin from the bottom axis to the top
        ' axis, slanted by the same shear. The total is printed at mid-height.
        If af.CheckboxLeft.Checked Then
            g.DrawLine(Pens.LightGreen, (XSpace / 2), Pnlshow.Height - YSpace, CSng((XSpace / 2) + OffsetRate * y2), y1)
            g.DrawLine(Pens.LightGreen, (XSpace / 2) - 5, (Pnlshow.Height - YSpace), (XSpace / 2) + 5, (Pnlshow.Height - YSpace))
            g.DrawLine(Pens.LightGreen, CSng((XSpace / 2) + OffsetRate * y2 - 5), (y1), CSng((XSpace / 2) + OffsetRate * y2 + 5), (y1))
            StringFmt.Alignment = StringAlignment.Center
            g.DrawString(GetMax(af.grdLeft), f, Brushes.LightGreen, ((XSpace / 2) + OffsetRate * y2 / 2), (Pnlshow.Height - YSpace - GetMax(af.grdLeft) / Rate / 2), StringFmt)
        End If

        StringFmt.Dispose()
        f.Dispose()
    End Sub
    ''' <summary>
    ''' Mirrors DrawLeft using the right grid's spacings. Labels are left-aligned just past each
    ''' line's right end, and the dimension sits at half the right margin.
    ''' </summary>
    Private Sub DrawRight(ByVal g As Graphics)
        If af.grdRight.RowCount <= 1 Then
            Exit Sub
        End If
        Dim StringFmt As StringFormat = New StringFormat()
        Dim f As Font
        Dim y1 As Single = XSpace
        Dim y2 As Single
        Dim i As Integer
        Dim j As Integer
        f = New Font("arial", 10)
        Dim TempValue As Integer = 0

        y1 = Pnlshow.Height - YSpace
        StringFmt.Alignment = StringAlignment.Near
        StringFmt.LineAlignment = StringAlignment.Center
        g.DrawLine(Pens.LightGreen, (XSpace), y1, Pnlshow.Width - XSpace, y1)
        g.DrawString(af.grdRight.Rows(0).Cells(3).Value, f, Brushes.LightGreen, (Pnlshow.Width - XSpace), (y1), StringFmt)

        y2 = 0
        For i = 0 To af.grdRight.RowCount - 2
            For j = 0 To CInt(af.grdRight.Rows(i).Cells(2).Value) - 1
                y1 = y1 - (CSng(af.grdRight.Rows(i).Cells(1).Value) / Rate)
                y2 = y2 + (CSng(af.grdRight.Rows(i).Cells(1).Value) / Rate)
                g.DrawLine(Pens.LightGreen, CSng(XSpace + OffsetRate * y2), y1, CSng((Pnlshow.Width - XSpace) + OffsetRate * y2), y1)
                If af.RadioZX.Checked Then
                    g.DrawString(AxesOrder.AxesRight(TempValue), f, Brushes.LightGreen, (Pnlshow.Width - XSpace) + OffsetRate * y2, y1, StringFmt)
                Else
                    g.DrawString(AxesOrder.FxAxesRight(TempValue), f, Brushes.LightGreen, (Pnlshow.Width - XSpace + OffsetRate * y2), y1, StringFmt)
                End If
                TempValue += 1
            Next
        Next
        If af.CheckBoxRight.Checked Then
            g.DrawLine(Pens.LightGreen, (Pnlshow.Width - XSpace / 2), Pnlshow.Height - YSpace, CSng((Pnlshow.Width - XSpace / 2) + OffsetRate * y2), y1)
            g.DrawLine(Pens.LightGreen, (Pnlshow.Width - XSpace / 2) - 5, Pnlshow.Height - YSpace, CInt(Pnlshow.Width - XSpace / 2) + 5, Pnlshow.Height - YSpace)
            g.DrawLine(Pens.LightGreen, CSng((Pnlshow.Width - XSpace / 2) + OffsetRate * y2 - 5), y1, CSng((Pnlshow.Width - XSpace / 2) + OffsetRate * y2 + 5), y1)
            StringFmt.Alignment = StringAlignment.Center
            StringFmt.LineAlignment = StringAlignment.Center
            g.DrawString(GetMax(af.grdRight), f, Brushes.LightGreen, ((Pnlshow.Width - XSpace / 2) + OffsetRate * y2 / 2), (Pnlshow.Height - YSpace - GetMax(af.grdRight) / Rate / 2), StringFmt)
        End If

        StringFmt.Dispose()
        f.Dispose()
    End Sub
    ''' <summary>
    ''' Renders the arc grid, scaled so the inner radius plus the total radial length fits in half
    ''' the panel height minus 50 pixels. Example: radius 5000, lengths totalling 10000 and panel
    ''' height 600 give 15000 / 250, so Rate is 60, the inner ring is about 83 pixels and the outer
    ''' ring 250. Because RadiusValue / Rate always equals half the height minus 50, r comes out at
    ''' 50 pixels.
    ''' </summary>
    Public Sub GeneralPicAcr()
        Dim RadiusValue As Single = 0
        ' A non-numeric radius is reset to 5000 with a message, and nothing is drawn.
        If Not IsNumeric(af.txtRadius.Text) Then
            MsgBox("输入不符合规则，请输入数字！")
            af.txtRadius.Text = "5000"
            Exit Sub
        End If
        RadiusValue = af.txtRadius.Text
        RadiusValue += GetMax(af.grdLength)
        ' maxAngle is the total sweep in degrees: the sum of angle × count over the angle grid.
        Dim maxAngle = GetMax(af.grdAngle)
        Dim Radius As Single = 0
        Rate = RadiusValue / (Pnlshow.Height / 2 - 50)
        RadiusValue = RadiusValue / Rate
        Dim matrixL As Matrix
        Dim x As Single = Pnlshow.Width / 2
        Dim y As Single = Pnlshow.Height / 2
        Dim r As Single = Pnlshow.Height / 2 - RadiusValue

        Dim gtp As Graphics = Graphics.FromImage(bmp)
        gtp.Clear(Color.Black)
        ' Rate is 0 only when the radius and all lengths are 0; the buffer is then left black.
        If Rate = 0 Then
            gtp.Clear(Color.Black)
            Pnlshow.Refresh()
            gtp.Dispose()
            Exit Sub
        End If
        matrixL = New Matrix '创建一个矩阵对象，该矩阵用来定义旋转使用 
        If af.txtAngleArc.Text Is Nothing Then
            af.txtAngleArc.Text = "0"
        End If
        ' The rotation turns the finished fan. RadioX rotates by maxAngle − 360, so 90 gives −270.
        ' RadioY picks a formula by the quadrant of maxAngle: 120 takes the >90 branch, giving
        ' −(90 − 30) + 90 = 30, and 60 gives −30. Otherwise the typed angle is used negated;
        ' invalid text is reset to 0 and nothing is drawn.
        If af.RadioX.Checked Then
            matrixL.RotateAt(0 - (360 - maxAngle), New PointF(x, y))  '围绕窗体中心点旋转
        ElseIf af.RadioY.Checked Then
            If maxAngle > 270 Then
                matrixL.RotateAt(0 - (90 - (maxAngle - 270)) - 90, New PointF(x, y))
            ElseIf maxAngle > 180 Then
                matrixL.RotateAt(0 - (90 - (maxAngle - 180)) - 180, New PointF(x, y))
            ElseIf maxAngle > 90 Then              '顺时针90
                matrixL.RotateAt(0 - (90 - (maxAngle - 90)) + 90, New PointF(x, y))
            Else
                matrixL.RotateAt(0 - (90 - maxAngle), New PointF(x, y))
            End If
        Else
            If Not IsNumeric(af.txtAngleArc.Text) Then
                MsgBox("输入不符合规则，请输入数字！")
                af.txtAngleArc.Text = "0"
                matrixL.Dispose()
                gtp.Dispose()
                Exit Sub
            End If
            matrixL.RotateAt(-CSng(af.txtAngleArc.Text), New PointF(x, y))
        End If

        gtp.Transform = matrixL
        gtp.Clear(Color.Black)

        Dim f As Font
        Dim all As Single
        Dim i As Integer
        Dim j As Integer
        Dim angle1 As Single
        f = New Font("arial", 10)
        Dim AngleCount As Integer
        Dim TempValue As Integer
        Dim Stringfmt As New StringFormat
        ' Each angle step advances angle1 and redraws the inner ring sweeping from 0 to angle1.
        ' Each length step then grows all outward, drawing the radial segment at 0°, the arc out
        ' to angle1, and the radial segment at angle1. Sweeps are negative and y uses minus sine,
        ' so before rotation angles run counterclockwise on screen from the positive x axis.
        If af.grdAngle.RowCount > 1 Then
            TempValue = 1
            ' AngleCount starts at 65, the character code of "A", and is incremented before use.
            ' The first cumulative angle is therefore labelled "B", or "-A1" when numbering is
            ' reversed; "A" itself sits at 0°.
            AngleCount = 65
            For i = 0 To af.grdAngle.RowCount - 2
                For j = 0 To CInt(af.grdAngle.Rows(i).Cells(2).Value) - 1
                    ' all is reset to the inner radius in pixels on every angle step, so after the
                    ' length loop it equals the outer radius.
                    all = CSng(af.txtRadius.Text) / Rate
                    angle1 = angle1 + CSng(af.grdAngle.Rows(i).Cells(1).Value)
                    gtp.DrawArc(Pens.LightGreen, x - all, y - all, all * 2, all * 2, 0, -angle1)
                    If af.CheckBoxLength.Checked Then
                        If af.RadioStar.Checked Then
                            Stringfmt.LineAlignment = StringAlignment.Near
                            Stringfmt.Alignment = StringAlignment.Center
                            gtp.DrawString("1", f, Brushes.Yellow, x + all, y, Stringfmt)
                        Else
                            Stringfmt.LineAlignment = StringAlignment.Far
                            Stringfmt.Alignment = StringAlignment.Center
                            gtp.DrawString("1", f, Brushes.Yellow, x + all * Math.Cos(maxAngle * Math.PI / 180), y - all * Math.Sin(maxAngle * Math.PI / 180), Stringfmt)
                        End If
                    End If

                    For k = 0 To af.grdLength.RowCount - 2
                        For g = 0 To CInt(af.grdLength.Rows(k).Cells(2).Value) - 1
                            all = all + CSng(af.grdLength.Rows(k).Cells(1).Value) / Rate
                            gtp.DrawLine(Pens.Yellow, CSng(x + (CSng(af.txtRadius.Text) / Rate)), y, x + all, y)
                            If af.CheckBoxLength.Checked Then
                                ' Length labels are drawn only during the first angle step, so
                                ' each ring is numbered once. TempValue starts at 1 and is
                                ' incremented first, so outer rings read 2, 3, ... when numbering
                                ' forward, or −1, −2, ... (−TempValue + 1) when reversed. The
                                ' inner ring shows "1". RadioStar places labels on the 0° edge;
                                ' otherwise they go on the maxAngle edge.
                                If i = 0 And j = 0 Then
                                    TempValue = TempValue + 1
                                    If af.ArcRadioZx.Checked Then
                                        If af.RadioStar.Checked Then
                                            Stringfmt.Alignment = StringAlignment.Center
                                            Stringfmt.LineAlignment = StringAlignment.Near
                                            gtp.DrawString(CStr(TempValue), f, Brushes.Yellow, x + all, y, Stringfmt)
                                        Else
                                            Stringfmt.LineAlignment = StringAlignment.Far
                                            Stringfmt.Alignment = StringAlignment.Center
                                            gtp.DrawString(CStr(TempValue), f, Brushes.Yellow, x + all * Math.Cos(maxAngle * Math.PI / 180), y - all * Math.Sin(maxAngle * Math.PI / 180), Stringfmt)
                                        End If
                                    Else
                                        If af.RadioStar.Checked Then
                                            Stringfmt.Alignment = StringAlignment.Center
                                            Stringfmt.LineAlignment = StringAlignment.Near
                                            gtp.DrawString(-TempValue + 1, f, Brushes.Yellow, x + all, y, Stringfmt)
                                        Else
                                            Stringfmt.Alignment = StringAlignment.Center
                                            Stringfmt.LineAlignment = StringAlignment.Near
                                            gtp.DrawString(-TempValue + 1, f, Brushes.Yellow, x + all * Math.Cos(maxAngle * Math.PI / 180), y - all * Math.Sin(maxAngle * Math.PI / 180), Stringfmt)
                                        End If
                                    End If
                                End If
                            End If
                            gtp.DrawArc(Pens.LightGreen, x - all, y - all, all * 2, all * 2, 0, -angle1)
                            ' Radius holds the current cumulative angle in radians. It is assigned
                            ' only inside the length loop and is read again by the angle dimension
                            ' ticks after the loops.
                            Radius = (angle1 * Math.PI / 180)
                            gtp.DrawLine(Pens.Yellow, CSng(x + (CSng(af.txtRadius.Text) / Rate * Math.Cos(Radius))), CSng(y - (CSng(af.txtRadius.Text) / Rate * Math.Sin(Radius))), CSng(x + (all * Math.Cos(Radius))), CSng(y - (all * Math.Sin(Radius))))
                        Next
                    Next
                    If af.CheckBoxAngle.Checked Then
                        Stringfmt.LineAlignment = StringAlignment.Far
                        Stringfmt.Alignment = StringAlignment.Near
                        gtp.DrawString("A", f, Brushes.Yellow, x + all, y, Stringfmt)
                        AngleCount = AngleCount + 1
                        Stringfmt.LineAlignment = StringAlignment.Far
                        If af.ArcRadioZx.Checked Then
                            gtp.DrawString(Chr(AngleCount), f, Brushes.Yellow, x + all * Math.Cos(angle1 * Math.PI / 180), y - all * Math.Sin(angle1 * Math.PI / 180), Stringfmt)
                        Else
                            gtp.DrawString("-A" & (AngleCount - 65), f, Brushes.Yellow, x + all * Math.Cos(angle1 * Math.PI / 180), y - all * Math.Sin(angle1 * Math.PI / 180), Stringfmt)
                        End If
                    End If
                Next
            Next
            ' The total-length dimension prints all1, which keeps fractional distances, whereas
            ' GetMax rounds them with CInt. With RadioStar it runs 40 pixels below the 0° edge
            ' with ticks from +35 to +45. Otherwise it runs along maxAngle + 10° from the inner to
            ' the outer radius, with ticks spanning +5° to +15°.
            If af.CheckBoxLength.Checked Then
                If af.RadioStar.Checked Then
                    gtp.DrawLine(Pens.Yellow, CSng(x + (CSng(af.txtRadius.Text) / Rate)), y + 40, x + all, y + 40)
                    Stringfmt.LineAlignment = StringAlignment.Near
                    Stringfmt.Alignment = StringAlignment.Center
                    Dim all1 As Single = 0
                    For i = 0 To af.grdLength.RowCount - 2
                        all1 = all1 + CSng(af.grdLength.Rows(i).Cells(1).Value) * CInt(af.grdLength.Rows(i).Cells(2).Value)
                    Next
                    gtp.DrawString(all1, f, Brushes.Yellow, ((x + (CSng(af.txtRadius.Text) / Rate)) + (x + all)) / 2, (y + 40), Stringfmt)
                    gtp.DrawLine(Pens.Yellow, CSng(x + (CSng(af.txtRadius.Text) / Rate)), y + 35, CSng(x + (CSng(af.txtRadius.Text) / Rate)), y + 45)
                    gtp.DrawLine(Pens.Yellow, x + all, y + 35, x + all, y + 45)
                Else


                    gtp.DrawLine(Pens.Yellow, CSng(x + (CSng(af.txtRadius.Text) / Rate * Math.Cos((maxAngle + 10) * Math.PI / 180))), CSng(y - (CSng(af.txtRadius.Text) / Rate * Math.Sin((maxAngle + 10) * Math.PI / 180))), CSng(x + (all * Math.Cos((maxAngle + 10) * Math.PI / 180))), CSng(y - (all * Math.Sin((maxAngle + 10) * Math.PI / 180))))
                    Stringfmt.LineAlignment = StringAlignment.Near
                    Stringfmt.Alignment = StringAlignment.Center
                    Dim all1 As Single = 0
                    For i = 0 To af.grdLength.RowCount - 2
                        all1 = all1 + CSng(af.grdLength.Rows(i).Cells(1).Value) * CInt(af.grdLength.Rows(i).Cells(2).Value)
                    Next
                    gtp.DrawString(all1, f, Brushes.Yellow, ((x + (CSng(af.txtRadius.Text) / Rate * Math.Cos((maxAngle + 10) * Math.PI / 180))) + (x + (all * Math.Cos((maxAngle + 10) * Math.PI / 180)))) / 2, ((y - (CSng(af.txtRadius.Text) / Rate * Math.Sin((maxAngle + 10) * Math.PI / 180))) + (y - (all * Math.Sin((maxAngle + 10) * Math.PI / 180)))) / 2, Stringfmt)
                    gtp.DrawLine(Pens.Yellow, CSng(x + (CSng(af.txtRadius.Text) / Rate * Math.Cos((maxAngle + 5) * Math.PI / 180))), CSng(y - (CSng(af.txtRadius.Text) / Rate * Math.Sin((maxAngle + 5) * Math.PI / 180))), CSng(x + (CSng(af.txtRadius.Text) / Rate * Math.Cos((maxAngle + 15) * Math.PI / 180))), CSng(y - (CSng(af.txtRadius.Text) / Rate * Math.Sin((maxAngle + 15) * Math.PI / 180))))
                    gtp.DrawLine(Pens.Yellow, CSng(x + (all * Math.Cos((maxAngle + 5) * Math.PI / 180))), CSng(y - (all * Math.Sin((maxAngle + 5) * Math.PI / 180))), CSng(x + (all * Math.Cos((maxAngle + 15) * Math.PI / 180))), CSng(y - (all * Math.Sin((maxAngle + 15) * Math.PI / 180))))
                End If

            End If
            ' The angle dimension arc sits r pixels beyond the outermost ring and sweeps the full
            ' angle1. It shows maxAngle at the half-angle, with ticks at 0° and at Radius.
            If af.CheckBoxAngle.Checked Then
                all += r
                gtp.DrawArc(Pens.LightGreen, x - all, y - all, all * 2, all * 2, 0, -angle1)
                Stringfmt.LineAlignment = StringAlignment.Near
                Stringfmt.Alignment = StringAlignment.Center
                gtp.DrawString(maxAngle, f, Brushes.Yellow, x + (all * Math.Cos(maxAngle * Math.PI / 180 / 2)), y - (all * Math.Sin(maxAngle * Math.PI / 180 / 2)), Stringfmt)
                gtp.DrawLine(Pens.LightGreen, x + all - 5, y, x + all + 5, y)
                gtp.DrawLine(Pens.LightGreen, CSng(x + (all - 5) * Math.Cos(Radius)), CSng(y - (all - 5) * Math.Sin(Radius)), CSng(x + (all + 5) * Math.Cos(Radius)), CSng(y - (all + 5) * Math.Sin(Radius)))
            End If
        End If
        ' Refresh makes Paint copy the finished buffer to the panel; the drawing objects are then
        ' disposed.
        Pnlshow.Refresh()
        f.Dispose()
        Stringfmt.Dispose()
        matrixL.Dispose()
        gtp.Dispose()
    End Sub
    ''' <summary>
    ''' Adds grd1's total of distance × count to whatever MaxValue already holds, then replaces it
    ''' with grd2's total if that is larger. Example: MaxValue 0, a grd1 total of 12000 and a grd2
    ''' total of 9000 leave 12000.
    ''' </summary>
    Private Sub GetMax(ByVal grd1 As DataGridView, ByVal grd2 As DataGridView, ByRef MaxValue As Single)
        Dim i As Integer = 0
        Dim tempValue2 As Integer = 0
        For i = 0 To grd1.RowCount - 2
            MaxValue = MaxValue + (CInt(grd1.Rows(i).Cells(1).Value) * CInt(grd1.Rows(i).Cells(2).Value))
        Next
        i = 0
        For i = 0 To grd2.RowCount - 2
            tempValue2 = tempValue2 + (CInt(grd2.Rows(i).Cells(1).Value) * CInt(grd2.Rows(i).Cells(2).Value))
        Next
        If tempValue2 > MaxValue Then
            MaxValue = tempValue2
        End If
    End Sub
    ''' <summary>
    ''' Sets the scale and layout fields that the Draw methods read. Continuing the GetRate example
    ''' (800×600 panel, Rate 20): XMax 12000 becomes 600 pixels and YMax 8000 becomes 400, so XSpace
    ''' and YSpace are both 100. A span of zero falls back to the panel size minus 200, giving
    ''' 100-pixel margins.
    ''' </summary>
    Private Sub CalParam()
        XMax = GetXMax()
        YMax = GetYMax()
        Rate = GetRate(XMax, YMax)
        XMax = XMax / Rate
        YMax = YMax / Rate
        If XMax = 0 Then
            XMax = Pnlshow.Width - 200
        End If
        If YMax = 0 Then
            YMax = Pnlshow.Height - 200
        End If
        XSpace = (Pnlshow.Width - XMax) / 2
        YSpace = (Pnlshow.Height - YMax) / 2
        ' OffsetValue is the grid height in pixels times the cosine of the axis angle. At 90° it
        ' is practically 0, so axes stand upright; at 60° it is 0.5 × 400 = 200 pixels of slant at
        ' the top. The angle text is converted to a number implicitly.
        OffsetValue = YMax * Math.Cos(af.txtAngle.Text * Math.PI / 180)
        OffsetRate = Math.Cos(af.txtAngle.Text * Math.PI / 180)
    End Sub
End Class
