' Trims the wall outlines of several elements that meet at one cross point, so that neighbouring
' walls end where they intersect. CrossPtAdjust walks the elements in order and pairs each one
' with the next, wrapping around. It sends each pair to a line-line, line-arc, arc-line or arc-arc
' routine according to each element's Type. Each routine finds the intersection of the two offset
' walls from half of each element's thickness, then hands the point to an Update routine. That
' routine moves a line end point in InnerPs or OuterPs, or changes an IntArcs or OutArcs angle.
' All of these arrays are shared class state and are edited in place, so a later pair sees the
' edits of an earlier one.
Imports System.Math
Imports CadLib.CadOperFunc
Imports CadLib.CadDataTypes
Imports ACadLib.CadImport
Imports System.Drawing 'PointF 类位于此命名空间中

Imports Cad3DLib.MultiViews
Imports System.Collections
Imports CadLib.CadMath
Imports Func.ExcelFile
Imports Func
Imports Func.WordFile
Imports SqlDB.ConstSet
Imports CadLib
Imports SqlDB.DBOper
Imports ComponentLib.SubFunc
Imports CPT3D.ConstSet
Imports SolvoTixLib
Imports System.Windows.Forms
Imports ComponentLib.BaseDBOper
Imports System.Data.SqlServerCe
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports CadLib.DWGSet

Partial Public Class AdjustClass1
    Inherits BaseComponet

    '十字中心点调整,首先确定十字交叉的法兰
    Public Sub CrossPtAdjust(ByVal CurPsfids As ArrayList, ByVal CrossPt As PointDouble)
        ' k1 and k2 hold the array indexes of the current element and the one after it, taken as
        ' each element's Angle Mod 100; that remainder, not the position in CurPsfids, addresses
        ' MediPs, MidArcs and the related arrays.
        Dim k1, k2 As Integer
        ' Each element is paired with its successor and the last with the first, so n elements
        ' give n pairs around the cross point; an empty list does nothing and a single element is
        ' paired with itself.
        For i As Integer = 0 To CurPsfids.Count - 1


            If i = CurPsfids.Count - 1 Then
                ' Two Type 1 elements go to the line-line routine and two Type 2 elements to the
                ' arc-arc routine. In any other mix the first element alone decides: Type 1 gives
                ' LineArcAdjust and anything else gives ArcLineAdjust, so an element of another
                ' type is handled as an arc.
                If CType(CurPsfids(i), LineArc).Type = 1 And CType(CurPsfids(0), LineArc).Type = 1 Then
                    k1 = CType(CurPsfids(i), LineArc).Angle Mod 100
                    k2 = CType(CurPsfids(0), LineArc).Angle Mod 100
                    LineLineAdjust(k1, k2, CrossPt)
                ElseIf CType(CurPsfids(i), LineArc).Type = 2 And CType(CurPsfids(0), LineArc).Type = 2 Then
                    k1 = CType(CurPsfids(i), LineArc).Angle Mod 100
                    k2 = CType(CurPsfids(0), LineArc).Angle Mod 100
                    ArcArcAdjust(k1, k2, CrossPt)
                Else
                    If CType(CurPsfids(i), LineArc).Type = 1 Then
                        k1 = CType(CurPsfids(i), LineArc).Angle Mod 100
                        k2 = CType(CurPsfids(0), LineArc).Angle Mod 100
                        LineArcAdjust(k1, k2, CrossPt)
                    Else
                        k1 = CType(CurPsfids(i), LineArc).Angle Mod 100
                        k2 = CType(CurPsfids(0), LineArc).Angle Mod 100
                        ArcLineAdjust(k1, k2, CrossPt)
                    End If
                End If
            Else
                ' Same dispatch for an inner pair (i, i+1); the order matters because the update
                ' routines treat k1 and k2 differently.
                If CType(CurPsfids(i), LineArc).Type = 1 And CType(CurPsfids(i + 1), LineArc).Type = 1 Then
                    k1 = CType(CurPsfids(i), LineArc).Angle Mod 100
                    k2 = CType(CurPsfids(i + 1), LineArc).Angle Mod 100
                    LineLineAdjust(k1, k2, CrossPt)
                ElseIf CType(CurPsfids(i), LineArc).Type = 2 And CType(CurPsfids(i + 1), LineArc).Type = 2 Then
                    k1 = CType(CurPsfids(i), LineArc).Angle Mod 100
                    k2 = CType(CurPsfids(i + 1), LineArc).Angle Mod 100
                    ArcArcAdjust(k1, k2, CrossPt)
                Else
                    If CType(CurPsfids(i), LineArc).Type = 1 Then
                        k1 = CType(CurPsfids(i), LineArc).Angle Mod 100
                        k2 = CType(CurPsfids(i + 1), LineArc).Angle Mod 100
                        LineArcAdjust(k1, k2, CrossPt)
                    Else
                        k1 = CType(CurPsfids(i), LineArc).Angle Mod 100
                        k2 = CType(CurPsfids(i + 1), LineArc).Angle Mod 100

                        ArcLineAdjust(k1, k2, CrossPt)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' For two lines the closing-line routine is tried first, and the intersection is computed only
    ''' when it returns False.
    ''' </summary>
    Public Sub LineLineAdjust(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble)
        Dim Ply1 As Integer
        Dim Ply2 As Integer
        Dim RstPt As PointDouble
        ' The value is half of the thickness GetPlyByType returns for the element's selected type,
        ' rounded by CInt, which rounds halves to even: a thickness of 5 gives 2.5, stored as 2,
        ' and 7 gives 3.5, stored as 4.
        Ply1 = CInt(Me.GetPlyByType(SelectTypes(k1)) / 2)
        Ply2 = CInt(Me.GetPlyByType(SelectTypes(k2)) / 2) '取每个法兰的壁厚

        If AddLineLinecloseLine(k1, k2, Cpt, Ply1, Ply2) Then Exit Sub
        RstPt = New PointDouble

        ' Each line is passed as its first middle point MediPs(k*2) with its half thickness; the
        ' result is written into RstPt, which starts as a fresh point and is checked with
        ' IsPtDblNothing below.
        GetLineLineIntOutPt(MediPs(k1 * 2), Ply1, MediPs(k2 * 2), Ply2, Cpt, RstPt)

        ' When no intersection is found the pair is left unchanged.
        If IsPtDblNothing(RstPt) Then Exit Sub

        UpdateLineLinePt(k1, k2, Cpt, RstPt)

    End Sub

    ''' <summary>
    ''' Unlike the line-line case, the intersection is tried first, and AddLineArcCloseLine is the
    ''' fallback when none is found.
    ''' </summary>
    Public Sub LineArcAdjust(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble)
        Dim Ply1, Ply2 As Integer
        Dim RstPt As PointDouble
        Ply1 = CInt(Me.GetPlyByType(SelectTypes(k1)) / 2)
        Ply2 = CInt(Me.GetPlyByType(ArcSelectTypes(k2)) / 2)  '取每个法兰的壁厚

        RstPt = New PointDouble
        ' The arc is described by the centre, radius and start and end angles of its middle arc
        ' MidArcs(k2), with the half thickness taken from ArcSelectTypes instead of SelectTypes.
        GetLineArcIntOutPt(MediPs(k1 * 2), Ply1, MidArcs(k2).OriginPt, MidArcs(k2).Radius, MidArcs(k2).StartAngle,
                           MidArcs(k2).EndAngle, Ply2, Cpt, RstPt)
        If IsPtDblNothing(RstPt) Then
            AddLineArcCloseLine(k1, k2, Cpt, Ply1, Ply2)
        Else
            UpdateLineArcPt(k1, k2, Cpt, RstPt)
        End If
    End Sub
    ''' <summary>
    ''' This mirrors LineArcAdjust with the arc as k1 and the line as k2, and keeps the same order:
    ''' intersection first, closing line as the fallback.
    ''' </summary>
    Public Sub ArcLineAdjust(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble)
        Dim Ply1, Ply2 As Integer
        Dim RstPt As PointDouble
        Ply1 = CInt(Me.GetPlyByType(ArcSelectTypes(k1)) / 2)
        Ply2 = CInt(Me.GetPlyByType(SelectTypes(k2)) / 2) '取每个法兰的壁厚
        RstPt = New PointDouble

        GetArcLineIntOutPt(MidArcs(k1).OriginPt, MidArcs(k1).Radius, MidArcs(k1).StartAngle, MidArcs(k1).EndAngle, Ply1, MediPs(k2 * 2), Ply2, Cpt, RstPt)
        If IsPtDblNothing(RstPt) Then
            AddArcLineCloseLine(k1, k2, Cpt, Ply1, Ply2)
        Else
            UpdateArcLinePt(k1, k2, Cpt, RstPt)
        End If
    End Sub
    ''' <summary>
    ''' Two arcs have no closing-line fallback: if no intersection is found, nothing is changed.
    ''' </summary>
    Public Sub ArcArcAdjust(ByVal k1 As Integer, ByVal k2 As Integer, ByVal CPt As PointDouble)
        Dim Ply1, Ply2 As Integer
        Dim RstPt As PointDouble
        Ply1 = CInt(Me.GetPlyByType(ArcSelectTypes(k1)) / 2)
        Ply2 = CInt(Me.GetPlyByType(ArcSelectTypes(k2)) / 2) '取每个法兰的壁厚
        RstPt = New PointDouble

        GetArcArcIntOutPt(MidArcs(k1).OriginPt, MidArcs(k1).Radius, MidArcs(k1).StartAngle, MidArcs(k1).EndAngle,
                          Ply1, MidArcs(k2).OriginPt, MidArcs(k2).Radius, MidArcs(k2).StartAngle, MidArcs(k2).EndAngle, Ply2, CPt, RstPt)
        If IsPtDblNothing(RstPt) Then Exit Sub
        UpdateArcArcPt(k1, k2, CPt, RstPt)
    End Sub
    '计算调整后的交点位置
    Public Sub UpdateLineLinePt(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble, ByVal rp As PointDouble)
        ' There are four cases, chosen by which of the two elements has zero thickness; in every
        ' case only the end point slots k*2+1 receive rp.
        If Me.GetPlyByType(SelectTypes(k1)) = 0 AndAlso Me.GetPlyByType(SelectTypes(k2)) = 0 Then
            ' For a zero-thickness element whose inner and outer start points coincide, only the
            ' inner end point of k1 is set; otherwise UpdateLqPt reworks its points, called with
            ' True for k1 and False for k2.
            If IsSamePoint(InnerPs(k1 * 2), OuterPs(k1 * 2)) Then    '去除旧阱头
                InnerPs(k1 * 2 + 1) = rp
            Else
                Me.UpdateLqPt(MediPs(k1 * 2 + 1), MediPs(k1 * 2), InnerPs(k1 * 2),
                                        OuterPs(k1 * 2), k1, rp, True)  '如果没有井头，则除壁直接改变坐标
            End If

            ' The same test for k2 sets the outer end point instead of the inner one.
            If IsSamePoint(InnerPs(k2 * 2), OuterPs(k2 * 2)) Then
                OuterPs(k2 * 2 + 1) = rp
            Else

                Me.UpdateLqPt(MediPs(k2 * 2 + 1), MediPs(k2 * 2), InnerPs(k2 * 2),
                        OuterPs(k2 * 2), k2, rp, False)  '如果没有井头，则除壁直接改变坐标
            End If


        ElseIf Me.GetPlyByType(SelectTypes(k1)) = 0 Then
            If IsSamePoint(InnerPs(k1 * 2), OuterPs(k1 * 2)) Then    '去除旧阱头
                InnerPs(k1 * 2 + 1) = rp
            Else
                Me.UpdateLqPt(MediPs(k1 * 2 + 1), MediPs(k1 * 2), InnerPs(k1 * 2),
                                        OuterPs(k1 * 2), k1, rp, True)  '如果没有井头，则除壁直接改变坐标

            End If
            ' With thickness, rp and the outer start point are tested against the middle line
            ' MediPs(k2*2)..MediPs(k2*2+1): on the same side, rp becomes the outer end point,
            ' otherwise the inner one, so only the wall on rp's side is trimmed.
            Dim lp(1) As PointDouble
            lp(0) = rp
            lp(1) = OuterPs(k2 * 2)

            If IsSameSideToLine(MediPs(k2 * 2), MediPs(k2 * 2 + 1), lp) Then
                OuterPs(k2 * 2 + 1) = rp
            Else
                InnerPs(k2 * 2 + 1) = rp
            End If
        ElseIf Me.GetPlyByType(SelectTypes(k2)) = 0 Then
            ' This mirrors the previous case: k1 has thickness and takes the side test, while k2
            ' has none.
            Dim Lp(1) As PointDouble
            Lp(0) = rp
            Lp(1) = OuterPs(k1 * 2)

            If IsSameSideToLine(MediPs(k1 * 2), MediPs(k1 * 2 + 1), Lp) Then
                OuterPs(k1 * 2 + 1) = rp
            Else
                InnerPs(k1 * 2 + 1) = rp
            End If


            If IsSamePoint(InnerPs(k2 * 2), OuterPs(k2 * 2)) Then    '去除旧阱头
                OuterPs(k2 * 2 + 1) = rp
            Else
                Me.UpdateLqPt(MediPs(k2 * 2 + 1), MediPs(k2 * 2), InnerPs(k2 * 2),
                        OuterPs(k2 * 2), k2, rp, False)  '如果没有井头，则除壁直接改变坐标
            End If

        Else
            Dim Lp(1) As PointDouble
            Lp(0) = rp
            Lp(1) = OuterPs(k1 * 2)

            If IsSameSideToLine(MediPs(k1 * 2), MediPs(k1 * 2 + 1), Lp) Then
                OuterPs(k1 * 2 + 1) = rp
            Else
                InnerPs(k1 * 2 + 1) = rp
            End If
            ' Lp is reused for the second element, and only its reference point changes.
            Lp(0) = rp
            Lp(1) = OuterPs(k2 * 2)

            If IsSameSideToLine(MediPs(k2 * 2), MediPs(k2 * 2 + 1), Lp) Then
                OuterPs(k2 * 2 + 1) = rp
            Else
                InnerPs(k2 * 2 + 1) = rp
            End If
        End If

    End Sub

    Public Sub UpdateLineArcPt(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble, ByVal rp As PointDouble)
        Dim Angle As Double
        Dim Dist As Double

        ' Nothing is changed when both elements have zero thickness.
        If Me.GetPlyByType(SelectTypes(k1)) = 0 AndAlso Me.GetPlyByType(ArcSelectTypes(k2)) = 0 Then

        ElseIf Me.GetPlyByType(SelectTypes(k1)) = 0 Then
            If IsSamePoint(InnerPs(k1 * 2), OuterPs(k1 * 2)) Then    '去除旧阱头
                InnerPs(k1 * 2 + 1) = rp
            Else
                Me.UpdateLqPt(MediPs(k1 * 2 + 1), MediPs(k1 * 2), InnerPs(k1 * 2),
                                        OuterPs(k1 * 2), k1, rp, True)  '如果没有井头，则除壁直接改变坐标


            End If
            ' The line's end point is then also set by the side test, so the slot chosen there may
            ' overwrite what the branch above wrote.
            Dim lp(1) As PointDouble
            lp(0) = rp
            lp(1) = OuterPs(k1 * 2)

            If IsSameSideToLine(MediPs(k1 * 2), MediPs(k1 * 2 + 1), lp) Then
                OuterPs(k1 * 2 + 1) = rp
            Else
                InnerPs(k1 * 2 + 1) = rp
            End If
            ' The cross point's angle about the middle arc's centre is compared with the middle
            ' arc's start angle to tell whether the junction is at the arc's start or its end.
            Angle = GetLineAngle(Cpt, MidArcs(k2).OriginPt)
            Dist = CalcDistance(rp, MidArcs(k2).OriginPt)
            ' A distance within 1 of the inner arc's radius, measured from the middle arc's
            ' centre, selects the inner arc; any other distance edits the outer arc.
            If Abs(Dist - IntArcs(k2).Radius) < 1 Then
                ' The cross point counts as the arc's start when its angle is within 0.1 of the
                ' start angle, or when the two differ by 360 within 0.1 because one angle is
                ' wrapped; the start angle is then set to rp's angle, plus 360 in the wrapped
                ' case.
                If Abs(Angle - MidArcs(k2).StartAngle) < 0.1 Then
                    IntArcs(k2).StartAngle = GetLineAngle(rp, IntArcs(k2).OriginPt)
                ElseIf Abs(Abs(Angle - MidArcs(k2).StartAngle) - 360) < 0.1 Then
                    IntArcs(k2).StartAngle = GetLineAngle(rp, IntArcs(k2).OriginPt) + 360
                Else
                    ' Otherwise the end angle moves to rp, with 360 added when rp's angle is below
                    ' the middle arc's start angle: a start of 350 with rp at 10 gives an end of
                    ' 370, which stays after the start.
                    If MidArcs(k2).StartAngle < GetLineAngle(rp, IntArcs(k2).OriginPt) Then
                        IntArcs(k2).EndAngle = GetLineAngle(rp, IntArcs(k2).OriginPt)
                    Else
                        IntArcs(k2).EndAngle = GetLineAngle(rp, IntArcs(k2).OriginPt) + 360
                    End If
                End If
            Else
                If Abs(Angle - MidArcs(k2).StartAngle) < 0.1 Then
                    OutArcs(k2).StartAngle = GetLineAngle(rp, OutArcs(k2).OriginPt)
                ElseIf Abs(Abs(Angle - MidArcs(k2).StartAngle) - 360) < 0.1 Then
                    OutArcs(k2).StartAngle = GetLineAngle(rp, OutArcs(k2).OriginPt) + 360
                Else
                    If MidArcs(k2).StartAngle < GetLineAngle(rp, OutArcs(k2).OriginPt) Then
                        OutArcs(k2).EndAngle = GetLineAngle(rp, OutArcs(k2).OriginPt)
                    Else
                        OutArcs(k2).EndAngle = GetLineAngle(rp, OutArcs(k2).OriginPt) + 360
                    End If
                End If
            End If


        ElseIf Me.GetPlyByType(ArcSelectTypes(k2)) = 0 Then
            ' With a zero-thickness arc only the line side is trimmed, and the arc's angles stay
            ' as they are.
            Dim lp(1) As PointDouble
            lp(0) = rp
            lp(1) = OuterPs(k1 * 2)

            If IsSameSideToLine(MediPs(k1 * 2), MediPs(k1 * 2 + 1), lp) Then
                OuterPs(k1 * 2 + 1) = rp
            Else
                InnerPs(k1 * 2 + 1) = rp
            End If

        Else
            ' With both thicknesses present, the line takes the side test and the arc takes the
            ' angle update, in that order.
            Dim lp(1) As PointDouble
            lp(0) = rp
            lp(1) = OuterPs(k1 * 2)

            If IsSameSideToLine(MediPs(k1 * 2), MediPs(k1 * 2 + 1), lp) Then
                OuterPs(k1 * 2 + 1) = rp
            Else
                InnerPs(k1 * 2 + 1) = rp
            End If


            Angle = GetLineAngle(Cpt, MidArcs(k2).OriginPt)
            Dist = CalcDistance(rp, MidArcs(k2).OriginPt)
            If Abs(Dist - IntArcs(k2).Radius) < 1 Then
                If Abs(Angle - MidArcs(k2).StartAngle) < 0.1 Then
                    IntArcs(k2).StartAngle = GetLineAngle(rp, IntArcs(k2).OriginPt)
                ElseIf Abs(Abs(Angle - MidArcs(k2).StartAngle) - 360) < 0.1 Then
                    IntArcs(k2).StartAngle = GetLineAngle(rp, IntArcs(k2).OriginPt) + 360
                Else
                    If MidArcs(k2).StartAngle < GetLineAngle(rp, IntArcs(k2).OriginPt) Then
                        IntArcs(k2).EndAngle = GetLineAngle(rp, IntArcs(k2).OriginPt)
                    Else
                        IntArcs(k2).EndAngle = GetLineAngle(rp, IntArcs(k2).OriginPt) + 360
                    End If
                End If
            Else
                If Abs(Angle - MidArcs(k2).StartAngle) < 0.1 Then
                    OutArcs(k2).StartAngle = GetLineAngle(rp, OutArcs(k2).OriginPt)
                ElseIf Abs(Abs(Angle - MidArcs(k2).StartAngle) - 360) < 0.1 Then
                    OutArcs(k2).StartAngle = GetLineAngle(rp, OutArcs(k2).OriginPt) + 360
                Else
                    If MidArcs(k2).StartAngle < GetLineAngle(rp, OutArcs(k2).OriginPt) Then
                        OutArcs(k2).EndAngle = GetLineAngle(rp, OutArcs(k2).OriginPt)
                    Else
                        OutArcs(k2).EndAngle = GetLineAngle(rp, OutArcs(k2).OriginPt) + 360
                    End If
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' The arc comes first: arc k1 is updated without any thickness check, then line k2 takes rp
    ''' through the same side test as in UpdateLineLinePt.
    ''' </summary>
    Public Sub UpdateArcLinePt(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble, ByVal rp As PointDouble)
        Dim Angle As Double
        Dim Dist As Double

        Angle = GetLineAngle(Cpt, MidArcs(k1).OriginPt)
        Dist = CalcDistance(rp, MidArcs(k1).OriginPt)
        ' Lying within 1 of the inner radius picks the inner arc, and any other distance picks the
        ' outer arc; the angle rules match those in UpdateLineArcPt.
        If Abs(Dist - IntArcs(k1).Radius) < 1 Then
            If Abs(Angle - MidArcs(k1).StartAngle) < 0.1 Then
                IntArcs(k1).StartAngle = GetLineAngle(rp, IntArcs(k1).OriginPt)
            ElseIf Abs(Abs(Angle - MidArcs(k1).StartAngle) - 360) < 0.1 Then
                IntArcs(k1).StartAngle = GetLineAngle(rp, IntArcs(k1).OriginPt) + 360
            Else
                If MidArcs(k1).StartAngle < GetLineAngle(rp, IntArcs(k1).OriginPt) Then
                    IntArcs(k1).EndAngle = GetLineAngle(rp, IntArcs(k1).OriginPt)
                Else
                    IntArcs(k1).EndAngle = GetLineAngle(rp, IntArcs(k1).OriginPt) + 360
                End If
            End If
        Else
            If Abs(Angle - MidArcs(k1).StartAngle) < 0.1 Then
                OutArcs(k1).StartAngle = GetLineAngle(rp, OutArcs(k1).OriginPt)
            ElseIf Abs(Abs(Angle - MidArcs(k1).StartAngle) - 360) < 0.1 Then
                OutArcs(k1).StartAngle = GetLineAngle(rp, OutArcs(k1).OriginPt) + 360
            Else
                If MidArcs(k1).StartAngle < GetLineAngle(rp, OutArcs(k1).OriginPt) Then
                    OutArcs(k1).EndAngle = GetLineAngle(rp, OutArcs(k1).OriginPt)
                Else
                    OutArcs(k1).EndAngle = GetLineAngle(rp, OutArcs(k1).OriginPt) + 360
                End If
            End If
        End If


        ' For the line, rp replaces the outer end point when it lies on the same side of the
        ' middle line as the outer start point, and the inner end point otherwise.
        Dim Lp(1) As PointDouble
        Lp(0) = rp
        Lp(1) = OuterPs(k2 * 2)

        If IsSameSideToLine(MediPs(k2 * 2), MediPs(k2 * 2 + 1), Lp) Then
            OuterPs(k2 * 2 + 1) = rp
        Else
            InnerPs(k2 * 2 + 1) = rp
        End If


    End Sub

    ''' <summary>
    ''' The arc angle update is applied to both arcs in turn with no thickness checks, and each arc
    ''' may change its inner or its outer arc independently.
    ''' </summary>
    Public Sub UpdateArcArcPt(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble, ByVal rp As PointDouble)
        Dim Angle As Double
        Dim Dist As Double
        ' The angle and distance are measured from the middle arc's centre, while the new start or
        ' end angle is measured from the centre of the arc being edited.
        Angle = GetLineAngle(Cpt, MidArcs(k1).OriginPt)
        Dist = CalcDistance(rp, MidArcs(k1).OriginPt)
        If Abs(Dist - IntArcs(k1).Radius) < 1 Then
            If Abs(Angle - MidArcs(k1).StartAngle) < 0.1 Then
                IntArcs(k1).StartAngle = GetLineAngle(rp, IntArcs(k1).OriginPt)
            ElseIf Abs(Abs(Angle - MidArcs(k1).StartAngle) - 360) < 0.1 Then
                IntArcs(k1).StartAngle = GetLineAngle(rp, IntArcs(k1).OriginPt) + 360
            Else
                If MidArcs(k1).StartAngle < GetLineAngle(rp, IntArcs(k1).OriginPt) Then
                    IntArcs(k1).EndAngle = GetLineAngle(rp, IntArcs(k1).OriginPt)
                Else
                    IntArcs(k1).EndAngle = GetLineAngle(rp, IntArcs(k1).OriginPt) + 360
                End If
            End If
        Else
            If Abs(Angle - MidArcs(k1).StartAngle) < 0.1 Then
                OutArcs(k1).StartAngle = GetLineAngle(rp, OutArcs(k1).OriginPt)
            ElseIf Abs(Abs(Angle - MidArcs(k1).StartAngle) - 360) < 0.1 Then
                OutArcs(k1).StartAngle = GetLineAngle(rp, OutArcs(k1).OriginPt) + 360
            Else
                If MidArcs(k1).StartAngle < GetLineAngle(rp, OutArcs(k1).OriginPt) Then
                    OutArcs(k1).EndAngle = GetLineAngle(rp, OutArcs(k1).OriginPt)
                Else
                    OutArcs(k1).EndAngle = GetLineAngle(rp, OutArcs(k1).OriginPt) + 360
                End If
            End If
        End If


        ' Angle and Dist are recomputed for the second arc, because its centre differs from the
        ' first arc's.
        Angle = GetLineAngle(Cpt, MidArcs(k2).OriginPt)
        Dist = CalcDistance(rp, MidArcs(k2).OriginPt)
        If Abs(Dist - IntArcs(k2).Radius) < 1 Then
            If Abs(Angle - MidArcs(k2).StartAngle) < 0.1 Then
                IntArcs(k2).StartAngle = GetLineAngle(rp, IntArcs(k2).OriginPt)
            ElseIf Abs(Abs(Angle - MidArcs(k2).StartAngle) - 360) < 0.1 Then
                IntArcs(k2).StartAngle = GetLineAngle(rp, IntArcs(k2).OriginPt) + 360
            Else
                If MidArcs(k2).StartAngle < GetLineAngle(rp, IntArcs(k2).OriginPt) Then
                    IntArcs(k2).EndAngle = GetLineAngle(rp, IntArcs(k2).OriginPt)
                Else
                    IntArcs(k2).EndAngle = GetLineAngle(rp, IntArcs(k2).OriginPt) + 360
                End If
            End If
        Else
            If Abs(Angle - MidArcs(k2).StartAngle) < 0.1 Then
                OutArcs(k2).StartAngle = GetLineAngle(rp, OutArcs(k2).OriginPt)
            ElseIf Abs(Abs(Angle - MidArcs(k2).StartAngle) - 360) < 0.1 Then
                OutArcs(k2).StartAngle = GetLineAngle(rp, OutArcs(k2).OriginPt) + 360
            Else
                If MidArcs(k2).StartAngle < GetLineAngle(rp, OutArcs(k2).OriginPt) Then
                    OutArcs(k2).EndAngle = GetLineAngle(rp, OutArcs(k2).OriginPt)
                Else
                    OutArcs(k2).EndAngle = GetLineAngle(rp, OutArcs(k2).OriginPt) + 360
                End If
            End If
        End If

    End Sub

End Class
