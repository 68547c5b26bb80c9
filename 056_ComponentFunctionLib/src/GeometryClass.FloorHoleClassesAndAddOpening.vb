' Provides geometry helpers for Revit floors. GetAllInterElems pads each element's bounding box in
' a 3D view and records, under the element's id, every element whose CustomBox overlaps that
' padded box. CutCurveArr splits a floor outline with cutting curves and passes the pieces, in
' millimetres, to a CAD loop finder. It returns the closed loops it finds, in feet, at the
' outline's elevation, and AddOpening cuts as floor openings only those loops that lie fully
' inside the outline. The file also adds slab shape points, orders walls widest first, and
' supplies family load options that accept every reload.
Option Explicit On

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection

Imports RevitDevHelper.Elevation
Imports System.IO.Path
Imports System.Reflection.Assembly
Imports RevitCXConversionLib.TransformGraphy
Imports RevitGeometryLib.GeometryGraphy
Imports GraphicsMathLib
Imports System.Runtime.CompilerServices
Imports ComponentFunctionLib.GeometryClass
Imports ComponentFunctionLib.GeometryMath
Imports ComponentFunctionLib.LineClass
Imports CadLib

Imports RevitLibIxreVik

Partial Public Class GeometryClass

    ''' <summary>
    ''' Edge-based form of a floor outline: floor holds the outer boundary edges and hole holds one
    ''' edge array per inner loop.
    ''' </summary>
    Public Class FloorHoleEdgeArray
        Public floor As EdgeArray
        Public hole As EdgeArrayArray
    End Class

    '板的组成
    Public Class FloorHoleCurveArray
        ''' <summary>
        ''' Curve-based form of the same split: floor is the outer loop and hole is a set of inner
        ''' loops, each a CurveArray.
        ''' </summary>
        Public floor As CurveArray
        Public hole As CurveArrArray
    End Class

    ''' <summary>
    ''' For each id in elemIds, collects the elements behind the CustomBoxes in boxList that overlap
    ''' the element's padded box, keyed by the id's integer value. Flags choose the padding and are
    ''' checked in order, so a later true flag overrides an earlier one. With several flags true,
    ''' IsTP wins.
    ''' </summary>
    Public Shared Sub GetAllInterElems(ByVal boxList As List(Of CustomBox),
                                   ByVal V3D As View3D, ByVal doc As Document, ByVal elemIds As List(Of ElementId),
                                   ByRef colInterElems As Collection, Optional ByVal IsLineDecorate As Boolean = False, Optional ByVal IsAreaDecorate As Boolean = False, Optional ByVal IsBasics As Boolean = False, Optional ByVal IsTP As Boolean = False)

        ' Reset before the guards, so callers get an empty collection rather than Nothing on every
        ' early return.
        colInterElems = New Collection

        If V3D Is Nothing OrElse boxList Is Nothing OrElse boxList.Count = 0 Then
            Return
        End If

        If elemIds Is Nothing OrElse elemIds.Count = 0 Then
            Return
        End If

        For Each elemId In elemIds

            Dim minX, maxX, minY, maxY, minZ, maxZ As Double

            Dim element As Element = doc.GetElement(elemId)
            Dim bbxyz = element.get_BoundingBox(V3D)

            ' Elements with no bounding box in this view are left out of colInterElems entirely.
            If bbxyz Is Nothing Then Continue For

            ' Default padding, in Revit feet: 0.0328 on every side, rounded to 5 places. For
            ' example, Min.X = 10 gives minX = round(9.96719160, 5) = 9.96719.
            minX = Math.Round(bbxyz.Min.X - 0.03280839895013123, 5)
            maxX = Math.Round(bbxyz.Max.X + 0.03280839895013123, 5)


            minY = Math.Round(bbxyz.Min.Y - 0.03280839895013123, 5)
            maxY = Math.Round(bbxyz.Max.Y + 0.03280839895013123, 5)


            minZ = Math.Round(bbxyz.Min.Z - 0.03280839895013123, 5)
            maxZ = Math.Round(bbxyz.Max.Z + 0.03280839895013123, 5)

            ' IsBasics drops the X and Y padding and keeps only the Z padding.
            If IsBasics Then
                minX = Math.Round(bbxyz.Min.X, 5)
                maxX = Math.Round(bbxyz.Max.X, 5)


                minY = Math.Round(bbxyz.Min.Y, 5)
                maxY = Math.Round(bbxyz.Max.Y, 5)


                minZ = Math.Round(bbxyz.Min.Z - 0.03280839895013123, 5)
                maxZ = Math.Round(bbxyz.Max.Z + 0.03280839895013123, 5)
            End If

            ' IsLineDecorate widens X and Y by 1.64 ft each side, so boxes well outside the
            ' element's footprint still count.
            If IsLineDecorate Then
                minX = Math.Round(bbxyz.Min.X - 1.6404199475065617, 5)
                maxX = Math.Round(bbxyz.Max.X + 1.6404199475065617, 5)


                minY = Math.Round(bbxyz.Min.Y - 1.6404199475065617, 5)
                maxY = Math.Round(bbxyz.Max.Y + 1.6404199475065617, 5)


                minZ = Math.Round(bbxyz.Min.Z - 0.03280839895013123, 5)
                maxZ = Math.Round(bbxyz.Max.Z + 0.03280839895013123, 5)
            End If
            ' IsAreaDecorate narrows X and Y padding to 0.0164 ft and widens Z to 0.197 ft each
            ' way.
            If IsAreaDecorate Then
                minX = Math.Round(bbxyz.Min.X - 0.016404199475065617, 5)
                maxX = Math.Round(bbxyz.Max.X + 0.016404199475065617, 5)


                minY = Math.Round(bbxyz.Min.Y - 0.016404199475065617, 5)
                maxY = Math.Round(bbxyz.Max.Y + 0.016404199475065617, 5)


                minZ = Math.Round(bbxyz.Min.Z - 0.19685039370078738, 5)
                maxZ = Math.Round(bbxyz.Max.Z + 0.19685039370078738, 5)
            End If
            ' IsTP uses the IsAreaDecorate X and Y padding, but reaches ten times further below
            ' (1.97 ft) than above (0.197 ft).
            If IsTP Then
                minX = Math.Round(bbxyz.Min.X - 0.016404199475065617, 5)
                maxX = Math.Round(bbxyz.Max.X + 0.016404199475065617, 5)


                minY = Math.Round(bbxyz.Min.Y - 0.016404199475065617, 5)
                maxY = Math.Round(bbxyz.Max.Y + 0.016404199475065617, 5)


                minZ = Math.Round(bbxyz.Min.Z - 1.9685039370078738, 5)
                maxZ = Math.Round(bbxyz.Max.Z + 0.19685039370078738, 5)
            End If

            ' On each axis, a box counts when one of its ends lies inside the padded range, or it
            ' spans the whole range, or one of its ends is within 0.001 ft of a bound.
            Dim interBox = boxList.Where(Function(x) ((x.X1 >= minX And x.X1 <= maxX) OrElse
                                                          (x.X2 >= minX And x.X2 <= maxX) OrElse
                                                          (x.X1 < minX And x.X2 > maxX) OrElse
                                                          Math.Abs(x.X1 - minX) < 0.001 OrElse Math.Abs(x.X1 - maxX) < 0.001 OrElse Math.Abs(x.X2 - minX) < 0.001 OrElse
                                                          Math.Abs(x.X2 - maxX) < 0.001) And
                                                         ((x.Y1 >= minY And x.Y1 <= maxY) OrElse
                                                          (x.Y2 >= minY And x.Y2 <= maxY) OrElse
                                                          (x.Y1 < minY And x.Y2 > maxY) OrElse
                                                          Math.Abs(x.Y1 - minY) < 0.001 OrElse Math.Abs(x.Y1 - maxY) < 0.001 OrElse Math.Abs(x.Y2 - minY) < 0.001 OrElse
                                                          Math.Abs(x.Y2 - maxY) < 0.001) And
                                                         ((x.Z1 >= minZ And x.Z1 <= maxZ) OrElse
                                                          (x.Z2 >= minZ And x.Z2 <= maxZ) OrElse
                                                          (x.Z1 < minZ And x.Z2 > maxZ) OrElse
                                                         Math.Abs(x.Z1 - minZ) < 0.001 OrElse Math.Abs(x.Z1 - maxZ) < 0.001 OrElse Math.Abs(x.Z2 - minZ) < 0.001 OrElse
                                                         Math.Abs(x.Z2 - maxZ) < 0.001))

            Dim interElems As New Microsoft.VisualBasic.Collection

            For Each ax In interBox
                ' Box IDs are taken as Revit element ids, so each matching box becomes the element
                ' it describes.
                interElems.Add(doc.GetElement(New ElementId(ax.ID)))
            Next

            ' Collection keys must be unique, so when elemIds repeats an id, only its first result
            ' is kept.
            If colInterElems.Contains(element.Id.IntegerValue) Then Continue For

            colInterElems.Add(interElems, element.Id.IntegerValue)

        Next
    End Sub

    ''' <summary>
    ''' Adds each point to the floor's slab shape. A vertex returned by DrawPoint is drawn again at
    ''' its own position. The loop stops at the first point for which DrawPoint returns Nothing, so
    ''' later points are not added.
    ''' </summary>
    Public Shared Sub FloorMatchingToListPt(ByVal tpFloor As Floor, ByVal pts As List(Of XYZ))
        ' Regenerates first, so the slab shape editor works on the floor's current geometry.
        tpFloor.Document.Regenerate()
        For Each pt In pts
            Dim ShapePoint = tpFloor.SlabShapeEditor.DrawPoint(pt)
            If ShapePoint IsNot Nothing Then
                tpFloor.SlabShapeEditor.DrawPoint(ShapePoint.Position)
            Else
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sorts walls by Width in descending order: a wider x returns -1 and so comes first.
    ''' </summary>
    Public Class SortPt2
        Implements Generic.IComparer(Of Wall)
        Public Function Compare(x As Wall, y As Wall) As Integer Implements System.Collections.Generic.IComparer(Of Wall).Compare
            If x.Width < y.Width Then
                Return 1
            ElseIf x.Width > y.Width Then
                Return -1
            Else
                Return 0
            End If
        End Function
    End Class

    ''' <summary>
    ''' Same descending Width order as SortPt2, but for Element lists. Each element is converted to
    ''' Wall implicitly, so a non-wall element raises InvalidCastException.
    ''' </summary>
    Public Class SortWall
        Implements Generic.IComparer(Of Element)
        Public Function Compare(x As Element, y As Element) As Integer Implements System.Collections.Generic.IComparer(Of Element).Compare



            Dim a As Wall = x
            Dim b As Wall = y


            If a.Width < b.Width Then
                Return 1
            ElseIf a.Width > b.Width Then
                Return -1
            Else
                Return 0
            End If


        End Function
    End Class


    ''' <summary>
    ''' Cuts the closed outline CurveArr with the curves in curves and returns the closed regions
    ''' formed, as loops at the outline's elevation. It returns Nothing when there are fewer than 2
    ''' intersection points. It returns an empty CurveArrArray when the loop finder finds no closed
    ''' region.
    ''' </summary>
    Public Shared Function CutCurveArr(ByVal CurveArr As CurveArray, ByVal curves As CurveArray) As CurveArrArray
        Dim outCurveArr = New CurveArray
        Dim interCurveArr = New CurveArray
        Dim intPts = New List(Of XYZ)
        Dim elev As Double
        Dim i As Integer = 0

        ' All returned curves are flat at the Z of the outline's first start point, so CurveArr
        ' needs at least one curve.
        elev = CurveArr.Item(0).GetEndPoint(0).Z
        For Each c As Curve In CurveArr
            Dim isIntPt As Boolean = False
            Dim intCurvePts = New List(Of XYZ)
            For Each invCurve As Curve In curves
                Dim intcs As IntersectionResultArray = Nothing
                c.Intersect(invCurve, intcs)
                If intcs Is Nothing OrElse intcs.Size = 0 Then Continue For
                isIntPt = True
                For Each intc As IntersectionResult In intcs

                    intCurvePts.Add(intc.XYZPoint)
                    intPts.Add(intc.XYZPoint)
                Next

            Next
            If isIntPt Then
                ' A boundary curve hit by any cutting curve is split at every point where it meets
                ' them. Boundary curves that are not hit go to outCurveArr whole.
                Dim revcurves = GeometryMath.CutCurve(c, intCurvePts)
                For Each rc In revcurves
                    outCurveArr.Append(rc)
                Next
            Else
                outCurveArr.Append(c)
            End If
        Next

        If intPts.Count < 2 Then Return Nothing

        For Each invCurve As Curve In curves
            ' Each cutting curve is split at all intersection points from the whole outline, not
            ' only its own. Three pieces keep only the middle, taken as the part between the
            ' outline crossings.
            Dim revcurves = GeometryMath.CutCurve(invCurve, intPts)
            If revcurves.Count = 3 Then
                interCurveArr.Append(revcurves(1))
            End If
            If revcurves.Count = 2 Then
                ' With two pieces, each piece whose midpoint lies inside the outline is kept. A
                ' single piece is kept whole only if its midpoint is inside.
                Dim abCenterPt = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(revcurves(0))
                Dim bcCenterPt = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(revcurves(1))
                If GeometryMath.PtInPloygon(abCenterPt, CurveArr, False) Then

                    interCurveArr.Append(revcurves(0))

                End If
                If GeometryMath.PtInPloygon(bcCenterPt, CurveArr, False) Then
                    interCurveArr.Append(revcurves(1))
                End If
            ElseIf revcurves.Count = 1 Then
                Dim invCurveCenterPtpt = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(invCurve)
                If GeometryMath.PtInPloygon(invCurveCenterPtpt, CurveArr, False) Then
                    interCurveArr.Append(invCurve)
                End If
            End If
        Next
        Dim returnCurveArr = New CurveArrArray
        Dim dirPath = GetDirectoryName(GetExecutingAssembly().Location) & "\Data\Default\"
        Dim tcad = New CadCore
        Dim fno = tcad.GetRealFno(1, 99)
        Dim rvitobj = New GraphicsBlockDataClass

        For Each c As Curve In interCurveArr
            If TypeOf (c) Is Line Then
                ' Coordinates are scaled from feet to millimetres (304.8 per foot) for the CAD
                ' drawing object. Z is dropped, so loop finding is purely 2D.
                Dim sp = New PointDouble(c.GetEndPoint(0).X * 304.8, c.GetEndPoint(0).Y * 304.8)
                Dim ep = New PointDouble(c.GetEndPoint(1).X * 304.8, c.GetEndPoint(1).Y * 304.8)
                rvitobj.DrawLine(sp, ep, -1)
            ElseIf TypeOf (c) Is Arc Then
                Dim farc = DirectCast((c), Arc)
                Dim pta = New PointDouble(farc.Center.X * 304.8, farc.Center.Y * 304.8)
                Dim sa As Double = 0
                Dim ea As Double = 90
                ' TransAngle turns the Revit arc into start and end angles for DrawArc; 0 and 90
                ' are only initial values passed in.
                TransAngle(farc, sa, ea)
                rvitobj.DrawArc(pta, farc.Radius * 304.8, sa, ea, -1)
            End If
        Next

        ' Outline pieces are drawn after the inner cutting pieces, so the loop finder sees both
        ' sets together.
        For Each c As Curve In outCurveArr
            If TypeOf (c) Is Line Then
                Dim sp = New PointDouble(c.GetEndPoint(0).X * 304.8, c.GetEndPoint(0).Y * 304.8)
                Dim ep = New PointDouble(c.GetEndPoint(1).X * 304.8, c.GetEndPoint(1).Y * 304.8)
                rvitobj.DrawLine(sp, ep, -1)
            ElseIf TypeOf (c) Is Arc Then
                Dim farc = DirectCast((c), Arc)
                Dim pta = New PointDouble(farc.Center.X * 304.8, farc.Center.Y * 304.8)
                Dim sa As Double = 0
                Dim ea As Double = 90
                TransAngle(farc, sa, ea)
                rvitobj.DrawArc(pta, farc.Radius * 304.8, sa, ea, -1)
            End If
        Next

        Dim cls = New CloseClassNew
        Dim ss() As Collection = Nothing
        cls.SetData(rvitobj.Tkeylist, rvitobj.BlockInfoDic)
        ' GetAllClose fills ss with one collection per closed region found among the drawn lines
        ' and arcs.
        cls.GetAllClose(ss)

        If ss Is Nothing OrElse ss.Length = 0 Then
            tcad.ClearSelected(True)
            Return returnCurveArr
        End If


        For j As Integer = 0 To ss.Length - 1
            Dim sset = New UnionBlock
            cls.UnionPsToUnion(ss(j), sset)

            Dim testlist = New List(Of GraphicsBlock)
            Dim graphList = TransAreaobjToLineObj(sset)
            Dim fcarr = New CurveArray
            For Each f In graphList
                If TypeOf (f) Is PolyLineBlock Then
                    Dim f1 = DirectCast(f, PolyLineBlock)
                    ' Each polyline block becomes a line from its first two points, scaled back to
                    ' feet. CreateLine returning Nothing just skips that segment.
                    Dim rp1 = New XYZ(f1.ps(0).X / 304.8, f1.ps(0).Y / 304.8, elev)
                    Dim rp2 = New XYZ(f1.ps(1).X / 304.8, f1.ps(1).Y / 304.8, elev)
                    Dim f2 = CreateLine(rp1, rp2)
                    If f2 IsNot Nothing Then fcarr.Append(f2)
                ElseIf TypeOf (f) Is ArcBlock Then
                    Dim f2 = DirectCast(f, ArcBlock)
                    ' The arc's center is the middle of its DblMbr rectangle, and its radius is
                    ' half that rectangle's width.
                    Dim rp As XYZ = New XYZ((f2.DblMbr.XMax + f2.DblMbr.XMin) / 2 / 304.8, (f2.DblMbr.YMax + f2.DblMbr.YMin) / 2 / 304.8, elev)
                    Dim rr As Double = (f2.DblMbr.XMax - f2.DblMbr.XMin) / 2 / 304.8
                    ' The CAD angles are mirrored, and start and end swap. StartAng 30 and EndAng
                    ' 90 give r1 = 270° and r2 = 330°, in radians, measured from BasisX toward
                    ' BasisY.
                    Dim r1 As Double = (360 - f2.EndAng) / 180 * Math.PI
                    Dim r2 As Double = (360 - f2.StartAng) / 180 * Math.PI
                    Dim arc1 = Autodesk.Revit.DB.Arc.Create(rp, rr, r1, r2, Autodesk.Revit.DB.XYZ.BasisX, Autodesk.Revit.DB.XYZ.BasisY)
                    fcarr.Append(arc1)
                End If
            Next
            ' Each loop is passed through CheckCurveArray before it is added to the result.
            CheckCurveArray(fcarr)
            returnCurveArr.Append(fcarr)
        Next
        Return returnCurveArr

    End Function

    ''' <summary>
    ''' Creates a floor opening for each loop in oCurveArrArr that lies completely inside CurveArr;
    ''' any other loop is skipped. Being a model change, it must run inside an open transaction.
    ''' </summary>
    Public Shared Sub AddOpening(ByVal floor As Floor, ByVal CurveArr As CurveArray, ByVal oCurveArrArr As CurveArrArray, ByVal m_activeDoc As Document)
        For Each holeCs As CurveArray In oCurveArrArr
            If GeometryMath.IsCurveArrayFullContain(CurveArr, holeCs) Then
                ' True asks Revit to cut the opening perpendicular to the floor's face.
                m_activeDoc.Create.NewOpening(floor, holeCs, True)
            End If
        Next
    End Sub

End Class


''' <summary>
''' Family load options that accept every reload of a family already in the project.
''' </summary>
Public Class MeFamilyLoadOptions
    Implements IFamilyLoadOptions
    Public Function OnFamilyFound(ByVal familyInUse As Boolean, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnFamilyFound
        ' Returning True continues the load. Setting overwriteParameterValues replaces the
        ' project's parameter values with the family's.
        overwriteParameterValues = True
        Return True
    End Function

    Public Function OnSharedFamilyFound(ByVal sharedFamily As Family, ByVal familyInUse As Boolean,
                                        ByRef source As FamilySource, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnSharedFamilyFound
        ' Same answer for shared families. source is not set, so the value passed in is kept.
        overwriteParameterValues = True
        Return True
    End Function
End Class
