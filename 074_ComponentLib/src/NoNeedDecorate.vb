''' <summary>
''' Geometry and id-array helpers for checks that inherit from this class. Two helpers split a beam
''' drawn on a second layer into its two side edges, as a pair of straight segments or a pair of
''' arcs. Two more decide whether three related lines or arcs lie wholly inside or wholly outside a
''' shape. The rest list a layer's objects, merge or intersect id arrays, and build a four-point
''' polyline. WallGirderNotInPole merges ids across layers, gets beam edges from the split helpers,
''' and then applies LineIsInObj or ArcIsInObj.
''' </summary>
Public Class NoNeedDecorate
    Inherits BaseCheck
    ''' <summary>
    ''' Reads lfid from layer RealLCNO1. When it is a polyline, points 0–1 and 2–3 become two
    ''' separate two-point graphics, so the polyline must have at least four points. Any other
    ''' graphic leaves both outputs as passed.
    ''' </summary>
    Public Sub GetLineGirderTwoLine(ByVal lfid As Integer, ByRef graphy As CadLib.GraphicsBlock, ByRef graphy1 As CadLib.GraphicsBlock, ByVal RealLCNO1 As Integer)
        Dim newGraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(RealLCNO1, lfid)
        If newGraphy Is Nothing Then
            Return
        End If

        If TypeOf newGraphy Is CadLib.PolyLineBlock Then
            Dim pts() As CadLib.PointDouble = DirectCast(newGraphy, CadLib.PolyLineBlock).ps
            If pts IsNot Nothing Then

                If pts.Length = 0 Then
                    Return
                End If
                graphy = Func.LayerObjectClass.ConstructGraphy(pts(0), pts(1))
                graphy1 = Func.LayerObjectClass.ConstructGraphy(pts(2), pts(3))
            End If
        End If
    End Sub

    Public Sub GetArcGirderTwoArc(ByVal lfid As Integer, ByRef graphy As CadLib.GraphicsBlock, ByRef graphy1 As CadLib.GraphicsBlock, ByRef RealLCNO1 As Integer)
        Dim newGraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(RealLCNO1, lfid)
        If newGraphy Is Nothing Then
            Return
        End If
        ' For a union block with at least four members, the first arc member goes to graphy and
        ' every later arc overwrites graphy1, so graphy1 ends up as the last arc. Fewer members,
        ' or a block that is not a union, leave both outputs untouched.
        If TypeOf newGraphy Is CadLib.UnionBlock Then
            Dim points As Collection = Nothing
            points = DirectCast(newGraphy, CadLib.UnionBlock).data

            If points IsNot Nothing Then
                If points.Count < 4 Then
                    Return
                End If
                Dim isArc As Boolean = True
                ' Collection indexes are 1-based, so the loop runs from 1 to Count.
                For i As Integer = 1 To points.Count
                    If TypeOf CType(points(i), CadLib.GraphicsBlock) Is CadLib.ArcBlock Then
                        If isArc Then
                            graphy = points(i)
                            isArc = False
                        Else
                            graphy1 = points(i)
                        End If
                    End If
                Next

            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when none of the three lines crosses obj and their six endpoints either
    ''' all pass IsVisible against obj or all fail. Mixed endpoints, or any crossing, return False.
    ''' Every argument must be a PolyLineBlock with at least two points, and And evaluates all the
    ''' tests without short-circuiting.
    ''' </summary>
    Public Function LineIsInObj(ByVal graphy As CadLib.GraphicsBlock, ByVal graphy1 As CadLib.GraphicsBlock, ByVal graphy2 As CadLib.GraphicsBlock, ByVal obj As CadLib.GraphicsBlock) As Boolean
        '不相交的情况
        If Not Func.LayerObjectClass.IsIntersection(graphy, obj) And Not Func.LayerObjectClass.IsIntersection(graphy1, obj) And Not Func.LayerObjectClass.IsIntersection(graphy2, obj) Then
            '不相交时是否全包含
            If Func.LayerObjectClass.IsVisible(obj, DirectCast(graphy, CadLib.PolyLineBlock).ps(0)) And Func.LayerObjectClass.IsVisible(obj, DirectCast(graphy, CadLib.PolyLineBlock).ps(1)) And _
                Func.LayerObjectClass.IsVisible(obj, DirectCast(graphy1, CadLib.PolyLineBlock).ps(0)) And Func.LayerObjectClass.IsVisible(obj, DirectCast(graphy1, CadLib.PolyLineBlock).ps(1)) And _
                Func.LayerObjectClass.IsVisible(obj, DirectCast(graphy2, CadLib.PolyLineBlock).ps(0)) And Func.LayerObjectClass.IsVisible(obj, DirectCast(graphy2, CadLib.PolyLineBlock).ps(1)) Then
                Return True
            ElseIf Not Func.LayerObjectClass.IsVisible(obj, DirectCast(graphy, CadLib.PolyLineBlock).ps(0)) And Not Func.LayerObjectClass.IsVisible(obj, DirectCast(graphy, CadLib.PolyLineBlock).ps(1)) And _
                    Not Func.LayerObjectClass.IsVisible(obj, DirectCast(graphy1, CadLib.PolyLineBlock).ps(0)) And Not Func.LayerObjectClass.IsVisible(obj, DirectCast(graphy1, CadLib.PolyLineBlock).ps(1)) And _
                    Not Func.LayerObjectClass.IsVisible(obj, DirectCast(graphy2, CadLib.PolyLineBlock).ps(0)) And Not Func.LayerObjectClass.IsVisible(obj, DirectCast(graphy2, CadLib.PolyLineBlock).ps(1)) Then
                Return True
            End If
        End If
        Return False
    End Function
    Public Function ArcIsInObj(ByVal graphy As CadLib.GraphicsBlock, ByVal graphy1 As CadLib.GraphicsBlock, ByVal graphy2 As CadLib.GraphicsBlock, ByVal obj As CadLib.GraphicsBlock) As Boolean
        ' The implicit conversions require all three arguments to be ArcBlock instances.
        Dim arc As CadLib.ArcBlock = graphy
        Dim arc1 As CadLib.ArcBlock = graphy1
        Dim arc2 As CadLib.ArcBlock = graphy2
        Dim arcpts1() As CadLib.PointDouble = Nothing
        Dim arcpts2() As CadLib.PointDouble = Nothing
        Dim arcpts3() As CadLib.PointDouble = Nothing
        ' Arc endpoints come from the centre and radius of each arc's box, with the same mirrored
        ' angles used elsewhere. The inside/outside rule then matches LineIsInObj.
        Func.ComponentMath.GetArcTowPs(Func.ComponentMath.GetOriginPtByMbr(arc.DblMbr), Func.ComponentMath.GetRadiusByMbr(arc.DblMbr), 360 - arc.EndAng, 360 - arc.StartAng, arcpts1)
        Func.ComponentMath.GetArcTowPs(Func.ComponentMath.GetOriginPtByMbr(arc1.DblMbr), Func.ComponentMath.GetRadiusByMbr(arc1.DblMbr), 360 - arc1.EndAng, 360 - arc1.StartAng, arcpts2)
        Func.ComponentMath.GetArcTowPs(Func.ComponentMath.GetOriginPtByMbr(arc2.DblMbr), Func.ComponentMath.GetRadiusByMbr(arc2.DblMbr), 360 - arc2.EndAng, 360 - arc2.StartAng, arcpts3)
        '不相交的情况
        If Not Func.LayerObjectClass.IsIntersection(graphy, obj) And Not Func.LayerObjectClass.IsIntersection(graphy1, obj) And Not Func.LayerObjectClass.IsIntersection(graphy2, obj) Then
            '不相交时是否全包含
            If Func.LayerObjectClass.IsVisible(obj, arcpts1(0)) And Func.LayerObjectClass.IsVisible(obj, arcpts1(1)) And _
            Func.LayerObjectClass.IsVisible(obj, arcpts2(0)) And Func.LayerObjectClass.IsVisible(obj, arcpts2(1)) And _
            Func.LayerObjectClass.IsVisible(obj, arcpts3(0)) And Func.LayerObjectClass.IsVisible(obj, arcpts3(1)) Then
                Return True
            ElseIf Not Func.LayerObjectClass.IsVisible(obj, arcpts1(0)) And Not Func.LayerObjectClass.IsVisible(obj, arcpts1(1)) And _
                   Not Func.LayerObjectClass.IsVisible(obj, arcpts2(0)) And Not Func.LayerObjectClass.IsVisible(obj, arcpts2(1)) And _
                   Not Func.LayerObjectClass.IsVisible(obj, arcpts3(0)) And Not Func.LayerObjectClass.IsVisible(obj, arcpts3(1)) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Clears fids, then fills it with every object on layer fno.
    ''' </summary>
    Public Sub Getfids(ByVal fno As Integer, ByRef fids() As Integer)
        fids = Nothing
        CadObj.GetAllObjs(fno, fids)
    End Sub

    '数组合并去重
    Public Sub ArrayMerge(ByVal arr1() As Integer, ByVal arr2() As Integer, ByRef arr3() As Integer)
        ' Returns arr2 followed by each value of arr1 not found in arr2, so {3,5} and {5,7} give
        ' {5,7,3}. Values of arr1 are checked only against arr2, so a value repeated within arr1
        ' is added each time. If one input is Nothing, arr3 refers to the other; if both are, arr3
        ' is left as passed.
        If arr1 Is Nothing Then
            If arr2 Is Nothing Then
                Return
            End If
            ReDim arr3(arr2.Length)
            arr3 = arr2
            Return
        End If
        If arr2 Is Nothing Then
            If arr1 Is Nothing Then
                Return
            End If
            ReDim arr3(arr1.Length)
            arr3 = arr1
            Return
        End If
        ReDim arr3(arr2.Length)
        arr3 = arr2
        For i As Integer = 0 To arr1.Length - 1
            Dim flag As Boolean = False
            For j As Integer = 0 To arr2.Length - 1
                If arr2(j) = arr1(i) Then
                    flag = True
                    Exit For
                End If
            Next
            If Not flag Then
                ' ReDim Preserve allocates a longer array and copies into it, so arr2, which arr3
                ' first refers to, is not changed by the appends. The new upper bound equals the
                ' old length, so the array grows by one.
                ReDim Preserve arr3(arr3.Length)
                arr3(arr3.Length - 1) = arr1(i)
            End If
        Next
    End Sub
    '数组交集
    Public Sub ArrayUnion(ByVal arr1() As Integer, ByVal arr2() As Integer, ByRef arr3() As Integer)
        ' Adds a value of arr1 once for each equal entry in arr2, so {1,2,2} and {2,3} give {2,2}.
        ' If either input is Nothing, arr3 is left as passed. When nothing matches, arr3 ends as
        ' Nothing.
        If arr1 Is Nothing Or arr2 Is Nothing Then
            Return
        End If
        arr3 = Nothing
        For i As Integer = 0 To arr1.Length - 1
            For j As Integer = 0 To arr2.Length - 1
                If arr1(i) = arr2(j) Then
                    If arr3 Is Nothing Then
                        ReDim arr3(0)
                        arr3(0) = arr1(i)
                    Else
                        ReDim Preserve arr3(arr3.Length)
                        arr3(arr3.Length - 1) = arr1(i)
                    End If
                End If
            Next
        Next
    End Sub

    Public Function ConstructGraphy(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pt3 As CadLib.PointDouble, ByVal pt4 As CadLib.PointDouble) As CadLib.GraphicsBlock
        Dim graphy As CadLib.GraphicsBlock = Nothing
        Dim poly As New CadLib.PolyLineBlock
        ReDim poly.ps(3)
        poly.ps(0) = pt1
        poly.ps(1) = pt2
        poly.ps(2) = pt3
        poly.ps(3) = pt4
        ' The bounding box is set from the four points so that later box queries and intersection
        ' tests see the polyline's real extent.
        poly.DblMbr.SetValue(poly.ps)
        graphy = poly
        Return graphy
    End Function

End Class
