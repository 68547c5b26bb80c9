' Draws and edits an axis grid on a CadCore drawing and keeps the grid's axis-type rows in the
' prj_axes and prj_axes_line tables. Each grid line is spread over several layers: the axis line
' on FNO, and per side a line, circle and text (FNO1/FNO2/FFNO1 and FNO3/FNO4/FFNO2). All of these
' share one fid and carry the record type as the negated axis-type id. Dimension pieces live on
' OFNO or FNO5, with their texts on OFFNO under the same fid. Adding an axis offsets a copy of an
' existing one and then calls EditAddLabLine to split the dimension it crosses. Deleting an axis
' calls EditDelLabLine first to merge the neighbouring dimension pieces, and only then removes the
' axis objects. CopyObj rebuilds one paper's grid from another: new type ids come from CopyAxes
' and new fids from ProjFid.
Imports CadLib
Imports Func
Imports Func.ComponentMath
Imports Func.LayerObjectClass
Public Class AxesClass
    Inherits BaseComponet

    ''' <summary>
    ''' Layer numbers within one paper. GetAxesLabFNOByCurLayid and CopyObj turn them into real
    ''' layer ids; the former computes paperId * 100000 + constant.
    ''' </summary>
    Public Shared FNO As Integer = 1, FNO1 As Integer = 2, FNO2 As Integer = 3, FFNO1 As Integer = 4, FNO3 As Integer = 5, FNO4 As Integer = 6, FFNO2 As Integer = 7, OFNO As Integer = 8, OFFNO As Integer = 9, FNO5 As Integer = 10

    '轴网
    Public RealFNO As Integer = GetRealCNO(FNO), RealFNO1 As Integer = GetRealCNO(FNO1), RealFNO2 As Integer = GetRealCNO(FNO2), RealFNO3 As Integer = GetRealCNO(FNO3), RealFNO4 As Integer = GetRealCNO(FNO4), RealFFNO1 As Integer = GetRealCNO(FFNO1), RealFFNO2 As Integer = GetRealCNO(FFNO2), RealOFNO As Integer = GetRealCNO(OFNO), RealOFFNO As Integer = GetRealCNO(OFFNO), RealFNO5 As Integer = GetRealCNO(FNO5)
    ''' <summary>
    ''' Appends a two-point polyline using a record the caller has already filled, unlike Line,
    ''' which builds its own record.
    ''' </summary>
    Public Sub AxesLine(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim pts(1) As PointDouble
        pts(0) = pt1 : pts(1) = pt2
        Dim PLine As New PolyLineBlock
        PLine.ps = pts
        CadObj.AppendObject(fno, PLine, Rec)
    End Sub
    ''' <summary>
    ''' Axis-number text at size 550, placed by CalcLabPos with a zero fourth argument. Font and
    ''' AxesArcFont pass 200 instead.
    ''' </summary>
    Public Sub AxesFont(ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal caption As String)
        Dim rec As New GraphyRec, Txt As New TextObjectBlock
        Txt.TextSize = 550
        rec.fid = fid : rec.type = type : rec.caption = caption
        Txt.TextStr = caption
        CalcLabPos(Txt, pt1, pt2, 0)
        CadObj.AppendObject(fno, Txt, rec)
    End Sub
    ''' <summary>
    ''' The circle is stored as an EllipseBlock whose bounding box is a square of side 2r. For
    ''' example, pt (1000,2000) with r 500 gives X 500..1500 and Y 1500..2500.
    ''' </summary>
    Public Sub AxesCircle(ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer, ByVal CadObj As CadCore, ByVal pt As PointDouble, ByVal r As Integer)
        Dim rec As New GraphyRec, circleObj As New EllipseBlock
        circleObj.DblMbr.XMin = pt.X - r
        circleObj.DblMbr.YMin = pt.Y - r
        circleObj.DblMbr.XMax = pt.X + r
        circleObj.DblMbr.YMax = pt.Y + r
        rec.type = type
        rec.fid = fid
        CadObj.AppendObject(fno, circleObj, rec)
    End Sub
    ''' <summary>
    ''' Angles are stored mirrored: StartAng = 360 - EndAng and EndAng = 360 - startAng. An arc from
    ''' 30 to 120 is therefore stored as 240..330. Readers undo this by subtracting the stored
    ''' values from 360.
    ''' </summary>
    Public Sub CADAxesArc(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal cadobj As CadCore, ByVal originpt As PointDouble, ByVal r As Double, ByVal startAng As Double, ByVal EndAng As Double)
        Dim pts(1) As PointDouble
        Dim arc_xy As New ArcBlock
        ' Both stored angles are taken from the opposite input, so the arc's direction is
        ' preserved after the mirroring.
        arc_xy.StartAng = 360 - EndAng
        arc_xy.EndAng = 360 - startAng
        arc_xy.DblMbr.XMin = originpt.X - r
        arc_xy.DblMbr.YMin = originpt.Y - r
        arc_xy.DblMbr.XMax = originpt.X + r
        arc_xy.DblMbr.YMax = originpt.Y + r
        cadobj.AppendObject(fno, arc_xy, rec)
    End Sub
    ''' <summary>
    ''' Reads the layer's GLayer info, sets only its Selected flag, and writes it back, leaving
    ''' every other setting unchanged.
    ''' </summary>
    Public Sub SetAxesLay(ByVal fno As Integer, ByVal bl As Boolean)
        Dim layeritem As New GLayer
        CadObj.GetLayerInfo(fno, layeritem)
        layeritem.Selected = bl
        CadObj.SetLayerInfo(fno, layeritem)
    End Sub
    '删除轴网线
    Public Sub EditDelLabLine(ByVal fno As Integer, ByVal Selectfid As Integer, ByVal Axestype As Integer)
        ' The three dimension layers are marked selected for the whole edit. The Finally block
        ' clears them again, and it also runs on every Exit Sub inside the Try.
        SetAxesLay(RealOFNO, True)
        SetAxesLay(RealOFFNO, True)
        SetAxesLay(RealFNO5, True)
        Try
        Dim Rec As New GraphyRec, Pts(1) As PointDouble, GEO As New PolyLineBlock, mbr As MBRVar

        ' Loads the axis line whose fid is Selectfid from layer fno. A missing object or one
        ' without points ends the edit with nothing changed.
        CadObj.GetObjValue(GEO, fno, Selectfid, Rec)
        If GEO Is Nothing = True Then Exit Sub
        If GEO.ps Is Nothing Then Exit Sub
        Pts = GEO.ps
        mbr = New MBRVar
        Dim InLine(1) As PointDouble, InDir(1) As PointDouble
        ' Builds two copies of the axis line, offset by +10 and -10. Their combined bounding box
        ' is the search window for the dimension pieces that touch the axis.
        GetIntOutLine(InLine, InDir, GEO.ps(0), GEO.ps(1), 10)
        GetMbrValue(InLine, InDir, mbr)
        Dim Selebjs() As Integer = Nothing
        CadObj.GetLayerObj(RealOFNO, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, Selebjs, True)
        ' Keeps only pieces of this axis type. If no piece matches, the filter returns Nothing,
        ' which the next check catches.
        FilterSametypefid(RealOFNO, Axestype, Selebjs)
        If Selebjs Is Nothing Then Exit Sub
        If Selebjs.Length = 0 Then Exit Sub
        ' Two pieces means the axis sits between two dimensions. Both are removed together with
        ' their labels, and one piece spanning their outer ends replaces them.
        If Selebjs.Length = 2 Then
            Dim GEO1 As GraphicsBlock = Nothing, GEO2 As GraphicsBlock = Nothing
            GEO1 = CadObj.GetObjValue(RealOFNO, Selebjs(0))
            ' The label on OFFNO shares the piece's fid, so deleting by the same fid removes the
            ' piece's text.
            CadObj.DeleteObject(RealOFNO, Selebjs(0))
            CadObj.DeleteObject(RealOFFNO, Selebjs(0))
            GEO2 = CadObj.GetObjValue(RealOFNO, Selebjs(1))
            CadObj.DeleteObject(RealOFNO, Selebjs(1))
            CadObj.DeleteObject(RealOFFNO, Selebjs(1))
            If TypeOf (GEO1) Is PolyLineBlock AndAlso TypeOf (GEO2) Is PolyLineBlock Then
                Pts = CType(GEO1, PolyLineBlock).ps
                InLine = CType(GEO2, PolyLineBlock).ps
                ' Finds the endpoint the two segments share and joins the two other ends. For
                ' example, with Pts = (A,B) and InLine = (A,C), the new piece is B-C and its label
                ' is the integer length of B-C.
                If IsSamePoint(Pts(0), InLine(0)) = True Then
                    Dim fid As Integer = ProjFid.NextVal
                    Line(RealOFNO, fid, -Axestype, CadObj, Pts(1), InLine(1))
                    Call Font(RealOFFNO, fid, -Axestype, CadObj, Pts(1), InLine(1), CInt(CalcDistance(Pts(1), InLine(1))))
                ElseIf IsSamePoint(Pts(0), InLine(1)) = True Then
                    Dim fid As Integer = ProjFid.NextVal
                    Line(RealOFNO, fid, -Axestype, CadObj, Pts(1), InLine(0))
                    Call Font(RealOFFNO, fid, -Axestype, CadObj, Pts(1), InLine(0), CInt(CalcDistance(Pts(1), InLine(0))))
                ElseIf IsSamePoint(Pts(1), InLine(0)) = True Then
                    Dim fid As Integer = ProjFid.NextVal
                    Line(RealOFNO, fid, -Axestype, CadObj, Pts(0), InLine(1))
                    Call Font(RealOFFNO, fid, -Axestype, CadObj, Pts(0), InLine(1), CInt(CalcDistance(Pts(0), InLine(1))))
                Else
                    Dim fid As Integer = ProjFid.NextVal
                    Line(RealOFNO, fid, -Axestype, CadObj, Pts(0), InLine(0))
                    Call Font(RealOFFNO, fid, -Axestype, CadObj, Pts(0), InLine(0), CInt(CalcDistance(Pts(0), InLine(0))))
                End If
            ElseIf TypeOf (GEO1) Is ArcBlock And TypeOf (GEO2) Is ArcBlock Then
                ' Despite their names, 360 minus the stored EndAng gives the arc's start angle in
                ' caller terms, and 360 minus the stored StartAng gives its end angle. So endAng1
                ' and endAng2 are start angles, and startAng1 and startAng2 are end angles.
                Dim endAng1 As Double = 360 - CType(GEO1, ArcBlock).EndAng
                Dim endAng2 As Double = 360 - CType(GEO2, ArcBlock).EndAng
                Dim startAng1 As Double = 360 - CType(GEO1, ArcBlock).StartAng
                Dim startAng2 As Double = 360 - CType(GEO2, ArcBlock).StartAng
                ' True when arc 2 ends where arc 1 starts, within 0.5 degree. For example, arc 2
                ' spans 0..40 and arc 1 spans 40..90. The merged arc then runs 0..90, its label
                ' sits on the radius at 45 degrees, and the label text is 90.
                If Math.Abs(endAng1 - startAng2) < 0.5 Then
                    Dim fid As Integer = ProjFid.NextVal
                    Arc(RealOFNO, fid, -Axestype, CadObj, GetOriginPtByMbr(CType(GEO1, ArcBlock).DblMbr), GetRadiusByMbr(CType(GEO1, ArcBlock).DblMbr), endAng2, startAng1)
                    Dim tmpPt As PointDouble
                    tmpPt = GetExtendPt(GetOriginPtByMbr(CType(GEO1, ArcBlock).DblMbr), (endAng2 + startAng1) / 2, GetRadiusByMbr(CType(GEO1, ArcBlock).DblMbr))
                    Call Font(RealOFFNO, fid, -Axestype, CadObj, tmpPt, tmpPt, CInt(startAng1 - endAng2))
                Else
                    Dim fid As Integer = ProjFid.NextVal
                    Arc(RealOFNO, fid, -Axestype, CadObj, GetOriginPtByMbr(CType(GEO1, ArcBlock).DblMbr), GetRadiusByMbr(CType(GEO1, ArcBlock).DblMbr), endAng1, startAng2)
                    Dim tmpPt As PointDouble
                    tmpPt = GetExtendPt(GetOriginPtByMbr(CType(GEO1, ArcBlock).DblMbr), (endAng1 + startAng2) / 2, GetRadiusByMbr(CType(GEO1, ArcBlock).DblMbr))
                    Call Font(RealOFFNO, fid, -Axestype, CadObj, tmpPt, tmpPt, CInt(startAng2 - endAng1))
                End If
            End If
        ElseIf Selebjs.Length() = 1 Then
            Dim GEO1 As GraphicsBlock = Nothing
            GEO1 = CadObj.GetObjValue(RealOFNO, Selebjs(0))
            If TypeOf (GEO1) Is PolyLineBlock Then
                CadObj.GetObjValue(GEO, RealOFNO, Selebjs(0))
                If GEO.ps Is Nothing Then Exit Sub
                CadObj.DeleteObject(RealOFNO, Selebjs(0))
                CadObj.DeleteObject(RealOFFNO, Selebjs(0))
                ' The removed piece's length, which the FNO5 piece later gives up.
                Dim DisPt As Double = CalcDistance(GEO.ps(0), GEO.ps(1))
                Selebjs = Nothing
                ' Searches the FNO5 layer with the same window as before. Anything other than
                ' exactly one matching piece ends the edit after the inner piece is already gone.
                CadObj.GetLayerObj(RealFNO5, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, Selebjs, True)
                FilterSametypefid(RealFNO5, Axestype, Selebjs)
                If Selebjs Is Nothing Then Exit Sub
                If Selebjs.Length <> 1 Then Exit Sub

                CadObj.GetObjValue(GEO, RealFNO5, Selebjs(0))
                If GEO.ps Is Nothing Then Exit Sub
                CadObj.DeleteObject(RealOFFNO, Selebjs(0))
                CadObj.DeleteObject(RealFNO5, Selebjs(0))
                ' Pts still holds the deleted axis line's points from the start of the method. The
                ' FNO5 endpoint farther from that line is kept as the fixed end.
                Dim iniDisPt As Double = GetPtToLine(Pts(0), Pts(1), GEO.ps(0))
                Dim iniDisPt1 As Double = GetPtToLine(Pts(0), Pts(1), GEO.ps(1))
                If iniDisPt > iniDisPt1 Then
                    Pts(0) = GEO.ps(0)
                    ' The new end is computed by GetExtendPt from the kept end toward the other
                    ' end, using the negated integer length of the removed piece. The result is
                    ' drawn on FNO5 under a new fid, and its length becomes the label.
                    Pts(1) = GetExtendPt(Pts(0), GEO.ps(1), -CInt(DisPt))
                    Dim fid As Integer = ProjFid.NextVal
                    Line(RealFNO5, fid, -Axestype, CadObj, Pts(0), Pts(1))
                    Call Font(RealOFFNO, fid, -Axestype, CadObj, Pts(0), Pts(1), CInt(CalcDistance(Pts(0), Pts(1))))
                Else
                    Pts(0) = GEO.ps(1)
                    Pts(1) = GetExtendPt(Pts(0), GEO.ps(0), -CInt(DisPt))
                    Dim fid As Integer = ProjFid.NextVal
                    Line(RealFNO5, fid, -Axestype, CadObj, Pts(0), Pts(1))
                    Call Font(RealOFFNO, fid, -Axestype, CadObj, Pts(0), Pts(1), CInt(CalcDistance(Pts(0), Pts(1))))
                End If
            Else
                ' Arc case. The removed inner arc is first converted back to caller angles, so its
                ' span (EndAngle - StartAngle) can be taken off the outer arc.
                Dim arcblock1 As New ArcBlock
                CadObj.GetObjValue(arcblock1, RealOFNO, Selebjs(0))
                Dim arcshape1 As New ArcShape
                arcshape1.OriginPt = ComponentMath.GetOriginPtByMbr(arcblock1.DblMbr)
                arcshape1.Radius = ComponentMath.GetRadiusByMbr(arcblock1.DblMbr)
                arcshape1.StartAngle = 360 - arcblock1.EndAng
                arcshape1.EndAngle = 360 - arcblock1.StartAng

                CadObj.DeleteObject(RealOFNO, Selebjs(0))
                CadObj.DeleteObject(RealOFFNO, Selebjs(0))
                Selebjs = Nothing
                CadObj.GetLayerObj(RealFNO5, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, Selebjs, True)
                FilterSametypefid(RealFNO5, Axestype, Selebjs)
                If Selebjs Is Nothing Then Exit Sub
                If Selebjs.Length <> 1 Then Exit Sub

                CadObj.GetObjValue(arcblock1, RealFNO5, Selebjs(0))
                CadObj.DeleteObject(RealFNO5, Selebjs(0))
                CadObj.DeleteObject(RealOFFNO, Selebjs(0))
                Dim tempfid22 As Integer = ProjFid.NextVal
                Dim arcendAng22 As Double
                Dim arcstartAng22 As Double
                ' If the removed arc starts where the FNO5 arc starts (within 0.1 degree), the
                ' outer arc is shortened at its start; otherwise at its end. For example, with
                ' FNO5 spanning 0..90 and a removed piece of 0..30, the new arc is 30..90 and its
                ' label is 60.
                If (Math.Abs(arcshape1.StartAngle - (360 - arcblock1.EndAng))) < 0.1 Then
                    arcendAng22 = 360 - arcblock1.EndAng + (arcshape1.EndAngle - arcshape1.StartAngle)
                    arcstartAng22 = 360 - arcblock1.StartAng
                Else
                    arcendAng22 = 360 - arcblock1.EndAng
                    arcstartAng22 = 360 - arcblock1.StartAng - (arcshape1.EndAngle - arcshape1.StartAngle)
                End If
                ' Arc is given the new end first and the new start second, which it then mirrors
                ' for storage. The new arc keeps the FNO5 arc's centre and radius.
                Arc(RealFNO5, tempfid22, -Axestype, CadObj, GetOriginPtByMbr(arcblock1.DblMbr), GetRadiusByMbr(arcblock1.DblMbr), arcendAng22, arcstartAng22)
                Dim tmpPt22 As PointDouble
                tmpPt22 = GetExtendPt(arcshape1.OriginPt, (arcstartAng22 + arcendAng22) / 2, GetRadiusByMbr(arcblock1.DblMbr))
                Call Font(RealOFFNO, tempfid22, -Axestype, CadObj, tmpPt22, tmpPt22, CInt(arcstartAng22 - arcendAng22))
            End If
        Else
            Exit Sub
        End If
        Finally
        SetAxesLay(RealOFNO, False)
        SetAxesLay(RealOFFNO, False)
        SetAxesLay(RealFNO5, False)
        End Try
    End Sub
    ''' <summary>
    ''' Filters fids in place, keeping those whose record on layer fno has an absolute type equal to
    ''' Axestype. Records store negated types, so type -7 matches Axestype 7. Returns Nothing for
    ''' null input or when nothing matches.
    ''' </summary>
    Private Sub FilterSametypefid(ByVal fno As Integer, ByVal Axestype As Integer, ByRef fids() As Integer)
        If fids Is Nothing Then Exit Sub
        Dim MFids() As Integer = Nothing, Rec As New GraphyRec
        For i As Integer = 0 To fids.Length - 1
            CadObj.GetRecByfid(fno, fids(i), Rec)
            If Math.Abs(Rec.type) = Axestype Then
                If MFids Is Nothing Then
                    ReDim MFids(0)
                Else
                    ' Grows the result by one slot per match, so the order of the input fids is
                    ' kept.
                    ReDim Preserve MFids(MFids.Length)
                End If
                MFids(MFids.Length - 1) = fids(i)
            End If
            Dim tmp As GraphicsBlock = CadObj.GetObjValue(RealFNO, fids(i), Rec)
        Next
        fids = MFids
    End Sub
    ''' <summary>
    ''' Splits the first dimension piece on OFNO that the new axis line pt1-pt2 crosses. It is
    ''' replaced by two pieces meeting at the crossing point, each with its own fid and label. Only
    ''' the first piece found is split, because each branch leaves the loop.
    ''' </summary>
    Public Sub EditAddLabLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Axestype As Integer)
        Dim MbrPt As New MBRVar, tmpObj As GraphicsBlock
        Dim InLine(1) As PointDouble, InDir(1) As PointDouble
        Dim CrossPt As PointDouble = Nothing '内外线延长线交点
        ' The search window is the box around two copies of the new line, offset by 10 on each
        ' side, matching EditDelLabLine.
        GetIntOutLine(InLine, InDir, pt1, pt2, 10)
        GetMbrValue(InLine, InDir, MbrPt)
        SetAxesLay(RealOFNO, True)
        SetAxesLay(RealOFFNO, True)
        Try
        Dim ArrTmp() As Integer = Nothing
        CadObj.GetLayerObj(RealOFNO, MbrPt.XMin, MbrPt.YMin, MbrPt.XMax, MbrPt.YMax, ArrTmp, True)
        If ArrTmp Is Nothing Then Exit Sub
        If ArrTmp.Length = 0 Then Exit Sub
        '8 9
        tmpObj = Nothing
        For i As Integer = 0 To ArrTmp.Length - 1
            tmpObj = CadObj.GetObjValue(RealOFNO, ArrTmp(i))
            If TypeOf (tmpObj) Is PolyLineBlock Then
                Dim plineBlock1 As New PolyLineBlock
                CadObj.GetObjValue(plineBlock1, RealOFNO, ArrTmp(i))
                InLine = plineBlock1.ps
                ' The crossing point is where the straight dimension piece meets the new axis
                ' line.
                CrossPt = GetTowLineIntersecPt(InLine(0), InLine(1), pt1, pt2)
                CadObj.DeleteObject(RealOFNO, ArrTmp(i))
                CadObj.DeleteObject(RealOFFNO, ArrTmp(i))
                Dim fid As Integer = ProjFid.NextVal
                ' Each half runs from one original end to the crossing point and is labelled with
                ' its integer length.
                Line(RealOFNO, fid, -Axestype, CadObj, InLine(0), CrossPt)
                Call Font(RealOFFNO, fid, -Axestype, CadObj, InLine(0), CrossPt, CInt(CalcDistance(InLine(0), CrossPt)))
                fid = ProjFid.NextVal
                Line(RealOFNO, fid, -Axestype, CadObj, InLine(1), CrossPt)
                Call Font(RealOFFNO, fid, -Axestype, CadObj, InLine(1), CrossPt, CInt(CalcDistance(InLine(1), CrossPt)))
                Exit For
            Else
                ' Arc piece. Its stored angles are converted to caller angles, and the crossing is
                ' chosen from the line-arc intersection points that IsArcLineBreak accepts. If
                ' neither point is accepted, the method leaves without changing anything.
                Dim arcblock1 As New ArcBlock
                CadObj.GetObjValue(arcblock1, RealOFNO, ArrTmp(i))

                Dim arcshape1 As New ArcShape

                arcshape1.OriginPt = ComponentMath.GetOriginPtByMbr(arcblock1.DblMbr)
                arcshape1.Radius = ComponentMath.GetRadiusByMbr(arcblock1.DblMbr)
                arcshape1.StartAngle = 360 - arcblock1.EndAng
                arcshape1.EndAngle = 360 - arcblock1.StartAng

                Dim pointduo() As PointDouble = Nothing
                ComponentMath.GetArcLineIntersectPt(pt1, pt2, arcshape1.OriginPt, arcshape1.Radius, arcshape1.StartAngle, arcshape1.EndAngle, pointduo)

                If ComponentMath.IsArcLineBreak(arcshape1.OriginPt, arcshape1.Radius, arcshape1.StartAngle, arcshape1.EndAngle, pt1, pt2, pointduo(0)) Then
                    CrossPt = pointduo(0)
                ElseIf ComponentMath.IsArcLineBreak(arcshape1.OriginPt, arcshape1.Radius, arcshape1.StartAngle, arcshape1.EndAngle, pt1, pt2, pointduo(1)) Then
                    CrossPt = pointduo(1)
                Else
                    Exit Sub
                End If

                If ComponentMath.IsArcLineBreak(arcshape1.OriginPt, arcshape1.Radius, arcshape1.StartAngle, arcshape1.EndAngle, pt1, pt2, pointduo(0)) Then
                    CrossPt = pointduo(0)
                ElseIf ComponentMath.IsArcLineBreak(arcshape1.OriginPt, arcshape1.Radius, arcshape1.StartAngle, arcshape1.EndAngle, pt1, pt2, pointduo(1)) Then
                    CrossPt = pointduo(1)
                Else
                    Exit Sub
                End If
                CadObj.DeleteObject(RealOFNO, ArrTmp(i))
                CadObj.DeleteObject(RealOFFNO, ArrTmp(i))
                Dim tempangle As Double
                ' The angle of the crossing point as seen through GetLineAngle. The arc is split
                ' there into StartAngle..tempangle and tempangle..EndAngle.
                tempangle = ComponentMath.GetLineAngle(CrossPt, arcshape1.OriginPt)
                Dim tempfid As Integer = ProjFid.NextVal
                Arc(RealOFNO, tempfid, -Axestype, CadObj, arcshape1.OriginPt, arcshape1.Radius, arcshape1.StartAngle, tempangle)
                Dim tmpPt As PointDouble
                tmpPt = ComponentMath.GetExtendPt(arcshape1.OriginPt, (arcshape1.StartAngle + tempangle) / 2, arcshape1.Radius)
                ' Arc labels are placed at the mid-angle on the radius, and their text is the
                ' integer angular span in degrees.
                Call Font(RealOFFNO, tempfid, -Axestype, CadObj, tmpPt, tmpPt, CInt(tempangle - arcshape1.StartAngle))

                tempfid = ProjFid.NextVal
                Arc(RealOFNO, tempfid, -Axestype, CadObj, arcshape1.OriginPt, arcshape1.Radius, tempangle, arcshape1.EndAngle)
                tmpPt = ComponentMath.GetExtendPt(arcshape1.OriginPt, (arcshape1.EndAngle + tempangle) / 2, arcshape1.Radius)
                Call Font(RealOFFNO, tempfid, -Axestype, CadObj, tmpPt, tmpPt, CInt(arcshape1.EndAngle - tempangle))
                Exit For
            End If
        Next
        Finally
        SetAxesLay(RealOFNO, False)
        SetAxesLay(RealOFFNO, False)
        End Try
    End Sub
    ''' <summary>
    ''' Fills IntLine and OutLine with copies of pt1-Pt2, moved by MoveByCross by +Width and -Width
    ''' respectively. Callers pass both to GetMbrValue to get a box that encloses the line on both
    ''' sides.
    ''' </summary>
    Public Sub GetIntOutLine(ByRef IntLine() As PointDouble, ByRef OutLine() As PointDouble, ByVal pt1 As PointDouble, ByVal Pt2 As PointDouble, ByVal Width As Integer)
        ReDim IntLine(1) : ReDim OutLine(1)
        IntLine(0) = pt1 : IntLine(1) = Pt2
        MoveByCross(IntLine(0), IntLine(1), Width)
        OutLine(0) = pt1 : OutLine(1) = Pt2
        MoveByCross(OutLine(0), OutLine(1), -Width)
    End Sub
    ''' <summary>
    ''' Smaller text variant (size 150) that CalcLabPos places with 200 as its fourth argument.
    ''' </summary>
    Public Sub AxesArcFont(ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal caption As String)
        Dim rec As New GraphyRec, Txt As New TextObjectBlock
        Txt.TextSize = 150
        rec.fid = fid : rec.type = type : rec.caption = caption
        Txt.TextStr = caption
        CalcLabPos(Txt, pt1, pt2, 200)
        CadObj.AppendObject(fno, Txt, rec)
    End Sub
    ''' <summary>
    ''' Fills axesinfo from the prj_axes row with the given id. If the query fails or finds no row,
    ''' axesinfo is left as it was, so callers see the defaults of a new AXES.
    ''' </summary>
    Public Sub GetAxesInfoById(ByVal id As Integer, ByRef axesinfo As AXES)
        Dim datatable As DataSet
        Dim sqlstr As String = ""
        datatable = Nothing
        sqlstr = "Select * from prj_axes where id =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        ' The id is passed as a positional parameter for the single placeholder.
        If g_db.QueryInterfacePara(sqlstr, datatable, "查询Prj_axes出错！") = False Then Exit Sub
        If datatable.Tables(0).Rows.Count = 0 Then Exit Sub

        axesinfo.axesid = id
        axesinfo.angle = datatable.Tables(0).Rows(0)("angle")
        axesinfo.axeslabel = datatable.Tables(0).Rows(0)("axeslabel")
        axesinfo.axesorder = datatable.Tables(0).Rows(0)("axesorder")
        axesinfo.axessnap = datatable.Tables(0).Rows(0)("axessnap")
        axesinfo.axestype = datatable.Tables(0).Rows(0)("axestype")
        axesinfo.eddy = datatable.Tables(0).Rows(0)("eddy")
        axesinfo.pointtype = datatable.Tables(0).Rows(0)("Pointtype")
        axesinfo.pointx = datatable.Tables(0).Rows(0)("Pointx")
        axesinfo.pointy = datatable.Tables(0).Rows(0)("Pointy")
        axesinfo.radius = datatable.Tables(0).Rows(0)("radius")
    End Sub
    ''' <summary>
    ''' Parameters are positional, so the Add calls must follow the column order in the insert list
    ''' exactly: 12 placeholders, 12 values.
    ''' </summary>
    Public Sub InsertAxesInfo(ByVal id As Integer, ByVal pid As Integer, ByVal type As Integer, ByVal label As String, ByVal order As String, ByVal angle As Single, ByVal eddy As Single, ByVal radius As Integer, ByVal snap As String, ByVal InputType As Integer, Ptx As Integer, Pty As Integer)
        Dim sqlstr As String = Nothing
        sqlstr = "insert into prj_axes(id,pid,axestype,axeslabel,axesorder,angle,eddy,radius,axessnap,Pointtype,Pointx,Pointy)VALUES(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(type)
        g_db.SqlParameters.Add(label)
        g_db.SqlParameters.Add(order)
        g_db.SqlParameters.Add(angle)
        g_db.SqlParameters.Add(eddy)
        g_db.SqlParameters.Add(radius)
        g_db.SqlParameters.Add(snap)
        g_db.SqlParameters.Add(InputType)
        g_db.SqlParameters.Add(Ptx)
        g_db.SqlParameters.Add(Pty)
        g_db.ExecSQLPara(sqlstr, False, "新增出错", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Stores one row of prj_axes_line. The pid here is the prj_axes id, which CopyAxes also relies
    ''' on when copying rows.
    ''' </summary>
    Public Sub InsertAxesLineInfo(ByVal pid As Integer, ByVal id As Integer, ByVal type As String, ByVal startlabel As String, ByVal endlabel As String, ByVal distance As Single, ByVal crosscount As Integer)
        Dim sqlstr As String = ""
        sqlstr = "insert into prj_axes_line(pid,id,type,startlabel,endlabel,distance,crosscount)values(?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(type)
        g_db.SqlParameters.Add(startlabel)
        g_db.SqlParameters.Add(endlabel)
        g_db.SqlParameters.Add(distance)
        g_db.SqlParameters.Add(crosscount)
        g_db.ExecSQLPara(sqlstr, False, "新增出错", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Returns the caption of the record with this fid, which is the axis number for axis objects,
    ''' or Nothing if no record is found.
    ''' </summary>
    Public Function GetAxesNum(ByVal fno As Integer, ByVal fid As Integer) As String
        Dim Rec As New GraphyRec
        If CadObj.GetRecByfid(fno, fid, Rec) = True Then
            Return Rec.caption
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Sets the Selected flag on the layers that GetAxesFFNO returns for the current paper. The
    ''' loop stops at the first layer that does not exist, so later layers keep their previous flag.
    ''' </summary>
    Public Sub SetMoveAxesLay(ByVal bl As Boolean)
        Dim layeritem As New GLayer
        Dim Fnos() As Integer = Nothing
        GetAxesFFNO(CadObj.CurPaper, Fnos)
        If Fnos Is Nothing Then Exit Sub
        If Fnos.Length = 0 Then Exit Sub
        For i As Integer = 0 To Fnos.Length - 1
            If CadObj.HaveLayer(Fnos(i)) = False Then Exit Sub
            CadObj.GetLayerInfo(Fnos(i), layeritem)
            layeritem.Selected = bl
            CadObj.SetLayerInfo(Fnos(i), layeritem)
        Next
    End Sub
    ''' <summary>
    ''' Turns the stored negative type back into the positive axis-type id. When no record is found,
    ''' Return Nothing in an Integer function yields 0.
    ''' </summary>
    Public Function GetAxesTypeByfid(ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim Rec As New GraphyRec
        If CadObj.GetRecByfid(fno, fid, Rec) = True Then
            Return -Rec.type
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Adds a new axis parallel to the selected one. Its line is moved Length along the offset
    ''' angle from GetAxesLineOffAngle and stored on FNO under a new fid with type -Axestype.
    ''' </summary>
    Public Sub AddAxesLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Selectfid As Integer, ByVal length As Integer, ByVal Axestype As Integer, ByVal NewAxesNum As String)
        Dim angle As Double = GetAxesLineOffAngle(pt1, pt2, Axestype)
        pt1 = GetExtendPt(pt1, angle, length)
        pt2 = GetExtendPt(pt2, angle, length)
        Dim fid As Integer = ProjFid.NextVal
        Dim rec As New GraphyRec
        rec.fid = fid : rec.type = -Axestype : rec.caption = NewAxesNum
        AxesLine(RealFNO, rec, CadObj, pt1, pt2)
        ' The label layers of the current paper are marked selected during the copy and cleared at
        ' the end.
        SetAxesLayByCurLayId(CadObj.CurPaper, True)
        Dim obj As GraphicsBlock = Nothing
        ' A text on FFNO1 with the selected fid shows that the axis has a bubble on the first
        ' side. That side's line, circle (radius 500) and text are copied with the same offset and
        ' the new fid. EditAddLabLine then splits the dimension the new line crosses.
        obj = CadObj.GetObjValue(RealFFNO1, Selectfid)
        If obj Is Nothing = False Then
            obj = CadObj.GetObjValue(RealFNO1, Selectfid)
            pt1 = CType(obj, PolyLineBlock).ps(0)
            pt2 = CType(obj, PolyLineBlock).ps(1)
            pt1 = GetExtendPt(pt1, angle, length)
            pt2 = GetExtendPt(pt2, angle, length)
            Line(GetRealCNO(CadObj.CurPaper, FNO1), fid, -Axestype, CadObj, pt1, pt2)

            obj = CadObj.GetObjValue(GetRealCNO(CadObj.CurPaper, FNO2), Selectfid)
            Dim tpt As PointDouble = GetOriginPtByMbr(CType(obj, EllipseBlock).DblMbr)
            tpt = GetExtendPt(tpt, angle, length)
            AxesCircle(GetRealCNO(CadObj.CurPaper, FNO2), fid, -Axestype, CadObj, tpt, 500)
            AxesFont(GetRealCNO(CadObj.CurPaper, FFNO1), fid, -Axestype, CadObj, tpt, tpt, NewAxesNum)
            EditAddLabLine(pt1, pt2, Axestype)
        End If
        obj = Nothing
        ' Same copy for the second side, using FFNO2, FNO3 and FNO4.
        obj = CadObj.GetObjValue(RealFFNO2, Selectfid)
        If obj Is Nothing = False Then
            obj = CadObj.GetObjValue(RealFNO3, Selectfid)
            pt1 = CType(obj, PolyLineBlock).ps(0)
            pt2 = CType(obj, PolyLineBlock).ps(1)
            pt1 = GetExtendPt(pt1, angle, length)
            pt2 = GetExtendPt(pt2, angle, length)
            Line(GetRealCNO(CadObj.CurPaper, FNO3), fid, -Axestype, CadObj, pt1, pt2)

            obj = CadObj.GetObjValue(GetRealCNO(CadObj.CurPaper, FNO4), Selectfid)
            Dim tpt As PointDouble = GetOriginPtByMbr(CType(obj, EllipseBlock).DblMbr)
            tpt = GetExtendPt(tpt, angle, length)
            AxesCircle(GetRealCNO(CadObj.CurPaper, FNO4), fid, -Axestype, CadObj, tpt, 500)
            AxesFont(GetRealCNO(CadObj.CurPaper, FFNO2), fid, -Axestype, CadObj, tpt, tpt, NewAxesNum)
            EditAddLabLine(pt1, pt2, Axestype)
        End If
        SetAxesLayByCurLayId(CadObj.CurPaper, False)
    End Sub
    ''' <summary>
    ''' Adds an arc axis concentric with the existing one, with its radius increased by Length. It
    ''' copies the selected axis's FNO1 line, FNO2 circle and FFNO1 text, offset by Length, and
    ''' splits the crossed dimension. Only the first side is copied here.
    ''' </summary>
    Public Sub AddAxesArc(ByVal Ori As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Length As Integer, ByVal selectfid As Integer, ByVal AxesType As Integer, ByVal NewAxesNum As String)

        Dim Rec As New GraphyRec
        Rec.fid = ProjFid.NextVal
        Rec.type = -AxesType : Rec.caption = NewAxesNum
        Arc(RealFNO, Rec.fid, Rec.type, CadObj, Ori, Radius + Length, StartAngle, EndAngle)
        Dim LineObj As New PolyLineBlock
        GetLineObj(LineObj, RealFNO1, selectfid)
        ' ptss is declared with two elements and then replaced by the line's point array. pts is
        ' declared but not used.
        Dim ptss(1), pts, CircleOri As PointDouble, CircleObj As New EllipseBlock
        ptss = LineObj.ps
        Dim OffAngle As Double = GetAxesLineOffAngle(ptss(0), ptss(1), AxesType)
        ptss(0) = GetExtendPt(ptss(0), OffAngle, Length)
        ptss(1) = GetExtendPt(ptss(1), OffAngle, Length)
        Line(RealFNO1, Rec.fid, Rec.type, CadObj, ptss(0), ptss(1))
        CadObj.GetObjValue(CircleObj, RealFNO2, selectfid)
        CircleOri = GetOriginPtByMbr(CircleObj.DblMbr)
        CircleOri = GetExtendPt(CircleOri, OffAngle, Length)
        AxesCircle(RealFNO2, Rec.fid, Rec.type, CadObj, CircleOri, 500)
        AxesFont(RealFFNO1, Rec.fid, Rec.type, CadObj, CircleOri, CircleOri, NewAxesNum)
        EditAddLabLine(ptss(0), ptss(1), AxesType)
    End Sub
    ''' <summary>
    ''' Adds a radial axis. All points are placed at their original distance from the centre of the
    ''' grid arc, on a single ray whose angle is the first point's angle plus Length. Length
    ''' therefore acts as an angle in degrees, not as a distance.
    ''' </summary>
    Public Sub AddOriLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Length As Integer, ByVal selectfid As Integer, ByVal AxesType As Integer, ByVal NewAxesNum As String)
        Dim fid As Integer = ProjFid.NextVal
        Dim MbrPt As New MBRVar, tmpObj As GraphicsBlock
        Dim InLine(1) As PointDouble, InDir(1) As PointDouble
        Dim CrossPt As PointDouble = Nothing '内外线延长线交点
        GetIntOutLine(InLine, InDir, pt1, pt2, 10)
        GetMbrValue(InLine, InDir, MbrPt)
        Dim ArrTmp() As Integer = Nothing
        ' The centre is taken from the first ArcBlock on FNO that lies in the box around pt1-pt2.
        CadObj.GetLayerObj(RealFNO, MbrPt.XMin, MbrPt.YMin, MbrPt.XMax, MbrPt.YMax, ArrTmp, True)
        If ArrTmp Is Nothing Then Exit Sub
        If ArrTmp.Length = 0 Then Exit Sub
        '8 9
        Dim tmpAxesOrig As PointDouble = Nothing
        For i As Integer = 0 To ArrTmp.Length - 1
            tmpObj = CadObj.GetObjValue(RealFNO, ArrTmp(i))
            If TypeOf (tmpObj) Is ArcBlock Then
                tmpAxesOrig = GetOriginPtByMbr(CType(tmpObj, ArcBlock).DblMbr)
                Exit For
            End If
        Next
        Dim tmpAngle As Double = GetLineAngle(pt1, tmpAxesOrig)
        tmpAngle = tmpAngle + Length
        Dim tmpDisDou As Double = CalcDistance(pt1, tmpAxesOrig)
        ' Both ends land on the same ray from the centre, so the new line stays radial and keeps
        ' its inner and outer distances.
        pt1 = GetExtendPt(tmpAxesOrig, tmpAngle, tmpDisDou)
        tmpDisDou = CalcDistance(pt2, tmpAxesOrig)
        pt2 = GetExtendPt(tmpAxesOrig, tmpAngle, tmpDisDou)
        Line(RealFNO, fid, -AxesType, CadObj, pt1, pt2)

        Dim PLine As New PolyLineBlock
        ' The first-side line, circle and text are moved the same way, to the same ray, keeping
        ' their distances from the centre.
        CadObj.GetObjValue(PLine, RealFNO1, selectfid)
        pt1 = PLine.ps(0)
        pt2 = PLine.ps(1)
        tmpDisDou = CalcDistance(pt1, tmpAxesOrig)
        pt1 = GetExtendPt(tmpAxesOrig, tmpAngle, tmpDisDou)
        tmpDisDou = CalcDistance(pt2, tmpAxesOrig)
        pt2 = GetExtendPt(tmpAxesOrig, tmpAngle, tmpDisDou)
        Line(RealFNO1, fid, -AxesType, CadObj, pt1, pt2)


        Dim CircleObj As New EllipseBlock
        CadObj.GetObjValue(CircleObj, RealFNO2, selectfid)
        Dim CircleObjOri As PointDouble = GetOriginPtByMbr(CircleObj.DblMbr)
        tmpDisDou = CalcDistance(CircleObjOri, tmpAxesOrig)
        CircleObjOri = GetExtendPt(tmpAxesOrig, tmpAngle, tmpDisDou)
        AxesCircle(RealFNO2, fid, -AxesType, CadObj, CircleObjOri, 500)
        AxesFont(RealFFNO1, fid, -AxesType, CadObj, CircleObjOri, CircleObjOri, NewAxesNum)
        EditAddLabLine(pt1, pt2, AxesType)
    End Sub
    '获取轴线偏移的角度
    Private Function GetAxesLineOffAngle(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal AxesType As Integer) As Double
        Dim axeinfo As New AXES, LineAngle As Double
        GetAxesInfoById(Math.Abs(AxesType), axeinfo)
        ' When the stored angle is 0, the line angle is folded into 0..180 and turned 90 degrees,
        ' while staying in that range. For example, 30 gives 120, 200 gives 20 and then 110, and
        ' 100 gives 10.
        If axeinfo.angle = 0 Then
            LineAngle = GetLineAngle(pt1, pt2)
            If LineAngle >= 180 Then LineAngle = LineAngle - 180
            If LineAngle >= 90 Then
                LineAngle = LineAngle - 90
            Else
                LineAngle = LineAngle + 90
            End If
            Return LineAngle
        Else
            Dim TmpAngle As Double = GetLineAngle(pt1, pt2)
            Dim tmpRealeddy As Double = 0.0
            ' The eddy is normalised into 0..360, so -30 becomes 330. A line running along the
            ' eddy direction gets eddy + angle; any other line gets eddy.
            tmpRealeddy = Math.Abs(axeinfo.eddy) Mod 360
            If axeinfo.eddy < 0 Then
                tmpRealeddy = 360 - tmpRealeddy
            End If
            If ComponentMath.IsSameAngle(TmpAngle, tmpRealeddy) = True Then
                Return (axeinfo.eddy + axeinfo.angle)
            Else
                Return axeinfo.eddy
            End If
        End If
    End Function
    ''' <summary>
    ''' Sets the Selected flag on the eight label and dimension layers of the given paper. FNO and
    ''' FNO5 are not among them.
    ''' </summary>
    Private Sub SetAxesLayByCurLayId(ByVal CurLayId As Integer, ByVal bl As Boolean)
        Dim layeritem As New GLayer
        Dim Fnos() As Integer = Nothing
        GetAxesLabFNOByCurLayid(CurLayId, Fnos)
        If Fnos Is Nothing Or Fnos.Length = 0 Then Exit Sub
        For i As Integer = 0 To Fnos.Length - 1
            CadObj.GetLayerInfo(Fnos(i), layeritem)
            layeritem.Selected = bl
            CadObj.SetLayerInfo(Fnos(i), layeritem)
        Next
    End Sub
    ''' <summary>
    ''' EditDelLabLine has to run while the FNO1 and FNO3 lines still exist, because it reads them
    ''' by fid. The objects with this fid are then removed from every axis layer. A side without a
    ''' line simply leaves EditDelLabLine with nothing to do.
    ''' </summary>
    Public Sub DeleteAxesLine(ByVal fid As Integer, ByVal Axestype As Integer)
        EditDelLabLine(RealFNO1, fid, Axestype)
        EditDelLabLine(RealFNO3, fid, Axestype)
        CadObj.DeleteObject(RealFNO, fid)
        CadObj.DeleteObject(RealFNO1, fid)
        CadObj.DeleteObject(RealFNO2, fid)
        CadObj.DeleteObject(RealFNO3, fid)
        CadObj.DeleteObject(RealFNO4, fid)
        CadObj.DeleteObject(RealFFNO1, fid)
        CadObj.DeleteObject(RealFFNO2, fid)

        CadObj.DeleteObject(RealOFNO, fid)
        CadObj.DeleteObject(RealOFFNO, fid)
        CadObj.DeleteObject(RealFNO5, fid)
    End Sub
    ''' <summary>
    ''' Real layer id = paper id * 100000 + layer constant. For example, paper 3 with FNO2 (3) gives
    ''' 300003. The result always has eight entries.
    ''' </summary>
    Private Sub GetAxesLabFNOByCurLayid(ByVal AxesPaperId As Integer, ByRef Axesfno() As Integer)
        ReDim Axesfno(7)
        Axesfno(0) = (AxesPaperId * 100000) + AxesClass.FNO1
        Axesfno(1) = (AxesPaperId * 100000) + AxesClass.FNO2
        Axesfno(2) = (AxesPaperId * 100000) + AxesClass.FNO3
        Axesfno(3) = (AxesPaperId * 100000) + AxesClass.FNO4
        Axesfno(4) = (AxesPaperId * 100000) + AxesClass.FFNO1
        Axesfno(5) = (AxesPaperId * 100000) + AxesClass.FFNO2
        Axesfno(6) = (AxesPaperId * 100000) + AxesClass.OFNO
        Axesfno(7) = (AxesPaperId * 100000) + AxesClass.OFFNO
    End Sub
    ''' <summary>
    ''' Same mirrored angle storage as CADAxesArc, but the record is built here from fid and type.
    ''' Callers pass the angles in caller terms, start before end.
    ''' </summary>
    Public Sub Arc(ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer, ByVal CadObj As CadCore, ByVal Origin As PointDouble, ByVal r As Double, ByVal StartAng As Double, ByVal EndAng As Double)
        Dim arcObj As New ArcBlock, rec As New GraphyRec
        arcObj.StartAng = 360 - EndAng
        arcObj.EndAng = 360 - StartAng
        arcObj.DblMbr.XMin = Origin.X - r
        arcObj.DblMbr.YMin = Origin.Y - r
        arcObj.DblMbr.XMax = Origin.X + r
        arcObj.DblMbr.YMax = Origin.Y + r
        rec.fid = fid : rec.type = type
        CadObj.AppendObject(fno, arcObj, rec)
    End Sub
    ''' <summary>
    ''' Dimension label text at size 400. The fid and type match the dimension piece it belongs to,
    ''' which lets deletes by fid remove both.
    ''' </summary>
    Public Sub Font(ByVal fno As Integer, ByVal fid As Integer, ByVal Type As Integer, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal caption As String)
        Dim rec As New GraphyRec, Txt As New TextObjectBlock
        Txt.TextSize = 400
        rec.type = Type : rec.fid = fid : rec.caption = caption
        Txt.TextStr = caption
        CalcLabPos(Txt, pt1, pt2, 200)
        CadObj.AppendObject(fno, Txt, rec)
    End Sub
    ''' <summary>
    ''' Two-point polyline with its own record. Pts is assigned to ps before the points are set.
    ''' </summary>
    Public Sub Line(ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim rec As New GraphyRec, PLine As New PolyLineBlock
        Dim Pts(1) As PointDouble
        PLine.ps = Pts
        Pts(0) = pt1 : Pts(1) = pt2
        rec.fid = fid : rec.type = type
        CadObj.AppendObject(fno, PLine, rec)
    End Sub
    ''' <summary>
    ''' Replaces the target paper's axis types with copies of the source paper's. Oldtypes and
    ''' Newtypes return parallel arrays of old and new prj_axes ids, which CopyObj uses to retype
    ''' the copied graphics. Both stay Nothing if the source paper has no types.
    ''' </summary>
    Private Sub CopyAxes(ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByRef Oldtypes() As Integer, ByRef Newtypes() As Integer)
        '复制轴线的类型的标号
        Dim i As Integer, j As Integer
        Dim Rs As DataSet = Nothing, sql As String = ""
        ' prj_axes_line rows are keyed by the prj_axes id, so the target paper's line rows are
        ' removed first, one axis type at a time.
        sql = "select id from prj_axes where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(mPaperId)
        g_db.QueryInterfacePara(sql, Rs, "")
        If Rs Is Nothing = False AndAlso Rs.Tables(0).Rows.Count > 0 Then
            For i = 0 To Rs.Tables(0).Rows.Count - 1
                sql = "delete from prj_axes_line where pid=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CInt(Rs.Tables(0).Rows(i)("id")))
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next
        End If

        sql = "delete from prj_axes where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(mPaperId)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        sql = "select * from prj_axes where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(yPaperId)
        If g_db.QueryInterfacePara(sql, Rs, "查询轴网出错！") = False Then Exit Sub
        If Rs.Tables(0).Rows.Count = 0 Then Exit Sub
        ReDim Oldtypes(Rs.Tables(0).Rows.Count - 1)
        ReDim Newtypes(Rs.Tables(0).Rows.Count - 1)
        For i = 0 To Rs.Tables(0).Rows.Count - 1
            ' Each copied type gets a new id from GetTableNextID, taken before its row is
            ' inserted.
            Dim newAxesTypes As Integer = Func.DBOperationClass.GetTableNextID("prj_axes")
            Oldtypes(i) = Rs.Tables(0).Rows(i)("id")
            Newtypes(i) = newAxesTypes
            ' No column list is given, so the 12 values must follow the table's column order. The
            ' id and pid come first, then the remaining columns in the order added.
            sql = "insert into prj_axes values (?,?,?,?,?,?,?,?,?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(newAxesTypes)
            g_db.SqlParameters.Add(mPaperId)
            g_db.SqlParameters.Add(Rs.Tables(0).Rows(i)("axestype"))
            g_db.SqlParameters.Add(Rs.Tables(0).Rows(i)("axeslabel"))
            g_db.SqlParameters.Add(Rs.Tables(0).Rows(i)("axesorder"))
            g_db.SqlParameters.Add(Rs.Tables(0).Rows(i)("angle"))
            g_db.SqlParameters.Add(Rs.Tables(0).Rows(i)("eddy"))
            g_db.SqlParameters.Add(Rs.Tables(0).Rows(i)("radius"))
            g_db.SqlParameters.Add(Rs.Tables(0).Rows(i)("axessnap"))
            g_db.SqlParameters.Add(Rs.Tables(0).Rows(i)("Pointtype"))
            g_db.SqlParameters.Add(Rs.Tables(0).Rows(i)("Pointx"))
            g_db.SqlParameters.Add(Rs.Tables(0).Rows(i)("Pointy"))
            g_db.ExecSQLPara(sql, True, "", CommandType.Text)

            Dim RsLine As DataSet = Nothing
            sql = "select * from prj_axes_line where pid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Oldtypes(i))
            ' A failed or empty line query skips to the next type; the type row itself is kept.
            If g_db.QueryInterfacePara(sql, RsLine, "") = False Then Continue For
            If RsLine.Tables(0).Rows.Count = 0 Then Continue For
            For j = 0 To RsLine.Tables(0).Rows.Count - 1
                sql = "insert into prj_axes_line values (?,?,?,?,?,?,?)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Newtypes(i))
                g_db.SqlParameters.Add(RsLine.Tables(0).Rows(j)("id"))
                g_db.SqlParameters.Add(RsLine.Tables(0).Rows(j)("type"))
                g_db.SqlParameters.Add(RsLine.Tables(0).Rows(j)("startlabel"))
                g_db.SqlParameters.Add(RsLine.Tables(0).Rows(j)("endlabel"))
                g_db.SqlParameters.Add(RsLine.Tables(0).Rows(j)("distance"))
                g_db.SqlParameters.Add(RsLine.Tables(0).Rows(j)("crosscount"))
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Clears the ten axis layers of paper mPaperId, sets up the layer group again, and copies the
    ''' types with CopyAxes. It then copies, type by type, every object of the source paper's grid
    ''' onto the matching target layers. Copied objects are retyped to the new id and each copied
    ''' item gets a new fid.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim LayerIdArr(9) As Integer
        LayerIdArr(0) = CadObj.GetRealFno(mPaperId, AxesClass.FNO)
        LayerIdArr(1) = CadObj.GetRealFno(mPaperId, AxesClass.FNO1)
        LayerIdArr(2) = CadObj.GetRealFno(mPaperId, AxesClass.FNO2)
        LayerIdArr(3) = CadObj.GetRealFno(mPaperId, AxesClass.FNO3)
        LayerIdArr(4) = CadObj.GetRealFno(mPaperId, AxesClass.FNO4)
        LayerIdArr(5) = CadObj.GetRealFno(mPaperId, AxesClass.FNO5)
        LayerIdArr(6) = CadObj.GetRealFno(mPaperId, AxesClass.OFFNO)
        LayerIdArr(7) = CadObj.GetRealFno(mPaperId, AxesClass.OFNO)
        LayerIdArr(8) = CadObj.GetRealFno(mPaperId, AxesClass.FFNO1)
        LayerIdArr(9) = CadObj.GetRealFno(mPaperId, AxesClass.FFNO2)

        ' Clearing runs before CopyAxes, so the target keeps no stale objects whose types refer to
        ' the deleted prj_axes rows.
        Func.LayerObjectClass.ClearLayer(LayerIdArr, -1, CadObj)
        InitLayer("轴网", mPaperId)
        Dim key As Integer = 0, k1 As Integer = 0
        Dim Oldtypes() As Integer = Nothing, Newtypes() As Integer = Nothing
        CopyAxes(yPaperId, mPaperId, Oldtypes, Newtypes) '复制轴网的类型的标号
        If Oldtypes Is Nothing Then Return
        For i As Integer = 0 To Oldtypes.Length - 1
            Dim typeText As Integer = Newtypes(i)
            Dim rec As New GraphyRec : rec.type = -typeText
            Dim tmpFids() As Integer = Nothing
            key = CadObj.GetRealFno(yPaperId, AxesClass.FNO) : k1 = CadObj.GetRealFno(mPaperId, AxesClass.FNO)
            ' Axes of the old type are found by their negative type on the source FNO layer. Each
            ' axis fid then drives copying from every one of its layers.
            GetFidsByType(key, CadObj, -Oldtypes(i), tmpFids)
            If tmpFids Is Nothing = False AndAlso tmpFids.Length > 0 Then
                For j As Integer = 0 To tmpFids.Length - 1
                    Dim _fid As Integer = tmpFids(j)
                    Dim _fidNew As Integer = ProjFid.NextVal
                    'mpaper  类型,新的标注标号,标注的内容？
                    rec.fid = _fidNew
                    Dim oldNewAxesTypes As New GraphyRec
                    CadObj.GetRecByfid(CadObj.GetRealFno(yPaperId, AxesClass.FNO), _fid, oldNewAxesTypes)
                    rec.caption = oldNewAxesTypes.caption

                    Dim GeoObj As GraphicsBlock = Nothing
                    GeoObj = CadObj.GetObjValue(CadObj.GetRealFno(yPaperId, AxesClass.FFNO1), _fid)
                    If GeoObj Is Nothing = False Then
                        CadObj.AppendObject(CadObj.GetRealFno(mPaperId, AxesClass.FFNO1), GeoObj, rec)
                    End If
                    GeoObj = CadObj.GetObjValue(CadObj.GetRealFno(yPaperId, AxesClass.FNO1), _fid)
                    If GeoObj Is Nothing = False Then
                        CadObj.AppendObject(CadObj.GetRealFno(mPaperId, AxesClass.FNO1), GeoObj, rec)
                    End If
                    GeoObj = CadObj.GetObjValue(CadObj.GetRealFno(yPaperId, AxesClass.FNO2), _fid)
                    If GeoObj Is Nothing = False Then
                        CadObj.AppendObject(CadObj.GetRealFno(mPaperId, AxesClass.FNO2), GeoObj, rec)
                    End If
                    GeoObj = CadObj.GetObjValue(CadObj.GetRealFno(yPaperId, AxesClass.FNO), _fid)
                    If GeoObj Is Nothing = False Then
                        CadObj.AppendObject(CadObj.GetRealFno(mPaperId, AxesClass.FNO), GeoObj, rec)
                    End If
                    GeoObj = CadObj.GetObjValue(CadObj.GetRealFno(yPaperId, AxesClass.FFNO2), _fid)
                    If GeoObj Is Nothing = False Then
                        CadObj.AppendObject(CadObj.GetRealFno(mPaperId, AxesClass.FFNO2), GeoObj, rec)
                    End If
                    GeoObj = CadObj.GetObjValue(CadObj.GetRealFno(yPaperId, AxesClass.FNO3), _fid)
                    If GeoObj Is Nothing = False Then
                        CadObj.AppendObject(CadObj.GetRealFno(mPaperId, AxesClass.FNO3), GeoObj, rec)
                    End If
                    GeoObj = CadObj.GetObjValue(CadObj.GetRealFno(yPaperId, AxesClass.FNO4), _fid)
                    If GeoObj Is Nothing = False Then
                        CadObj.AppendObject(CadObj.GetRealFno(mPaperId, AxesClass.FNO4), GeoObj, rec)
                    End If
                Next
            End If

            tmpFids = Nothing
            ' Dimension pieces on OFNO are copied with their OFFNO texts under a shared new fid.
            ' Each takes its caption from its own source record.
            key = CadObj.GetRealFno(yPaperId, AxesClass.OFNO) : k1 = CadObj.GetRealFno(mPaperId, AxesClass.OFNO)
            GetFidsByType(key, CadObj, -Oldtypes(i), tmpFids)
            If tmpFids Is Nothing = False AndAlso tmpFids.Length > 0 Then
                For j As Integer = 0 To tmpFids.Length - 1
                    Dim _fid As Integer = tmpFids(j)
                    Dim _fidNew As Integer = ProjFid.NextVal
                    rec.fid = _fidNew
                    Dim GEO As GraphicsBlock = Nothing, tmpRec As New GraphyRec
                    GEO = CadObj.GetObjValue(CadObj.GetRealFno(yPaperId, AxesClass.OFFNO), _fid, tmpRec)
                    If GEO Is Nothing = False Then
                        rec.caption = tmpRec.caption
                        CadObj.AppendObject(CadObj.GetRealFno(mPaperId, AxesClass.OFFNO), GEO, rec)
                    End If
                    GEO = CadObj.GetObjValue(key, _fid, tmpRec)
                    If GEO Is Nothing = False Then
                        rec.caption = tmpRec.caption
                        CadObj.AppendObject(k1, GEO, rec)
                    End If
                Next
            End If

            tmpFids = Nothing
            ' Outer dimension pieces on FNO5 are copied the same way. Their texts also sit on
            ' OFFNO.
            key = CadObj.GetRealFno(yPaperId, AxesClass.FNO5) : k1 = CadObj.GetRealFno(mPaperId, AxesClass.FNO5)
            GetFidsByType(key, CadObj, -Oldtypes(i), tmpFids)
            If tmpFids Is Nothing = False AndAlso tmpFids.Length > 0 Then
                For j As Integer = 0 To tmpFids.Length - 1
                    Dim _fid As Integer = tmpFids(j)
                    Dim _fidNew As Integer = ProjFid.NextVal
                    rec.fid = _fidNew
                    Dim GEO As GraphicsBlock = Nothing, tmpRec As New GraphyRec

                    GEO = CadObj.GetObjValue(CadObj.GetRealFno(yPaperId, AxesClass.OFFNO), _fid, tmpRec)

                    If GEO Is Nothing = False Then
                        rec.caption = tmpRec.caption
                        CadObj.AppendObject(CadObj.GetRealFno(mPaperId, AxesClass.OFFNO), GEO, rec)
                    End If
                    GEO = CadObj.GetObjValue(key, _fid, tmpRec)
                    If GEO Is Nothing = False Then
                        rec.caption = tmpRec.caption
                        CadObj.AppendObject(k1, GEO, rec)
                    End If
                Next
            End If
        Next
    End Sub
End Class
