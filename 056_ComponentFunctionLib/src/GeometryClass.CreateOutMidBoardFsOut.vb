' Builds a Revit floor whose outline follows a closed boundary of picked points. Each boundary
' edge can be offset by half the width of the element it came from. Each corner is worked out from
' its two neighbouring edges. Each edge is rebuilt either as a straight segment or as a trimmed
' arc of its source CAD block. GetBoradPartGraphy then turns the corner into line points and an
' optional arc. These pieces are gathered in a CurveArray at one elevation and handed to a
' floor-creation call inside a single transaction, and the new floor then receives the
' extensible-storage entity read from its type.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports System
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Analysis

Imports Microsoft.VisualBasic
Imports System.Math
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports CadLib

Imports RevitLibIxreVik

Imports FuncIxreVik
Imports System.IO
Imports RevitCXConversionLib.RevitConversionLib


Imports GraphicsMathLib.ArcToPolyLine
Imports GraphicsMathLib.ArcToCircle
Imports CadLib.PointInPolyClass
Imports CadLib.PolyLineClassOpr
Imports GraphicsMathLib.CommFun

Imports Graphics2DLib.Graphics2DLib
Imports System.Drawing.Drawing2D
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Windows.Forms


Partial Public Class GeometryClass

#Region "边界添加洞口"
    ''' <summary>
    ''' BoardPS is read as a 1-based Collection of UserPointNew in boundary order and must hold at
    ''' least two items, since the closing edges use items 1–2 and Count-1–Count. Indexs selects
    ''' which points' source widths offset their edge. type must be a FloorType for the cast at
    ''' creation, and a Z of 0 means the level elevation is used. The result is Nothing when
    ''' creation fails.
    ''' </summary>
    Public Shared Function CreateOutMidBoardFsOut(ByVal app As UIApplication, ByVal doc As Document, ByVal CadObj As GraphicsBlockDataClass, BoardPS As Collection, Indexs() As Integer, ByVal type As ElementType, ByVal level As Level, ByVal Z As Double) As Element
        ' The transaction is started only just before floor creation, so all geometry work below
        ' runs outside it.
        Dim transaction1 As New Transaction(doc, "Everything")
        Dim gp As New GraphicsPath
        Dim cls As New CloseClassNew
        ' isInt is evaluated once for the whole boundary and decides the argument order both for
        ' the starting intersection and for every corner in the loop, so the two uses must stay in
        ' step.
        Dim isInt As Boolean = cls.IsInt(BoardPS)
        Dim lw As Integer
        Dim rw As Integer
        Dim infoL, infoR As New BlockInfo
        Dim objl As GraphicsBlock = Nothing
        Dim objr As GraphicsBlock = Nothing
        Dim intpt As New PointDouble
        Dim Tkey As Integer
        Dim index As Integer
        Dim TempSP As CurveArray
        Dim ft As Floor
        Dim blk As GraphicsBlock
        ' The first pair is the closing corner: the edge ending at the last point (Count-1 to
        ' Count) is the left side and the edge starting at the first point (1 to 2) is the right
        ' side.
        Tkey = DirectCast(BoardPS.Item(BoardPS.Count), UserPointNew).Tkey
        index = DirectCast(BoardPS.Item(BoardPS.Count), UserPointNew).index
        ' A Tkey of -1 means the point has no source block in CadObj.BlockInfoDic, so the edge is
        ' a plain segment between the two points with zero offset.
        If Tkey = -1 Then
            objl = GraphicsMathLib.LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(BoardPS.Count - 1), UserPointNew).pt, DirectCast(BoardPS.Item(BoardPS.Count), UserPointNew).pt)
            lw = 0
        Else
            objl = CadObj.BlockInfoDic(Tkey).obj
            ' Polyline sources are rebuilt from the two boundary points alone; any other block is
            ' cast to ArcBlock below.
            If TypeOf (objl) Is CadLib.PolyLineBlock Then
                objl = GraphicsMathLib.LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(BoardPS.Count - 1), UserPointNew).pt, DirectCast(BoardPS.Item(BoardPS.Count), UserPointNew).pt)
            Else
                ' For an arc source, the centre and radius come from the block's bounding
                ' rectangle (DblMbr). GetBegEndPtAngle fills the start and end angles from the two
                ' boundary points, so the edge spans only the part between them rather than the
                ' whole source arc.
                Dim sr, er, sr2 As PointDouble
                sr = DirectCast(BoardPS.Item(BoardPS.Count - 1), UserPointNew).pt
                er = DirectCast(BoardPS.Item(BoardPS.Count), UserPointNew).pt
                sr2 = GetOriginPtByMbr(objl.DblMbr)
                Dim r2, b2, e2 As Double
                r2 = GetRadiusByMbr(objl.DblMbr)
                b2 = 0 : e2 = 0
                GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(sr, er, DirectCast(objl, ArcBlock), b2, e2)
                objl = GraphicsMathLib.LayerObjectClass.ConstructGraphy(sr2, r2, b2, e2)
            End If
            ' The offset is half the element width, looked up with the block's type value divided
            ' by 10. Because lw is an Integer, VB rounds the half to nearest-even: a width of 15
            ' gives 8, a width of 25 gives 12.
            If IsContainfid(index, Indexs) Then
                infoL = CadObj.BlockInfoDic(Tkey)
                lw = GetElemWidth(doc, infoL.type / 10) / 2
            Else
                lw = 0
            End If
        End If
        ' The right edge is built the same way from items 1 and 2, keyed by item 1's Tkey and
        ' index.
        Tkey = DirectCast(BoardPS.Item(1), UserPointNew).Tkey
        index = DirectCast(BoardPS.Item(1), UserPointNew).index
        If Tkey = -1 Then
            objr = GraphicsMathLib.LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(1), UserPointNew).pt, DirectCast(BoardPS.Item(2), UserPointNew).pt)
            rw = 0
        Else
            objr = CadObj.BlockInfoDic(Tkey).obj
            If TypeOf (objr) Is CadLib.PolyLineBlock Then
                objr = GraphicsMathLib.LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(1), UserPointNew).pt, DirectCast(BoardPS.Item(2), UserPointNew).pt)
            Else
                Dim sr, er, sr2 As PointDouble
                sr = DirectCast(BoardPS.Item(1), UserPointNew).pt
                er = DirectCast(BoardPS.Item(2), UserPointNew).pt
                sr2 = GetOriginPtByMbr(objr.DblMbr)
                Dim r2, b2, e2 As Double
                r2 = GetRadiusByMbr(objr.DblMbr)
                b2 = 0 : e2 = 0
                GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(sr, er, DirectCast(objr, ArcBlock), b2, e2)
                objr = GraphicsMathLib.LayerObjectClass.ConstructGraphy(sr2, r2, b2, e2)
            End If
            If IsContainfid(index, Indexs) Then
                infoR = CadObj.BlockInfoDic(Tkey)
                rw = GetElemWidth(doc, infoR.type / 10) / 2
            Else
                rw = 0
            End If
        End If
        blk = Nothing
        ' This finds the starting intersection of the two offset edges; when isInt is True the
        ' right edge is passed first. If no intersection is found, GetPs supplies fallback points,
        ' and which element is taken (1 or 0) depends on that order.
        If isInt = False Then
            intpt = GraphicsMathLib.LayerObjectClass.GetTowGraphyIntOutPt(objl, lw, objr, rw, New PointDouble)
            If ComponentMath.IsPtDblNothing(intpt) Then
                Dim pts() As PointDouble = Nothing
                GraphicsMathLib.LayerObjectClass.GetPs(objl, lw, objr, rw, pts)
                intpt = pts(1)
            End If
        Else
            intpt = GraphicsMathLib.LayerObjectClass.GetTowGraphyIntOutPt(objr, rw, objl, lw, New PointDouble)
            If ComponentMath.IsPtDblNothing(intpt) Then
                Dim pts() As PointDouble = Nothing
                GraphicsMathLib.LayerObjectClass.GetPs(objr, rw, objl, lw, pts)
                intpt = pts(0)
            End If
        End If
        ' A Z of 0 is treated as unset and replaced by the level elevation. Any other value is
        ' raised by 2/304.8 feet, i.e. 2 mm, so a Z of 3.0 becomes about 3.00656.
        If Z = 0 Then

            Z = level.Elevation
        Else
            Z = Z + 2 / 304.8
        End If
        ' TempSP collects every line and arc of the outline, appended corner by corner in BoardPS
        ' order.
        TempSP = New CurveArray
        Dim ct As Integer = BoardPS.Count
        ' The loop visits the corner at each point from 2 to Count, rebuilding both neighbouring
        ' edges on every pass; at i = Count the same closing pair used for the starting
        ' intersection is rebuilt.
        For i As Integer = 2 To ct
            Dim sp() As PointDouble = Nothing
            Dim LoopES As ArcShape
            ' At the last point there is no item i+1, so the right edge wraps back to items 1 and
            ' 2 while the left edge stays Count-1 to Count; this keeps every index inside the
            ' collection.
            If i = BoardPS.Count Then

                Tkey = DirectCast(BoardPS.Item(i), UserPointNew).Tkey
                index = DirectCast(BoardPS.Item(i), UserPointNew).index

                If Tkey = -1 Then
                    objl = GraphicsMathLib.LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(BoardPS.Count - 1), UserPointNew).pt, DirectCast(BoardPS.Item(BoardPS.Count), UserPointNew).pt)
                    lw = 0
                Else
                    objl = CadObj.BlockInfoDic(Tkey).obj
                    If TypeOf (objl) Is CadLib.PolyLineBlock Then
                        objl = GraphicsMathLib.LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(i - 1), UserPointNew).pt, DirectCast(BoardPS.Item(i), UserPointNew).pt)
                    Else
                        Dim sr, er, sr2 As PointDouble
                        sr = DirectCast(BoardPS.Item(i - 1), UserPointNew).pt
                        er = DirectCast(BoardPS.Item(i), UserPointNew).pt
                        sr2 = GetOriginPtByMbr(objl.DblMbr)
                        Dim r2, b2, e2 As Double
                        r2 = GetRadiusByMbr(objl.DblMbr)
                        b2 = 0 : e2 = 0
                        GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(sr, er, DirectCast(objl, ArcBlock), b2, e2)
                        objl = GraphicsMathLib.LayerObjectClass.ConstructGraphy(sr2, r2, b2, e2)
                    End If
                    If IsContainfid(index, Indexs) Then
                        infoL = CadObj.BlockInfoDic(Tkey)
                        lw = GetElemWidth(doc, infoL.type / 10) / 2
                    Else
                        lw = 0
                    End If
                End If
                Tkey = DirectCast(BoardPS.Item(1), UserPointNew).Tkey
                index = DirectCast(BoardPS.Item(1), UserPointNew).index

                If Tkey = -1 Then
                    objr = GraphicsMathLib.LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(1), UserPointNew).pt, DirectCast(BoardPS.Item(2), UserPointNew).pt)
                    rw = 0
                Else
                    objr = CadObj.BlockInfoDic(Tkey).obj
                    If TypeOf (objr) Is CadLib.PolyLineBlock Then
                        objr = GraphicsMathLib.LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(1), UserPointNew).pt, DirectCast(BoardPS.Item(2), UserPointNew).pt)
                    Else
                        Dim sr, er, sr2 As PointDouble
                        sr = DirectCast(BoardPS.Item(1), UserPointNew).pt
                        er = DirectCast(BoardPS.Item(2), UserPointNew).pt
                        sr2 = GetOriginPtByMbr(objr.DblMbr)
                        Dim r2, b2, e2 As Double
                        r2 = GetRadiusByMbr(objr.DblMbr)
                        b2 = 0 : e2 = 0
                        GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(sr, er, DirectCast(objr, ArcBlock), b2, e2)
                        objr = GraphicsMathLib.LayerObjectClass.ConstructGraphy(sr2, r2, b2, e2)
                    End If
                    If IsContainfid(index, Indexs) Then
                        infoR = CadObj.BlockInfoDic(Tkey)
                        rw = GetElemWidth(doc, infoR.type / 10) / 2
                    Else
                        rw = 0
                    End If
                End If

            Else
                ' At an interior corner, the left edge runs from item i-1 to i and is keyed by
                ' item i. The right edge runs from i to i+1 and is keyed by item i+1, so each edge
                ' takes its source block and width from its end point.
                Tkey = DirectCast(BoardPS.Item(i), UserPointNew).Tkey
                index = DirectCast(BoardPS.Item(i), UserPointNew).index
                If Tkey = -1 Then
                    objl = GraphicsMathLib.LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(i - 1), UserPointNew).pt, DirectCast(BoardPS.Item(i), UserPointNew).pt)
                    lw = 0
                Else
                    objl = CadObj.BlockInfoDic(Tkey).obj
                    If TypeOf (objl) Is CadLib.PolyLineBlock Then
                        objl = GraphicsMathLib.LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(i - 1), UserPointNew).pt, DirectCast(BoardPS.Item(i), UserPointNew).pt)
                    Else
                        Dim sr, er, sr2 As PointDouble
                        sr = DirectCast(BoardPS.Item(i - 1), UserPointNew).pt
                        er = DirectCast(BoardPS.Item(i), UserPointNew).pt
                        sr2 = GetOriginPtByMbr(objl.DblMbr)
                        Dim r2, b2, e2 As Double
                        r2 = GetRadiusByMbr(objl.DblMbr)
                        b2 = 0 : e2 = 0
                        GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(sr, er, DirectCast(objl, ArcBlock), b2, e2)
                        objl = GraphicsMathLib.LayerObjectClass.ConstructGraphy(sr2, r2, b2, e2)
                    End If
                    If IsContainfid(index, Indexs) Then

                        infoL = CadObj.BlockInfoDic(Tkey)
                        lw = GetElemWidth(doc, infoL.type / 10) / 2

                    Else
                        lw = 0
                    End If
                End If
                ' This is the same keying as for the left edge, shifted one item forward.
                Tkey = DirectCast(BoardPS.Item(i + 1), UserPointNew).Tkey
                index = DirectCast(BoardPS.Item(i + 1), UserPointNew).index
                If Tkey = -1 Then
                    objr = GraphicsMathLib.LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(i), UserPointNew).pt, DirectCast(BoardPS.Item(i + 1), UserPointNew).pt)
                    rw = 0
                Else
                    objr = CadObj.BlockInfoDic(Tkey).obj
                    If TypeOf (objr) Is CadLib.PolyLineBlock Then
                        objr = GraphicsMathLib.LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(i), UserPointNew).pt, DirectCast(BoardPS.Item(i + 1), UserPointNew).pt)
                    Else
                        Dim sr, er, sr2 As PointDouble
                        sr = DirectCast(BoardPS.Item(i), UserPointNew).pt
                        er = DirectCast(BoardPS.Item(i + 1), UserPointNew).pt
                        sr2 = GetOriginPtByMbr(objr.DblMbr)
                        Dim r2 As Double
                        r2 = GetRadiusByMbr(objr.DblMbr)
                        Dim ang As Double = GetTowLinesAngle(sr, er, sr2)
                        Dim sa, ea As Double
                        sa = 0 : ea = 0

                        GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(sr, er, DirectCast(objr, ArcBlock), sa, ea)
                        objr = GraphicsMathLib.LayerObjectClass.ConstructGraphy(sr2, r2, sa, ea)
                    End If
                    If IsContainfid(index, Indexs) Then

                        infoR = CadObj.BlockInfoDic(Tkey)
                        rw = GetElemWidth(doc, infoR.type / 10) / 2

                    Else
                        rw = 0
                    End If
                End If

            End If

            ' sp and LoopES are reset on each pass, so a corner that yields no points or no arc
            ' does not reuse the previous corner's output.
            sp = Nothing
            LoopES = New ArcShape

            ' This uses the same isInt-based order as the starting intersection, and the final
            ' flag tells GetBoradPartGraphy which order it was given. The intersection computed
            ' before the loop is handed to every call.
            If isInt = False Then
                Call GetBoradPartGraphy(intpt, objl, lw, objr, rw, sp, LoopES, True)
            Else
                Call GetBoradPartGraphy(intpt, objr, rw, objl, lw, sp, LoopES, False)
            End If

            ' Two points give one line and three or more give two lines meeting at sp(1); any
            ' point after sp(2) is ignored. A segment no longer than GeometryMath.Precision2 is
            ' dropped, which keeps zero-length edges out of the floor boundary.
            If sp Is Nothing = False Then
                If sp.Length > 2 Then
                    If PointDoubleToXYZ(sp(0), Z).DistanceTo(PointDoubleToXYZ(sp(1), Z)) > GeometryMath.Precision2 Then
                        TempSP.Append(CreateLine(PointDoubleToXYZ(sp(0), Z), PointDoubleToXYZ(sp(1), Z)))
                    End If
                    If PointDoubleToXYZ(sp(1), Z).DistanceTo(PointDoubleToXYZ(sp(2), Z)) > GeometryMath.Precision2 Then
                        TempSP.Append(CreateLine(PointDoubleToXYZ(sp(1), Z), PointDoubleToXYZ(sp(2), Z)))
                    End If
                Else
                    If PointDoubleToXYZ(sp(0), Z).DistanceTo(PointDoubleToXYZ(sp(1), Z)) > GeometryMath.Precision2 Then
                        TempSP.Append(CreateLine(PointDoubleToXYZ(sp(0), Z), PointDoubleToXYZ(sp(1), Z)))
                    End If
                End If
            End If
            ' The arc is added only when LoopES has an origin and its angles, in degrees, increase
            ' by more than 0.01; a reversed or near-zero span is skipped.
            If IsPtDblNothing(LoopES.OriginPt) = False Then
                If LoopES.StartAngle < LoopES.EndAngle AndAlso Math.Abs(LoopES.StartAngle - LoopES.EndAngle) > 0.01 Then
                    ' The radius is divided by 304.8 (millimetres per foot) and the angles are
                    ' converted to radians. For example, a 90° to 180° arc of radius 3048 becomes
                    ' radius 10 from π/2 to π, measured counterclockwise from the X axis in the
                    ' plane at Z.
                    TempSP.Append(
                    DB.Arc.Create(PointDoubleToXYZ(LoopES.OriginPt, Z), LoopES.Radius / 304.8, LoopES.StartAngle / 180 * Math.PI, LoopES.EndAngle / 180 * Math.PI, XYZ.BasisX, XYZ.BasisY))
                End If

            End If
        Next
        ' ft stays Nothing unless creation succeeds, and that is what the checks below and the
        ' return rely on.
        ft = Nothing

        Try

            ' Every change to the document happens between this Start and the Commit in Finally.
            transaction1.Start()
            ' Revit floor creation needs the curves in TempSP to form a closed planar loop;
            ' RevitVersionClass wraps the actual creation call.
            ft = RevitVersionClass.NewFloor(doc, TempSP, DirectCast(type, FloorType), level, True)
            If ft Is Nothing = False Then

                ' The type is applied again explicitly after creation, and the top-elevation
                ' parameter is set to 0.
                ft.ChangeTypeId(type.Id)
                ft.Parameter(BuiltInParameter.STRUCTURAL_ELEVATION_AT_TOP).Set(0)

            End If
            If ft Is Nothing = False Then
                ' The extensible-storage entity read from the floor type is attached to the new
                ' floor, so the floor carries the type's stored properties.
                Dim entity As Entity = RevitDBOClass.GetPropertyEntity(type)
                RevitDBOClass.AddProperty(ft, entity)
            End If
        Catch exp As Exception
        Finally
            ' Commit runs whether or not creation threw, and the Catch discards the exception, so
            ' a failure is reported only through the returned value.
            transaction1.Commit()

        End Try

        ' The result can be Nothing when the floor could not be created, so callers must check it.
        Return ft
    End Function
#End Region

End Class
