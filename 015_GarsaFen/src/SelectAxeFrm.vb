' Lets the user pick two grids from each direction of a Revit document and turns the region they
' enclose into closed Revit curve loops. init must run first: it sorts the grids into two
' orientation groups and fills the four combo boxes in the same order as hAxes and zAxes. The OK
' button converts the chosen grid curves from feet to millimetres into CAD graphics blocks and
' asks CloseClassNew for the largest closed area. Each outline is converted back to feet at the
' view's level, and the ordered CurveArrays are stored in list before the form closes with OK.
' ComboBox5 holds a non-negative integer expansion value that is checked when focus leaves it.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit
Imports RevitCXConversionLib
Imports Autodesk.Revit.Attributes
Imports ComponentFunctionLib.GeometryClass
Imports GraphicsMathLib
Imports RevitDevHelper.GraphyHelper
Imports RevitGeometryLib
Imports RevitGeometryLib.CalculateFunction
Imports WelreMex
Imports CadLib
Imports CadLib.Primitives

Public Class SelectAxeFrm
    Dim doc As Document
    ''' <summary>
    ''' Grids in the first orientation group; item k of ComboBox1 and ComboBox2 is element k here,
    ''' so SelectedIndex maps straight back to the grid.
    ''' </summary>
    Dim hAxes As New List(Of Element)
    ''' <summary>
    ''' Grids in the second orientation group, kept parallel to the items of ComboBox3 and
    ''' ComboBox4.
    ''' </summary>
    Dim zAxes As New List(Of Element)
    ''' <summary>
    ''' Last accepted text of ComboBox5, restored when a new entry fails validation.
    ''' </summary>
    Public m_oldValue As String = "0"
    ''' <summary>
    ''' Result for the caller: one ordered CurveArray per closed path found, rebuilt on each OK
    ''' click.
    ''' </summary>
    Public list As New List(Of CurveArray)
    Public Sub init(doc As Document)

        Me.doc = doc

        ' Collects every Grid in the whole document, not only those visible in the active view.
        Dim gridCollector = (New FilteredElementCollector(doc)).OfClass(GetType(Grid))
        Dim icoll = gridCollector.ToElements

        If icoll IsNot Nothing AndAlso icoll.Count > 0 Then
            For Each ele As Element In icoll
                ' Exact type comparison, so only elements whose runtime type is Grid itself are
                ' listed.
                If ele.GetType = GetType(Grid) Then
                    Dim gr As Grid = ele
                    Dim gridCurve = gr.Curve
                    ' Revit stores lengths in feet; multiplying by 304.8 gives millimetres for the
                    ' CAD-side maths.
                    Dim p1 As New PointDouble(gridCurve.GetEndPoint(0).X * 304.8, gridCurve.GetEndPoint(0).Y * 304.8)
                    Dim p2 As New PointDouble(gridCurve.GetEndPoint(1).X * 304.8, gridCurve.GetEndPoint(1).Y * 304.8)
                    Dim angle As Integer = CInt(ComponentMath.GetLineAngle(p1, p2))
                    ' Folds the direction so opposite directions match, e.g. an angle of 200
                    ' becomes 20.
                    If angle > 180 Then angle = angle - 180
                    ' Lines within 45 of 0 or 180 go to the first group (e.g. 20 or 170), and the
                    ' rest go to the second (e.g. 90).
                    If angle <= 45 Or angle >= 135 Then
                        Me.ComboBox1.Items.Add(ele.Name)
                        Me.ComboBox2.Items.Add(ele.Name)
                        hAxes.Add(ele)
                    Else
                        Me.ComboBox3.Items.Add(ele.Name)
                        Me.ComboBox4.Items.Add(ele.Name)
                        zAxes.Add(ele)
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Both boxes of one direction must name different grids; a duplicate clears the box just
        ' changed.
        If Me.ComboBox2.Text Is Nothing OrElse Me.ComboBox1.Text Is Nothing Then Return
        If Me.ComboBox2.Text = Me.ComboBox1.Text Then
            MsgBox("同向不可选择相同的轴网！", , "提示")
            Me.ComboBox1.SelectedItem = Nothing
        End If
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        If Me.ComboBox2.Text Is Nothing OrElse Me.ComboBox1.Text Is Nothing Then Return
        If Me.ComboBox2.Text = Me.ComboBox1.Text Then
            MsgBox("同向不可选择相同的轴网！", , "提示")
            Me.ComboBox2.SelectedItem = Nothing
        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        If Me.ComboBox3.Text Is Nothing OrElse Me.ComboBox4.Text Is Nothing Then Return
        If Me.ComboBox3.Text = Me.ComboBox4.Text Then
            MsgBox("同向不可选择相同的轴网！", , "提示")
            Me.ComboBox3.SelectedItem = Nothing
        End If
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox4.SelectedIndexChanged
        If Me.ComboBox3.Text Is Nothing OrElse Me.ComboBox4.Text Is Nothing Then Return
        If Me.ComboBox3.Text = Me.ComboBox4.Text Then
            MsgBox("同向不可选择相同的轴网！", , "提示")
            Me.ComboBox4.SelectedItem = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Closes without setting DialogResult to OK, so a caller checking for OK receives no region.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '确保轴网4个都输入了
        If ComboBox1.Text <> "" AndAlso ComboBox2.Text <> "" AndAlso ComboBox3.Text <> "" AndAlso ComboBox4.Text <> "" Then
        Else
            MsgBox("请将四个轴号选择完整后再进行布置！", , "提示")
            Return
        End If
        ' Order is first-group, first-group, second-group, second-group, matching the combo boxes.
        Dim eles As New List(Of Element)
        eles.Add(Me.hAxes(ComboBox1.SelectedIndex))
        eles.Add(Me.hAxes(ComboBox2.SelectedIndex))
        eles.Add(Me.zAxes(ComboBox3.SelectedIndex))
        eles.Add(Me.zAxes(ComboBox4.SelectedIndex))

        Dim clist As New List(Of Curve)
        list = New List(Of CurveArray)
        '首先获取到轴网点，组成闭合区域，确认各个角点的坐标 
        Dim Level As Level = doc.ActiveView.GenLevel
        If Level Is Nothing Then
            MsgBox("当前视图没有关联标高，请在平面视图中进行布置！", , "提示")
            Return
        End If
        For Each ele As Element In eles
            If ele.GetType() = GetType(Grid) Then
                Dim gr As Grid = ele
                Dim a As Curve = gr.Curve
                ' Skips near-zero-length grid curves, which cannot add an edge to the region.
                If a IsNot Nothing AndAlso a.Length > 0.0001 Then '提取绘制曲线，包含弧线和直线
                    clist.Add(a)
                End If
            End If
        Next
        '求取闭合区域
        Dim tmppath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\Data\Default\"
        Dim core = New CadCore()
        Dim startTkey = core.GetRealFno(1, 99)
        Dim g As New GraphicsBlockDataClass
        ' Arcs and lines become CAD blocks in millimetres; other curve types are dropped.
        If clist IsNot Nothing AndAlso clist.Count <> 0 Then
            For Each crv In clist
                If TypeOf crv Is Arc Then
                    Dim arcCurve As Arc = crv
                    Dim pt = New PointDouble(arcCurve.Center.X * 304.8, arcCurve.Center.Y * 304.8)
                    Dim radius = arcCurve.Radius * 304.8
                    Dim startAng As Double = 0
                    Dim sweepAng As Double = 0
                    Dim EndAngle = Math.Abs(arcCurve.GetEndParameter(0) - arcCurve.GetEndParameter(1)) * 180 / Math.PI
                    ' TransAngle fills startAng and sweepAng by reference for the CAD arc.
                    TransformGraphy.TransAngle(arcCurve, startAng, sweepAng)
                    Dim gb As GraphicsBlock = LayerObjectClass.ConstructGraphy1(pt, radius, startAng, sweepAng)
                    g.DrawObj(gb, 0)
                ElseIf TypeOf crv Is Line Then
                    Dim lineCurve As Line = crv
                    Dim spt = New PointDouble(lineCurve.GetEndPoint(0).X * 304.8, lineCurve.GetEndPoint(0).Y * 304.8)
                    Dim ept = New PointDouble(lineCurve.GetEndPoint(1).X * 304.8, lineCurve.GetEndPoint(1).Y * 304.8)
                    Dim gb As GraphicsBlock = LayerObjectClass.ConstructGraphy(spt, ept)
                    g.DrawObj(gb, 0)
                End If
            Next
        End If
            Dim closeclass As New CloseClassNew
            Dim ppath As Microsoft.VisualBasic.Collection() = Nothing
            Dim outpath As Microsoft.VisualBasic.Collection() = Nothing
            ' The block keys and block data collected in g are the only input the closed-area
            ' search sees.
            closeclass.SetData(g.Tkeylist, g.BlockInfoDic)
            ' GetMaxCloseArea returns its paths through ppath; outpath is filled but not read
            ' here.
            closeclass.GetMaxCloseArea(ppath, outpath)
            ' Four grids that never cross, such as two parallel pairs, give no closed path and the
            ' form stays open.
            If ppath Is Nothing OrElse ppath.Count = 0 Then
                MsgBox("选择的轴号线未能组成闭合区间，请重新选择！", , "提示")
                Return
            End If
            For i As Integer = 0 To ppath.Count - 1
                '内外轮廓
                Dim outPolygon As New UnionBlock
                Dim inPolygon As New UnionBlock
                ' Only the outer outline of each path is converted; inPolygon stays empty.
                closeclass.UnionPsToUnion(ppath(i), outPolygon)
            '最大闭合区域的轮廓
            Dim curvelist As New List(Of Curve)
            Dim tmplist As New CurveArray
            ' outPolygon.data is indexed from 1, hence the loop bounds.
            For j As Integer = 1 To outPolygon.data.Count
                Dim blk As GraphicsBlock = CType(outPolygon.data(j), GraphicsBlock)
                Dim bpt As PointDouble = Nothing
                Dim ept As PointDouble = Nothing
                If TypeOf blk Is PolyLineBlock Then
                    blk.GetBegEndPoint(bpt, ept)
                    ' Converts back to feet and lifts the curve 100 mm above the level elevation.
                    Dim sxyz As New XYZ(bpt.X / 304.8, bpt.Y / 304.8, Level.Elevation + 100 / 304.8)
                    Dim exyz As New XYZ(ept.X / 304.8, ept.Y / 304.8, Level.Elevation + 100 / 304.8)
                    tmplist.Append(ComponentFunctionLib.GeometryClass.CreateLine(sxyz, exyz))
                ElseIf TypeOf blk Is ArcBlock Then
                    Dim arcBlk As ArcBlock = blk
                    Dim arcRadius As Double = ComponentMath.GetRadiusByMbr(arcBlk.DblMbr) / 304.8
                    Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(arcBlk.DblMbr)
                    Dim direction As Integer = 1
                    ' A block spanning more than 180 degrees from StartAng to EndAng is passed to
                    ' CreateArc with direction -1 instead of 1.
                    If arcBlk.EndAng - arcBlk.StartAng > 180 Then direction = -1
                    blk.GetBegEndPoint(bpt, ept)
                    Dim sxyz As New XYZ(bpt.X / 304.8, bpt.Y / 304.8, Level.Elevation + 100 / 304.8)
                    Dim exyz As New XYZ(ept.X / 304.8, ept.Y / 304.8, Level.Elevation + 100 / 304.8)
                    tmplist.Append(ComponentFunctionLib.GeometryClass.CreateArc(New XYZ(center.X / 304.8, center.Y / 304.8, 0), arcRadius, sxyz, exyz, direction))
                End If
            Next
            ' OrderLines puts the edges in order before the loop is kept.
            list.Add(ComponentFunctionLib.GeometryClass.OrderLines(tmplist))

        Next
            ' Only reached after every path is converted, so OK always means list holds at least
            ' one loop.
            DialogResult = DialogResult.OK
            Me.Close()

    End Sub

    ''' <summary>
    ''' Remembers the text on entry so an invalid edit can be undone.
    ''' </summary>
    Private Sub ComboBox5_Enter(sender As Object, e As EventArgs) Handles ComboBox5.Enter
        m_oldValue = ComboBox5.Text
        '将上一时刻的值赋值
    End Sub

    ''' <summary>
    ''' Accepts only whole numbers of 0 or more; anything else shows a warning and restores the
    ''' previous text.
    ''' </summary>
    Private Sub ComboBox5_Leave(sender As Object, e As EventArgs) Handles ComboBox5.Leave
        If IsNumeric(ComboBox5.Text) Then
            If CInt(ComboBox5.Text) >= 0 Then
                ' CInt rounds, so any fractional part shows up here: "2.5" rounds to 2, the
                ' difference is 0.5 and the entry is rejected, while "3" passes.
                If Math.Abs(CInt(ComboBox5.Text) - CDbl(ComboBox5.Text)) <= 0 Then
                    m_oldValue = ComboBox5.Text
                    Return
                End If
            End If
        End If
        MsgBox("外扩值只能为大于或等于0的整数！", , "提示")
        ComboBox5.Text = m_oldValue
    End Sub

    Private Sub ComboBox5_TextChanged(sender As Object, e As EventArgs) Handles ComboBox5.TextChanged

    End Sub

    ''' <summary>
    ''' Opens MsgFrm3 modally, and this form waits until it closes.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim msgFrm As New MsgFrm3()
        msgFrm.ShowDialog()
    End Sub
End Class
