' The sprinkler recognition of the MEP conversion library (RebarChange.SprayIdentify) with the danger-level table rows
' (DangerousLevel) and the marked system start points (SystemStarPointClass) that 069's sprinkler conversion
' (SprayChangeFrm, SprayPreviewFrm, ConfigurationForm) names; the tree lacks the library. Written from those callers,
' with the members they use. It stands beside AZFMDataClass and PipeIdentify (AZFMDataClass.vb), whose records it fills.
Imports CadLib

Namespace Global.RebarChange
    ''' <summary>One row of a danger-level table: the pipe diameter (mm) and how many sprinklers a pipe of it may feed
    ''' ("-" where the level gives none). ConfigurationForm binds its grid to these properties.</summary>
    Public Class DangerousLevel
        Public Property Number As Integer
        Public Property Diameter As String
        Public Property SprayerNumber As String

        Public Sub New(number As Integer, diameter As String, sprayerNumber As String)
            Me.Number = number
            Me.Diameter = diameter
            Me.SprayerNumber = sprayerNumber
        End Sub
    End Class

    ''' <summary>A system start point marked in the plan: the id of its marker group, its name (系统起始点1 ...) and the
    ''' point (mm).</summary>
    Public Class SystemStarPointClass
        Public Id As Integer
        Public Name As String
        Public Point As PointDouble

        Public Sub New(id As Integer, name As String, point As PointDouble)
            Me.Id = id
            Me.Name = name
            Me.Point = point
        End Sub
    End Class

    ''' <summary>
    ''' Sprinkler recognition (喷淋转化): the circles of the sprinkler layers no wider than the CAD sprinkler diameter are
    ''' the sprinklers (the extraction gives a circle as two halves: one sprinkler); each goes to the pipe line nearest
    ''' to it within maxLen (连通最大距离), which is split at the sprinkler, a short branch joining a sprinkler that stands
    ''' off the line. The lines are split too where a line's end meets another line between its ends, so that the pipes
    ''' meet end to end. Sizing: by the labels (as 水平管转化, PipeIdentify; unlabelled lines take the default diameter),
    ''' or, in derivation (推导识别), from each system start point along the joined lines: each pipe takes the smallest
    ''' diameter of the danger-level table that may feed the sprinklers behind it (上下喷 counts two a point unless counted
    ''' as one), and the start point's name as its system. Chosen here: maxLen as the reach of a sprinkler and of a start
    ''' point, a table row with no count ("-") feeding none, and the default diameter for the lines no start point reaches.
    ''' </summary>
    Public Class SprayIdentify
        Public pipeDatas As List(Of AZFMDataClass)
        ''' <summary>The sprinklers, each with parentId the id of the pipe whose end it stands at.</summary>
        Public NozzleDatas As New List(Of AZFMDataClass)
        Private bzTextList As List(Of TextObjectBlock)
        Private bzLineList As List(Of GraphicsBlock)
        Private nozzleList As List(Of GraphicsBlock)
        Private maxLen As Double
        Private pipeDiameter As Double
        Private nozzleDiameter As Double
        Private sprayDirection As String
        Private isOne As Boolean
        Private derivation As Boolean
        Private levels As List(Of DangerousLevel)
        Private starPoints As List(Of SystemStarPointClass)
        ''' <summary>Points closer than this (mm) are one point (a value chosen here).</summary>
        Private Const JoinTolerance As Double = 5

        Public Sub Init(pipeDatas As List(Of AZFMDataClass), bzTextList As List(Of TextObjectBlock), bzLineList As List(Of GraphicsBlock),
                        nozzleList As List(Of GraphicsBlock), maxLen As Double, pipeDiameter As Double, verDiameter As Double,
                        nozzleDiameter As Double, sprayDirection As String, isOne As Boolean, derivation As Boolean,
                        levels As List(Of DangerousLevel), starPoints As List(Of SystemStarPointClass))
            ' verDiameter sizes the risers to the sprinklers, which SprayPreviewFrm draws itself
            Me.pipeDatas = If(pipeDatas, New List(Of AZFMDataClass))
            Me.bzTextList = If(bzTextList, New List(Of TextObjectBlock))
            Me.bzLineList = If(bzLineList, New List(Of GraphicsBlock))
            Me.nozzleList = If(nozzleList, New List(Of GraphicsBlock))
            Me.maxLen = maxLen
            Me.pipeDiameter = pipeDiameter
            Me.nozzleDiameter = nozzleDiameter
            Me.sprayDirection = sprayDirection
            Me.isOne = isOne
            Me.derivation = derivation
            Me.levels = levels
            Me.starPoints = starPoints
        End Sub

        Public Sub ComPipeIdentify()
            ' the lines are split where another line's end meets them
            Dim pipes As New List(Of AZFMDataClass)
            For Each pipe In pipeDatas
                pipes.AddRange(SplitAt(pipe, pipeDatas.Where(Function(p) p IsNot pipe AndAlso IsLine(p.Obj1)).SelectMany(Function(p) Ends(p.Obj1))))
            Next

            ' the sprinklers: the circles (halves joined) no wider than the CAD sprinkler diameter
            Dim nozzles As New List(Of AZFMDataClass)
            For Each arc In nozzleList.OfType(Of ArcBlock)()
                Dim c = Center(arc)
                If Radius(arc) * 2 > nozzleDiameter Then Continue For
                If nozzles.Any(Function(n) Func.ComponentMath.CalcDistance(Center(n.Obj1), c) <= JoinTolerance) Then Continue For
                nozzles.Add(New AZFMDataClass(arc, "", Drawing.Color.Empty))
            Next

            ' each sprinkler to the nearest line within maxLen, the line split at the sprinkler's foot
            Dim feet As New Dictionary(Of AZFMDataClass, PointDouble)
            For Each nozzle In nozzles
                Dim c = Center(nozzle.Obj1)
                Dim best As AZFMDataClass = Nothing
                Dim bestDist As Double = maxLen
                For Each pipe In pipes.Where(Function(p) IsLine(p.Obj1))
                    Dim pts = Ends(pipe.Obj1)
                    Dim d = PipeIdentify.DistanceToSegment(c, pts(0), pts(1))
                    If d <= bestDist Then bestDist = d : best = pipe
                Next
                If best Is Nothing Then Continue For
                Dim footPt = Foot(c, Ends(best.Obj1))
                feet(nozzle) = footPt
                pipes.Remove(best)
                pipes.AddRange(SplitAt(best, {footPt}))
                If bestDist > JoinTolerance Then
                    ' a sprinkler off the line: a branch from the line to it
                    pipes.Add(New AZFMDataClass(GraphicsMathLib.LayerObjectClass.ConstructGraphy(footPt, c), best.LayerName, best.LayerColor))
                End If
            Next

            For i As Integer = 0 To pipes.Count - 1
                pipes(i).id = i + 1
            Next
            For Each nozzle In feet.Keys
                Dim c = Center(nozzle.Obj1)
                Dim parent = pipes.Where(Function(p) IsLine(p.Obj1)).FirstOrDefault(Function(p) Ends(p.Obj1).Any(Function(e) Func.ComponentMath.CalcDistance(e, c) <= JoinTolerance))
                If parent Is Nothing Then Continue For
                nozzle.parentId = parent.id
                nozzle.LayerName = parent.LayerName
                nozzle.LayerColor = parent.LayerColor
                NozzleDatas.Add(nozzle)
            Next

            pipeDatas = pipes
            If derivation Then
                Derive()
            Else
                Dim labels As New PipeIdentify()
                labels.Init(pipeDatas, bzTextList, bzLineList, Nothing, maxLen, pipeDiameter)
                labels.ComPipeIdentify()
            End If
        End Sub

        ''' <summary>Sizes the pipes from the start points by the sprinklers behind each (see the class).</summary>
        Private Sub Derive()
            Dim lines = pipeDatas.Where(Function(p) IsLine(p.Obj1)).ToList()
            Dim weight As Integer = If(sprayDirection = "上下喷" AndAlso Not isOne, 2, 1)
            Dim reached As New HashSet(Of AZFMDataClass)
            Dim counted As New HashSet(Of AZFMDataClass)
            If starPoints IsNot Nothing Then
                For Each star In starPoints
                    ' the free end nearest the start point, within maxLen, begins the system
                    Dim first As AZFMDataClass = Nothing
                    Dim firstEnd As PointDouble = Nothing
                    Dim bestDist As Double = maxLen
                    For Each pipe In lines.Where(Function(p) Not reached.Contains(p))
                        For Each e In Ends(pipe.Obj1)
                            Dim d = Func.ComponentMath.CalcDistance(e, star.Point)
                            If d <= bestDist Then bestDist = d : first = pipe : firstEnd = e
                        Next
                    Next
                    If first Is Nothing Then Continue For
                    reached.Add(first)
                    Count(first, firstEnd, lines, reached, counted, weight, star.Name)
                Next
            End If
            For Each pipe In pipeDatas.Where(Function(p) Not reached.Contains(p))
                pipe.Diameter = pipeDiameter
            Next
        End Sub

        ''' <summary>Walks on from the pipe's end away from fromPt; sizes it by the sprinklers behind it (at its far end and on the
        ''' pipes beyond) and gives that count.</summary>
        Private Function Count(pipe As AZFMDataClass, fromPt As PointDouble, lines As List(Of AZFMDataClass), reached As HashSet(Of AZFMDataClass),
                               counted As HashSet(Of AZFMDataClass), weight As Integer, system As String) As Integer
            Dim pts = Ends(pipe.Obj1)
            Dim farEnd = If(Func.ComponentMath.CalcDistance(pts(0), fromPt) <= JoinTolerance, pts(1), pts(0))
            ' the sprinklers at its far end, each counted once
            Dim here = NozzleDatas.Where(Function(z) Not counted.Contains(z) AndAlso Func.ComponentMath.CalcDistance(Center(z.Obj1), farEnd) <= JoinTolerance).ToList()
            counted.UnionWith(here)
            Dim n As Integer = here.Count * weight
            For Each nextPipe In lines.Where(Function(p) Not reached.Contains(p) AndAlso Ends(p.Obj1).Any(Function(e) Func.ComponentMath.CalcDistance(e, farEnd) <= JoinTolerance)).ToList()
                If reached.Contains(nextPipe) Then Continue For
                reached.Add(nextPipe)
                n += Count(nextPipe, farEnd, lines, reached, counted, weight, system)
            Next
            pipe.PipeSystem = system
            pipe.Diameter = DiameterFor(n)
            Return n
        End Function

        ''' <summary>The smallest diameter of the table that may feed n sprinklers; the largest where none may.</summary>
        Private Function DiameterFor(n As Integer) As Double
            If levels Is Nothing OrElse levels.Count = 0 Then Return pipeDiameter
            Dim rows = levels.OrderBy(Function(l) l.Number).ToList()
            For Each row In rows
                Dim most As Integer
                If Integer.TryParse(row.SprayerNumber, most) AndAlso n <= most Then Return Val(row.Diameter)
            Next
            Return Val(rows.Last().Diameter)
        End Function

        ''' <summary>The pipe cut at the points that lie on it between its ends (lines only; another graphic stays whole).</summary>
        Private Shared Function SplitAt(pipe As AZFMDataClass, points As IEnumerable(Of PointDouble)) As List(Of AZFMDataClass)
            If Not IsLine(pipe.Obj1) Then Return New List(Of AZFMDataClass) From {pipe}
            Dim pts = Ends(pipe.Obj1)
            Dim len = Func.ComponentMath.CalcDistance(pts(0), pts(1))
            Dim cuts As New List(Of Double)
            For Each pt In points
                If PipeIdentify.DistanceToSegment(pt, pts(0), pts(1)) > JoinTolerance Then Continue For
                Dim t = ((pt.X - pts(0).X) * (pts(1).X - pts(0).X) + (pt.Y - pts(0).Y) * (pts(1).Y - pts(0).Y)) / (len * len)
                If t * len <= JoinTolerance OrElse (1 - t) * len <= JoinTolerance Then Continue For
                If cuts.Any(Function(k) Math.Abs(k - t) * len <= JoinTolerance) Then Continue For
                cuts.Add(t)
            Next
            If cuts.Count = 0 Then Return New List(Of AZFMDataClass) From {pipe}
            cuts.Sort()
            cuts.Insert(0, 0)
            cuts.Add(1)
            Dim pieces As New List(Of AZFMDataClass)
            For i As Integer = 1 To cuts.Count - 1
                Dim a As New PointDouble(pts(0).X + cuts(i - 1) * (pts(1).X - pts(0).X), pts(0).Y + cuts(i - 1) * (pts(1).Y - pts(0).Y))
                Dim b As New PointDouble(pts(0).X + cuts(i) * (pts(1).X - pts(0).X), pts(0).Y + cuts(i) * (pts(1).Y - pts(0).Y))
                pieces.Add(New AZFMDataClass(GraphicsMathLib.LayerObjectClass.ConstructGraphy(a, b), pipe.LayerName, pipe.LayerColor))
            Next
            Return pieces
        End Function

        Private Shared Function Foot(pt As PointDouble, seg As PointDouble()) As PointDouble
            Dim dx = seg(1).X - seg(0).X, dy = seg(1).Y - seg(0).Y
            Dim t = Math.Max(0, Math.Min(1, ((pt.X - seg(0).X) * dx + (pt.Y - seg(0).Y) * dy) / (dx * dx + dy * dy)))
            Return New PointDouble(seg(0).X + t * dx, seg(0).Y + t * dy)
        End Function

        Private Shared Function IsLine(obj As GraphicsBlock) As Boolean
            Return TypeOf obj Is PolyLineBlock AndAlso CType(obj, PolyLineBlock).ps IsNot Nothing AndAlso CType(obj, PolyLineBlock).ps.Length >= 2
        End Function

        Private Shared Function Ends(obj As GraphicsBlock) As PointDouble()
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
