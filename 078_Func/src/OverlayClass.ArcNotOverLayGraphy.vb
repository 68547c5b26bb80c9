' Cuts an arc at the points where it crosses a polyline, another arc, or the polyline and arc
' members of a union, then keeps only the pieces whose midpoints are outside a fill path or on the
' outline. For each kind of boundary, the arc's two end points and the crossing points are
' gathered into one list, and OrderArc orders that list. Each pair of neighbouring points is then
' tested at its midpoint, and UnionArc joins the kept pairs into angle ranges that become new
' ArcBlock objects. GetAreaBitValue gives a point a region code against a bounding rectangle.
Imports CadLib.CadLibClass
Imports CadLib.Module1
Imports CadLib
Imports System.Math

Partial Public Class OverlayClass
    ''' <summary>
    ''' 将一个Arc切割，获取其与某面图层不相交的所有Arc
    ''' </summary>
    ''' <param name="ArcObj"></param>
    ''' <param name="obj"></param>
    ''' <param name="IsLineOver"></param>
    ''' <param name="ArcObjs"></param>
    ''' <remarks></remarks>
    Public Shared Sub ArcNotOverLayGraphy(ByVal ArcObj As ArcBlock, ByVal obj As GraphicsBlock, ByVal Path As System.Drawing.Drawing2D.GraphicsPath, ByVal IsLineOver As Boolean, ByRef ArcObjs() As ArcBlock)
        ' When obj is Nothing the method returns before ArcObjs is reset, so the caller's array
        ' comes back exactly as it was passed.
        If obj Is Nothing Then
            Exit Sub
        End If
        ' From here ArcObjs starts as Nothing and every branch only appends to it, so an empty
        ' result is Nothing rather than a zero-length array.
        ArcObjs = Nothing

        Dim Held, HEndAng As Double
        Dim Hpt1, Hpt2 As PointDouble
        Dim OriginPt As PointDouble, Radius As Double
        ' Centre and radius are derived from the arc's bounding rectangle, not read from stored
        ' fields.
        OriginPt = ComponentMath.GetOriginPtByMbr(ArcObj.DblMbr)
        Radius = ComponentMath.GetRadiusByMbr(ArcObj.DblMbr)
        ' Stored angles are mirrored to 360 minus their value before they reach ComponentMath; for
        ' example StartAng 30 and EndAng 90 give Held 330 and HEndAng 270.
        HEndAng = 360 - ArcObj.EndAng
        Held = 360 - ArcObj.StartAng
        Hpt1 = New PointDouble()
        Hpt2 = New PointDouble()
        ' Hpt1 and Hpt2 are the arc's two end points. They seed every break list, so the pieces
        ' always span from one end to the other.
        Hpt1 = ComponentMath.GetExtendPt(OriginPt, HEndAng, Radius)
        Hpt2 = ComponentMath.GetExtendPt(OriginPt, Held, Radius)
        Dim pts() As PointDouble
        pts = New PointDouble(1) {Hpt1, Hpt2}

        If pts Is Nothing Then Exit Sub

        'Arc限制在GraphicsBlock中
        If TypeOf obj Is PolyLineBlock Then
            ' pnts is created once outside the segment loop, so breaks from every segment
            ' accumulate and the pieces are built once from all of them after the loop.
            Dim pnts() As PointDouble
            Dim IsCross As Boolean = False
            pnts = New PointDouble(1) {}
            pnts(0) = pts(0)
            pnts(1) = pts(1)
            Dim bgvalue() As PointDouble
            bgvalue = CType(obj, PolyLineBlock).ps
            'polyline
            Dim TempPnts() As PointDouble
            ' Each pass handles the segment between vertex si and si+1; a polyline with fewer than
            ' two vertices runs no passes, IsCross stays False, and the method exits.
            For si = 0 To bgvalue.Length - 2
                TempPnts = Nothing
                ComponentMath.GetArcLineIntersectPt(bgvalue(si), bgvalue(si + 1), OriginPt, Radius, HEndAng, Held, TempPnts)
                ' A segment that yields fewer than two points contributes nothing and does not set
                ' IsCross.
                If TempPnts Is Nothing OrElse TempPnts.Length < 2 Then
                    Continue For
                End If
                IsCross = True
                For j As Integer = 0 To TempPnts.Length - 1
                    ' A point is kept only if it lies within the arc's angle span and on the
                    ' segment itself, and only if it is not one of the two arc end points already
                    ' in the list.
                    If ComponentMath.IsBreakArc(OriginPt, Radius, HEndAng, Held, TempPnts(j)) Then
                        If ComponentMath.IsBreakLine(bgvalue(si), bgvalue(si + 1), TempPnts(j)) Then
                            If ComponentMath.IsSamePoint(TempPnts(j), pnts(0)) Or ComponentMath.IsSamePoint(TempPnts(j), pnts(1)) Then
                                Continue For
                            End If
                            ' ReDim Preserve with the old length as the new upper bound grows the
                            ' array by one slot, for example from 2 to 3 entries.
                            ReDim Preserve pnts(pnts.Length)
                            pnts(pnts.Length - 1) = TempPnts(j)
                        End If
                    End If
                Next
            Next
            If Not IsCross Then Exit Sub
                ' The loop after this call reads each neighbouring pair in pnts as the two ends of
                ' one piece, so it depends on the order this call leaves.
                OrderArc(pnts, ArcObj)
                If pnts Is Nothing Then Exit Sub
                Dim TempPt As New PointF
                Dim pnts1() As PointDouble
                pnts1 = Nothing
                ' n break points give n-1 pieces; two end points plus two crossings give four
                ' points and three pieces, each judged only by its midpoint.
                For j As Integer = 0 To pnts.Length - 2
                    ' The midpoint is converted to single-precision PointF, and that rounded point
                    ' is the one passed to both IsOnObjPath and Path.IsVisible.
                    TempPt = ComponentMath.PointDblToPointF(GetMidPt(ArcObj, pnts(j), pnts(j + 1)))
                    ' A midpoint on the outline keeps the piece only when IsLineOver is True.
                    ' Otherwise a midpoint inside Path drops the piece, and any other piece is
                    ' kept.
                    If IsOnObjPath(obj, New PointDouble(TempPt.X, TempPt.Y)) Then
                        If Not IsLineOver Then
                            Continue For
                        End If
                    ElseIf Path.IsVisible(TempPt) Then
                        Continue For
                    End If
                    If pnts1 Is Nothing Then
                        ReDim pnts1(1)
                    Else
                        ' pnts1 grows two slots at a time (length 2 gives upper bound 3, so length
                        ' 4), and the piece's start and end go into the last two slots.
                        ReDim Preserve pnts1(pnts1.Length + 1)
                    End If
                    pnts1(pnts1.Length - 2) = pnts(j)
                    pnts1(pnts1.Length - 1) = pnts(j + 1)
                Next

                ' If no piece survives, the method returns with ArcObjs still Nothing.
                If pnts1 Is Nothing Then Exit Sub
                Dim TempArg() As Double = Nothing
                ' UnionArc turns the kept point pairs into TempArg, which is read two values at a
                ' time as a start and end angle for each new arc, so six values give three arcs.
                UnionArc(pnts1, OriginPt, TempArg)
                For j As Integer = 0 To TempArg.Length - 1 Step 2
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ' Each new arc is appended to ArcObjs.
                    ArcObjs(ArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(OriginPt, Radius, TempArg(j), TempArg(j + 1))
                Next
            OrderArc(pnts, ArcObj)

            'union
        ElseIf TypeOf obj Is UnionBlock Then
            Dim TempObj As GraphicsBlock = Nothing
            ' Union members are read from index 1 through Count. Each member gets its own break
            ' list built from the original arc end points. Arcs from every member are appended to
            ' the same ArcObjs and are not merged across members.
            For i As Integer = 1 To CType(obj, UnionBlock).data.Count
                TempObj = CType(obj, UnionBlock).data(i)
                If TypeOf TempObj Is PolyLineBlock Then
                    Dim pnts() As PointDouble
                    Dim IsCross As Boolean = False
                    pnts = New PointDouble(1) {}
                    pnts(0) = pts(0)
                    pnts(1) = pts(1)
                    Dim bgvalue() As PointDouble
                    bgvalue = CType(TempObj, PolyLineBlock).ps
                    'polyline
                    Dim TempPnts() As PointDouble
                    For si = 0 To bgvalue.Length - 2
                        TempPnts = Nothing
                        ComponentMath.GetArcLineIntersectPt(bgvalue(si), bgvalue(si + 1), OriginPt, Radius, HEndAng, Held, TempPnts)
                        If TempPnts Is Nothing OrElse TempPnts.Length < 2 Then
                            Continue For
                        End If
                        IsCross = True
                        For j As Integer = 0 To TempPnts.Length - 1
                            If ComponentMath.IsBreakArc(OriginPt, Radius, HEndAng, Held, TempPnts(j)) Then
                                If ComponentMath.IsBreakLine(bgvalue(si), bgvalue(si + 1), TempPnts(j)) Then
                                    If ComponentMath.IsSamePoint(TempPnts(j), pnts(0)) Or ComponentMath.IsSamePoint(TempPnts(j), pnts(1)) Then
                                        Continue For
                                    End If
                                    ReDim Preserve pnts(pnts.Length)
                                    pnts(pnts.Length - 1) = TempPnts(j)
                                End If
                            End If
                        Next
                    Next
                    ' A member with no crossing is skipped, and the remaining members are still
                    ' processed.
                    If Not IsCross Then Continue For
                        OrderArc(pnts, ArcObj)
                        If pnts Is Nothing Then Continue For
                        Dim TempPt As New PointF
                        Dim pnts1() As PointDouble
                        pnts1 = Nothing
                        For j As Integer = 0 To pnts.Length - 2
                            TempPt = ComponentMath.PointDblToPointF(GetMidPt(ArcObj, pnts(j), pnts(j + 1)))
                            ' The outline test uses the whole union obj, not only the current
                            ' member, while the break points come from the current member alone.
                            If IsOnObjPath(obj, New PointDouble(TempPt.X, TempPt.Y)) Then
                                If Not IsLineOver Then
                                    Continue For
                                End If
                            ElseIf Path.IsVisible(TempPt) Then
                                Continue For
                            End If
                            If pnts1 Is Nothing Then
                                ReDim pnts1(1)
                            Else
                                ReDim Preserve pnts1(pnts1.Length + 1)
                            End If
                            pnts1(pnts1.Length - 2) = pnts(j)
                            pnts1(pnts1.Length - 1) = pnts(j + 1)
                        Next

                        If pnts1 Is Nothing Then Continue For
                        Dim TempArg() As Double = Nothing
                        UnionArc(pnts1, OriginPt, TempArg)
                        For j As Integer = 0 To TempArg.Length - 1 Step 2
                            If ArcObjs Is Nothing Then
                                ReDim ArcObjs(0)
                            Else
                                ReDim Preserve ArcObjs(ArcObjs.Length)
                            End If
                            ArcObjs(ArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(OriginPt, Radius, TempArg(j), TempArg(j + 1))
                        Next
                Else
                    ' Any member that is not a PolyLineBlock is cast to ArcBlock here.
                    Dim CenterPt As New PointDouble 'Arc中心点
                    Dim TempRadius As Double ' Arc半径
                    ' The centre is the midpoint of the member's bounding rectangle and the radius
                    ' is half its width; XMin 10 and XMax 30 give centre X 20 and radius 10.
                    CenterPt.X = (CType(TempObj, ArcBlock).DblMbr.XMax + CType(TempObj, ArcBlock).DblMbr.XMin) / 2
                    CenterPt.Y = (CType(TempObj, ArcBlock).DblMbr.YMax + CType(TempObj, ArcBlock).DblMbr.YMin) / 2
                    TempRadius = Math.Abs((CType(TempObj, ArcBlock).DblMbr.XMax - CType(TempObj, ArcBlock).DblMbr.XMin) / 2)

                    Dim pnts() As PointDouble = New PointDouble(1) {}

                    pnts(0) = pts(0)
                    pnts(1) = pts(1)
                    If pnts Is Nothing Then Continue For

                    Dim TempPnts() As PointDouble = Nothing
                    '获取arc的交点
                    ComponentMath.GetTowArcIntersectPt(OriginPt, Radius, CenterPt, TempRadius, TempPnts)
                    If TempPnts Is Nothing OrElse TempPnts.Length < 2 Then
                        Continue For
                    End If
                    For di As Integer = 0 To TempPnts.Length - 1
                        If ComponentMath.IsBreakArc(OriginPt, Radius, HEndAng, Held, TempPnts(di)) Then
                            ' The other arc's angles are mirrored the same way as this arc's, so
                            ' both span checks use one convention. A crossing counts only if it
                            ' lies on both arcs.
                            If ComponentMath.IsBreakArc(CenterPt, TempRadius, 360 - CType(TempObj, ArcBlock).EndAng, 360 - CType(TempObj, ArcBlock).StartAng, TempPnts(di)) Then
                                If ComponentMath.IsSamePoint(TempPnts(di), pnts(0)) Or ComponentMath.IsSamePoint(TempPnts(di), pnts(1)) Then
                                    Continue For
                                End If
                                ReDim Preserve pnts(pnts.Length)
                                pnts(pnts.Length - 1) = TempPnts(di)
                            End If
                        End If
                    Next
                    OrderArc(pnts, ArcObj)
                    If pnts Is Nothing Then Continue For
                    Dim TempPt As New PointF
                    Dim pnts1() As PointDouble
                    pnts1 = Nothing
                    For dj As Integer = 0 To pnts.Length - 2
                        TempPt = ComponentMath.PointDblToPointF(GetMidPt(ArcObj, pnts(dj), pnts(dj + 1)))
                        If IsOnObjPath(obj, New PointDouble(TempPt.X, TempPt.Y)) Then
                            If Not IsLineOver Then
                                Continue For
                            End If
                        ElseIf Path.IsVisible(TempPt) Then
                            Continue For
                        End If
                        If pnts1 Is Nothing Then
                            ReDim pnts1(1)
                        Else
                            ReDim Preserve pnts1(pnts1.Length + 1)
                        End If
                        pnts1(pnts1.Length - 2) = pnts(dj)
                        pnts1(pnts1.Length - 1) = pnts(dj + 1)
                    Next
                    ' If no piece of this member survives, the loop moves on to the next
                    ' union member.
                    If pnts1 Is Nothing Then Continue For
                    Dim TempArg() As Double = Nothing
                    UnionArc(pnts1, OriginPt, TempArg)
                    For dj As Integer = 0 To TempArg.Length - 1 Step 2
                        If ArcObjs Is Nothing Then
                            ReDim ArcObjs(0)
                        Else
                            ReDim Preserve ArcObjs(ArcObjs.Length)
                        End If
                        ArcObjs(ArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(OriginPt, Radius, TempArg(dj), TempArg(dj + 1))
                    Next
                End If

            Next
        ElseIf TypeOf obj Is ArcBlock Then
            ' A single arc boundary follows the same steps as an arc member of a union, but it
            ' exits instead of moving to the next member.
            Dim CenterPt As New PointDouble 'Arc中心点
            Dim TempRadius As Double ' Arc半径
            CenterPt.X = (CType(obj, ArcBlock).DblMbr.XMax + CType(obj, ArcBlock).DblMbr.XMin) / 2
            CenterPt.Y = (CType(obj, ArcBlock).DblMbr.YMax + CType(obj, ArcBlock).DblMbr.YMin) / 2
            TempRadius = Math.Abs((CType(obj, ArcBlock).DblMbr.XMax - CType(obj, ArcBlock).DblMbr.XMin) / 2)

            Dim pnts() As PointDouble = New PointDouble(1) {}
            pnts(0) = pts(0)
            pnts(1) = pts(1)
            If pnts Is Nothing Then Exit Sub

            Dim TempPnts() As PointDouble = Nothing
            '获取arc的交点
            ComponentMath.GetTowArcIntersectPt(OriginPt, Radius, CenterPt, TempRadius, TempPnts)
            ' No crossing or a single touching point ends the method with ArcObjs still Nothing.
            If TempPnts Is Nothing Then Exit Sub
            If TempPnts.Length < 2 Then Exit Sub
            For di As Integer = 0 To TempPnts.Length - 1
                If ComponentMath.IsBreakArc(OriginPt, Radius, HEndAng, Held, TempPnts(di)) Then
                    If ComponentMath.IsBreakArc(CenterPt, TempRadius, 360 - CType(obj, ArcBlock).EndAng, 360 - CType(obj, ArcBlock).StartAng, TempPnts(di)) Then
                        If ComponentMath.IsSamePoint(TempPnts(di), pnts(0)) Or ComponentMath.IsSamePoint(TempPnts(di), pnts(1)) Then
                            Continue For
                        End If
                        ReDim Preserve pnts(pnts.Length)
                        pnts(pnts.Length - 1) = TempPnts(di)
                    End If
                End If
            Next
            OrderArc(pnts, ArcObj)
            If pnts Is Nothing Then Exit Sub
            Dim TempPt As New PointF
            Dim pnts1() As PointDouble
            pnts1 = Nothing
            For dj As Integer = 0 To pnts.Length - 2
                TempPt = ComponentMath.PointDblToPointF(GetMidPt(ArcObj, pnts(dj), pnts(dj + 1)))
                If IsOnObjPath(obj, New PointDouble(TempPt.X, TempPt.Y)) Then
                    If Not IsLineOver Then
                        Continue For
                    End If
                ElseIf Path.IsVisible(TempPt) Then
                    Continue For
                End If
                If pnts1 Is Nothing Then
                    ReDim pnts1(1)
                Else
                    ReDim Preserve pnts1(pnts1.Length + 1)
                End If
                pnts1(pnts1.Length - 2) = pnts(dj)
                pnts1(pnts1.Length - 1) = pnts(dj + 1)
            Next
            If pnts1 Is Nothing Then Exit Sub
            Dim TempArg() As Double = Nothing
            UnionArc(pnts1, OriginPt, TempArg)
            For dj As Integer = 0 To TempArg.Length - 1 Step 2
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(OriginPt, Radius, TempArg(dj), TempArg(dj + 1))
            Next


        End If
    End Sub


    ''' <summary>
    ''' Builds a region code for pt against mbr: 1 for left, 2 for right, 4 for below YMin and 8 for
    ''' above YMax. A result of 0 means inside, and corner regions add two bits, such as 1 + 8 = 9.
    ''' </summary>
    Public Shared Function GetAreaBitValue(ByVal pt As PointDouble, ByVal mbr As MBRDoubleVar) As Integer
        Dim TempValue As Integer = 0
        ' The tests use a margin of one unit, so with XMin 0 a point at X -0.5 still counts as
        ' inside while X -2 adds 1.
        If pt.X < mbr.XMin - 1 Then
            TempValue += 1
        ElseIf pt.X > mbr.XMax + 1 Then
            TempValue += 2
        Else
            TempValue += 0
        End If
        ' The Y bits are set independently of the X bits, so a point at (-5, 150) against a 0..100
        ' rectangle returns 1 + 8 = 9.
        If pt.Y < mbr.YMin - 1 Then
            TempValue += 4
        ElseIf pt.Y > mbr.YMax + 1 Then
            TempValue += 8
        Else
            TempValue += 0
        End If
        Return TempValue
    End Function

    Public Shared Function GetTowLineInterSecPt(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt3 As PointDouble, ByVal pt4 As PointDouble, ByRef cpt As PointDouble) As Boolean

    End Function


End Class
