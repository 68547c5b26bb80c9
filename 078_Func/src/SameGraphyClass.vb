' Classifies a CAD outline into a named section shape by comparing it with reference templates.
' The rectangle, T, L and cross checks reject arcs and ellipses, turn a polyline into a UnionBlock
' of two-point segments, and pass it with a template to IsSameAreaGraphy. That routine orders both
' shapes' vertices and builds per-edge tables of length and corner angle. It then looks for a
' cyclic shift of the template's table, walked forward or backward, that matches the candidate's
' table. GetJMType runs the checks in a fixed order and returns the label of the first one that
' succeeds.
Imports CadLib

Partial Public Class SameGraphyClass

    ''' <summary>
    ''' Non-polyline input is assigned directly to a UnionBlock variable, so it must already be a
    ''' UnionBlock or the conversion fails at run time.
    ''' </summary>
    Shared Function IsJX(ByVal Obj As GraphicsBlock) As Boolean
        If TypeOf Obj Is ArcBlock Or TypeOf Obj Is EllipseBlock Then Return False
        Dim Obj1 As UnionBlock
        Dim Obj2 As UnionBlock = Nothing
        If TypeOf Obj Is PolyLineBlock Then
            LineToUnion(Obj, Obj2)
        Else
            Obj2 = Obj
        End If
        Obj1 = GetJXObj()
        Return IsSameAreaGraphy(Obj2, Obj1)
    End Function


    '2--	L形
    Shared Function IsLX(ByVal Obj As GraphicsBlock) As Boolean
        If TypeOf Obj Is ArcBlock Or TypeOf Obj Is EllipseBlock Then Return False
        Dim Obj1 As UnionBlock
        Dim Obj2 As UnionBlock = Nothing
        If TypeOf Obj Is PolyLineBlock Then
            LineToUnion(Obj, Obj2)
        Else
            Obj2 = Obj
        End If
        ' Two L templates are tried. The second is checked only when the first fails, and a match
        ' on either gives True.
        Obj1 = GetLXObj1()
        If Not IsSameAreaGraphy(Obj2, Obj1) Then
            Obj1 = GetLXObj2()
            Return IsSameAreaGraphy(Obj2, Obj1)
        End If
        Return True
    End Function


    Shared Function IsTX(ByVal Obj As GraphicsBlock) As Boolean
        If TypeOf Obj Is ArcBlock Or TypeOf Obj Is EllipseBlock Then Return False
        Dim Obj1 As UnionBlock
        Dim Obj2 As UnionBlock = Nothing
        If TypeOf Obj Is PolyLineBlock Then
            LineToUnion(Obj, Obj2)
        Else
            Obj2 = Obj
        End If
        Obj1 = GetTXObj()
        Return IsSameAreaGraphy(Obj2, Obj1)

    End Function


    Shared Function IsSZX(ByVal Obj As GraphicsBlock) As Boolean
        If TypeOf Obj Is ArcBlock Or TypeOf Obj Is EllipseBlock Then Return False
        Dim Obj1 As UnionBlock
        Dim Obj2 As UnionBlock = Nothing
        If TypeOf Obj Is PolyLineBlock Then
            LineToUnion(Obj, Obj2)
        Else
            Obj2 = Obj
        End If
        ' This check uses the same conversion and arc/ellipse exclusion as the other checks; only
        ' the template differs.
        Obj1 = GetSZXObj()
        Return IsSameAreaGraphy(Obj2, Obj1)

    End Function

    ''' <summary>
    ''' Returns True exactly for arcs and ellipses, the types every other check rejects, so curved
    ''' outlines can only be labelled round.
    ''' </summary>
    Shared Function IsYX(ByVal Obj As GraphicsBlock) As Boolean
        If TypeOf Obj Is ArcBlock Or TypeOf Obj Is EllipseBlock Then Return True
        Return False

    End Function
    ''' <summary>
    ''' Order matters because matching looks at corner angles only, so the first check that succeeds
    ''' wins. Arcs and ellipses fall past the first four checks to the round label (圆形), and
    ''' anything left unmatched is labelled irregular (异形).
    ''' </summary>
    Shared Function GetJMType(ByVal obj As GraphicsBlock) As String
        If IsJX(obj) Then Return "矩形"
        If IsTX(obj) Then Return "T形"
        If IsLX(obj) Then Return "L形"
        If IsSZX(obj) Then Return "十字形"
        If IsYX(obj) Then Return "圆形"
        Return "异形"
    End Function

    Private Shared Function IsSameDefind(ByVal obj As GraphicsBlock, ByRef Angle As Double, ByRef insertpt As PointDouble) As Boolean
    End Function
    ''' <summary>
    ''' Splits a polyline of n points into n-1 members, each a PolyLineBlock of two consecutive
    ''' points; for example, 5 points give 4 segments. Fewer than two points give an empty union.
    ''' </summary>
    Private Shared Sub LineToUnion(ByVal lineobj As PolyLineBlock, ByRef unionObj As UnionBlock)
        unionObj = New UnionBlock
        For i As Integer = 0 To lineobj.ps.Length - 2
            Dim linetemp As New PolyLineBlock
            Dim pt(1) As PointDouble
            pt(0) = lineobj.ps(i)
            pt(1) = lineobj.ps(i + 1)
            linetemp.ps = pt
            unionObj.data.Add(linetemp)
        Next
    End Sub
    ''' <summary>
    ''' Works like the two-argument overload, but edges must also agree in length to within about
    ''' one unit. On success, angle receives the rotation between the matched candidate edge and the
    ''' template's first edge, and insertpt receives DefualInsertPt shifted to match.
    ''' </summary>
    Private Shared Function IsSameAreaGraphy(ByVal obj As UnionBlock, ByVal SrcObj As UnionBlock, ByVal DefualInsertPt As PointDouble, ByRef angle As Double, ByRef insertpt As PointDouble) As Boolean
        ' Both shapes must have the same number of members and the same split between polyline and
        ' non-polyline members before any geometry is compared.
        If obj.data.Count <> SrcObj.data.Count Then Return False
        Dim line1cnt As Integer = 0
        Dim arccnt As Integer = 0

        Dim line2cnt As Integer = 0
        Dim arccnt1 As Integer = 0
        For i As Integer = 1 To obj.data.Count
            If TypeOf obj.data(i) Is PolyLineBlock Then
                line1cnt += 1
            Else
                arccnt += 1
            End If
        Next

        For i As Integer = 1 To SrcObj.data.Count
            If TypeOf SrcObj.data(i) Is PolyLineBlock Then
                line2cnt += 1
            Else
                arccnt1 += 1
            End If
        Next
        If line1cnt <> line2cnt Or arccnt <> arccnt1 Then Return False
        Dim pts() As PointDouble = Nothing
        Dim pts1() As PointDouble = Nothing
        ' GetUnionOrderPS fills each array with the union's vertices in order. Shapes with fewer
        ' than two points, or with different point counts, are rejected.
        ComponentMath.GetUnionOrderPS(obj, pts)
        ComponentMath.GetUnionOrderPS(SrcObj, pts1)
        If pts Is Nothing OrElse pts.Length < 2 Then Return False
        If pts1 Is Nothing OrElse pts1.Length < 2 Then Return False
        If pts.Length <> pts1.Length Then Return False
        ' Each table holds one entry per edge, Length - 1 entries in all. For i >= 2, entry i-1
        ' holds edge pts(i-1)→pts(i) and the corner at pts(i-1) between its neighbours pts(i-2)
        ' and pts(i).
        Dim SrcInfo(pts.Length - 2) As GraphyInfo
        Dim dstInfo(pts1.Length - 2) As GraphyInfo
        Dim DstInfo1(pts1.Length - 2) As GraphyInfo
        For i As Integer = 2 To pts.Length - 1
            SrcInfo(i - 1).Len = ComponentMath.CalcDistance(pts(i), pts(i - 1))
            SrcInfo(i - 1).Ang = ComponentMath.GetTowLinesAngle(pts(i), pts(i - 2), pts(i - 1))
            SrcInfo(i - 1).pt1 = pts(i)
            SrcInfo(i - 1).pt2 = pts(i - 1)
        Next
        ' Entry 0 wraps around: its corner at pts(0) takes pts(Length-2) as the previous point,
        ' which treats the list as closed with the last point repeating the first. For example, a
        ' rectangle p0..p4 with p4 = p0 gives 4 entries, and entry 0's corner at p0 lies between
        ' p1 and p3.
        SrcInfo(0).Len = ComponentMath.CalcDistance(pts(1), pts(0))
        SrcInfo(0).Ang = ComponentMath.GetTowLinesAngle(pts(1), pts(pts.Length - 2), pts(0))
        SrcInfo(0).pt1 = pts(1)
        SrcInfo(0).pt2 = pts(0)

        For i As Integer = 2 To pts1.Length - 1
            dstInfo(i - 1).Len = ComponentMath.CalcDistance(pts1(i), pts1(i - 1))
            dstInfo(i - 1).Ang = ComponentMath.GetTowLinesAngle(pts1(i), pts1(i - 2), pts1(i - 1))
            dstInfo(i - 1).pt1 = pts1(i)
            dstInfo(i - 1).pt2 = pts1(i - 1)
        Next
        dstInfo(0).Len = ComponentMath.CalcDistance(pts1(1), pts1(0))
        dstInfo(0).Ang = ComponentMath.GetTowLinesAngle(pts1(1), pts1(pts1.Length - 2), pts1(0))
        dstInfo(0).pt1 = pts1(1)
        dstInfo(0).pt2 = pts1(0)


        ' DstInfo1 describes the template walked the other way. Each edge keeps its length but
        ' takes the corner at its far end pts1(i), between pts1(i-1) and pts1(i+1), wrapping to
        ' pts1(1) after the last point. Reversing this array makes DstInforeverse(0) the first
        ' edge of the backward walk, so a candidate whose vertices run in the opposite direction
        ' can still match.
        For i As Integer = 2 To pts1.Length - 1
            DstInfo1(i - 1).Len = ComponentMath.CalcDistance(pts1(i), pts1(i - 1))
            If i = pts1.Length - 1 Then
                DstInfo1(i - 1).Ang = ComponentMath.GetTowLinesAngle(pts1(i - 1), pts1(1), pts1(i))
            Else
                DstInfo1(i - 1).Ang = ComponentMath.GetTowLinesAngle(pts1(i - 1), pts1(i + 1), pts1(i))
            End If
            DstInfo1(i - 1).pt1 = pts1(i)
            DstInfo1(i - 1).pt2 = pts1(i - 1)
        Next
        DstInfo1(0).Len = ComponentMath.CalcDistance(pts1(1), pts1(0))
        DstInfo1(0).Ang = ComponentMath.GetTowLinesAngle(pts1(0), pts1(2), pts1(1))
        DstInfo1(0).pt1 = pts1(1)
        DstInfo1(0).pt2 = pts1(0)
        Dim DstInforeverse(pts1.Length - 2) As GraphyInfo
        For i As Integer = 0 To DstInfo1.Length - 1
            DstInforeverse(DstInfo1.Length - i - 1) = DstInfo1(i)
        Next

        ' Cyclic search: for each candidate edge i that matches template entry 0, entries i..end
        ' are compared with template entries 0..end-i, then entries 0..i-1 with the template's
        ' last i entries. With 4 entries and i = 2, Src(2),Src(3) are checked against
        ' dst(0),dst(1), then Src(0),Src(1) against dst(2),dst(3).
        For i As Integer = 0 To SrcInfo.Length - 1
            If System.Math.Abs(SrcInfo(i).Len - dstInfo(0).Len) <= 1 AndAlso ComponentMath.IsSameAngle1(SrcInfo(i).Ang, dstInfo(0).Ang) Then
                Dim k As Integer = 0
                For k = i To SrcInfo.Length - 1
                    If Math.Abs(SrcInfo(k).Len - dstInfo(k - i).Len) >= 1 OrElse Not ComponentMath.IsSameAngle1(SrcInfo(k).Ang, dstInfo(k - i).Ang) Then Exit For
                Next
                If k = SrcInfo.Length Then
                    For k = 0 To i - 1
                        If Math.Abs(SrcInfo(k).Len - dstInfo(dstInfo.Length - i + k).Len) >= 1 OrElse Not ComponentMath.IsSameAngle1(SrcInfo(k).Ang, dstInfo(dstInfo.Length - i + k).Ang) Then Exit For
                    Next
                    If k = i Then
                        ' The rotation is measured at the intersection of the matched candidate
                        ' edge's line and the template's first edge line, between their start
                        ' points. Parallel lines give no intersection and an angle of 0.
                        Dim insertPt1 As PointDouble = ComponentMath.GetTowLineIntersecPt(SrcInfo(i).pt1, SrcInfo(i).pt2, dstInfo(0).pt1, dstInfo(0).pt2)
                        If ComponentMath.IsPtDblNothing(insertPt1) Then
                            angle = 0
                        Else
                            angle = ComponentMath.GetTowLinesAngle(dstInfo(0).pt1, SrcInfo(i).pt1, insertPt1)
                        End If

                        ' RotatePoint turns pt about DefualInsertPt by that angle. insertpt is
                        ' then DefualInsertPt moved by the direction and distance between the
                        ' matched candidate point and the rotated template point.
                        Dim pt As PointDouble = dstInfo(0).pt1
                        ComponentMath.RotatePoint(pt, angle, DefualInsertPt)
                        insertpt = ComponentMath.GetExtendPt(DefualInsertPt, ComponentMath.GetLineAngle(SrcInfo(i).pt1, pt), ComponentMath.CalcDistance(pt, SrcInfo(i).pt1))
                        Return True
                    End If
                End If
            End If
        Next


        ' This second pass repeats the search against the backward template table and derives the
        ' angle and insert point the same way.
        For i As Integer = 0 To SrcInfo.Length - 1
            If System.Math.Abs(SrcInfo(i).Len - DstInforeverse(0).Len) <= 1 AndAlso ComponentMath.IsSameAngle1(SrcInfo(i).Ang, DstInforeverse(0).Ang) Then
                Dim k As Integer = 0
                For k = i To SrcInfo.Length - 1
                    If Math.Abs(SrcInfo(k).Len - DstInforeverse(k - i).Len) >= 1 OrElse Not ComponentMath.IsSameAngle1(SrcInfo(k).Ang, DstInforeverse(k - i).Ang) Then Exit For
                Next
                If k = SrcInfo.Length Then
                    For k = 0 To i - 1
                        If Math.Abs(SrcInfo(k).Len - DstInforeverse(DstInforeverse.Length - i + k).Len) >= 1 OrElse Not ComponentMath.IsSameAngle1(SrcInfo(k).Ang, DstInforeverse(DstInforeverse.Length - i + k).Ang) Then Exit For
                    Next
                    If k = i Then
                        Dim insertPt1 As PointDouble = ComponentMath.GetTowLineIntersecPt(SrcInfo(i).pt1, SrcInfo(i).pt2, DstInforeverse(0).pt1, DstInforeverse(0).pt2)
                        If ComponentMath.IsPtDblNothing(insertPt1) Then
                            angle = 0
                        Else
                            angle = ComponentMath.GetTowLinesAngle(DstInforeverse(0).pt1, SrcInfo(i).pt1, insertPt1)
                        End If

                        Dim pt As PointDouble = DstInforeverse(0).pt1
                        ComponentMath.RotatePoint(pt, angle, DefualInsertPt)
                        insertpt = ComponentMath.GetExtendPt(DefualInsertPt, ComponentMath.GetLineAngle(SrcInfo(i).pt1, pt), ComponentMath.CalcDistance(pt, SrcInfo(i).pt1))
                        Return True
                    End If

                End If
            End If
        Next



        Return False
    End Function

    ''' <summary>
    ''' Matches by corner angles alone, so size is ignored: rectangles of 100 by 20 and 5 by 5
    ''' produce the same angle table and match each other. Returns True on the first cyclic
    ''' alignment found, forward or backward.
    ''' </summary>
    Private Shared Function IsSameAreaGraphy(ByVal obj As UnionBlock, ByVal SrcObj As UnionBlock) As Boolean
        If obj.data.Count <> SrcObj.data.Count Then Return False
        Dim line1cnt As Integer = 0
        Dim arccnt As Integer = 0

        Dim line2cnt As Integer = 0
        Dim arccnt1 As Integer = 0
        For i As Integer = 1 To obj.data.Count
            If TypeOf obj.data(i) Is PolyLineBlock Then
                line1cnt += 1
            Else
                arccnt += 1
            End If
        Next

        For i As Integer = 1 To SrcObj.data.Count
            If TypeOf SrcObj.data(i) Is PolyLineBlock Then
                line2cnt += 1
            Else
                arccnt1 += 1
            End If
        Next
        If line1cnt <> line2cnt Or arccnt <> arccnt1 Then Return False
        ' Vertex ordering and the edge tables are built exactly as in the five-argument overload;
        ' only the matching tests differ.
        Dim pts() As PointDouble = Nothing
        Dim pts1() As PointDouble = Nothing
        ComponentMath.GetUnionOrderPS(obj, pts)
        ComponentMath.GetUnionOrderPS(SrcObj, pts1)
        If pts Is Nothing OrElse pts.Length < 2 Then Return False
        If pts1 Is Nothing OrElse pts1.Length < 2 Then Return False
        If pts.Length <> pts1.Length Then Return False
        Dim SrcInfo(pts.Length - 2) As GraphyInfo
        Dim dstInfo(pts1.Length - 2) As GraphyInfo
        Dim DstInfo1(pts1.Length - 2) As GraphyInfo
        For i As Integer = 2 To pts.Length - 1
            SrcInfo(i - 1).Len = ComponentMath.CalcDistance(pts(i), pts(i - 1))
            SrcInfo(i - 1).Ang = ComponentMath.GetTowLinesAngle(pts(i), pts(i - 2), pts(i - 1))
            SrcInfo(i - 1).pt1 = pts(i)
            SrcInfo(i - 1).pt2 = pts(i - 1)
        Next
        SrcInfo(0).Len = ComponentMath.CalcDistance(pts(1), pts(0))
        SrcInfo(0).Ang = ComponentMath.GetTowLinesAngle(pts(1), pts(pts.Length - 2), pts(0))
        SrcInfo(0).pt1 = pts(1)
        SrcInfo(0).pt2 = pts(0)

        For i As Integer = 2 To pts1.Length - 1
            dstInfo(i - 1).Len = ComponentMath.CalcDistance(pts1(i), pts1(i - 1))
            dstInfo(i - 1).Ang = ComponentMath.GetTowLinesAngle(pts1(i), pts1(i - 2), pts1(i - 1))
            dstInfo(i - 1).pt1 = pts1(i)
            dstInfo(i - 1).pt2 = pts1(i - 1)
        Next
        dstInfo(0).Len = ComponentMath.CalcDistance(pts1(1), pts1(0))
        dstInfo(0).Ang = ComponentMath.GetTowLinesAngle(pts1(1), pts1(pts1.Length - 2), pts1(0))
        dstInfo(0).pt1 = pts1(1)
        dstInfo(0).pt2 = pts1(0)


        For i As Integer = 2 To pts1.Length - 1
            DstInfo1(i - 1).Len = ComponentMath.CalcDistance(pts1(i), pts1(i - 1))
            If i = pts1.Length - 1 Then
                DstInfo1(i - 1).Ang = ComponentMath.GetTowLinesAngle(pts1(i - 1), pts1(1), pts1(i))
            Else
                DstInfo1(i - 1).Ang = ComponentMath.GetTowLinesAngle(pts1(i - 1), pts1(i + 1), pts1(i))
            End If
            DstInfo1(i - 1).pt1 = pts1(i)
            DstInfo1(i - 1).pt2 = pts1(i - 1)
        Next
        DstInfo1(0).Len = ComponentMath.CalcDistance(pts1(1), pts1(0))
        DstInfo1(0).Ang = ComponentMath.GetTowLinesAngle(pts1(0), pts1(2), pts1(1))
        DstInfo1(0).pt1 = pts1(1)
        DstInfo1(0).pt2 = pts1(0)
        Dim DstInforeverse(pts1.Length - 2) As GraphyInfo
        For i As Integer = 0 To DstInfo1.Length - 1
            DstInforeverse(DstInfo1.Length - i - 1) = DstInfo1(i)
        Next

        ' Uses the same cyclic alignment as above without the length test; IsSameAngle1 alone
        ' decides whether two corners are equal.
        For i As Integer = 0 To SrcInfo.Length - 1
            If ComponentMath.IsSameAngle1(SrcInfo(i).Ang, dstInfo(0).Ang) Then
                Dim k As Integer = 0
                For k = i To SrcInfo.Length - 1
                    If Not ComponentMath.IsSameAngle1(SrcInfo(k).Ang, dstInfo(k - i).Ang) Then Exit For
                Next
                If k = SrcInfo.Length Then
                    For k = 0 To i - 1
                        If Not ComponentMath.IsSameAngle1(SrcInfo(k).Ang, dstInfo(dstInfo.Length - i + k).Ang) Then Exit For
                    Next
                    If k = i Then

                        Return True
                    End If
                End If
            End If
        Next


        ' This backward pass catches candidates whose vertices are ordered opposite to the
        ' template's.
        For i As Integer = 0 To SrcInfo.Length - 1
            If ComponentMath.IsSameAngle1(SrcInfo(i).Ang, DstInforeverse(0).Ang) Then
                Dim k As Integer = 0
                For k = i To SrcInfo.Length - 1
                    If Not ComponentMath.IsSameAngle1(SrcInfo(k).Ang, DstInforeverse(k - i).Ang) Then Exit For
                Next
                If k = SrcInfo.Length Then
                    For k = 0 To i - 1
                        If Not ComponentMath.IsSameAngle1(SrcInfo(k).Ang, DstInforeverse(DstInforeverse.Length - i + k).Ang) Then Exit For
                    Next
                    If k = i Then

                        Return True
                    End If
                End If
            End If
        Next


        Return False
    End Function
End Class
