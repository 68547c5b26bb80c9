Imports Autodesk.Revit.DB

''' <summary>
''' The slab-outline helper that BaseDraw and SplitFloor (015) name FuncIxreVik.CreationClass, which the tree
''' lacked; written from those callers, with only the member they call. 058's CPTCalc.CreationClass is another
''' class; 056's GeometryClass.GetBoardFloorHoleCurveArray does the like work, but 056 stands above this part.
''' </summary>
Public Class CreationClass

    ''' <summary>One slab region: its outline and the outlines of its holes.</summary>
    Public Class FloorHoleCurveArray
        Public floor As CurveArray
        Public hole As New CurveArrArray
    End Class

    ''' <summary>
    ''' The regions of the slab's underside (its downward faces: BaseDraw's cushion, brick formwork and waterproofing
    ''' take them in place of the bottom-face loops they read for other bases). Each loop is placed by how many other loops of its face hold it:
    ''' at an even depth it outlines a region (a ring of slab, also one that stands inside the hole of another),
    ''' at an odd depth it is a hole of the loop that holds it most closely. isHoleDrawFirst is set when a hole
    ''' comes before its outline in the face's loops. Nothing or no faces give an empty list.
    ''' </summary>
    Public Function GetBoardFloorHoleWithRingCurveArray(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element, ByRef isHoleDrawFirst As Boolean) As List(Of FloorHoleCurveArray)
        Dim result As New List(Of FloorHoleCurveArray)
        If elem Is Nothing Then Return result
        Dim geom As GeometryElement = elem.Geometry(app.Create.NewGeometryOptions())
        If geom Is Nothing Then Return result
        For Each obj As GeometryObject In geom
            Dim s As Solid = TryCast(obj, Solid)
            If s Is Nothing Then Continue For
            For Each f As Face In s.Faces
                Dim pf As PlanarFace = TryCast(f, PlanarFace)
                If pf Is Nothing OrElse pf.FaceNormal.Z >= -0.000001 Then Continue For
                Dim loops As New List(Of CurveArray)
                Dim polys As New List(Of List(Of XYZ))
                For Each ea As EdgeArray In pf.EdgeLoops
                    Dim ca As New CurveArray
                    Dim pts As New List(Of XYZ)
                    For Each ed As Edge In ea
                        Dim c As Curve = ed.AsCurve()
                        ca.Append(c)
                        Dim tp = c.Tessellate()
                        For i As Integer = 0 To tp.Count - 2
                            pts.Add(tp(i))
                        Next
                    Next
                    If pts.Count < 3 Then Continue For
                    loops.Add(ca)
                    polys.Add(pts)
                Next
                ' depth: how many loops hold this one; parent: the smallest of them
                Dim regions As New Dictionary(Of Integer, FloorHoleCurveArray)
                Dim depth(loops.Count - 1) As Integer
                Dim parent(loops.Count - 1) As Integer
                For i As Integer = 0 To loops.Count - 1
                    parent(i) = -1
                    For j As Integer = 0 To loops.Count - 1
                        If i = j OrElse Not Holds(polys(j), polys(i)) Then Continue For
                        depth(i) += 1
                        If parent(i) < 0 OrElse Math.Abs(Area(polys(j))) < Math.Abs(Area(polys(parent(i)))) Then parent(i) = j
                    Next
                Next
                For i As Integer = 0 To loops.Count - 1
                    If depth(i) Mod 2 = 0 Then
                        Dim fh As New FloorHoleCurveArray
                        fh.floor = loops(i)
                        regions(i) = fh
                        result.Add(fh)
                    End If
                Next
                For i As Integer = 0 To loops.Count - 1
                    If depth(i) Mod 2 = 1 AndAlso regions.ContainsKey(parent(i)) Then
                        regions(parent(i)).hole.Append(loops(i))
                        If i < parent(i) Then isHoleDrawFirst = True
                    End If
                Next
            Next
        Next
        Return result
    End Function

    ''' <summary>Signed plan area of a closed polygon (shoelace).</summary>
    Private Shared Function Area(ByVal pts As List(Of XYZ)) As Double
        Dim a As Double = 0
        For i As Integer = 0 To pts.Count - 1
            Dim p As XYZ = pts(i), q As XYZ = pts((i + 1) Mod pts.Count)
            a += p.X * q.Y - q.X * p.Y
        Next
        Return a / 2
    End Function

    ''' <summary>True when every point of inner lies in outer's plan outline (loops of one face don't cross).</summary>
    Private Shared Function Holds(ByVal outer As List(Of XYZ), ByVal inner As List(Of XYZ)) As Boolean
        If Math.Abs(Area(outer)) <= Math.Abs(Area(inner)) Then Return False
        For Each p As XYZ In inner
            If Not Inside(outer, p) Then Return False
        Next
        Return True
    End Function

    Private Shared Function Inside(ByVal poly As List(Of XYZ), ByVal p As XYZ) As Boolean
        Dim c As Boolean = False
        Dim j As Integer = poly.Count - 1
        For i As Integer = 0 To poly.Count - 1
            If (poly(i).Y > p.Y) <> (poly(j).Y > p.Y) AndAlso
               p.X < (poly(j).X - poly(i).X) * (p.Y - poly(i).Y) / (poly(j).Y - poly(i).Y) + poly(i).X Then c = Not c
            j = i
        Next
        Return c
    End Function
End Class
