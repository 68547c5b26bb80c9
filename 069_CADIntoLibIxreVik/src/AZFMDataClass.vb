' The pipe data and the pipe recognition of the MEP conversion library (RebarChange.AZFMDataClass, PipeIdentify,
' VerticalPipeIdentify) that 069's pipe conversions (PipePreviewFrm, VerticalPipePreviewFrm; SprayPreviewFrm and
' SprayPreviewDataClass too) name; the tree lacks the library. Written from those callers, with the members they use.
Imports CadLib

Namespace Global.RebarChange
    ''' <summary>One recognised object of the drawing: its graphic, the layer it came from and what recognition gives it.</summary>
    Public Class AZFMDataClass
        Public Obj1 As GraphicsBlock
        Public LayerName As String
        Public LayerColor As System.Drawing.Color
        ''' <summary>The diameter read from the labels (mm); 0 until recognition gives one.</summary>
        Public Diameter As Double
        ''' <summary>The riser number read from the labels (JL-1 ...); empty if none.</summary>
        Public SerialNumber As String = ""
        Public PipeSystem As String = ""
        Public id As Integer
        Public parentId As Integer

        Public Sub New(obj As GraphicsBlock, layerName As String, layerColor As System.Drawing.Color)
            Me.Obj1 = obj
            Me.LayerName = layerName
            Me.LayerColor = layerColor
        End Sub
    End Class

    ''' <summary>
    ''' Horizontal pipe recognition (水平管转化): each diameter label (DN100, De110, φ50 ...) goes to the pipe line
    ''' nearest to it within maxLen, or, where a label line starts at the label, nearest to the label line's other end;
    ''' a labelled line hands its diameter on along the lines joined end to end with it, up to a branch (three or more
    ''' ends in one point), a riser or another labelled line. The lines that no label reaches take the default diameter.
    ''' </summary>
    Public Class PipeIdentify
        Private pipeDatas As List(Of AZFMDataClass)
        Private bzTextList As List(Of TextObjectBlock)
        Private bzLineList As List(Of GraphicsBlock)
        Private verticalLines As List(Of GraphicsBlock)
        Private maxLen As Double
        Private defaultDiameter As Double
        ''' <summary>Ends closer than this (mm) are one point (a value chosen here).</summary>
        Private Const JoinTolerance As Double = 5

        Public Sub Init(pipeDatas As List(Of AZFMDataClass), bzTextList As List(Of TextObjectBlock), bzLineList As List(Of GraphicsBlock),
                        verticalLines As List(Of GraphicsBlock), maxLen As Double, defaultDiameter As Double)
            Me.pipeDatas = pipeDatas
            Me.bzTextList = bzTextList
            Me.bzLineList = bzLineList
            Me.verticalLines = verticalLines
            Me.maxLen = maxLen
            Me.defaultDiameter = defaultDiameter
        End Sub

        Public Function ComPipeIdentify() As List(Of AZFMDataClass)
            If pipeDatas Is Nothing Then Return New List(Of AZFMDataClass)
            Dim labelled As New List(Of AZFMDataClass)
            For Each text In bzTextList
                Dim diameter As Double = ReadDiameter(text.TextStr)
                If diameter <= 0 Then Continue For
                Dim pt As New PointDouble(text.X, text.Y)
                Dim leader = LeaderAt(pt)
                If leader IsNot Nothing Then pt = FartherEnd(leader, pt)
                Dim pipe = NearestPipe(pt)
                If pipe Is Nothing Then Continue For
                pipe.Diameter = diameter
                labelled.Add(pipe)
            Next
            ' the labelled lines hand their diameter on along the runs they stand in
            Dim queue As New Queue(Of AZFMDataClass)(labelled)
            Do While queue.Count > 0
                Dim pipe = queue.Dequeue()
                For Each endPt In Ends(pipe.Obj1)
                    If IsRiser(endPt) Then Continue For
                    Dim joined = pipeDatas.Where(Function(p) p IsNot pipe AndAlso Ends(p.Obj1).Any(Function(e) Func.ComponentMath.CalcDistance(e, endPt) <= JoinTolerance)).ToList()
                    If joined.Count <> 1 Then Continue For
                    If joined(0).Diameter > 0 Then Continue For
                    joined(0).Diameter = pipe.Diameter
                    queue.Enqueue(joined(0))
                Next
            Loop
            For Each pipe In pipeDatas
                If pipe.Diameter <= 0 Then pipe.Diameter = defaultDiameter
            Next
            Return pipeDatas
        End Function

        ''' <summary>The number after DN, De, φ, D or d in the label text; 0 if there is none (the prefixes are chosen here
        ''' from the labels the windows name).</summary>
        Friend Shared Function ReadDiameter(text As String) As Double
            If String.IsNullOrEmpty(text) Then Return 0
            Dim m = System.Text.RegularExpressions.Regex.Match(text, "(DN|De|φ|D|d)\s*(\d+(\.\d+)?)")
            If Not m.Success Then Return 0
            Return CDbl(m.Groups(2).Value)
        End Function

        Private Function LeaderAt(pt As PointDouble) As GraphicsBlock
            Dim best As GraphicsBlock = Nothing
            Dim bestDist As Double = maxLen
            For Each line In bzLineList
                For Each e In Ends(line)
                    Dim d = Func.ComponentMath.CalcDistance(e, pt)
                    If d <= bestDist Then bestDist = d : best = line
                Next
            Next
            Return best
        End Function

        Private Shared Function FartherEnd(line As GraphicsBlock, pt As PointDouble) As PointDouble
            Dim pts = Ends(line)
            Return If(Func.ComponentMath.CalcDistance(pts(0), pt) >= Func.ComponentMath.CalcDistance(pts(1), pt), pts(0), pts(1))
        End Function

        Private Function NearestPipe(pt As PointDouble) As AZFMDataClass
            Dim best As AZFMDataClass = Nothing
            Dim bestDist As Double = maxLen
            For Each pipe In pipeDatas
                Dim pts = Ends(pipe.Obj1)
                Dim d = DistanceToSegment(pt, pts(0), pts(1))
                If d <= bestDist Then bestDist = d : best = pipe
            Next
            Return best
        End Function

        Private Function IsRiser(pt As PointDouble) As Boolean
            If verticalLines Is Nothing Then Return False
            Return verticalLines.Where(Function(v) v IsNot Nothing).Any(Function(v) Ends(v).Any(Function(e) Func.ComponentMath.CalcDistance(e, pt) <= JoinTolerance))
        End Function

        Private Shared Function Ends(obj As GraphicsBlock) As PointDouble()
            Dim b As New PointDouble
            Dim e As New PointDouble
            obj.GetBegEndPoint(b, e)
            Return {b, e}
        End Function

        Friend Shared Function DistanceToSegment(pt As PointDouble, a As PointDouble, b As PointDouble) As Double
            Dim dx = b.X - a.X, dy = b.Y - a.Y
            Dim len2 = dx * dx + dy * dy
            If len2 = 0 Then Return Func.ComponentMath.CalcDistance(pt, a)
            Dim t = Math.Max(0, Math.Min(1, ((pt.X - a.X) * dx + (pt.Y - a.Y) * dy) / len2))
            Return Func.ComponentMath.CalcDistance(pt, New PointDouble(a.X + t * dx, a.Y + t * dy))
        End Function
    End Class

    ''' <summary>
    ''' Riser recognition (立管转化): a riser stands in the plan as a circle (the extraction gives its two halves, one
    ''' riser); its labels are the diameter text (DN100 ...) and the number text (JL-1 ...) nearest to it within size,
    ''' or, where a label line starts at the circle, nearest to the label line (its joined segments too). A riser with no
    ''' diameter label takes the default diameter; one with no number label keeps an empty number.
    ''' </summary>
    Public Class VerticalPipeIdentify
        Private pipeDatas As List(Of AZFMDataClass)
        Private diameterTexts As List(Of TextObjectBlock)
        Private numberTexts As List(Of TextObjectBlock)
        Private bzLineList As List(Of GraphicsBlock)
        Private defaultDiameter As Double
        Private size As Double
        ' (mm; a value chosen here)
        Private Const SameTolerance As Double = 5

        Public Sub Init(pipeDatas As List(Of AZFMDataClass), diameterTexts As List(Of TextObjectBlock), numberTexts As List(Of TextObjectBlock),
                        bzLineList As List(Of GraphicsBlock), defaultDiameter As Double, size As Double)
            Me.pipeDatas = pipeDatas
            Me.diameterTexts = diameterTexts
            Me.numberTexts = numberTexts
            Me.bzLineList = bzLineList
            Me.defaultDiameter = defaultDiameter
            Me.size = size
        End Sub

        Public Function ComPipeIdentify() As List(Of AZFMDataClass)
            Dim risers As New List(Of AZFMDataClass)
            For Each pipeData In pipeDatas
                Dim c = Center(pipeData.Obj1)
                If risers.Any(Function(r) Func.ComponentMath.CalcDistance(Center(r.Obj1), c) <= SameTolerance AndAlso
                                  Math.Abs(Radius(r.Obj1) - Radius(pipeData.Obj1)) <= SameTolerance) Then Continue For
                risers.Add(pipeData)
            Next
            For Each riser In risers
                Dim c = Center(riser.Obj1)
                Dim leader = LeaderChain(c, Radius(riser.Obj1))
                Dim diameterText = NearestText(diameterTexts, c, leader)
                Dim diameter As Double = If(diameterText Is Nothing, 0, PipeIdentify.ReadDiameter(diameterText.TextStr))
                riser.Diameter = If(diameter > 0, diameter, defaultDiameter)
                Dim numberText = NearestText(numberTexts, c, leader)
                If numberText IsNot Nothing Then riser.SerialNumber = numberText.TextStr.Trim()
            Next
            Return risers
        End Function

        ''' <summary>The segments of the label line that starts at the circle, with those joined to it end to end.</summary>
        Private Function LeaderChain(c As PointDouble, r As Double) As List(Of PointDouble())
            Dim chain As New List(Of PointDouble())
            If bzLineList Is Nothing Then Return chain
            Dim segments = bzLineList.Select(Function(l) SegmentEnds(l)).ToList()
            Dim first = segments.FirstOrDefault(Function(s) s.Any(Function(e) Func.ComponentMath.CalcDistance(e, c) <= r + SameTolerance))
            If first Is Nothing Then Return chain
            chain.Add(first)
            Dim grown As Boolean = True
            Do While grown
                grown = False
                For Each s In segments
                    If chain.Contains(s) Then Continue For
                    If chain.Any(Function(k) k.Any(Function(a) s.Any(Function(b) Func.ComponentMath.CalcDistance(a, b) <= SameTolerance))) Then
                        chain.Add(s)
                        grown = True
                    End If
                Next
            Loop
            Return chain
        End Function

        Private Function NearestText(texts As List(Of TextObjectBlock), c As PointDouble, leader As List(Of PointDouble())) As TextObjectBlock
            Dim best As TextObjectBlock = Nothing
            Dim bestDist As Double = size
            For Each t In texts
                Dim pt As New PointDouble(t.X, t.Y)
                Dim d = Func.ComponentMath.CalcDistance(pt, c)
                For Each s In leader
                    d = Math.Min(d, PipeIdentify.DistanceToSegment(pt, s(0), s(1)))
                Next
                If d <= bestDist Then bestDist = d : best = t
            Next
            Return best
        End Function

        Private Shared Function SegmentEnds(obj As GraphicsBlock) As PointDouble()
            Dim b As New PointDouble
            Dim e As New PointDouble
            obj.GetBegEndPoint(b, e)
            Return {b, e}
        End Function

        ''' <summary>The centre of the circle the arc lies on (the middle of its circle's box).</summary>
        Private Shared Function Center(obj As GraphicsBlock) As PointDouble
            Return New PointDouble((obj.DblMbr.XMin + obj.DblMbr.XMax) / 2, (obj.DblMbr.YMin + obj.DblMbr.YMax) / 2)
        End Function

        Private Shared Function Radius(obj As GraphicsBlock) As Double
            Return (obj.DblMbr.XMax - obj.DblMbr.XMin) / 2
        End Function
    End Class
End Namespace
