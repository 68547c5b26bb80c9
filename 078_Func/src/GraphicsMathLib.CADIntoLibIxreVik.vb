' What 069 CADIntoLibIxreVik (RevitCPUClass and the conversions) calls on GraphicsMathLib (ComponentMath, LayerObjectClass, the
' quadtree QuadTreeClass, which 058 also names GraphicsMathLib.QuadTreeClass) and on RebarChange.CADCommGraphyClass,
' and the tree lacks; written from those callers.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class ComponentMath
        ''' <summary>Whether the two points lie within the tolerance of each other.</summary>
        Public Overloads Shared Function IsSamePoint(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal tolerance As Double) As Boolean
            Return Math.Sqrt((pt1.X - pt2.X) ^ 2 + (pt1.Y - pt2.Y) ^ 2) <= tolerance
        End Function
    End Class

    Partial Public Class LayerObjectClass
        ''' <summary>
        ''' The outline through the points as a union of its straight segments, one per pair of neighbouring points
        ''' (a closed outline when the last repeats the first); points that repeat their neighbour give no segment.
        ''' </summary>
        Public Shared Function ConstructGraphy1(ByVal ps() As PointDouble) As GraphicsBlock
            If ps Is Nothing OrElse ps.Length < 2 Then Return Nothing
            Dim segs As New List(Of GraphicsBlock)
            For i As Integer = 0 To ps.Length - 2
                If ps(i).X = ps(i + 1).X AndAlso ps(i).Y = ps(i + 1).Y Then Continue For
                segs.Add(Global.Func.LayerObjectClass.ConstructGraphy(ps(i), ps(i + 1)))
            Next
            If segs.Count = 0 Then Return Nothing
            Return Global.Func.LayerObjectClass.ConstructGraphy(segs.ToArray())
        End Function
    End Class

    ''' <summary>
    ''' A quadtree of drawing objects by id, for finding the objects whose boxes meet a box. A cell holds up to tem
    ''' objects before it splits in four, unless it is no wider than MinLen; an object that crosses a split stays in
    ''' the cell above.
    ''' </summary>
    Public Class QuadTreeClass
        Public tem As Integer = 8
        Public MinLen As Double = 1

        Private Class Cell
            Public XMin, YMin, XMax, YMax As Double
            Public Ids As New List(Of Integer)
            Public Children() As Cell
        End Class

        Private ReadOnly objs As New Dictionary(Of Integer, GraphicsBlock)
        Private ReadOnly boxes As New Dictionary(Of Integer, MBRDoubleVar)
        Private root As Cell

        ''' <summary>Puts the object in under the id (an id already there is replaced).</summary>
        Public Sub InsertObj(ByVal id As Integer, ByVal obj As GraphicsBlock)
            If obj Is Nothing Then Exit Sub
            If objs.ContainsKey(id) Then DeleteObj(id)
            Dim box As New MBRDoubleVar
            box.SetValue(obj.DblMbr)
            objs(id) = obj
            boxes(id) = box
            If root Is Nothing OrElse box.XMin < root.XMin OrElse box.YMin < root.YMin OrElse box.XMax > root.XMax OrElse box.YMax > root.YMax Then
                Rebuild()
            Else
                Add(root, id)
            End If
        End Sub

        ''' <summary>Takes the object of the id out.</summary>
        Public Sub DeleteObj(ByVal id As Integer)
            If Not objs.Remove(id) Then Exit Sub
            boxes.Remove(id)
            Remove(root, id)
        End Sub

        Public Function GetGraphyById(ByVal id As Integer) As GraphicsBlock
            Dim obj As GraphicsBlock = Nothing
            objs.TryGetValue(id, obj)
            Return obj
        End Function

        ''' <summary>Every object still in the tree, by id.</summary>
        Public Function GetAllGraphy() As Dictionary(Of Integer, GraphicsBlock)
            Return New Dictionary(Of Integer, GraphicsBlock)(objs)
        End Function

        ''' <summary>The ids of the objects whose boxes meet the box (touching counts).</summary>
        Public Function GetIdListByMBR(ByVal mbr As MBRDoubleVar) As List(Of Integer)
            Dim ids As New List(Of Integer)
            If mbr IsNot Nothing AndAlso root IsNot Nothing Then Find(root, mbr, ids)
            Return ids
        End Function

        Private Shared Function Meets(ByVal a As MBRDoubleVar, ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double) As Boolean
            Return a.XMin <= xMax AndAlso a.XMax >= xMin AndAlso a.YMin <= yMax AndAlso a.YMax >= yMin
        End Function

        Private Sub Find(ByVal c As Cell, ByVal mbr As MBRDoubleVar, ByVal ids As List(Of Integer))
            If Not Meets(mbr, c.XMin, c.YMin, c.XMax, c.YMax) Then Exit Sub
            For Each id As Integer In c.Ids
                Dim b As MBRDoubleVar = boxes(id)
                If Meets(mbr, b.XMin, b.YMin, b.XMax, b.YMax) Then ids.Add(id)
            Next
            If c.Children IsNot Nothing Then
                For Each child As Cell In c.Children
                    Find(child, mbr, ids)
                Next
            End If
        End Sub

        ''' <summary>A square root cell around every box (with room to grow), and every object put in again.</summary>
        Private Sub Rebuild()
            Dim xMin As Double = boxes.Values.Min(Function(b) b.XMin), yMin As Double = boxes.Values.Min(Function(b) b.YMin)
            Dim xMax As Double = boxes.Values.Max(Function(b) b.XMax), yMax As Double = boxes.Values.Max(Function(b) b.YMax)
            Dim size As Double = Math.Max(Math.Max(xMax - xMin, yMax - yMin), MinLen) * 2
            Dim cx As Double = (xMin + xMax) / 2, cy As Double = (yMin + yMax) / 2
            root = New Cell With {.XMin = cx - size / 2, .YMin = cy - size / 2, .XMax = cx + size / 2, .YMax = cy + size / 2}
            For Each id As Integer In boxes.Keys
                Add(root, id)
            Next
        End Sub

        Private Sub Add(ByVal c As Cell, ByVal id As Integer)
            If c.Children IsNot Nothing Then
                Dim child As Cell = ChildHolding(c, boxes(id))
                If child IsNot Nothing Then
                    Add(child, id)
                    Exit Sub
                End If
            End If
            c.Ids.Add(id)
            If c.Children Is Nothing AndAlso c.Ids.Count > tem AndAlso (c.XMax - c.XMin) / 2 >= MinLen Then Split(c)
        End Sub

        Private Sub Split(ByVal c As Cell)
            Dim mx As Double = (c.XMin + c.XMax) / 2, my As Double = (c.YMin + c.YMax) / 2
            c.Children = {New Cell With {.XMin = c.XMin, .YMin = c.YMin, .XMax = mx, .YMax = my},
                          New Cell With {.XMin = mx, .YMin = c.YMin, .XMax = c.XMax, .YMax = my},
                          New Cell With {.XMin = c.XMin, .YMin = my, .XMax = mx, .YMax = c.YMax},
                          New Cell With {.XMin = mx, .YMin = my, .XMax = c.XMax, .YMax = c.YMax}}
            Dim held As List(Of Integer) = c.Ids
            c.Ids = New List(Of Integer)
            For Each id As Integer In held
                Add(c, id)
            Next
        End Sub

        Private Shared Function ChildHolding(ByVal c As Cell, ByVal b As MBRDoubleVar) As Cell
            For Each child As Cell In c.Children
                If b.XMin >= child.XMin AndAlso b.XMax <= child.XMax AndAlso b.YMin >= child.YMin AndAlso b.YMax <= child.YMax Then Return child
            Next
            Return Nothing
        End Function

        Private Shared Function Remove(ByVal c As Cell, ByVal id As Integer) As Boolean
            If c Is Nothing Then Return False
            If c.Ids.Remove(id) Then Return True
            If c.Children IsNot Nothing Then
                For Each child As Cell In c.Children
                    If Remove(child, id) Then Return True
                Next
            End If
            Return False
        End Function
    End Class
End Namespace

Namespace Global.RebarChange
    Partial Public Class CADCommGraphyClass
        ''' <summary>The object's box (a copy).</summary>
        Public Shared Function GetGraphyMBR(ByVal obj As GraphicsBlock) As MBRDoubleVar
            If obj Is Nothing Then Return Nothing
            Dim mbr As New MBRDoubleVar
            mbr.SetValue(obj.DblMbr)
            Return mbr
        End Function

        ''' <summary>The band of half-width ply around a line or arc, as Func's LayerObjectClass.GetAreaObj builds it.</summary>
        Public Shared Function GetAreaObj(ByVal LineObj As GraphicsBlock, ByVal ply As Integer) As GraphicsBlock
            Return Global.Func.LayerObjectClass.GetAreaObj(LineObj, ply)
        End Function
    End Class
End Namespace
