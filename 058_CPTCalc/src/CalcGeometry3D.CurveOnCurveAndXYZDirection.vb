' Decides whether two Revit curves lie along the same path, within a tolerance. CurveOnCurve
' rejects very short curves and curves of different types. It requires lines to be parallel, and
' arcs to share a center and radius. It then measures how far sample points on one curve lie from
' the other. Other curve types skip the shape check and rely on sampling alone.
Imports Autodesk.Revit.DB
Imports ComponentLib

Partial Public Class CalcGeometry3D

    ''' <summary>
    ''' With bIn set, curve1's start, end and midpoint must all lie on curve2; otherwise an overlap
    ''' at either end of the shorter curve is enough.
    ''' </summary>
    Public Shared Function CurveOnCurve(curve1 As Curve, curve2 As Curve, Optional bIn As Boolean = False) As Boolean
        If curve1.Length < RevitLib.Module1.Precision2 OrElse curve2.Length < RevitLib.Module1.Precision2 Then
            Return False
        ElseIf Not curve1.GetType.ToString = curve2.GetType.ToString Then
            Return False
        End If
        If TypeOf curve1 Is Line Then
            Dim vl1 As XYZ = curve1.GetEndPoint(1) - curve1.GetEndPoint(0)
            Dim vl2 As XYZ = curve2.GetEndPoint(1) - curve2.GetEndPoint(0)
            Dim dbang As Double = vl1.AngleTo(vl2)
            ' Both same-direction and opposite-direction lines pass, so the order of endpoints
            ' does not matter.
            If double_equals(dbang, 0) OrElse double_equals(dbang, Math.PI) Then
            Else
                Return False
            End If
        ElseIf TypeOf curve1 Is Arc Then
            Dim arc1 As Arc = curve1
            Dim arc2 As Arc = curve2
            If Not double_equals(arc1.Center.DistanceTo(arc2.Center), 0) Then
                Return False
            End If
            If Not double_equals(arc1.Radius, arc2.Radius) Then
                Return False
            End If
        End If
        Dim crvstartpt As XYZ = curve1.GetEndPoint(0)
        Dim crvendpt As XYZ = curve1.GetEndPoint(1)
        Dim crvmidpt As XYZ = curve1.Evaluate(0.5, True)
        Dim dbStartPtDist As Double = curve2.Distance(crvstartpt)
        Dim dbEndPtDist As Double = curve2.Distance(crvendpt)
        Dim dbMdPtDist As Double = curve2.Distance(crvmidpt)
        If bIn Then
            If dbStartPtDist < GeometryMath.Precision2 AndAlso dbEndPtDist < GeometryMath.Precision2 AndAlso dbMdPtDist < GeometryMath.Precision2 Then
                Return True
            Else
                Return False
            End If
        End If
        Dim crvlgr As Curve = curve1
        Dim crvsmr As Curve = curve2
        ' Afterwards crvlgr holds the shorter curve (curve1 on a tie) and crvsmr the longer;
        ' distances are then taken against the longer curve.
        If curve2.Length < curve1.Length Then
            crvlgr = curve2
            crvsmr = curve1
            crvstartpt = crvlgr.GetEndPoint(0)
            crvendpt = crvlgr.GetEndPoint(1)
            crvmidpt = GetCenterPtForCurve(crvlgr)
            dbStartPtDist = crvsmr.Distance(crvstartpt)
            dbEndPtDist = crvsmr.Distance(crvendpt)
        End If
        ' Normalized parameter one tolerance-length in from each end; a tolerance of 0.01 on
        ' length 10 gives 0.001 and 0.999.
        Dim profactor1 As Double = GeometryMath.Precision2 / crvlgr.Length
        Dim profactor2 As Double = 1 - profactor1
        Dim crvfrtstpt As XYZ = crvlgr.Evaluate(profactor1, True)
        Dim crvlaststpt As XYZ = crvlgr.Evaluate(profactor2, True)
        Dim dbFrDist As Double = crvsmr.Distance(crvfrtstpt)
        Dim dbLaDist As Double = crvsmr.Distance(crvlaststpt)
        ' An endpoint and its inward neighbour must both lie on the other curve, demanding overlap
        ' along a stretch rather than a single touching point.
        If dbStartPtDist < GeometryMath.Precision2 AndAlso dbFrDist < GeometryMath.Precision2 Then
            Return True
        ElseIf dbEndPtDist < GeometryMath.Precision2 AndAlso dbLaDist < GeometryMath.Precision2 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Names the three coordinate axes.
    ''' </summary>
    Public Enum XYZDirection
        X
        Y
        Z
    End Enum

End Class
