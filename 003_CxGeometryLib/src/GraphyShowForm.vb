' Written from its caller GraphyShowClass (the tree lacks the form): the window that shows blocks for a check,
' each in the colour of its PenCode, scaled to fill the window, with a line of explanation below.
Imports CadLib

Public Class GraphyShowForm
    Inherits Form

    ''' <summary>The blocks shown (lines, arcs, circles, texts; unions member by member).</summary>
    Public graphys() As GraphicsBlock
    Friend WithEvents ExplainText As New Label
    Private WithEvents DrawPanel As New Panel

    Private Shared ReadOnly PenColors As Color() = {Color.White, Color.Red, Color.Yellow, Color.Lime, Color.Cyan,
        Color.Blue, Color.Magenta, Color.Orange, Color.Pink, Color.LightGreen, Color.LightBlue, Color.Violet,
        Color.Gold, Color.Salmon, Color.SpringGreen, Color.DeepSkyBlue, Color.Orchid, Color.Khaki, Color.Tomato,
        Color.Aquamarine}

    Public Sub New()
        Text = "图形显示"
        Size = New Size(800, 600)
        StartPosition = FormStartPosition.CenterScreen
        ExplainText.Dock = DockStyle.Bottom
        ExplainText.Height = 40
        DrawPanel.Dock = DockStyle.Fill
        DrawPanel.BackColor = Color.Black
        Controls.Add(DrawPanel)
        Controls.Add(ExplainText)
    End Sub

    Private Sub DrawPanel_Resize(sender As Object, e As EventArgs) Handles DrawPanel.Resize
        DrawPanel.Invalidate()
    End Sub

    Private Sub DrawPanel_Paint(sender As Object, e As PaintEventArgs) Handles DrawPanel.Paint
        Dim objs As New List(Of GraphicsBlock)
        If graphys IsNot Nothing Then
            For Each g As GraphicsBlock In graphys
                Flatten(g, objs)
            Next
        End If
        If objs.Count = 0 Then Exit Sub
        Dim xmin As Double = objs.Min(Function(o) o.DblMbr.XMin), xmax As Double = objs.Max(Function(o) o.DblMbr.XMax)
        Dim ymin As Double = objs.Min(Function(o) o.DblMbr.YMin), ymax As Double = objs.Max(Function(o) o.DblMbr.YMax)
        Dim margin As Integer = 20
        Dim scale As Double = Math.Min((DrawPanel.ClientSize.Width - 2 * margin) / Math.Max(xmax - xmin, 1),
                                       (DrawPanel.ClientSize.Height - 2 * margin) / Math.Max(ymax - ymin, 1))
        If scale <= 0 Then Exit Sub
        ' y grows upward in the drawing and downward on the screen
        Dim toScreen = Function(x As Double, y As Double) New PointF(CSng(margin + (x - xmin) * scale), CSng(DrawPanel.ClientSize.Height - margin - (y - ymin) * scale))
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        For Each o As GraphicsBlock In objs
            Using pen As New Pen(PenColors(Math.Abs(o.PenCode) Mod PenColors.Length))
                If TypeOf o Is PolyLineBlock Then
                    Dim ps() As PointDouble = CType(o, PolyLineBlock).ps
                    If ps Is Nothing OrElse ps.Length < 2 Then Continue For
                    e.Graphics.DrawLines(pen, ps.Select(Function(p) toScreen(p.X, p.Y)).ToArray())
                ElseIf TypeOf o Is ArcBlock OrElse TypeOf o Is EllipseBlock Then
                    Dim tl As PointF = toScreen(o.DblMbr.XMin, o.DblMbr.YMax)
                    Dim rect As New RectangleF(tl.X, tl.Y, CSng((o.DblMbr.XMax - o.DblMbr.XMin) * scale), CSng((o.DblMbr.YMax - o.DblMbr.YMin) * scale))
                    If rect.Width < 1 OrElse rect.Height < 1 Then Continue For
                    If TypeOf o Is ArcBlock Then
                        ' ArcBlock keeps its angles as the screen measures them: clockwise from StartAng to EndAng
                        Dim arc As ArcBlock = CType(o, ArcBlock)
                        Dim sweep As Double = (arc.EndAng - arc.StartAng) Mod 360
                        If sweep <= 0 Then sweep += 360
                        e.Graphics.DrawArc(pen, rect.X, rect.Y, rect.Width, rect.Height, CSng(arc.StartAng), CSng(sweep))
                    Else
                        e.Graphics.DrawEllipse(pen, rect)
                    End If
                ElseIf TypeOf o Is TextObjectBlock Then
                    Dim t As TextObjectBlock = CType(o, TextObjectBlock)
                    Using b As New SolidBrush(pen.Color)
                        e.Graphics.DrawString(t.TextStr, Font, b, toScreen(t.X, t.Y))
                    End Using
                End If
            End Using
        Next
    End Sub

    Private Shared Sub Flatten(ByVal g As GraphicsBlock, ByVal objs As List(Of GraphicsBlock))
        If g Is Nothing Then Exit Sub
        If TypeOf g Is UnionBlock Then
            For Each item As GraphicsBlock In CType(g, UnionBlock).data
                Flatten(item, objs)
            Next
        Else
            objs.Add(g)
        End If
    End Sub
End Class
