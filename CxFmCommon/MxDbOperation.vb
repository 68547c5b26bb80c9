Imports MxDrawXLib

''' <summary>
''' A text of a drawing: its string, its layer, the centre of its box and the box's width and height (drawing
''' units, millimetres), and its angle in degrees counter-clockwise.
''' </summary>
Public Class MBText
    Public [Text] As String = ""
    Public Layer As String
    Public PointX As Double
    Public PointY As Double
    Public Width As Double = 0
    Public Height As Double = 0
    Public Angle As Double = 0
End Class

''' <summary>
''' A hatch of a drawing: its fill style (how nested loops are filled), layer, pattern name and the edges of
''' its boundary loops, one line or arc each.
''' </summary>
Public Class MBHatch
    Public HatchStyle As Integer
    Public Layer As String
    Public PatternName As String
    Public Curves As List(Of MxDrawCurve)
End Class

''' <summary>
''' Reads the texts and hatches of a drawing file (the drawing control's database) by layer: those of model
''' space and, exploded, those inside the blocks it inserts (nested blocks too) and inside multiline texts.
''' </summary>
Public Class MxDbOperation
    ''' <summary>
    ''' The texts of the drawing by layer name (single-line texts, the lines of multiline texts, attribute
    ''' definitions by their tag); empty and blank texts are left out. Empty when the file can't be read.
    ''' </summary>
    Public Shared Function GetAllTextByPath(ByVal path As String) As Dictionary(Of String, List(Of MBText))
        Dim result As New Dictionary(Of String, List(Of MBText))
        For Each ent As MxDrawEntity In GetAllEntities(path)
            AddTexts(ent, Nothing, result)
        Next
        Return result
    End Function

    ''' <summary>The hatches of the drawing by layer name. Empty when the file can't be read.</summary>
    Public Shared Function GetAllHATCHByPath(ByVal path As String) As Dictionary(Of String, List(Of MBHatch))
        Dim result As New Dictionary(Of String, List(Of MBHatch))
        For Each ent As MxDrawEntity In GetAllEntities(path)
            AddHatches(ent, result)
        Next
        Return result
    End Function

    ''' <summary>The entities of the file's model space, in the drawing's order.</summary>
    Private Shared Function GetAllEntities(ByVal path As String) As List(Of MxDrawEntity)
        Dim list As New List(Of MxDrawEntity)
        Dim db As New MxDrawDatabase()
        If Not db.ReadDwgFile(path, "") Then Return list
        Dim iterator As MxDrawBlockTableRecordIterator = db.CurrentSpace.NewIterator()
        iterator.Start(True, True)
        Do While Not iterator.Done()
            list.Add(iterator.GetEntity())
            iterator.Step(True, True)
        Loop
        Return list
    End Function

    ''' <summary>The entity's parts (a block's entities as the insert places them, a multiline text's lines), or Nothing.</summary>
    Private Shared Function Explode(ByVal ent As MxDrawEntity) As List(Of MxDrawEntity)
        Dim parts As MxDrawResbuf = ent.GetProp("ExplodeEx")
        If parts Is Nothing Then Return Nothing
        Dim list As New List(Of MxDrawEntity)
        For i As Integer = 0 To parts.Count - 1
            Dim part As MxDrawEntity = TryCast(parts.AtObject(i), MxDrawEntity)
            If part IsNot Nothing Then list.Add(part)
        Next
        Return list
    End Function

    ''' <summary>Adds the entity's texts under their layer (a multiline text's lines under its own layer).</summary>
    Private Shared Sub AddTexts(ByVal ent As MxDrawEntity, ByVal layer As String, ByVal result As Dictionary(Of String, List(Of MBText)))
        Select Case ent.Dxf0
            Case "TEXT", "ATTDEF"
                Dim txt As MxDrawText = CType(ent, MxDrawText)
                Dim str As String = If(TypeOf ent Is MxDrawAttributeDefinition, CType(ent, MxDrawAttributeDefinition).Tag, txt.TextString)
                If String.IsNullOrEmpty(str) OrElse str.Trim() = "" Then Return
                Dim mb As MBText = NewMBText(txt)
                mb.Text = str
                mb.Layer = If(layer, ent.Layer)
                AddTo(result, mb.Layer, mb)
            Case "MTEXT"
                Dim parts As List(Of MxDrawEntity) = Explode(ent)
                If parts Is Nothing Then Return
                For Each part As MxDrawEntity In parts
                    AddTexts(part, ent.Layer, result)
                Next
            Case "INSERT"
                Dim parts As List(Of MxDrawEntity) = Explode(ent)
                If parts Is Nothing Then Return
                For Each part As MxDrawEntity In parts
                    AddTexts(part, Nothing, result)
                Next
        End Select
    End Sub

    ''' <summary>
    ''' The text's box: its width and centre measured on the text turned back to 0° (about the point it hangs
    ''' from, the alignment point when it is aligned), the centre then turned with it.
    ''' </summary>
    Private Shared Function NewMBText(ByVal txt As MxDrawText) As MBText
        Dim level As MxDrawText = CType(txt.Clone(), MxDrawText)
        level.Rotation = 0
        Dim minPt As MxDrawPoint = Nothing
        Dim maxPt As MxDrawPoint = Nothing
        level.GetBoundingBox(minPt, maxPt)
        Dim aligned As Boolean = txt.horizontalMode <> MCAD_McHorizontalAlignment.mcHorizontalAlignmentLeft OrElse
                                 txt.verticalMode <> MCAD_McVerticalAlignment.mcVerticalAlignmentBaseline
        Dim pivot As MxDrawPoint = If(aligned, txt.AlignmentPoint, txt.Position)
        Dim cx As Double = (minPt.x + maxPt.x) / 2 - pivot.x
        Dim cy As Double = (minPt.y + maxPt.y) / 2 - pivot.y
        Dim c As Double = Math.Cos(txt.Rotation)
        Dim s As Double = Math.Sin(txt.Rotation)
        Dim mb As New MBText()
        mb.PointX = pivot.x + cx * c - cy * s
        mb.PointY = pivot.y + cx * s + cy * c
        mb.Width = maxPt.x - minPt.x
        mb.Height = txt.Height
        Dim angle As Double = txt.Rotation * 180 / Math.PI Mod 360
        If angle < 0 Then angle += 360
        mb.Angle = angle
        Return mb
    End Function

    ''' <summary>Adds the entity's hatches (those of the blocks it inserts too) under their layer.</summary>
    Private Shared Sub AddHatches(ByVal ent As MxDrawEntity, ByVal result As Dictionary(Of String, List(Of MBHatch)))
        If TypeOf ent Is MxDrawHatch Then
            Dim hatch As MxDrawHatch = CType(ent, MxDrawHatch)
            Dim mb As New MBHatch()
            mb.HatchStyle = hatch.HatchStyle
            mb.Layer = hatch.Layer
            mb.PatternName = hatch.PatternName
            mb.Curves = New List(Of MxDrawCurve)
            For i As Integer = 0 To hatch.NumLoops - 1
                AddLoopCurves(hatch.GetLoopAt(i), mb.Curves)
            Next
            AddTo(result, mb.Layer, mb)
        ElseIf ent.Dxf0 = "INSERT" Then
            Dim parts As List(Of MxDrawEntity) = Explode(ent)
            If parts Is Nothing Then Return
            For Each part As MxDrawEntity In parts
                AddHatches(part, result)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The edges of a closed loop: a line between vertices, or an arc where the vertex has a bulge (the tangent
    ''' of a quarter of the arc's angle, negative turning clockwise; a clockwise arc runs from its end vertex).
    ''' </summary>
    Private Shared Sub AddLoopCurves(ByVal pl As MxDrawPolyline, ByVal curves As List(Of MxDrawCurve))
        Dim n As Integer = pl.NumVerts
        For i As Integer = 0 To n - 1
            Dim p0 As MxDrawPoint = pl.GetPointAt(i)
            Dim p1 As MxDrawPoint = pl.GetPointAt((i + 1) Mod n)
            Dim chord As Double = p0.DistanceTo(p1)
            If chord < 0.000001 Then Continue For
            Dim bulge As Double = pl.GetBulgeAt(i)
            If Math.Abs(bulge) < 0.000000001 Then
                Dim line As New MxDrawLine()
                line.StartPoint = p0
                line.EndPoint = p1
                curves.Add(line)
                Continue For
            End If
            Dim theta As Double = 4 * Math.Atan(bulge)
            Dim radius As Double = chord / (2 * Math.Sin(Math.Abs(theta) / 2))
            ' the centre lies on the chord's perpendicular bisector, left of p0 -> p1 for a bulge below 1
            Dim h As Double = chord / 2 / Math.Tan(theta / 2)
            Dim center As New MxDrawPoint()
            center.x = (p0.x + p1.x) / 2 - (p1.y - p0.y) / chord * h
            center.y = (p0.y + p1.y) / 2 + (p1.x - p0.x) / chord * h
            Dim a0 As Double = Math.Atan2(p0.y - center.y, p0.x - center.x)
            Dim a1 As Double = Math.Atan2(p1.y - center.y, p1.x - center.x)
            Dim arc As New MxDrawArc()
            arc.Center = center
            arc.Radius = radius
            arc.StartAngle = If(bulge > 0, a0, a1)
            arc.EndAngle = If(bulge > 0, a1, a0)
            curves.Add(arc)
        Next
    End Sub

    Private Shared Sub AddTo(Of T)(ByVal result As Dictionary(Of String, List(Of T)), ByVal layer As String, ByVal item As T)
        Dim list As List(Of T) = Nothing
        If Not result.TryGetValue(layer, list) Then
            list = New List(Of T)
            result.Add(layer, list)
        End If
        list.Add(item)
    End Sub
End Class
