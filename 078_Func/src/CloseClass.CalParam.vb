' Collects the polylines and arcs of one or more CAD layers into a shared endpoint graph, finds
' the endpoints that only one object touches, and builds small joining shapes for pairs of
' graphics. Every public entry point first calls InitParam. FindAllLineByfids then fills AllPs
' with distinct endpoints, LinkPsAngle with one Collection of Angle records per endpoint, and
' DataPs with one Data record per object. CheckLines walks the free endpoints, hands each one to
' Check1 or Check3, and finishes with CheckPZX. GetIntOutGraphy does not read or change that
' shared state.
Option Strict Off
Option Explicit On

Imports CadLib.CadStructure
Imports CadLib.CadOperation
Imports SqlDB.ADO
Partial Public Class CloseClass

    ''' <summary>
    ''' Returns the shape that continues from spt, and moves the ByRef spt to that shape's last
    ''' point so the caller can chain the next call from it. When both objects are of the same kind,
    ''' it builds a three-point cap across the end of obj1 at cpt, reaching length1 to each side.
    ''' Otherwise it joins spt to a point computed from both objects and both lengths, or to the two
    ''' points from GetPs when there is no such point. IsS picks whether obj1 or obj2 decides
    ''' between a polyline and an arc.
    ''' </summary>
    Private Function GetIntOutGraphy(ByRef spt As CadLib.PointDouble, ByVal obj1 As CadLib.GraphicsBlock, ByVal length1 As Double, ByVal obj2 As CadLib.GraphicsBlock, ByVal length2 As Double, ByVal IsS As Boolean, ByVal cpt As CadLib.PointDouble) As CadLib.GraphicsBlock
        Dim sbPt As CadLib.PointDouble
        Dim ePt As CadLib.PointDouble
        Dim tAry() As CadLib.PointDouble

        Dim fGy As CadLib.GraphicsBlock


        '两个对象都为一个类型的
        If IsSameGraphy(obj1, obj2) Then
            '同一种图元
            GetIntOutGraphy = Nothing
            ' Only the first two vertices of the polyline are read, so it is handled as a single
            ' segment.
            If TypeOf obj1 Is CadLib.PolyLineBlock Then
                Dim apt As CadLib.PointDouble
                Dim bpt As CadLib.PointDouble
                apt = CType(obj1, CadLib.PolyLineBlock).ps(0)
                bpt = CType(obj1, CadLib.PolyLineBlock).ps(1)

                Dim spt1 As New CadLib.PointDouble
                Dim ept1 As New CadLib.PointDouble
                ' Orders the segment so that ept1 is the end that touches cpt; if cpt matches
                ' neither end, bpt becomes the capped end.
                If IsSamePoint(apt, cpt) Then
                    spt1 = bpt
                    ept1 = apt
                Else
                    spt1 = apt
                    ept1 = bpt
                End If
                Dim AngleE As Double
                ' Adding 90 to the segment direction gives its perpendicular, so apt and bpt lie
                ' length1 on opposite sides of ept1; e.g. a segment at angle 0 with length1 5
                ' gives two points 10 apart across the segment's end.
                AngleE = GetLineAngle(spt1, ept1) + 90

                apt = GetExtendPt(ept1, AngleE, length1)
                bpt = GetExtendPt(ept1, AngleE, -length1)

                Dim ntAry(2) As CadLib.PointDouble
                ' The side point placed right after spt is the one whose direction from spt
                ' matches the segment direction. When spt coincides with apt, that direction is
                ' undefined, so the test uses bpt instead. In every case spt ends on the third
                ' point.
                If IsSamePoint(spt, apt) = False Then
                    If IsSameAngle(GetLineAngle(spt1, ept1), GetLineAngle(spt, apt)) Then
                        ntAry(0) = spt
                        ntAry(1) = apt
                        ntAry(2) = bpt
                        spt = ntAry(2)
                    Else
                        ntAry(0) = spt
                        ntAry(1) = bpt
                        ntAry(2) = apt
                        spt = ntAry(2)
                    End If

                Else

                    If IsSameAngle(GetLineAngle(spt1, ept1), GetLineAngle(spt, bpt)) Then
                        ntAry(0) = spt
                        ntAry(1) = bpt
                        ntAry(2) = apt
                        spt = ntAry(2)
                    Else
                        ntAry(0) = spt
                        ntAry(1) = apt
                        ntAry(2) = bpt
                        spt = ntAry(2)
                    End If

                End If


                Return ConstructGraphy(ntAry)
            Else
                Dim pt As New CadLib.PointDouble
                Dim dist As Double
                Dim bAngle As Double
                Dim eAngle As Double

                ' Centre and radius come from the arc's bounding rectangle. The stored angles are
                ' converted as 360 minus the end and start angles, so StartAng 30 and EndAng 90
                ' give Sang 270 and eAng 330.
                pt = GetOriginPtByMbr(obj1.DblMbr)
                Dim r As Double
                r = GetRadiusByMbr(obj1.DblMbr)
                Dim Sang, eAng As Double
                Sang = 360 - CType(obj1, CadLib.ArcBlock).EndAng
                eAng = 360 - CType(obj1, CadLib.ArcBlock).StartAng


                Dim tt As CadLib.PointDouble
                tt = GetExtendPt(pt, Sang, r)
                Dim tt1 As CadLib.PointDouble
                tt1 = GetExtendPt(pt, eAng, r)


                Dim spt1 As New CadLib.PointDouble
                Dim ept1 As New CadLib.PointDouble
                If IsSamePoint(tt, cpt) Then
                    spt1 = tt1
                    ept1 = tt
                Else
                    spt1 = tt
                    ept1 = tt1
                End If
                Dim AngleE As Double
                ' Unlike the polyline case, the perpendicular is taken to the chord between the
                ' arc's two ends, not to a tangent.
                AngleE = GetLineAngle(spt1, ept1) + 90


                Dim ntAry(2) As CadLib.PointDouble
                tt = GetExtendPt(ept1, AngleE, length1)
                tt1 = GetExtendPt(ept1, AngleE, -length1)

                ' The side point whose distance from the centre is within 2 units of spt's
                ' distance goes right after spt, so the cap starts on the side at spt's radius.
                If Math.Abs(CalcDistance(tt, pt) - CalcDistance(spt, pt)) < 2 Then
                    ntAry(0) = spt
                    ntAry(1) = tt
                    ntAry(2) = tt1
                    spt = ntAry(2)
                Else
                    ntAry(0) = spt
                    ntAry(1) = tt1
                    ntAry(2) = tt
                    spt = ntAry(2)
                End If



                Return ConstructGraphy(ntAry)
            End If
        End If


        '求交点和处理的point
        sbPt = spt
        ePt = Nothing
        ' When IsPtDblNothing reports no point, the branch below falls back to the two points from
        ' GetPs.
        ePt = GetTowGraphyIntOutPt(obj1, length1, obj2, length2)

        tAry = Nothing
        If IsPtDblNothing(ePt) Then
            '交点不存在的情况
            Dim ptAry() As CadLib.PointDouble = Nothing
            ' GetPs fills ptAry with two points, and IsS decides which one comes first in the
            ' three-point path; the later one becomes the new spt.
            Call GetPs(obj1, length1, obj2, length2, ptAry)

            ReDim tAry(2)

            If IsS Then
                tAry(0) = sbPt
                tAry(1) = ptAry(0)
                tAry(2) = ptAry(1)
                spt = tAry(2)
            Else
                tAry(0) = sbPt
                tAry(1) = ptAry(1)
                tAry(2) = ptAry(0)
                spt = tAry(2)
            End If

        Else
            ' With a single point found, the path is just the segment from the old spt to that
            ' point.
            ReDim tAry(1)
            tAry(0) = sbPt
            tAry(1) = ePt
            spt = tAry(1)
        End If

        ' IsS chooses which object's kind and centre define the result; for a polyline, tAry is
        ' used as it is.
        If IsS Then
            If TypeOf obj1 Is CadLib.PolyLineBlock Then
                Return ConstructGraphy(tAry)
            Else
                Dim ArcR As Double
                Dim bAngle As Double
                Dim eAngle As Double

                Dim pt As CadLib.PointDouble
                pt = GetOriginPtByMbr(obj1.DblMbr)
                ' The radius is the distance from the old spt to the centre, so the arc passes
                ' through sbPt. Only sbPt and the new spt shape the arc, so the middle point of a
                ' three-point tAry is not used.
                ArcR = CalcDistance(sbPt, pt)

                bAngle = 0
                eAngle = 0
                GetBegEndPtAngle(sbPt, spt, obj1, bAngle, eAngle)

                Return ConstructGraphy(pt, ArcR, bAngle, eAngle)

            End If

        Else
            If TypeOf obj2 Is CadLib.PolyLineBlock Then
                Return ConstructGraphy(tAry)
            Else
                Dim ArcR As Double
                Dim bAngle As Double
                Dim eAngle As Double

                Dim pt As CadLib.PointDouble
                pt = GetOriginPtByMbr(obj2.DblMbr)
                ArcR = CalcDistance(sbPt, pt)

                ' These start values are passed to GetBegEndPtAngle along with obj2, whereas the
                ' IsS branch starts from zeros.
                bAngle = GetLineAngle(sbPt, pt)
                eAngle = GetLineAngle(spt, pt)
                GetBegEndPtAngle(sbPt, spt, obj2, bAngle, eAngle)

                Return ConstructGraphy(pt, ArcR, bAngle, eAngle)

            End If
        End If

    End Function

    ''' <summary>
    ''' Must run before each fresh collection, because FindAllLineByfids only appends to these lists
    ''' and grows LinkPsAngle from its current size.
    ''' </summary>
    Private Sub InitParam()
        AllPs = New ArrayList
        DataPs = New ArrayList
        LinkPsAngle = Nothing
        BackPs = Nothing
        ReBackPs = Nothing
    End Sub

    ''' <summary>
    ''' Analyses only the listed objects of layer fno, then checks their free endpoints.
    ''' </summary>
    Public Sub CalParamByfids(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fids() As Integer)
        InitParam()
        FindAllLineByfids(CadObj, fno, fids)
        CheckLines(CadObj, fno)
    End Sub

    ''' <summary>
    ''' Loads every object of layer fno but, unlike the overload above, stops before CheckLines.
    ''' </summary>
    Public Sub CalParamByfids(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer)
        InitParam()
        Dim fids() As Integer = Nothing
        CadObj.GetAllObjs(fno, fids)
        FindAllLineByfids(CadObj, fno, fids)
    End Sub

    Public Sub FindAllLineByfids(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fids() As Integer)
        Dim tAngle As Angle
        Dim tData As Data
        Dim sIndex, eIndex As Integer
        Dim gObj As CadLib.GraphicsBlock
        Dim gRec As New CadLib.GraphyRec
        gObj = Nothing
        Dim i As Integer
        Dim pLine As CadLib.PolyLineBlock
        Dim sPt, ePt As CadLib.PointDouble
        Dim Arc As CadLib.ArcBlock
        Dim eAng As Double
        Dim oPt, aPt, bPt As CadLib.PointDouble
        Dim r, sAng As Double
        Dim tAry() As CadLib.PointDouble
        Dim tObj As CadLib.GraphicsBlock

        ' A Nothing or empty fids leaves the state just as InitParam set it.
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then Exit Sub

        For i = 0 To fids.Length - 1
            ' This first read only reveals the type. The object is then read again into a new
            ' block of that type, and a failed read skips the fid without touching the lists.
            gObj = CadObj.GetObjValue(fno, fids(i), gRec)
            If gObj Is Nothing Then Continue For

            If TypeOf gObj Is CadLib.PolyLineBlock Then
                pLine = New CadLib.PolyLineBlock
                tObj = pLine
                If Not CadObj.GetObjValue(tObj, fno, fids(i)) Then Continue For

                sPt = Nothing
                ePt = Nothing
                ' Endpoints are shared by matching them against AllPs, so two objects that meet at
                ' a point add two records to the same LinkPsAngle entry. A new point is appended
                ' and LinkPsAngle is grown to the same index, so LinkPsAngle(k) always holds the
                ' records for AllPs(k).
                sIndex = AllPsIndexOf(AllPs, pLine.ps(0))
                eIndex = AllPsIndexOf(AllPs, pLine.ps(1))
                If sIndex = -1 Then
                    sPt = pLine.ps(0)
                    sIndex = AllPs.Add(sPt)
                    ReDim Preserve LinkPsAngle(sIndex)
                    LinkPsAngle(sIndex) = New Collection
                Else
                    sPt = CType(AllPs(sIndex), CadLib.PointDouble)
                End If
                If eIndex = -1 Then
                    ePt = pLine.ps(1)
                    eIndex = AllPs.Add(ePt)
                    ReDim Preserve LinkPsAngle(eIndex)
                    LinkPsAngle(eIndex) = New Collection
                Else
                    ePt = CType(AllPs(eIndex), CadLib.PointDouble)
                End If

                ' tData is a local structure, so Index restarts at 1 on each call and fno is
                ' stored alongside it. Each Add stores a copy, so reusing tData for the next
                ' object leaves earlier records unchanged.
                tData.Index = tData.Index + 1
                tData.Left = False
                tData.Right = False
                tData.LinePs1.Pt = sPt
                tData.LinePs1.fid = fids(i)
                tData.LinePs1.fno = fno
                tData.LinePs1.Index = tData.Index
                tData.LinePs2.Pt = ePt
                tData.LinePs2.fid = fids(i)
                tData.LinePs2.fno = fno
                tData.LinePs2.Index = tData.Index
                DataPs.Add(tData)

                tAngle.Index = tData.Index
                ' The record at the start point uses the arguments end-then-start, and the record
                ' at the end point uses start-then-end, so each endpoint records the same segment
                ' in opposite directions. tAngle is reused, and each Add keeps the d that was
                ' current at that moment.
                tAngle.d = GetLineAngle(tData.LinePs2.Pt, tData.LinePs1.Pt)
                tAngle.LinePs1.Pt = sPt
                tAngle.LinePs1.fid = fids(i)
                tAngle.LinePs1.fno = fno
                tAngle.LinePs1.Index = tAngle.Index
                tAngle.LinePs2.Pt = ePt
                tAngle.LinePs2.fid = fids(i)
                tAngle.LinePs2.fno = fno
                tAngle.LinePs2.Index = tAngle.Index
                LinkPsAngle(sIndex).Add(tAngle)
                tAngle.d = GetLineAngle(tData.LinePs1.Pt, tData.LinePs2.Pt)
                LinkPsAngle(eIndex).Add(tAngle)
            Else
                Arc = New CadLib.ArcBlock
                tObj = Arc
                If Not CadObj.GetObjValue(tObj, fno, fids(i)) Then Continue For

                ' The arc's ends are rebuilt from centre, radius and the 360-minus angles, the
                ' same conversion GetIntOutGraphy uses.
                oPt = GetOriginPtByMbr(CType(Arc, CadLib.GraphicsBlock).DblMbr)
                r = GetRadiusByMbr(CType(Arc, CadLib.GraphicsBlock).DblMbr)
                sAng = 360 - Arc.EndAng
                eAng = 360 - Arc.StartAng
                ReDim tAry(1)
                tAry(0) = GetExtendPt(oPt, sAng, r)
                tAry(1) = GetExtendPt(oPt, eAng, r)

                aPt = Nothing
                bPt = Nothing
                sIndex = AllPsIndexOf(AllPs, tAry(0))
                eIndex = AllPsIndexOf(AllPs, tAry(1))
                If sIndex = -1 Then
                    aPt = tAry(0)
                    sIndex = AllPs.Add(aPt)
                    ReDim Preserve LinkPsAngle(sIndex)
                    LinkPsAngle(sIndex) = New Collection
                Else
                    aPt = CType(AllPs(sIndex), CadLib.PointDouble)
                End If
                If eIndex = -1 Then
                    bPt = tAry(1)
                    eIndex = AllPs.Add(bPt)
                    ReDim Preserve LinkPsAngle(eIndex)
                    LinkPsAngle(eIndex) = New Collection
                Else
                    bPt = CType(AllPs(eIndex), CadLib.PointDouble)
                End If

                tData.Index = tData.Index + 1
                tData.Left = False
                tData.Right = False
                tData.LinePs1.Pt = aPt
                tData.LinePs1.fid = fids(i)
                tData.LinePs1.fno = fno
                tData.LinePs1.Index = tData.Index
                tData.LinePs2.Pt = bPt
                tData.LinePs2.fid = fids(i)
                tData.LinePs2.fno = fno
                tData.LinePs2.Index = tData.Index
                DataPs.Add(tData)

                tAngle.Index = tData.Index
                ' Each end records the tangent at that point, nudged by +1 when the point matches
                ' the arc's first end and by -1 otherwise; e.g. a tangent of 45 is stored as 46 at
                ' the first end and 44 at the second.
                tAngle.d = LayerObjectClass.GetTangentSlope(tData.LinePs1.Pt, oPt, r, sAng, eAng, (sAng + eAng) / 2)
                If IsSamePoint(tData.LinePs1.Pt, tAry(0)) Then
                    tAngle.d = tAngle.d + 1
                Else
                    tAngle.d = tAngle.d - 1
                End If
                tAngle.LinePs1.Pt = tData.LinePs1.Pt
                tAngle.LinePs1.fid = fids(i)
                tAngle.LinePs1.fno = fno
                tAngle.LinePs1.Index = tAngle.Index
                tAngle.LinePs2.Pt = tData.LinePs2.Pt
                tAngle.LinePs2.fid = fids(i)
                tAngle.LinePs2.fno = fno
                tAngle.LinePs2.Index = tAngle.Index
                LinkPsAngle(sIndex).Add(tAngle)
                tAngle.d = LayerObjectClass.GetTangentSlope(tData.LinePs2.Pt, oPt, r, sAng, eAng, (sAng + eAng) / 2)
                If IsSamePoint(tData.LinePs2.Pt, tAry(0)) Then
                    tAngle.d = tAngle.d + 1
                Else
                    tAngle.d = tAngle.d - 1
                End If
                LinkPsAngle(eIndex).Add(tAngle)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Rebuilds the state from all objects of layer fno, then checks its free endpoints.
    ''' </summary>
    Public Sub CalParam(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer)
        InitParam()
        FindAllLine(CadObj, fno)
        CheckLines(CadObj, fno)
    End Sub

    ''' <summary>
    ''' InitParam runs only once here, so all the listed layers go into one graph, endpoints shared
    ''' between layers are merged, and no check follows.
    ''' </summary>
    Public Sub CalParamNotCheck(ByVal CadObj As CadLib.CadCore, ByVal fnos() As Integer)
        InitParam()
        Dim i, fno As Integer
        For i = 0 To fnos.Length - 1
            fno = fnos(i)
            FindAllLine(CadObj, fno)
        Next i
    End Sub

    Public Sub CalParamNotCheck(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer)
        InitParam()
        FindAllLine(CadObj, fno)
    End Sub

    ''' <summary>
    ''' Performs the same steps as the single-layer CalParamNotCheck.
    ''' </summary>
    Public Sub CalPZCDParam(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer)
        InitParam()
        FindAllLine(CadObj, fno)
    End Sub

    Private Sub FindAllLine(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer)
        Dim fids() As Integer = Nothing
        CadObj.GetAllObjs(fno, fids)
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then Exit Sub
        FindAllLineByfids(CadObj, fno, fids)
    End Sub

    Private Sub CheckLines(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer)
        ' Nothing here means no endpoint was collected.
        If LinkPsAngle Is Nothing Then Exit Sub

        Dim tAngle As Angle
        Dim sPt As CadLib.PointDouble
        Dim i As Integer
        Dim gObj As CadLib.GraphicsBlock
        Dim ePt, aPt, bPt As CadLib.PointDouble
        Dim tSlope, eAng As Double
        Dim oPt As CadLib.PointDouble
        Dim r, sAng As Double

        For i = 0 To LinkPsAngle.Length - 1
            ' An endpoint with exactly one record is touched by only one object, so it is a free
            ' end.
            If LinkPsAngle(i).Count = 1 Then
                tAngle = CType(LinkPsAngle(i).Item(1), Angle)
                sPt = Nothing
                ePt = Nothing
                aPt = tAngle.LinePs1.Pt
                bPt = tAngle.LinePs2.Pt
                ' Re-reads the object to tell whether the record belongs to an arc or to a line.
                gObj = CadObj.GetObjValue(tAngle.LinePs1.fno, tAngle.LinePs1.fid)
                If TypeOf gObj Is CadLib.ArcBlock Then
                    oPt = GetOriginPtByMbr(gObj.DblMbr)
                    r = GetRadiusByMbr(gObj.DblMbr)
                    sAng = 360 - CType(gObj, CadLib.ArcBlock).EndAng
                    eAng = 360 - CType(gObj, CadLib.ArcBlock).StartAng
                    tSlope = LayerObjectClass.GetTangentSlope(bPt, oPt, r, sAng, eAng, (sAng + eAng) / 2)
                    ' The tangent at bPt is compared with the stored value, which was shifted by
                    ' 1, through IsSameAngle1, so which end lands in sPt depends on that
                    ' comparison.
                    If ComponentMath.IsSameAngle1(tSlope, tAngle.d) Then
                        sPt = bPt
                        ePt = aPt
                    Else
                        sPt = aPt
                        ePt = bPt
                    End If
                ElseIf ComponentMath.IsSameAngle1(GetLineAngle(aPt, bPt), tAngle.d) Then
                    sPt = bPt
                    ePt = aPt
                Else
                    sPt = aPt
                    ePt = bPt
                End If

                ' Check3 runs only when IsCheck is still False after Check1.
                Check1(CadObj, fno, tAngle, sPt, ePt)
                If Not IsCheck Then
                    IsCheck = False
                    Check3(CadObj, fno, tAngle, sPt)
                End If
                ' Clearing IsCheck for each endpoint keeps one end's result from blocking Check3
                ' for the next end.
                IsCheck = False
            End If
        Next i
        ' CheckPZX runs once, after every free endpoint has been handled.
        CheckPZX()
    End Sub

End Class
