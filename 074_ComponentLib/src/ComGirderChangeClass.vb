' The beam recognition (梁识别) that 069 CADIntoLibIxreVik's beam and foundation-beam conversions (ComGirderClass,
' GirderChangleClass in LineGirder.vb) hand the drawing to, written from those callers and from what they read of its
' results; the tree lacks it (074's ComGirderClass is an older recognition on the CAD core's collections). A beam is a
' pair of parallel edge lines (or concentric arcs) of the outline layers, each edge joined across the gaps (columns,
' walls) no longer than the connect size; it is named by the label of the label layers ("KL1(2) 300x600") at the end of
' a leader that starts at the label, or lying along it near it. A label naming a beam starts with one of the marks
' given (KL, LL ...; any name when none are given); a name-only label ("KL1") takes the size of a sized label of the
' same name. Pairs no label names become beams of the default name when asked (their height unknown: 10).
' Chosen here: the distances and tolerances below (a label's search length 1000, width tolerance 2, widest pair 3000,
' parallel within half a degree (0.0087), touching within 50 or the text size, a label along its beam within 5 degrees,
' the unknown height 10 and a written height of 1 read as that).
Imports CadLib
Imports System.Text.RegularExpressions

''' <summary>What the conversion reads of a beam label besides the older fields.</summary>
Partial Public Structure Lbz
    ''' <summary>The spans of the label ("2" of "KL1(2)", "2A" ...), Nothing when it names none.</summary>
    Dim SpansStr As String
    ''' <summary>The elevation text written with the label ("-0.100", "梁顶标高 3.550"), Nothing when none.</summary>
    Dim offsetValue As String
    ''' <summary>Whether no label names the beam (its name is the default one).</summary>
    Dim NonName As Boolean
End Structure

Partial Public Structure Girder
    Implements RebarChange.Beam
    ''' <summary>The id of the beam element drawn for it (set by the conversion).</summary>
    Dim id As Integer
    ''' <summary>The number of the beam in the recognition, which beams resting on it name as their support.</summary>
    Dim groupId As Integer
    ''' <summary>The centre line where the drawing gives one (Nothing here: the conversion takes the edges').</summary>
    Dim CenterLine As GraphicsBlock
    ''' <summary>The columns, walls, footings and beams (TypeID 3) it rests on.</summary>
    Dim SupportList As List(Of RebarChange.SupportClass)
End Structure

Partial Public Structure ArcGirder
    Implements RebarChange.Beam
    Dim id As Integer
    Dim groupId As Integer
    Dim SupportList As List(Of RebarChange.SupportClass)
End Structure

Namespace Global.RebarChange
    ''' <summary>A recognised beam, straight (ComponentLib.Girder) or arc (ComponentLib.ArcGirder).</summary>
    Public Interface Beam
    End Interface

    ''' <summary>A support a beam may rest on: TypeID 0 footing or pedestal, 1 column, 2 wall, 3 beam (by groupId).</summary>
    Public Class SupportClass
        Public TypeID As Integer
        Public SupportID As Integer
        Public groupId As Integer
        Public name As String
        Public SupportGrap As GraphicsBlock
        Public CenterLine As GraphicsBlock
        Public pt As PointDouble
    End Class

    Partial Public Class PublicClass
        ''' <summary>One edge line of a beam.</summary>
        Public Structure GirderLineShape
            Dim Pt1 As PointDouble
            Dim pt2 As PointDouble
        End Structure
    End Class

    ''' <summary>What the recognition reads: the labels, leaders and outlines of the drawing and the supports of the plan.</summary>
    Public Class GirderRebarDataClass
        Public bzTextList As List(Of TextObjectBlock)
        Public bzLineList As List(Of GraphicsBlock)
        Public graphyObjList As List(Of GraphicsBlock)
        Public supportList As List(Of SupportClass)
        Public nameKeyDic As Dictionary(Of String, String())
        Public Sub New(ByVal bzTextList As List(Of TextObjectBlock), ByVal bzLineList As List(Of GraphicsBlock), ByVal graphyObjList As List(Of GraphicsBlock),
                       ByVal supportList As List(Of SupportClass), ByVal nameKeyDic As Dictionary(Of String, String()))
            Me.bzTextList = If(bzTextList, New List(Of TextObjectBlock))
            Me.bzLineList = If(bzLineList, New List(Of GraphicsBlock))
            Me.graphyObjList = If(graphyObjList, New List(Of GraphicsBlock))
            Me.supportList = If(supportList, New List(Of SupportClass))
            Me.nameKeyDic = nameKeyDic
        End Sub
    End Class

    Public Class ComGirderChangeClass
        ''' <summary>The beams found: sized (lineCol, arcCol) and with no size or no label (noLinecol, noArcCol).</summary>
        Public Class GirderRecognitionDataClass
            Public lineCol As New List(Of ComponentLib.Girder)
            Public noLinecol As New List(Of ComponentLib.Girder)
            Public arcCol As New List(Of ComponentLib.ArcGirder)
            Public noArcCol As New List(Of ComponentLib.ArcGirder)
        End Class

        ''' <summary>The beams of one name whose labels give it different sizes.</summary>
        Public Class GirderGroupClass
            Public Name As String
            Public GirderList As New List(Of ComponentLib.Girder)
        End Class

        ''' <summary>After ComGirder, the labels that name no beam: sized without a leader (lbztextList) and with one
        ''' (bncol), name-only without a leader (LbzNameList) and with one (onlynamebncol).</summary>
        Public lbztextList As New List(Of ComponentLib.Lbz)
        Public LbzNameList As New List(Of ComponentLib.Lbz)
        Public bncol As New List(Of ComponentLib.Lbz)
        Public onlynamebncol As New List(Of ComponentLib.Lbz)
        ''' <summary>After ComGirder, the names given different sizes, with their beams.</summary>
        Public m_GirderDataList As New List(Of GirderGroupClass)

        Private data As GirderRebarDataClass
        Private minWidth, maxWidth, connectSize As Double
        Private isChangeNoName As Boolean
        Private className As String
        Private defaultName As String

        ''' <summary>How far (mm) a label without a leader may lie from the beam it names.</summary>
        Private Const TextSearchLen As Double = 1000
        ''' <summary>How far (mm) the spacing of the edges may differ from the label's width.</summary>
        Private Const WidthTolerance As Double = 2

        Private Shared ReadOnly labelRegex As New Regex("^\s*([A-Za-z]+[A-Za-z0-9\-]*)\s*(\(\s*([0-9]+[AB]?)\s*\))?\s*((\d+)\s*[xX×\*]\s*(\d+))?")
        Private Shared ReadOnly elevationRegex As New Regex("^\s*[\(（]?\s*([\-+]?\d+\.\d+)\s*[\)）]?\s*$")

        Public Sub Init(ByVal data As GirderRebarDataClass, ByVal minWidth As Double, ByVal maxWidth As Double, ByVal connectSize As Double,
                        ByVal isChangeNoName As Boolean, ByVal className As String, ByVal defaultName As String)
            Me.data = data
            Me.minWidth = minWidth
            Me.maxWidth = maxWidth
            Me.connectSize = connectSize
            Me.isChangeNoName = isChangeNoName
            Me.className = className
            Me.defaultName = defaultName
        End Sub

        ''' <summary>An edge line: collinear segments joined across gaps up to the connect size, as one line from end to end.</summary>
        Private Class Edge
            Public a, b As PointDouble
            Public used As Boolean
        End Class

        ''' <summary>A candidate beam: two parallel edges, or two concentric arcs, and the label that names it.</summary>
        Private Class Pair
            Public e0, e1 As Edge
            Public arc0, arc1 As ArcBlock
            Public width As Double
            Public label As Label
            Public centre0, centre1 As PointDouble
            Public origin As PointDouble, radius, startAng, endAng As Double
            Public groupId As Integer
            Public ReadOnly Property IsArc As Boolean
                Get
                    Return arc0 IsNot Nothing
                End Get
            End Property
        End Class

        Private Class Label
            Public lbz As ComponentLib.Lbz
            Public text As TextObjectBlock
            Public anchor As PointDouble
            Public hasLeader As Boolean
        End Class

        Public Function ComGirder() As GirderRecognitionDataClass
            Dim result As New GirderRecognitionDataClass
            If data Is Nothing Then Return result
            Dim edges As List(Of Edge) = GetEdges()
            Dim pairs As List(Of Pair) = GetPairs(edges)
            pairs.AddRange(GetArcPairs())
            Dim labels As List(Of Label) = GetLabels()

            ' sized labels first, those with a leader before the others, then the name-only ones
            Dim ordered As List(Of Label) = labels.OrderBy(Function(l) If(l.lbz.isOnlyName, 2, 0) + If(l.hasLeader, 0, 1)).ToList()
            Dim claimed As New List(Of Pair)
            For Each lab As Label In ordered
                Dim width As Double = lab.lbz.width
                If lab.lbz.isOnlyName Then
                    Dim twin As Label = labels.FirstOrDefault(Function(l) Not l.lbz.isOnlyName AndAlso l.lbz.name = lab.lbz.name)
                    If twin IsNot Nothing Then
                        lab.lbz.width = twin.lbz.width
                        lab.lbz.higth = twin.lbz.higth
                        lab.lbz.widths = twin.lbz.widths
                        width = twin.lbz.width
                    End If
                End If
                Dim best As Pair = Nothing
                Dim bestDist As Double = Double.MaxValue
                For Each p As Pair In pairs
                    If width > 0 Then
                        If Math.Abs(p.width - width) > WidthTolerance Then Continue For
                    ElseIf p.width < minWidth OrElse p.width > maxWidth Then
                        Continue For
                    End If
                    Dim d As Double = Distance(p, lab.anchor)
                    If lab.hasLeader Then
                        If d > Math.Max(lab.text.TextSize, 50) Then Continue For
                    Else
                        If d > TextSearchLen OrElse Not IsAlong(p, lab) Then Continue For
                    End If
                    If d < bestDist Then
                        best = p
                        bestDist = d
                    End If
                Next
                If best Is Nothing Then
                    UnusedList(lab).Add(lab.lbz)
                    Continue For
                End If
                If best.label Is Nothing Then
                    If IsEdgeUsed(best) Then
                        UnusedList(lab).Add(lab.lbz)
                        Continue For
                    End If
                    best.label = lab
                    ClaimEdges(best, True)
                    claimed.Add(best)
                ElseIf best.label.lbz.name <> lab.lbz.name Then
                    ' another beam's label: this one names nothing
                    UnusedList(lab).Add(lab.lbz)
                End If
            Next

            If isChangeNoName Then
                For Each p As Pair In pairs.OrderBy(Function(x) x.width)
                    If p.label IsNot Nothing OrElse IsEdgeUsed(p) Then Continue For
                    If p.width < minWidth OrElse p.width > maxWidth Then Continue For
                    Dim lbz As New ComponentLib.Lbz
                    lbz.name = If(String.IsNullOrEmpty(defaultName), className, defaultName)
                    lbz.classname = className
                    lbz.width = CInt(Math.Round(p.width))
                    lbz.higth = 10
                    lbz.NonName = True
                    p.label = New Label With {.lbz = lbz}
                    ClaimEdges(p, True)
                    claimed.Add(p)
                Next
            End If

            Dim groupId As Integer = 0
            For Each p As Pair In claimed
                groupId += 1
                p.groupId = groupId
            Next
            For Each p As Pair In claimed
                Dim supports As List(Of SupportClass) = GetSupports(p, claimed)
                Dim sized As Boolean = p.label.lbz.higth > 0 AndAlso p.label.lbz.higth <> 10 AndAlso Not p.label.lbz.NonName
                If p.IsArc Then
                    Dim g As New ComponentLib.ArcGirder
                    g.lbz = p.label.lbz
                    g.originpt = p.origin
                    g.radius = p.radius
                    g.startang = p.startAng
                    g.endAng = p.endAng
                    g.bn = True
                    g.groupId = p.groupId
                    g.SupportList = supports
                    If sized Then result.arcCol.Add(g) Else result.noArcCol.Add(g)
                Else
                    Dim g As New ComponentLib.Girder
                    g.lbz = p.label.lbz
                    g.llist0 = New ArrayList From {New PublicClass.GirderLineShape With {.Pt1 = p.e0.a, .pt2 = p.e0.b}}
                    g.llist1 = New ArrayList From {New PublicClass.GirderLineShape With {.Pt1 = p.e1.a, .pt2 = p.e1.b}}
                    g.bn = True
                    g.groupId = p.groupId
                    g.SupportList = supports
                    If sized Then result.lineCol.Add(g) Else result.noLinecol.Add(g)
                End If
            Next

            ' a name that its labels give different sizes
            For Each grp In result.lineCol.GroupBy(Function(g) g.lbz.name)
                If grp.Select(Function(g) g.lbz.width & "x" & g.lbz.higth).Distinct().Count() > 1 Then
                    Dim item As New GirderGroupClass With {.Name = grp.Key}
                    item.GirderList.AddRange(grp)
                    m_GirderDataList.Add(item)
                End If
            Next
            Return result
        End Function

        Private Function UnusedList(ByVal lab As Label) As List(Of ComponentLib.Lbz)
            If lab.lbz.isOnlyName Then Return If(lab.hasLeader, onlynamebncol, LbzNameList)
            Return If(lab.hasLeader, bncol, lbztextList)
        End Function

        Private Shared Function IsEdgeUsed(ByVal p As Pair) As Boolean
            If p.IsArc Then Return False
            Return p.e0.used OrElse p.e1.used
        End Function

        Private Shared Sub ClaimEdges(ByVal p As Pair, ByVal used As Boolean)
            If p.IsArc Then Exit Sub
            p.e0.used = used
            p.e1.used = used
        End Sub

#Region "edges and pairs"
        ''' <summary>The straight segments of the outline layers joined into edge lines.</summary>
        Private Function GetEdges() As List(Of Edge)
            Dim segs As New List(Of Edge)
            For Each gr As GraphicsBlock In data.graphyObjList
                If Not TypeOf gr Is PolyLineBlock Then Continue For
                Dim ps() As PointDouble = CType(gr, PolyLineBlock).ps
                If ps Is Nothing Then Continue For
                For i As Integer = 0 To ps.Length - 2
                    If ComponentMath.CalcDistance(ps(i), ps(i + 1)) > 1 Then segs.Add(New Edge With {.a = ps(i), .b = ps(i + 1)})
                Next
            Next
            ' join collinear segments whose gap is at most the connect size, until none joins
            Dim joined As Boolean = True
            While joined
                joined = False
                For i As Integer = 0 To segs.Count - 1
                    For j As Integer = i + 1 To segs.Count - 1
                        If Not IsCollinear(segs(i), segs(j)) Then Continue For
                        Dim ux As Double, uy As Double
                        UnitDir(segs(i), ux, uy)
                        Dim o As PointDouble = segs(i).a
                        Dim ts As Double() = {Proj(o, segs(i).a, ux, uy), Proj(o, segs(i).b, ux, uy), Proj(o, segs(j).a, ux, uy), Proj(o, segs(j).b, ux, uy)}
                        Dim gap As Double = Math.Max(Math.Min(ts(2), ts(3)) - Math.Max(ts(0), ts(1)), Math.Min(ts(0), ts(1)) - Math.Max(ts(2), ts(3)))
                        If gap > connectSize Then Continue For
                        Dim tMin As Double = ts.Min(), tMax As Double = ts.Max()
                        segs(i) = New Edge With {.a = New PointDouble(o.X + ux * tMin, o.Y + uy * tMin), .b = New PointDouble(o.X + ux * tMax, o.Y + uy * tMax)}
                        segs.RemoveAt(j)
                        joined = True
                        Exit For
                    Next
                    If joined Then Exit For
                Next
            End While
            Return segs
        End Function

        ''' <summary>Pairs of parallel edges that face each other over a stretch, at most the largest width apart.</summary>
        Private Function GetPairs(ByVal edges As List(Of Edge)) As List(Of Pair)
            Dim pairs As New List(Of Pair)
            Dim widest As Double = Math.Max(maxWidth, 3000)
            For i As Integer = 0 To edges.Count - 1
                For j As Integer = i + 1 To edges.Count - 1
                    Dim ux As Double, uy As Double
                    UnitDir(edges(i), ux, uy)
                    Dim vx As Double, vy As Double
                    UnitDir(edges(j), vx, vy)
                    If Math.Abs(ux * vy - uy * vx) > 0.0087 Then Continue For ' more than half a degree apart
                    Dim o As PointDouble = edges(i).a
                    Dim d As Double = Math.Abs((edges(j).a.X - o.X) * uy - (edges(j).a.Y - o.Y) * ux)
                    If d < 1 OrElse d > widest Then Continue For
                    Dim t0 As Double = Proj(o, edges(i).a, ux, uy), t1 As Double = Proj(o, edges(i).b, ux, uy)
                    Dim t2 As Double = Proj(o, edges(j).a, ux, uy), t3 As Double = Proj(o, edges(j).b, ux, uy)
                    Dim lo As Double = Math.Max(Math.Min(t0, t1), Math.Min(t2, t3))
                    Dim hi As Double = Math.Min(Math.Max(t0, t1), Math.Max(t2, t3))
                    If hi - lo <= 0 Then Continue For
                    ' the centre line over the stretch the two edges share
                    Dim nx As Double = -uy, ny As Double = ux
                    Dim side As Double = (edges(j).a.X - o.X) * nx + (edges(j).a.Y - o.Y) * ny
                    Dim half As Double = side / 2
                    pairs.Add(New Pair With {.e0 = edges(i), .e1 = edges(j), .width = d,
                              .centre0 = New PointDouble(o.X + ux * lo + nx * half, o.Y + uy * lo + ny * half),
                              .centre1 = New PointDouble(o.X + ux * hi + nx * half, o.Y + uy * hi + ny * half)})
                Next
            Next
            Return pairs
        End Function

        ''' <summary>Pairs of concentric arcs whose radii differ by at most the largest width, over the angles they share.</summary>
        Private Function GetArcPairs() As List(Of Pair)
            Dim arcs As List(Of ArcBlock) = data.graphyObjList.OfType(Of ArcBlock)().ToList()
            Dim pairs As New List(Of Pair)
            For i As Integer = 0 To arcs.Count - 1
                For j As Integer = i + 1 To arcs.Count - 1
                    Dim c0 As PointDouble = ComponentMath.GetOriginPtByMbr(arcs(i).DblMbr), c1 As PointDouble = ComponentMath.GetOriginPtByMbr(arcs(j).DblMbr)
                    If ComponentMath.CalcDistance(c0, c1) > 1 Then Continue For
                    Dim r0 As Double = (arcs(i).DblMbr.XMax - arcs(i).DblMbr.XMin) / 2, r1 As Double = (arcs(j).DblMbr.XMax - arcs(j).DblMbr.XMin) / 2
                    Dim w As Double = Math.Abs(r0 - r1)
                    If w < 1 OrElse w > Math.Max(maxWidth, 3000) Then Continue For
                    ' an ArcBlock keeps its angles mirrored (LayerObjectClass.ConstructGraphy): it runs from 360 - EndAng to
                    ' 360 - StartAng
                    Dim s As Double = Math.Max(360 - arcs(i).EndAng, 360 - arcs(j).EndAng), e As Double = Math.Min(360 - arcs(i).StartAng, 360 - arcs(j).StartAng)
                    If e <= s Then Continue For
                    pairs.Add(New Pair With {.arc0 = arcs(i), .arc1 = arcs(j), .width = w, .origin = c0, .radius = (r0 + r1) / 2, .startAng = s, .endAng = e})
                Next
            Next
            Return pairs
        End Function

        ''' <summary>How far the point lies from the beam's strip (0 on it).</summary>
        Private Shared Function Distance(ByVal p As Pair, ByVal pt As PointDouble) As Double
            If p.IsArc Then
                Dim ang As Double = Math.Atan2(pt.Y - p.origin.Y, pt.X - p.origin.X) * 180 / Math.PI
                While ang < p.startAng : ang += 360 : End While
                While ang > p.startAng + 360 : ang -= 360 : End While
                If ang > p.endAng Then Return Double.MaxValue
                Return Math.Max(0, Math.Abs(ComponentMath.CalcDistance(pt, p.origin) - p.radius) - p.width / 2)
            End If
            Return Math.Max(0, Global.ComponentLib.CADComponentMath.PointToSegment(pt, p.centre0, p.centre1) - p.width / 2)
        End Function

        ''' <summary>Whether the label runs along the beam (straight beams: its angle within 5 degrees of the beam's).</summary>
        Private Shared Function IsAlong(ByVal p As Pair, ByVal lab As Label) As Boolean
            If p.IsArc Then Return True
            Dim beamAng As Double = Math.Atan2(p.centre1.Y - p.centre0.Y, p.centre1.X - p.centre0.X) * 180 / Math.PI
            Dim diff As Double = Math.Abs(((lab.text.Angle - beamAng) Mod 180 + 180) Mod 180)
            Return diff < 5 OrElse diff > 175
        End Function

        ''' <summary>The supports the beam's centre line runs into (its ends or its gaps), and the beams its ends rest on.</summary>
        Private Function GetSupports(ByVal p As Pair, ByVal beams As List(Of Pair)) As List(Of SupportClass)
            Dim list As New List(Of SupportClass)
            Dim s As PointDouble, e As PointDouble
            If p.IsArc Then
                s = New PointDouble(p.origin.X + p.radius * Math.Cos(p.startAng * Math.PI / 180), p.origin.Y + p.radius * Math.Sin(p.startAng * Math.PI / 180))
                e = New PointDouble(p.origin.X + p.radius * Math.Cos(p.endAng * Math.PI / 180), p.origin.Y + p.radius * Math.Sin(p.endAng * Math.PI / 180))
            Else
                s = p.centre0 : e = p.centre1
            End If
            For Each sup As SupportClass In data.supportList
                If sup.SupportGrap Is Nothing Then Continue For
                Dim box As MBRDoubleVar = sup.SupportGrap.DblMbr
                Dim hit As Boolean
                If p.IsArc Then
                    hit = PoleChangeClass.BoxDistance(box, s) <= 50 OrElse PoleChangeClass.BoxDistance(box, e) <= 50
                Else
                    hit = SegBoxTouch(s, e, box, 50)
                End If
                If hit Then list.Add(sup)
            Next
            For Each other As Pair In beams
                If other Is p Then Continue For
                If Distance(other, s) <= 50 OrElse Distance(other, e) <= 50 Then
                    list.Add(New SupportClass With {.TypeID = 3, .groupId = other.groupId, .name = other.label.lbz.name})
                End If
            Next
            Return list
        End Function
#End Region

#Region "labels"
        Private Function GetLabels() As List(Of Label)
            Dim marks As New Dictionary(Of String, String)
            If data.nameKeyDic IsNot Nothing Then
                For Each kv In data.nameKeyDic
                    If kv.Value Is Nothing Then Continue For
                    For Each m As String In kv.Value
                        Dim k As String = If(m, "").Trim().ToUpper()
                        If k <> "" AndAlso Not marks.ContainsKey(k) Then marks.Add(k, kv.Key)
                    Next
                Next
            End If
            Dim labels As New List(Of Label)
            Dim elevations As New List(Of TextObjectBlock)
            Dim id As Integer = 0
            For Each text As TextObjectBlock In data.bzTextList
                If String.IsNullOrWhiteSpace(text.TextStr) Then Continue For
                If elevationRegex.IsMatch(text.TextStr) OrElse text.TextStr.Contains("标高") Then
                    elevations.Add(text)
                    Continue For
                End If
                Dim m As Match = labelRegex.Match(text.TextStr)
                If Not m.Success Then Continue For
                Dim name As String = m.Groups(1).Value
                Dim kind As String = className
                If marks.Count > 0 Then
                    ' the longest mark the name starts with gives its kind (L1 次梁, KL1 框架梁)
                    Dim mark As String = marks.Keys.Where(Function(k) name.ToUpper().StartsWith(k)).OrderByDescending(Function(k) k.Length).FirstOrDefault()
                    If mark Is Nothing Then Continue For
                    ' the mark must be followed by the number
                    If name.Length > mark.Length AndAlso Not Char.IsDigit(name(mark.Length)) Then Continue For
                    kind = marks(mark)
                End If
                id += 1
                Dim lbz As New ComponentLib.Lbz
                lbz.id = id
                lbz.name = name
                lbz.classname = kind
                If m.Groups(3).Success Then lbz.SpansStr = m.Groups(3).Value
                If m.Groups(4).Success Then
                    lbz.width = CInt(m.Groups(5).Value)
                    lbz.higth = CInt(m.Groups(6).Value)
                    ' a height of 1 stands for the unknown height
                    If lbz.higth = 1 Then lbz.higth = 10
                    ReDim lbz.widths(0) : lbz.widths(0) = lbz.width
                    ReDim lbz.higths(0) : lbz.higths(0) = lbz.higth
                Else
                    lbz.isOnlyName = True
                End If
                Dim comtext As New ComponentLib.ComText
                comtext.str = text.TextStr
                comtext.angle = text.Angle
                comtext.pt = New PointDouble(text.X, text.Y)
                comtext.mbrpt = PoleChangeClass.TextMiddle(text)
                comtext.textObj = text
                lbz.comtext = comtext
                Dim lab As New Label With {.lbz = lbz, .text = text, .anchor = PoleChangeClass.TextMiddle(text)}
                Dim leaderEnd As PointDouble
                If FindLeader(text, leaderEnd) Then
                    lab.anchor = leaderEnd
                    lab.hasLeader = True
                End If
                labels.Add(lab)
            Next
            ' an elevation written within two text heights of a sized label is the beam's
            For Each ev As TextObjectBlock In elevations
                Dim near As Label = labels.Where(Function(l) Not l.lbz.isOnlyName).
                    OrderBy(Function(l) PoleChangeClass.BoxDistance(l.text.DblMbr, PoleChangeClass.TextMiddle(ev))).FirstOrDefault()
                If near Is Nothing OrElse PoleChangeClass.BoxDistance(near.text.DblMbr, PoleChangeClass.TextMiddle(ev)) > 2 * Math.Max(ev.TextSize, near.text.TextSize) Then Continue For
                Dim m As Match = elevationRegex.Match(ev.TextStr)
                near.lbz.offsetValue = If(m.Success, m.Groups(1).Value, ev.TextStr.Trim())
            Next
            Return labels
        End Function

        ''' <summary>A leader of the label layers with an end at the label: its other end.</summary>
        Private Function FindLeader(ByVal text As TextObjectBlock, ByRef other As PointDouble) As Boolean
            For Each gr As GraphicsBlock In data.bzLineList
                If Not TypeOf gr Is PolyLineBlock Then Continue For
                Dim ps() As PointDouble = CType(gr, PolyLineBlock).ps
                If ps Is Nothing OrElse ps.Length < 2 Then Continue For
                Dim tol As Double = Math.Max(text.TextSize, 50)
                If PoleChangeClass.TextDistance(text, ps(0)) <= tol Then
                    other = ps(ps.Length - 1)
                    Return True
                ElseIf PoleChangeClass.TextDistance(text, ps(ps.Length - 1)) <= tol Then
                    other = ps(0)
                    Return True
                End If
            Next
            Return False
        End Function
#End Region

#Region "geometry"

        ''' <summary>Whether the segment passes within tol of the box.</summary>
        Private Shared Function SegBoxTouch(ByVal s As PointDouble, ByVal e As PointDouble, ByVal box As MBRDoubleVar, ByVal tol As Double) As Boolean
            If box Is Nothing Then Return False
            Dim n As Integer = CInt(Math.Max(1, Math.Ceiling(ComponentMath.CalcDistance(s, e) / Math.Max(tol, 1))))
            For i As Integer = 0 To n
                Dim pt As New PointDouble(s.X + (e.X - s.X) * i / n, s.Y + (e.Y - s.Y) * i / n)
                If PoleChangeClass.BoxDistance(box, pt) <= tol Then Return True
            Next
            Return False
        End Function

        Private Shared Sub UnitDir(ByVal e As Edge, ByRef ux As Double, ByRef uy As Double)
            Dim len As Double = ComponentMath.CalcDistance(e.a, e.b)
            ux = (e.b.X - e.a.X) / len
            uy = (e.b.Y - e.a.Y) / len
        End Sub

        Private Shared Function Proj(ByVal o As PointDouble, ByVal p As PointDouble, ByVal ux As Double, ByVal uy As Double) As Double
            Return (p.X - o.X) * ux + (p.Y - o.Y) * uy
        End Function

        ''' <summary>Whether the two segments lie on one line (parallel within half a degree, within 1 of each other's line).</summary>
        Private Shared Function IsCollinear(ByVal e0 As Edge, ByVal e1 As Edge) As Boolean
            Dim ux As Double, uy As Double, vx As Double, vy As Double
            UnitDir(e0, ux, uy)
            UnitDir(e1, vx, vy)
            If Math.Abs(ux * vy - uy * vx) > 0.0087 Then Return False
            Return Global.ComponentLib.CADComponentMath.IsOnTheSameLine(e0.a, e0.b, e1.a, e1.b, 1, Global.ComponentLib.CADComponentMath.OnTheSameLineType.ZhiXian)
        End Function
#End Region
    End Class
End Namespace
