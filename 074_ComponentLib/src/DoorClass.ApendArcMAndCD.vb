' Builds door drawings of several shapes from picked points and writes each one out as three
' linked records. Every method derives arc start angles and sweeps from the points, builds line
' and arc blocks, then fills one GraphyRec whose fid comes from ProjFid.NextVal, whose caption and
' pen code are looked up by type, and whose status is the current layer parameter. That same
' record goes to the RealMCNO call (the base line or arc), the RealMCNO1 AddUnion call (the
' combined outline) and the RealMFCNO call (the label), so the three entries share one fid.
' Callers must supply enough points for the indices each method reads.
Imports CadLib
Imports Func
Imports System
Imports System.Data.SqlServerCe
Imports System.Windows.Forms

Partial Public Class DoorClass
	Inherits BaseComponet

#Region "门系统"

    ''' <summary>
    ''' Needs at least five points. Draws two 45-degree arcs of radius |ps0–ps1| at ps1 and ps3, a
    ''' polyline through all the points, and a ps1–ps3 base line. CInt rounds the radius half to
    ''' even, so 12.5 becomes 12 and 12.6 becomes 13.
    ''' </summary>
    Public Sub ApendM1(ByVal type As Integer, ByVal ps() As PointDouble)
        Dim dis As Integer = CInt(CalcDistance(ps(0), ps(1)))
        Dim sita1 As Double = 0.0R
        Dim sita2 As Double = 0.0R
        ' Only whether this angle is below 180 matters here; it picks which pair of point
        ' directions gives the two arc start angles.
        Dim cita As Double = GetTowLinesAngle(ps(0), ps(2), ps(1))
        If cita < 180 Then '顺着为零°
            sita1 = GetLineAngle(ps(0), ps(1))
            sita2 = GetLineAngle(ps(1), ps(3))
        Else
            sita1 = GetLineAngle(ps(2), ps(1))
            sita2 = GetLineAngle(ps(4), ps(3))
        End If

        Dim arcs(1) As ArcBlock
        Dim PolyLines(0) As PolyLineBlock
        arcs(0) = ArcObj(ps(1), dis, sita1, sita1 + 45.0R)
        arcs(1) = ArcObj(ps(3), dis, sita2, sita2 + 45.0R)
        PolyLines(0) = LineObj(ps)
        Dim lay As Integer = LayParamClass.ApendLayParam
        Dim GRec As New GraphyRec
        GRec.fid = ProjFid.NextVal
        GRec.type = type
        GRec.caption = DBOperationClass.GetNameByType(type)
        GRec.status = lay
        Dim lPenCode As Integer = DBOperationClass.GetLayPenCode(type)
        AddLine(Me.RealMCNO, GRec, ps(1), ps(3), lPenCode) '拾素材的原始线
        AddUnion(Me.RealMCNO1, GRec, Me.CadObj, PolyLines, arcs, lPenCode, 0)

        Dim tp As PointDouble
        ' CInt rounds half to even, so ps0=(0,0) and ps4=(5,3) give the label point (2,2) instead
        ' of (2.5,1.5).
        tp.X = CInt((ps(0).X + ps(4).X) / 2.0R)
        tp.Y = CInt((ps(0).Y + ps(4).Y) / 2.0R)
        AddFont(Me.RealMFCNO, GRec, Me.CadObj, tp, tp, lPenCode)
    End Sub

    ''' <summary>
    ''' Needs at least three points plus the centre OriginPt and a radius. Draws an arc of radius
    ''' |ps0–ps1| at ps0, a second arc of the given radius about OriginPt, and the ps0–ps2 line.
    ''' </summary>
    Public Sub ApendArcM(ByVal OriginPt As PointDouble, _
                         ByVal radius As Double, _
                         ByVal type As Integer, ByVal ps() As PointDouble)
        Dim fid As Integer = ProjFid.NextVal
        Dim lay As Integer = LayParamClass.ApendLayParam
        Dim GRec As New GraphyRec
        GRec.fid = fid
        GRec.type = type
        GRec.caption = DBOperationClass.GetNameByType(type)
        GRec.status = lay

        Dim dis As Double = CalcDistance(ps(0), ps(1))
        Dim sita1 As Double = 0.0R
        Dim cita As Double = GetTowLinesAngle(ps(1), ps(2), ps(0))
        If cita < 180 Then '顺着为零°
            sita1 = GetLineAngle(ps(1), ps(0))
        Else
            sita1 = GetLineAngle(ps(2), ps(0))
        End If
        ' Folds an angle above 180 to 360 minus it, so 250 becomes a 110-degree sweep.
        If cita > 180 Then
            cita = 360 - cita
        End If
        Dim arcs(1) As ArcBlock
        ' arcs(0) must be built here, before sita1 is overwritten below with the start angle of
        ' the OriginPt arc.
        arcs(0) = ArcObj(ps(0), dis, sita1, sita1 + cita)
        Dim pt As New PointDouble
        pt = OriginPt
        ' The same choose-then-fold steps as above, now for the arc about OriginPt between ps0 and
        ' ps1. AddArc and arcs(1) use the same angles, so the base arc and the outline arc match.
        Dim sita As Double = GetTowLinesAngle(ps(0), ps(1), pt)
        If sita < 180 Then
            sita1 = GetLineAngle(ps(0), pt)
        Else
            sita1 = GetLineAngle(ps(1), pt)
        End If
        If sita > 180 Then
            sita = 360 - sita
        End If
        Dim lPenCode As Integer = DBOperationClass.GetLayPenCode(type)
        AddArc(Me.RealMCNO, GRec, Me.CadObj, pt, radius, sita1, sita1 + sita, lPenCode)

        arcs(1) = ArcObj(OriginPt, radius, sita1, sita1 + sita)
        Dim PolyLines(0) As PolyLineBlock
        PolyLines(0) = LineObj(ps(0), ps(2))
        AddUnion(Me.RealMCNO1, GRec, Me.CadObj, PolyLines, arcs, lPenCode, 0)

        Dim tp As PointDouble
        ' Unlike ApendM1, this label point keeps fractional coordinates.
        tp.X = (ps(2).X + ps(1).X) / 2.0R
        tp.Y = (ps(2).Y + ps(1).Y) / 2.0R
        AddFont(Me.RealMFCNO, GRec, Me.CadObj, tp, tp, lPenCode)
    End Sub

    ''' <summary>
    ''' Needs five points plus OriginPt and a radius. Draws two 45-degree arcs at ps1 and ps3 with
    ''' radius |ps0–ps1|, an arc about OriginPt between the ps1 and ps3 sides, and the lines ps0–ps1
    ''' and ps4–ps3.
    ''' </summary>
    Public Sub ApendArcM1(ByVal OriginPt As PointDouble, _
                         ByVal radius As Double, _
                         ByVal type As Integer, ByVal ps() As PointDouble)
        Dim fid As Integer = ProjFid.NextVal
        Dim lay As Integer = LayParamClass.ApendLayParam
        Dim GRec As New GraphyRec
        GRec.fid = fid
        GRec.type = type
        GRec.caption = DBOperationClass.GetNameByType(type)
        GRec.status = lay

        Dim dis As Double = CalcDistance(ps(0), ps(1))
        Dim sita1 As Double = 0.0R
        Dim sita2 As Double = 0.0R
        Dim cita As Double = GetTowLinesAngle(ps(0), ps(2), ps(1))
        If cita < 180 Then '顺着为零°
            sita1 = GetLineAngle(ps(0), ps(1))
            sita2 = GetLineAngle(ps(2), ps(3))
        Else
            sita1 = GetLineAngle(ps(2), ps(1))
            sita2 = GetLineAngle(ps(4), ps(3))
        End If
        If cita > 180 Then
            cita = 360 - cita
        End If
        Dim arcs(2) As ArcBlock
        arcs(0) = ArcObj(ps(1), dis, sita1, sita1 + 45.0R)
        arcs(1) = ArcObj(ps(3), dis, sita2, sita2 + 45.0R)


        Dim pt As New PointDouble
        pt = OriginPt
        Dim sita As Double = 0.0R
        ' After folding, sita3 is the sweep of the OriginPt arc, at most 180. sita is its start
        ' angle, taken from ps1 or ps3 according to the unfolded angle.
        Dim sita3 As Double = GetTowLinesAngle(ps(1), ps(3), pt)
        If sita3 < 180 Then
            sita = GetLineAngle(ps(1), pt)
        Else
            sita = GetLineAngle(ps(3), pt)
        End If
        If sita3 > 180 Then
            sita3 = 360 - sita3
        End If
        Dim lPenCode As Integer = DBOperationClass.GetLayPenCode(type)
        AddArc(Me.RealMCNO, GRec, Me.CadObj, pt, radius, sita, sita + sita3, lPenCode)

        arcs(2) = ArcObj(OriginPt, radius, sita, sita + sita3)
        Dim PolyLines(1) As PolyLineBlock
        PolyLines(0) = LineObj(ps(0), ps(1))
        PolyLines(1) = LineObj(ps(4), ps(3))
        AddUnion(Me.RealMCNO1, GRec, Me.CadObj, PolyLines, arcs, lPenCode, 0)

        Dim tp As PointDouble
        ' The label sits at the midpoint of ps1 and ps4, rounded by CInt as in ApendM1.
        tp.X = CInt((ps(1).X + ps(4).X) / 2.0R)
        tp.Y = CInt((ps(1).Y + ps(4).Y) / 2.0R)
        AddFont(Me.RealMFCNO, GRec, Me.CadObj, tp, tp, lPenCode)
    End Sub
   

    ''' <summary>
    ''' Needs eight points. Draws four concentric arcs about OriginPt whose radii are its distances
    ''' to ps0, ps2, ps4 and ps6. All four share one start angle and sweep and are joined by the
    ''' side lines ps2–ps6 and ps3–ps7.
    ''' </summary>
    Public Sub ApendArcCD(ByVal OriginPt As PointDouble, _
                                        ByVal Radius As Double, ByVal type As Integer, ByVal ps() As PointDouble)
        Dim sita As Double = 0.0R
        Dim pt(3) As PointDouble
        pt(0) = OriginPt

        ' This angle is used without folding, so a value above 180 gives a sweep above 180.
        Dim angle As Double = GetTowLinesAngle(ps(0), ps(1), pt(0))
        sita = GetLineAngle(ps(0), pt(0))
        Dim arcs(3) As ArcBlock
        Dim dis As Double = 0.0R

        ' These radii come from the points, not from Radius; Radius sets only the base arc and the
        ' arc label below.
        dis = CalcDistance(pt(0), ps(0))
        arcs(0) = ArcObj(pt(0), dis, sita, sita + angle)
        dis = CalcDistance(pt(0), ps(2))
        arcs(1) = ArcObj(pt(0), dis, sita, sita + angle)
        dis = CalcDistance(pt(0), ps(4))
        arcs(2) = ArcObj(pt(0), dis, sita, sita + angle)
        dis = CalcDistance(pt(0), ps(6))
        arcs(3) = ArcObj(pt(0), dis, sita, sita + angle)

        Dim PolyLines(1) As PolyLineBlock
        PolyLines(0) = LineObj(ps(2), ps(6))
        PolyLines(1) = LineObj(ps(3), ps(7))

        Dim fid As Integer = ProjFid.NextVal
        Dim lay As Integer = LayParamClass.ApendLayParam
        Dim GRec As New GraphyRec
        GRec.fid = fid
        GRec.type = type
        GRec.caption = DBOperationClass.GetNameByType(type)
        GRec.status = lay
        Dim lPenCode As Integer = DBOperationClass.GetLayPenCode(type)
        ' Here the outline is written before the base arc; the label then follows the base arc
        ' with the same Radius and angles.
        AddUnion(Me.RealMCNO1, GRec, Me.CadObj, PolyLines, arcs, lPenCode, 0)
        AddArc(Me.RealMCNO, GRec, Me.CadObj, pt(0), Radius, sita, sita + angle, lPenCode)
        AddArcFont(Me.RealMFCNO, GRec, Me.CadObj, pt(0), Radius, sita, sita + angle, 0, lPenCode)
    End Sub

    ''' <summary>
    ''' Needs ten points. ps0–ps7 give four segments plus the sides ps0–ps6 and ps1–ps7; ps8–ps9 is
    ''' the base line that the label is set along.
    ''' </summary>
    Public Sub ApendCD(ByVal type As Integer, ByVal ps() As PointDouble)
        Dim PolyLines(5) As PolyLineBlock
        PolyLines(0) = LineObj(ps(0), ps(1))
        PolyLines(1) = LineObj(ps(2), ps(3))
        PolyLines(2) = LineObj(ps(4), ps(5))
        PolyLines(3) = LineObj(ps(6), ps(7))
        PolyLines(4) = LineObj(ps(0), ps(6))
        PolyLines(5) = LineObj(ps(1), ps(7))

        Dim lay As Integer = LayParamClass.ApendLayParam
        Dim GRec As New GraphyRec
        GRec.fid = ProjFid.NextVal
        GRec.type = type
        GRec.caption = DBOperationClass.GetNameByType(type)
        GRec.status = lay
        Dim lPenCode As Integer = DBOperationClass.GetLayPenCode(type)
        AddLine(Me.RealMCNO, GRec, ps(8), ps(9), lPenCode)
        ' Passing Nothing for the arcs makes an outline of lines only.
        AddUnion(Me.RealMCNO1, GRec, Me.CadObj, PolyLines, Nothing, lPenCode, 0)
        ' The label size is the side length |ps0–ps6| rounded by CInt, so 7.5 gives 8.
        AddLineFont(Me.RealMFCNO, GRec, Me.CadObj, ps(8), ps(9), CInt(CalcDistance(ps(0), ps(6))), lPenCode)
    End Sub


#End Region

End Class
