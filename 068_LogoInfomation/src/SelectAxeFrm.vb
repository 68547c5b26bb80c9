Imports Autodesk.Revit.DB

''' <summary>
''' Grid picker of the detail views in a plan (CreateDetailViewForm): two grids of each direction bound a region, which
''' is handed on as an Outline (outline) once the dialog ends with OK. Written from that form's calls (init(doc),
''' outline, DialogResult); 015 GarsaFen's SelectAxeFrm is another version that keeps the region as curve loops.
''' The region is the box of the four points where the picked grids cross, widened by the 外扩值 (mm), at the height of
''' the active view's level.
''' </summary>
Public Class SelectAxeFrm
    Dim doc As Document
    Dim hAxes As New List(Of Grid)
    Dim zAxes As New List(Of Grid)
    ''' <summary>The last accepted 外扩值, put back when the entry is not a whole number of 0 or more.</summary>
    Public m_oldValue As String = "0"
    Public outline As Outline = Nothing

    ''' <summary>
    ''' Fills the lists with the straight grids of the model: those within 45 degrees of the X axis are 横向, the others
    ''' 纵向.
    ''' </summary>
    Public Sub init(doc As Document)
        Me.doc = doc
        For Each gr As Grid In New FilteredElementCollector(doc).OfClass(GetType(Grid)).Cast(Of Grid)()
            Dim ln = TryCast(gr.Curve, Line)
            If ln Is Nothing Then Continue For
            Dim d As XYZ = ln.GetEndPoint(1) - ln.GetEndPoint(0)
            If Math.Abs(d.X) >= Math.Abs(d.Y) Then
                ComboBox1.Items.Add(gr.Name)
                ComboBox2.Items.Add(gr.Name)
                hAxes.Add(gr)
            Else
                ComboBox3.Items.Add(gr.Name)
                ComboBox4.Items.Add(gr.Name)
                zAxes.Add(gr)
            End If
        Next
    End Sub

    Private Sub ComboBox12_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged, ComboBox2.SelectedIndexChanged
        SameGrid(ComboBox1, ComboBox2, sender)
    End Sub

    Private Sub ComboBox34_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged, ComboBox4.SelectedIndexChanged
        SameGrid(ComboBox3, ComboBox4, sender)
    End Sub

    Private Sub SameGrid(a As ComboBox, b As ComboBox, changed As ComboBox)
        If a.SelectedIndex >= 0 AndAlso a.SelectedIndex = b.SelectedIndex Then
            MsgBox("同向不可选择相同的轴网！", , "提示")
            changed.SelectedItem = Nothing
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If ComboBox1.SelectedIndex < 0 OrElse ComboBox2.SelectedIndex < 0 OrElse ComboBox3.SelectedIndex < 0 OrElse ComboBox4.SelectedIndex < 0 Then
            MsgBox("请将四个轴号选择完整后再进行布置！", , "提示")
            Return
        End If
        Dim points As New List(Of XYZ)
        For Each h In {hAxes(ComboBox1.SelectedIndex), hAxes(ComboBox2.SelectedIndex)}
            For Each z In {zAxes(ComboBox3.SelectedIndex), zAxes(ComboBox4.SelectedIndex)}
                Dim pt = Crossing(CType(h.Curve, Line), CType(z.Curve, Line))
                If pt Is Nothing Then
                    MsgBox("选择的轴号线未能组成闭合区间，请重新选择！", , "提示")
                    Return
                End If
                points.Add(pt)
            Next
        Next
        Dim ext As Double = CDbl(m_oldValue) / 304.8
        Dim level As Level = doc.ActiveView.GenLevel
        Dim elevation As Double = If(level Is Nothing, 0, level.Elevation)
        outline = New Outline(New XYZ(points.Min(Function(p) p.X) - ext, points.Min(Function(p) p.Y) - ext, elevation),
                              New XYZ(points.Max(Function(p) p.X) + ext, points.Max(Function(p) p.Y) + ext, elevation))
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>Where the two grid lines, taken as unbounded lines in plan, cross; Nothing when they are parallel.</summary>
    Private Shared Function Crossing(a As Line, b As Line) As XYZ
        Dim p = a.GetEndPoint(0), r = a.GetEndPoint(1) - p
        Dim q = b.GetEndPoint(0), s = b.GetEndPoint(1) - q
        Dim den As Double = r.X * s.Y - r.Y * s.X
        If Math.Abs(den) < 0.000000001 Then Return Nothing
        Dim t As Double = ((q.X - p.X) * s.Y - (q.Y - p.Y) * s.X) / den
        Return New XYZ(p.X + t * r.X, p.Y + t * r.Y, 0)
    End Function

    Private Sub ComboBox5_Enter(sender As Object, e As EventArgs) Handles ComboBox5.Enter
        m_oldValue = ComboBox5.Text
    End Sub

    Private Sub ComboBox5_Leave(sender As Object, e As EventArgs) Handles ComboBox5.Leave, ComboBox5.SelectedIndexChanged
        If IsNumeric(ComboBox5.Text) AndAlso CDbl(ComboBox5.Text) >= 0 AndAlso CDbl(ComboBox5.Text) = Math.Floor(CDbl(ComboBox5.Text)) Then
            m_oldValue = ComboBox5.Text
            Return
        End If
        MsgBox("外扩值只能为大于或等于0的整数！", , "提示")
        ComboBox5.Text = m_oldValue
    End Sub
End Class
