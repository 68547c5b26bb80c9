' Converts geometry between Revit curves, whose coordinates are in feet, and the 2D PolyLineBlock
' and ArcBlock graphics, whose coordinates are in millimetres, using 304.8 mm per foot.
' Revit-to-block conversion enters at RvtCurveToGraphicsBlock, which sends a Line to
' RvtLineToPolyLineBlock and an Arc to RvtArcToArcBlock; both drop the Z coordinate. The reverse
' enters at GraphicsBlockToCxCurve, which sends the block to PolyLineBlockToRvtLine or
' ArcBlockToRvtArc. The result is placed at a caller-supplied elevation z, given in millimetres.
' Millimetre-to-feet point conversion goes through PointDoubleToXYZ, except for the three arc
' points in ArcBlockToRvtArc, which are divided inline.
Imports GraphicsMathLib
Imports CadLib
Imports RevitCXConversionLib
Imports Autodesk.Revit.DB

Public Class TransformCx2DAndRvt
    Public Shared Function List2DPtToCXListCurve(ByVal listPt As List(Of PointDouble), ByVal z As Double) As List(Of Curve)
        Dim ListCurv As New List(Of Curve)
        ' Joins consecutive points into n-1 bound lines at one elevation, so 3 points give 2
        ' lines. Fewer than two points yield an empty list, and the path is not closed back to the
        ' first point.
        For i As Integer = 0 To listPt.Count - 2
            Dim pt1 As XYZ = PointDoubleToXYZ(listPt(i), z)
            Dim pt2 As XYZ = PointDoubleToXYZ(listPt(i + 1), z)
            Dim rvtLine As Line = Line.CreateBound(pt1, pt2)
            ListCurv.Add(rvtLine)
        Next
        Return ListCurv
    End Function

    Public Shared Function RvtCurveToGraphicsBlock(ByVal rvtCurve As Curve) As GraphicsBlock
        If TypeOf rvtCurve Is Line Then
            Return RvtLineToPolyLineBlock(CType(rvtCurve, Autodesk.Revit.DB.Line))
        ElseIf TypeOf rvtCurve Is Arc Then
            Return RvtArcToArcBlock(CType(rvtCurve, Autodesk.Revit.DB.Arc))
        Else
            ' Only Line and Arc are handled; any other curve type raises an exception carrying its
            ' runtime type name.
            Throw New System.Exception("未实现此接口类型转化" + rvtCurve.GetType.ToString)
        End If
    End Function

    Public Shared Function RvtArcToArcBlock(ByVal rvtArc As Autodesk.Revit.DB.Arc) As ArcBlock
        Dim parc As New ArcBlock
        Dim pt As PointDouble
        pt.X = Unit.CovertToMilliMeters(rvtArc.Center.X)
        pt.Y = Unit.CovertToMilliMeters(rvtArc.Center.Y)

        Dim radius As Double = Unit.CovertToMilliMeters(rvtArc.Radius)

        Dim angStart As Double = 0
        Dim angEnd As Double = 0
        TransformGraphy.TransAngle(rvtArc, angStart, angEnd)
        If ComponentMath.IsPtDblNothing(pt) Then
            ComponentMath.ConstructPointdouble(pt)
        End If
        parc = CType(LayerObjectClass.ConstructGraphy(pt, radius, angStart, angEnd), ArcBlock)
        Return parc
    End Function
    Public Shared Function RvtLineToPolyLineBlock(ByVal rvtLine As Autodesk.Revit.DB.Line) As PolyLineBlock
        Dim pStart As PointDouble = RvtXYZToPointDouble(rvtLine.GetEndPoint(0))
        Dim pEnd As PointDouble = RvtXYZToPointDouble(rvtLine.GetEndPoint(1))
        Dim pline As GraphicsBlock = LayerObjectClass.ConstructGraphy(pStart, pEnd)
        Return CType(pline, PolyLineBlock)
    End Function

    Public Shared Function RvtXYZToPointDouble(ByVal rvtXyz As Autodesk.Revit.DB.XYZ) As PointDouble
        ' Scales feet to millimetres and discards Z, e.g. XYZ(1, 2, 3) becomes (304.8, 609.6).
        Return New PointDouble() With {.X = rvtXyz.X * 304.8, .Y = rvtXyz.Y * 304.8}

    End Function

    Public Shared Function GraphicsBlockToCxCurve(ByVal curveObj As GraphicsBlock, Optional ByVal z As Double = 0) As Autodesk.Revit.DB.Curve
        Dim curve As Autodesk.Revit.DB.Curve
        If TypeOf (curveObj) Is PolyLineBlock Then
            Dim pline As PolyLineBlock = CType(curveObj, PolyLineBlock)
            curve = PolyLineBlockToRvtLine(pline, z)
        Else
            ' Any block that is not a PolyLineBlock is taken to be an ArcBlock; any other type
            ' makes this CType throw InvalidCastException.
            Dim pArc As ArcBlock = CType(curveObj, ArcBlock)
            curve = ArcBlockToRvtArc(pArc, z)
        End If
        Return curve
    End Function

    Public Shared Function PolyLineBlockToRvtLine(ByVal pline As PolyLineBlock, Optional ByVal z As Double = 0) As Autodesk.Revit.DB.Line
        ' Only the first two vertices are read, so a polyline with more vertices becomes one
        ' segment between them.
        Dim ptStart As XYZ = PointDoubleToXYZ(pline.ps(0), z)
        Dim ptEnd As XYZ = PointDoubleToXYZ(pline.ps(1), z)

        Return Autodesk.Revit.DB.Line.CreateBound(ptStart, ptEnd)
    End Function

    Public Shared Function ArcBlockToRvtArc(ByVal pArc As ArcBlock, Optional ByVal z As Double = 0) As Autodesk.Revit.DB.Arc
        Dim radius As Double = ComponentMath.GetRadiusByMbr(pArc.DblMbr)
        Dim orgPt As PointDouble = ComponentMath.GetOriginPtByMbr(pArc.DblMbr)
        Dim ptOrg As XYZ = PointDoubleToXYZ(orgPt, z)
        Dim sa As Double = pArc.StartAng
        Dim ea As Double = pArc.EndAng
        If sa < 0 Then
            sa += 360
            ea += 360
        End If
        Dim ptBeg As New PointDouble
        Dim ptEnd As New PointDouble
        pArc.GetBegEndPoint(ptBeg, ptEnd)
        Dim ptMid As PointDouble = ComponentMath.GetLineArcMiddlePoint(pArc)
        ' Builds the arc through start, end and a point on the arc between them, which fixes the
        ' side it bulges toward. Every coordinate, z included, is divided by 304.8, so 304.8 mm
        ' becomes 1 foot.
        Return Autodesk.Revit.DB.Arc.Create(New Autodesk.Revit.DB.XYZ(ptBeg.X / 304.8, ptBeg.Y / 304.8, z / 304.8), New Autodesk.Revit.DB.XYZ(ptEnd.X / 304.8, ptEnd.Y / 304.8, z / 304.8), New Autodesk.Revit.DB.XYZ(ptMid.X / 304.8, ptMid.Y / 304.8, z / 304.8))
    End Function

    Public Shared Function PointDoubleToXYZ(ByVal pt As PointDouble, Optional ByVal z As Double = 0) As XYZ
        Dim ptOrg As New XYZ(pt.X / 304.8, pt.Y / 304.8, z / 304.8)
        Return ptOrg
    End Function
End Class
