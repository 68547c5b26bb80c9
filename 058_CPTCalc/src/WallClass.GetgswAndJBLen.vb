' Measures the geometry of elements that meet the current wall, as part of WallClass. GetgswLen
' and GetJBLen both read the wall's two side lines from a wall-side collection, with item 1 as
' outObj and item 2 as inObj. Each keeps only crossing elements at a matching height and sums the
' lengths of their 2D line graphics that overlap a wall region, noting which wall sides each one
' lines up with. GetIntersectZJCPoleVol sums the solid overlap between curEle and the crossing
' poles in cubic millimetres, and GetHandRailsGraphy turns a railing path into 2D blocks. The
' methods read class state such as m_doc, m_app, upheight, downHeight, CurGraphy and curEle, which
' must be set before they are called.
Imports CadLib
Imports CadLib.GraphicsBlock
Imports CadLib.PointDouble

Imports ComponentLib
Imports ElevationLib
Imports GraphicsMathLib
Imports GraphicsMathLib.GraphicsMath

Imports LockClass
Imports Func
Imports Func.ExcelInterface


Imports BenDi

Imports Graphics2DLib
Imports Graphics2DLib.Graphics2D

Imports RevitLib
Imports RevitLib.CurveDiv

Imports RevitGeometryLib


Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage

Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.UI

Imports Autodesk.Revit.UI.Selection

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' For each qualifying element in colCrossGirder, shifts its line onto obj, clips it by
    ''' CurGraphy, and adds the clipped length times the number of its two edges (0 to 2) that lie
    ''' on a wall side. Each counted piece is appended to objs and its multiplier to num at the same
    ''' index, so the two arrays stay paired. Both arrays grow from Nothing and keep any entries the
    ''' caller passed in.
    ''' </summary>
    Private Function GetgswLen(colCrossGirder As Collection, curElem As Element, obj As GraphicsBlock, PoleObjs() As GraphicsBlock, _
                               ByRef objs() As GraphicsBlock, _
                               ByRef num() As Integer) As Double
        ' Returns 0 before any work when obj, the wall sides or the element collection are missing
        ' or empty.
        If obj Is Nothing Then
            Return 0
        End If
        Dim len As Double = 0
        Dim wallSidObj As Collection = GetWallSideObj(curElem, False)
        If (wallSidObj Is Nothing) OrElse (wallSidObj.Count = 0) Then
            Return 0
        End If
        If (colCrossGirder Is Nothing) OrElse (colCrossGirder.Count = 0) Then
            Return 0
        End If

        Dim wallP1, wallP2 As New PointDouble
        Dim wallP3, wallP4 As New PointDouble
        Dim outObj As GraphicsBlock = wallSidObj(1)

        ' Collection items are 1-based. A side block that is Nothing leaves its two points at
        ' their PointDouble defaults.
        If Not outObj Is Nothing Then
            outObj.GetBegEndPoint(wallP1, wallP2)
        End If
        Dim inObj As GraphicsBlock = wallSidObj(2)

        If Not inObj Is Nothing Then
            inObj.GetBegEndPoint(wallP3, wallP4)
        End If

        Dim isJudg As New Judgement
        Dim ele As Element
        For Each ele In colCrossGirder
            If isJudg.IsMainGirder(m_doc, ele) Then
                Dim dw As Integer = 0
                Dim up As Integer = 0
                ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, up, dw)
                Dim bup As Integer = 0

                ' The element is kept when its height range crosses the class's
                ' upheight/downHeight range according to BaseGraphy.IsCross, or when its top (up)
                ' equals upheight within PRECISION.
                If BaseGraphy.IsCross(upheight, downHeight, dw, up, bup) OrElse _
                   Math.Abs(upheight - up) < PRECISION Then
                    Dim graphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                    Dim width As Integer = 0
                    Dim highef As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, ele, highef, width, m_app)
                    ' Only elements whose line, together with the width from GetGriderHeight,
                    ' passes HaveGirderUnderWall1 against obj go further.
                    If LayerObjectClass.HaveGirderUnderWall1(graphy, width, obj) Then
                        Dim downGraphy As GraphicsBlock = Nothing
                        Dim backV As Double = 0
                        Dim num1 As Integer = 0
                        Dim p1, p2, p3, p4 As PointDouble
                        If TypeOf graphy Is ArcBlock Then
                            ' Arc case: the centre and radius come from the bounding rectangle
                            ' DblMbr, and the angles are taken as 360 minus the stored ArcBlock
                            ' angles.
                            Dim cen As PointDouble = ComponentMath.GetOriginPtByMbr(graphy.DblMbr)
                            Dim rad = ComponentMath.GetRadiusByMbr(graphy.DblMbr)
                            Dim ar = 360 - CType(graphy, ArcBlock).EndAng
                            Dim br As Double = 360 - CType(graphy, ArcBlock).StartAng

                            Dim lenAng As Double = CType(graphy, ArcBlock).CalcLen()
                            ' angA is half the angle swept by the arc length, and angB is the mid
                            ' angle, so both edge arcs span angB ± angA. Example: StartAng 30 and
                            ' EndAng 90 give ar 270, br 330 and angB 300.
                            Dim angA = ComponentMath.GetArcAngleByLength(rad, CInt(lenAng)) / 2
                            Dim angB = (br + ar) / 2
                            Dim ps(1) As PointDouble
                            ' The two edge arcs sit at rad + width/2 and rad - width/2. width/2 is
                            ' converted to Integer, so a width of 200 gives offsets of 100.
                            ComponentMath.GetArcTowPs(cen, rad + CType(width / 2, Integer), angB - angA, angB + angA, ps)
                            p1 = ps(0)
                            p2 = ps(1)
                            ComponentMath.GetArcTowPs(cen, rad - CType(width / 2, Integer), angB - angA, angB + angA, ps)
                            p3 = ps(0)
                            p4 = ps(1)
                            Dim divGirderRad = If(outObj Is Nothing, Double.NaN, ComponentMath.GetRadiusByMbr(outObj.DblMbr))
                            Dim divGirderRad2 = If(inObj Is Nothing, Double.NaN, ComponentMath.GetRadiusByMbr(inObj.DblMbr))
                            ' An edge counts when its radius differs from a wall-side radius by at
                            ' most 1 unit. A missing side gives NaN, which matches no edge.
                            If ((Math.Abs(rad + CType(width / 2, Integer) - divGirderRad) <= 1) Or _
                                (Math.Abs(rad + CType(width / 2, Integer) - divGirderRad2) <= 1)) Then
                                num1 += 1
                            End If
                            If ((Math.Abs(rad - CType(width / 2, Integer) - divGirderRad) <= 1) _
                                 Or (Math.Abs(rad - CType(width / 2, Integer) - divGirderRad2) <= 1)) Then
                                num1 += 1
                            End If
                            ' Example: rad 5000 and width 200 give edges at radii 5100 and 4900.
                            ' If the wall sides have radii 5100 and 4900, num1 becomes 2 and the
                            ' overlap length is counted twice. With num1 = 0 the element adds
                            ' nothing.
                            If (num1 = 0) Then
                                Continue For
                            End If
                            Dim secRad = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                            ' backV is the radial gap between the element's arc and obj. The arc
                            ' is moved by that distance, rounded to Integer, toward obj's start
                            ' point so that it lies on obj.
                            backV = Math.Abs(rad - secRad)
                            Dim arcBegPt As New PointDouble
                            Dim arcEndPt As New PointDouble
                            CType(obj, ArcBlock).GetBegEndPoint(arcBegPt, arcEndPt)
                            downGraphy = LayerObjectClass.GetMoveObj(graphy, CInt(backV), arcBegPt)
                        ElseIf TypeOf graphy Is PolyLineBlock Then
                            ' Line case: p1-p2 and p3-p4 are the element line offset perpendicular
                            ' by +width/2 and -width/2, which gives its two edges.
                            p1 = CType(graphy, PolyLineBlock).ps(0)
                            p2 = CType(graphy, PolyLineBlock).ps(1)
                            p3 = CType(graphy, PolyLineBlock).ps(0)
                            p4 = CType(graphy, PolyLineBlock).ps(1)
                            ComponentMath.MoveByCross(p1, p2, CType(width / 2, Integer))
                            ComponentMath.MoveByCross(p3, p4, -CType(width / 2, Integer))
                            ' An edge counts when its first point is within 1 unit of either
                            ' wall-side line, the same tolerance used in the arc case.
                            Dim lenNum As Double = ComponentMath.GetPtToLine(wallP1, wallP2, p1)
                            Dim lenNum2 As Double = ComponentMath.GetPtToLine(wallP3, wallP4, p1)
                            If lenNum <= 1 Or lenNum2 <= 1 Then
                                num1 += 1
                            End If
                            lenNum = ComponentMath.GetPtToLine(wallP1, wallP2, p3)
                            lenNum2 = ComponentMath.GetPtToLine(wallP3, wallP4, p3)
                            If lenNum <= 1 Or lenNum2 <= 1 Then
                                num1 += 1
                            End If
                            If (num1 = 0) Then
                                Continue For
                            End If
                            ' backV is the distance from the element line's first point to obj's
                            ' line. The line is moved by that distance, rounded to Integer, toward
                            ' obj's first point.
                            backV = ComponentMath.GetPtToLine(CType(obj, PolyLineBlock).ps(0), CType(obj, PolyLineBlock).ps(1), CType(graphy, PolyLineBlock).ps(0))

                            downGraphy = LayerObjectClass.GetMoveObj(graphy, CInt(backV), CType(obj, PolyLineBlock).ps(0))
                        End If

                        ' The moved line is clipped against CurGraphy. Only a non-Nothing overlap
                        ' adds length and is recorded.
                        Dim isArr = LayerObjectClass.GetCrossPartObj(downGraphy, CurGraphy)
                        If Not isArr Is Nothing Then
                            Dim lenNum1 As Double = 0
                            Dim lenNum2 As Double = 0
                            len += (isArr.CalcLen() - lenNum1 - lenNum2) * num1
                            If num Is Nothing Then
                                ReDim num(0)
                            Else
                                ' Because VB array bounds are upper indices, ReDim Preserve to
                                ' num.Length grows the array by exactly one slot, and the new last
                                ' slot receives num1.
                                ReDim Preserve num(num.Length)
                            End If
                            num(num.Length - 1) = num1
                            If objs Is Nothing Then
                                ReDim objs(0)
                            Else
                                ReDim Preserve objs(objs.Length)
                            End If
                            objs(objs.Length - 1) = isArr
                        End If
                    End If
                End If
            End If
        Next
        Return len
    End Function

    ''' <summary>
    ''' Converts each Line or Arc segment of a Railing's path into one GraphicsBlock, in path order.
    ''' Other curve types, and conversions that return Nothing, are skipped. A non-Railing element
    ''' or an empty path gives an empty collection.
    ''' </summary>
    Private Function GetHandRailsGraphy(rail As Element) As Collection
        Dim handRails As New Collection
        If TypeOf rail Is Railing Then
            Dim rails As List(Of Autodesk.Revit.DB.Curve) = CType(rail, Autodesk.Revit.DB.Architecture.Railing).GetPath()
            If Not rails Is Nothing AndAlso rails.Count > 0 Then
                For i As Integer = 0 To rails.Count - 1
                    ' A fresh collection for each segment makes each conversion see only one
                    ' curve.
                    Dim curParam As New Collection
                    Dim railsCurve = rails(i)
                    If TypeOf railsCurve Is Line Then
                        curParam.Add(CType(railsCurve, Line))
                        Dim gb1 As GraphicsBlock = Nothing
                        Graphics2D.GetGraphyByObjCol(curParam, gb1)
                        If Not gb1 Is Nothing Then
                            handRails.Add(gb1)
                        End If
                    ElseIf TypeOf railsCurve Is Autodesk.Revit.DB.Arc Then
                        curParam.Add(CType(railsCurve, Autodesk.Revit.DB.Arc))
                        Dim gb1 As GraphicsBlock = Nothing
                        Graphics2D.GetGraphyByObjCol(curParam, gb1)
                        If Not gb1 Is Nothing Then
                            handRails.Add(gb1)
                        End If
                    Else
                        Continue For
                    End If

                Next
            End If
        End If
        Return handRails
    End Function

    ''' <summary>
    ''' Sums the volume of the solids where curEle overlaps the crossing poles. Returns 0 when there
    ''' are no poles or no overlap.
    ''' </summary>
    Private Function GetIntersectZJCPoleVol(colCrossPole As Collection) As Double
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return 0
        End If

        Dim Intercols As Collection = Intersect.GetIntersectSolid(curEle, colCrossPole)
        Dim volSum As Double = 0
        If Intercols Is Nothing OrElse Intercols.Count = 0 Then
            Return volSum
        Else

            Dim sol As Solid
            For Each sol In Intercols
                ' Revit solid volumes are in cubic feet. Multiplying by 304.8 mm per foot three
                ' times gives cubic millimetres, so 1 cubic foot adds about 28,316,847.
                volSum += sol.Volume * 304.8 * _
                304.8 * _
                304.8
            Next
        End If
        Return volSum
    End Function

    ''' <summary>
    ''' Sums the lengths of elements in colCrossDTJB that lie along either wall side and fall inside
    ''' a band of thickness ply next to that side. It also adds each matching element's
    ''' CalcSubPoleLen result to JBSubPoleWallLen. That total is never reset here, so the caller's
    ''' starting value is kept and added to.
    ''' </summary>
    Private Function GetJBLen(colCrossDTJB As Collection, _
                              colCrossPole As Collection, _
                              colCrossTwall As Collection, _
                              wall As Element, _
                              ply As Double, _
                              wallSideObjs As Collection, _
                              ByRef JBSubPoleWallLen As Double, _
                              ByRef jbCount As Integer, _
                              poleObjs() As GraphicsBlock) As Double
        Dim JBLen As Double = 0
        If wallSideObjs Is Nothing OrElse wallSideObjs.Count = 0 Then
            Return 0
        End If

        If colCrossDTJB Is Nothing OrElse colCrossDTJB.Count = 0 Then
            Return 0
        End If
        Dim outObj As GraphicsBlock = wallSideObjs(1)
        Dim inObj As GraphicsBlock = wallSideObjs(2)
        ' Heights are compared by the Z of each location curve's start point. The wall and each
        ' element need a LocationCurve, or these CType casts throw.
        Dim wallBottomZ = CType(wall.Location, LocationCurve).Curve.GetEndPoint(0).Z
        ' A PolyLineBlock side is replaced with the result of GetIntOutWallObj1 for this wall
        ' before its end points are read. Other block types are used as they are.
        If TypeOf outObj Is PolyLineBlock Then
            outObj = GetIntOutWallObj1(CType(wall, Wall), outObj)
        End If
        If TypeOf inObj Is PolyLineBlock Then
            inObj = GetIntOutWallObj1(CType(wall, Wall), inObj)
        End If

        Dim wallP1, wallP2, wallP3, wallP4 As New PointDouble
        outObj.GetBegEndPoint(wallP1, wallP2)
        inObj.GetBegEndPoint(wallP3, wallP4)
        Dim isJbUpOut As Boolean = False
        Dim isJbDownOut As Boolean = False
        Dim ele As Element
        For Each ele In colCrossDTJB
            Dim jbBottomZ = CType(ele.Location, LocationCurve).Curve.GetEndPoint(0).Z
            ' Only elements whose bottom Z matches the wall's within PRECISION are considered.
            If Math.Abs(wallBottomZ - jbBottomZ) >= PRECISION Then
                Continue For
            End If
            Dim jbGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
            Dim p1, p2 As New PointDouble
            If jbGraphy Is Nothing Then
                Continue For
            End If
            jbGraphy.GetBegEndPoint(p1, p2)
            ' When the element's line lies on the outer side line, it is clipped by a band built
            ' from outObj with thickness ply, rounded to Integer, and the length of each clipped
            ' piece is added. A Continue For in this block also skips the inner-side test for the
            ' same element.
            If (GraphicsMathLib.ComponentMath.IsLineCantionLine(wallP1, wallP2, p1, p2, False) = True) Then
                Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(outObj, CType(ply, Integer))
                If areaObj Is Nothing Then
                    Continue For
                End If
                Dim cpts() As GraphicsBlock = Nothing
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, jbGraphy, areaObj, cpts)
                If cpts Is Nothing Then
                    Continue For
                End If

                Dim cpt As GraphicsBlock
                For Each cpt In cpts
                    JBLen += cpt.CalcLen()
                Next
                isJbUpOut = True
                JBSubPoleWallLen += CalcSubPoleLen(wall, colCrossPole, Nothing, 0, 0, colCrossTwall, jbGraphy, poleObjs, Nothing, Nothing, Nothing, New Collection)
            End If
            ' The same test and summing against the inner side, using a band built from inObj.
            If (GraphicsMathLib.ComponentMath.IsLineCantionLine(wallP3, wallP4, p1, p2, False) = True) Then
                Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(inObj, CType(ply, Integer))
                If areaObj Is Nothing Then
                    Continue For
                End If
                Dim cpts() As GraphicsBlock = Nothing
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, jbGraphy, areaObj, cpts)
                If cpts Is Nothing Then
                    Continue For
                End If
                Dim cpt As GraphicsBlock
                For Each cpt In cpts
                    JBLen += cpt.CalcLen()
                Next
                isJbDownOut = True
                JBSubPoleWallLen += CalcSubPoleLen(wall, colCrossPole, Nothing, 0, 0, colCrossTwall, jbGraphy, poleObjs, Nothing, Nothing, Nothing, New Collection)
            End If
        Next
        ' jbCount records which sides matched: 3 for both, 1 for outer only, 2 for inner only. If
        ' neither matched, it keeps the value the caller passed in.
        If isJbUpOut = True AndAlso isJbDownOut <> False Then
            jbCount = 3
        ElseIf isJbUpOut Then
            jbCount = 1
        ElseIf isJbDownOut Then
            jbCount = 2
        End If
        Return JBLen
    End Function
End Class
