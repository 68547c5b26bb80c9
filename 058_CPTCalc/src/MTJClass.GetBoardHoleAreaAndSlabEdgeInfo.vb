' Works out two quantities for an element in a Revit model. The first is the net area of the
' board's edge loops that lie inside a given outline, which comes with a running perimeter and a
' text formula. The second is the volume, side-face area and merged solid of the slab-edge
' elements that intersect the element. The collection passed ByRef to GetBoardHoleArea keeps every
' region recorded so far. Later loops and later calls use it to subtract overlaps, so the order of
' calls changes the areas they return. Both methods add their results to the ByRef totals the
' caller passes in. Both append "+"-joined terms to the caller's formula and trim the trailing
' plus, but only GetBoardHoleArea wraps the result in parentheses.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib
Imports Autodesk.Revit.Attributes
Imports ElevationLib.MemoryProperDataClass
Imports ProjectXmlAndImge.ImgeClass
Imports System.Math
Imports Microsoft.Win32
Imports ProjectXmlAndImge.ProjectXmlClass
Imports BaseControlLib

Partial Public Class MTJClass
    Inherits BasicClass
    ''' <summary>
    ''' Groups one collection per kind of intersecting element under the names given here. Only the
    ''' slab-edge collection's matching parameter is read in this file, by GetSlabEdgeInfo.
    ''' </summary>
    Private Class MTJInterElem
        Public ColInterSlabEdge As Microsoft.VisualBasic.Collection
        Public ColInterSlabEdge1 As Microsoft.VisualBasic.Collection
        Public ColInterSlabEdge2 As Microsoft.VisualBasic.Collection
        Public ColInterDBHJD As Microsoft.VisualBasic.Collection
        Public ColInterMtj As Microsoft.VisualBasic.Collection
        Public ColInterMtj1 As Microsoft.VisualBasic.Collection
        Public ColInterMtj2 As Microsoft.VisualBasic.Collection
        Public ColInterDLJC As Microsoft.VisualBasic.Collection
        Public ColInterZD As Microsoft.VisualBasic.Collection
        Public ColInterJSJ As Microsoft.VisualBasic.Collection
        Public ColInterJCL As Microsoft.VisualBasic.Collection
        Public ColInterTXJC As Microsoft.VisualBasic.Collection
        Public ColInterDC As Microsoft.VisualBasic.Collection
        Public ColInterZM As Microsoft.VisualBasic.Collection
        Public ColInterDG As Microsoft.VisualBasic.Collection
        Public ColInterZj As Microsoft.VisualBasic.Collection
        Public colInterKJZ As Microsoft.VisualBasic.Collection
        Public colInterQZ As Microsoft.VisualBasic.Collection
        Public colInterGirder As Microsoft.VisualBasic.Collection
        Public colInterLL As Microsoft.VisualBasic.Collection
        Public colInterTQ As Microsoft.VisualBasic.Collection
        Public colInterXJB As Microsoft.VisualBasic.Collection
    End Class

    ''' <summary>
    ''' Returns the summed area of the qualifying edge loops, in the units of CalcArea. Each loop's
    ''' area is reduced by the overlap with regions already in colPoleWallGirderAreaParam. The
    ''' method also adds each loop's length to perimeter and appends one thickness term per loop to
    ''' formula. Neither perimeter nor formula is reset first.
    ''' </summary>
    Public Function GetBoardHoleArea(ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element, ByVal condition As Double, ByVal boardObj As CadLib.GraphicsBlock, ByRef colPoleWallGirderAreaParam As Microsoft.VisualBasic.Collection, ByRef formula As String, ByRef perimeter As Double) As Double
        Dim colBoardEdge As Microsoft.VisualBasic.Collection
        Dim objGra As CadLib.GraphicsBlock
        Dim area As Double
        ' Every entry of this collection is itself a collection of edge objects. Each one is
        ' turned into a closed graphic below.
        colBoardEdge = GetBoardEdgeColl(doc, app, elem)
        Dim upHeight As Double = 0
        Dim downHeight As Double = 0
        ' The heights are read for curEle from PubModule.m_doc, not for elem or doc. They are
        ' stored on each recorded region so that the deduction step can compare elevations.
        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, curEle, upHeight, downHeight)
        ' When there is no edge loop, the method returns 0 and leaves formula and perimeter
        ' exactly as passed.
        If colBoardEdge IsNot Nothing AndAlso colBoardEdge.Count > 0 Then
            area = 0
            ' The length on entry marks where this call's terms begin. The trailing "+" is trimmed
            ' and parentheses added only if the formula grew past this point.
            Dim formulaLen As Integer = Len(formula)
            Dim vecEdge As Collection
            Dim objOver As OverObjClass
            For Each vecEdge In colBoardEdge
                objGra = Nothing
                ' Loops that GetGraphyByObjCol cannot turn into a graphic are skipped, and so are
                ' loops that do not lie wholly inside boardObj.
                If Graphics2DLib.Graphics2D.GetGraphyByObjCol(vecEdge, objGra) = True Then
                    If GraphicsMathLib.LayerObjectClass.IsFullContain(boardObj, objGra) Then
                        ' The threshold is condition times 1,000,000. With condition 0.3, a loop
                        ' must exceed 300000 area units. A 500 by 500 loop (250000) is therefore
                        ' ignored, while a 600 by 600 loop (360000) is counted.
                        If CTDbl(objGra.CalcArea) > (condition * 1000 * 1000) Then
                            ' After the first loop has been recorded, the collection is non-empty.
                            ' From then on every loop, in this call and in later ones, takes this
                            ' deduction path.
                            If colPoleWallGirderAreaParam IsNot Nothing AndAlso colPoleWallGirderAreaParam.Count > 0 Then
                                objOver = New OverObjClass
                                objOver.id = curEle.Id.IntegerValue
                                objOver.obj = objGra
                                objOver.upHeight = upHeight
                                objOver.downHeight = downHeight

                                Dim coll As New Collection
                                Dim coll1 As Collection = Nothing
                                ' Only earlier regions that overlap this loop without lying wholly
                                ' inside it are candidates for deduction.
                                For Each objOverTemp As OverObjClass In colPoleWallGirderAreaParam
                                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(objGra, objOverTemp.obj) Then
                                        If GraphicsMathLib.LayerObjectClass.IsFullContain(objGra, objOverTemp.obj) = False Then
                                            coll.Add(objOverTemp)
                                        End If
                                    End If
                                Next

                                ' GetOverObjWithoutRepeat fills coll1 from the new region and the
                                ' candidates. The areas of the coll1 entries are what gets
                                ' deducted.
                                GetOverObjWithoutRepeat(objOver, Nothing, Nothing, coll, coll1)
                                Dim totalArea As Double = 0
                                If coll1 IsNot Nothing AndAlso coll1.Count > 0 Then
                                    For curI As Integer = 1 To coll1.Count
                                        Dim objOverItem As OverObjClass = coll1(curI)
                                        ' Entries with an id of 0 are left out of the deduction
                                        ' sum.
                                        If Not IsDBNull(objOverItem.id) AndAlso objOverItem.id <> 0 Then
                                            totalArea = totalArea + objOverItem.obj.CalcArea
                                        End If
                                    Next
                                End If
                                ' The deduction is clamped at zero. For example, a loop of 400000
                                ' with 450000 of overlap adds nothing, and never a negative
                                ' amount.
                                If (objGra.CalcArea - totalArea) > 0 Then
                                    area = area + (objGra.CalcArea - totalArea)
                                End If
                                ' The loop is recorded even when its net contribution was zero, so
                                ' later loops still deduct against it.
                                colPoleWallGirderAreaParam.Add(objOver)
                            Else
                                ' A new collection replaces the caller's Nothing or empty one.
                                ' Because the parameter is ByRef, the caller receives this new
                                ' collection.
                                colPoleWallGirderAreaParam = New Collection
                                objOver = New OverObjClass
                                objOver.obj = objGra
                                objOver.id = curEle.Id.IntegerValue
                                objOver.upHeight = upHeight
                                objOver.downHeight = downHeight
                                colPoleWallGirderAreaParam.Add(objOver)

                                area = area + objGra.CalcArea
                            End If

                            ' Every loop that passed the area test adds its full CalcLen to
                            ' perimeter, whatever its shape. Only the text of the formula term
                            ' depends on the shape.
                            If TypeOf objGra Is CadLib.PolyLineBlock Then
                                Dim polylineObj As CadLib.PolyLineBlock = objGra
                                ' A four-point polyline always gets the plain term: length/1000
                                ' times Ply/1000.
                                If polylineObj.ps.Length = 4 Then
                                    Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                    perimeter = perimeter + dbLen
                                    formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                ElseIf polylineObj.ps.Length = 5 Then
                                    Dim dbAngle(3) As Double
                                    Dim i As Integer = 0
                                    For i = 0 To 3
                                        dbAngle(i) = GraphicsMathLib.ComponentMath.GetLineAngle(CType(objGra, CadLib.PolyLineBlock).ps.GetValue(i), CType(objGra, CadLib.PolyLineBlock).ps.GetValue(i + 1))
                                    Next
                                    If GraphicsMathLib.ComponentMath.IsSameAngle(dbAngle(0), dbAngle(2)) Then
                                        Dim dbNum1 As Double = GraphicsMathLib.ComponentMath.CalcDistance(CType(objGra, CadLib.PolyLineBlock).ps.GetValue(0), CType(objGra, CadLib.PolyLineBlock).ps.GetValue(1))
                                        Dim dbNum2 As Double = GraphicsMathLib.ComponentMath.CalcDistance(CType(objGra, CadLib.PolyLineBlock).ps.GetValue(2), CType(objGra, CadLib.PolyLineBlock).ps.GetValue(3))
                                        Dim dbNum3 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(CType(objGra, CadLib.PolyLineBlock).ps.GetValue(0), CType(objGra, CadLib.PolyLineBlock).ps.GetValue(1), CType(objGra, CadLib.PolyLineBlock).ps.GetValue(2))
                                        Dim dbNum4 As Double = GraphicsMathLib.ComponentMath.CalcDistance(CType(objGra, CadLib.PolyLineBlock).ps.GetValue(1), CType(objGra, CadLib.PolyLineBlock).ps.GetValue(2))
                                        ' For example, a 2000 by 1000 loop with Ply 200 gives a
                                        ' term of the form (2+1)*2*0.2 in place of 6*0.2. Both
                                        ' evaluate to the same value.
                                        If (Math.Abs(dbNum1 - dbNum2) < 0.1 AndAlso Math.Abs(dbNum3 - dbNum4) < 0.1) Then
                                            formula = formula + "(" + Me.CTDbl(dbNum1 / 1000) + "+" + Me.CTDbl(dbNum3 / 1000) + ")*2" + "*" + Me.CTDbl(Ply / 1000) + "+"
                                            Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                            perimeter = perimeter + dbLen
                                        Else
                                            Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                            perimeter = perimeter + dbLen
                                            formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                        End If
                                    ElseIf GraphicsMathLib.ComponentMath.IsSameAngle(dbAngle(1), dbAngle(3)) Then
                                        Dim dbNum1 As Double = GraphicsMathLib.ComponentMath.CalcDistance(CType(objGra, CadLib.PolyLineBlock).ps.GetValue(1), CType(objGra, CadLib.PolyLineBlock).ps.GetValue(2))
                                        Dim dbNum2 As Double = GraphicsMathLib.ComponentMath.CalcDistance(CType(objGra, CadLib.PolyLineBlock).ps.GetValue(3), CType(objGra, CadLib.PolyLineBlock).ps.GetValue(4))
                                        Dim dbNum3 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(CType(objGra, CadLib.PolyLineBlock).ps.GetValue(1), CType(objGra, CadLib.PolyLineBlock).ps.GetValue(2), CType(objGra, CadLib.PolyLineBlock).ps.GetValue(3))
                                        Dim dbNum4 As Double = GraphicsMathLib.ComponentMath.CalcDistance(CType(objGra, CadLib.PolyLineBlock).ps.GetValue(2), CType(objGra, CadLib.PolyLineBlock).ps.GetValue(3))
                                        If (Math.Abs(dbNum1 - dbNum2) < 0.1 AndAlso Math.Abs(dbNum3 - dbNum4) < 0.1) Then
                                            formula = formula + "(" + Me.CTDbl(dbNum1 / 1000) + "+" + Me.CTDbl(dbNum3 / 1000) + ")*2" + "*" + Me.CTDbl(Ply / 1000) + "+"
                                            Dim DbLen = Me.CTDbl(objGra.CalcLen)
                                            perimeter = perimeter + DbLen
                                        Else
                                            Dim DbLen = Me.CTDbl(objGra.CalcLen)
                                            perimeter = perimeter + DbLen
                                            formula = formula + Me.CTDbl(DbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                        End If
                                    End If
                                Else
                                    Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                    perimeter = perimeter + dbLen
                                    formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                End If
                                'polyLine end
                            ElseIf TypeOf objGra Is CadLib.UnionBlock Then
                                Dim unionObj As CadLib.UnionBlock = objGra
                                ' With two parts, every branch ends in the same plain length term,
                                ' whichever parts are arcs.
                                If unionObj.data.Count = 2 Then
                                    Dim objGra1 As CadLib.GraphicsBlock = unionObj.data(1)
                                    Dim objGra2 As CadLib.GraphicsBlock = unionObj.data(2)
                                    If TypeOf objGra1 Is CadLib.ArcBlock Then
                                        If TypeOf objGra2 Is CadLib.ArcBlock Then
                                            Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                            perimeter = perimeter + dbLen
                                            formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                        Else
                                            Dim pt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(objGra1.DblMbr)
                                            Dim radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(objGra1.DblMbr)
                                            Dim ang1 As Double = CType(objGra1, CadLib.ArcBlock).EndAng
                                            Dim ang2 As Double = CType(objGra1, CadLib.ArcBlock).StartAng
                                            Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                            perimeter = perimeter + dbLen
                                            formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                        End If
                                    ElseIf TypeOf objGra2 Is CadLib.ArcBlock Then
                                        Dim pt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(objGra2.DblMbr)
                                        Dim radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(objGra2.DblMbr)
                                        Dim ang1 As Double = CType(objGra2, CadLib.ArcBlock).EndAng
                                        Dim ang2 As Double = CType(objGra2, CadLib.ArcBlock).StartAng
                                        Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                        perimeter = perimeter + dbLen
                                        formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                    Else
                                        Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                        perimeter = perimeter + dbLen
                                        formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                    End If
                                ElseIf unionObj.data.Count = 3 Then
                                    Dim pt1 As New CadLib.PointDouble()
                                    Dim pt2 As New CadLib.PointDouble()
                                    Dim pt3 As New CadLib.PointDouble()
                                    Dim cntArc As Integer = 0
                                    For i As Integer = 1 To unionObj.data.Count
                                        If TypeOf (unionObj.data(i)) Is CadLib.ArcBlock Then
                                            cntArc = cntArc + 1
                                            Continue For
                                        End If
                                        If i = 1 Then
                                            CType(unionObj.data(i), CadLib.GraphicsBlock).GetBegEndPoint(pt1, pt2)
                                            Continue For
                                        End If
                                        If i = 2 Then
                                            Dim pt11 As New CadLib.PointDouble()
                                            Dim pt22 As New CadLib.PointDouble()
                                            CType(unionObj.data(i), CadLib.GraphicsBlock).GetBegEndPoint(pt11, pt22)
                                            ' pt3 becomes whichever end of part 2 does not
                                            ' coincide with either end of part 1.
                                            If GraphicsMathLib.ComponentMath.IsSamePoint(pt11, pt1) Or GraphicsMathLib.ComponentMath.IsSamePoint(pt11, pt2) Then
                                                pt3 = pt22
                                            Else
                                                pt3 = pt11
                                            End If
                                        End If
                                    Next
                                    ' All three-part outcomes append the same plain length term,
                                    ' whether or not arcs were found.
                                    If cntArc > 0 Then
                                        If cntArc = 1 Then
                                            Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                            perimeter = perimeter + dbLen
                                            formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                        Else
                                            Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                            perimeter = perimeter + dbLen
                                            formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                        End If
                                    Else
                                        Dim dbNum1 As Double = GraphicsMathLib.ComponentMath.CalcDistance(pt1, pt2)
                                        Dim dbNum2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(pt1, pt2, pt3)
                                        Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                        perimeter = perimeter + dbLen
                                        formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                    End If
                                ElseIf unionObj.data.Count = 4 Then

                                    Dim uniObj As CadLib.UnionBlock = unionObj
                                    Dim dbAngle(3) As Double
                                    Dim i As Integer = 0
                                    Dim pt1 As New CadLib.PointDouble()
                                    Dim pt2 As New CadLib.PointDouble()
                                    i = 0
                                    ' Line angles are recorded in order until an arc is met or all
                                    ' four have been taken. If part 1 is an arc, i stays 0. If all
                                    ' four parts are lines, i ends at 4.
                                    Do While True
                                        Dim objTmp As CadLib.GraphicsBlock = uniObj.data(i + 1)
                                        If TypeOf (objTmp) Is CadLib.ArcBlock Then
                                            Exit Do
                                        End If
                                        objTmp.GetBegEndPoint(pt1, pt2)
                                        dbAngle(i) = GraphicsMathLib.ComponentMath.GetLineAngle(pt1, pt2)
                                        i = i + 1
                                        If i > 3 Then
                                            Exit Do
                                        End If
                                    Loop
                                    ' An i of 3 or less means an arc was met, so the plain length
                                    ' term is used.
                                    If i <= 3 Then
                                        Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                        perimeter = perimeter + dbLen
                                        formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                    Else
                                        ' Parts 1 and 3 are tested as opposite sides. The distance
                                        ' from the start of part 3 to part 1's line stands in for
                                        ' the rectangle's width, and it is checked against part
                                        ' 2's length.
                                        If GraphicsMathLib.ComponentMath.IsSameAngle(dbAngle(0), dbAngle(2)) Then
                                            Dim dbDis1 As Double = uniObj.data(1).CalcLen
                                            Dim dbDis2 As Double = uniObj.data(3).CalcLen
                                            Dim pt11 As New CadLib.PointDouble()
                                            Dim pt12 As New CadLib.PointDouble()
                                            uniObj.data(1).GetBegEndPoint(pt11, pt12)
                                            Dim pt21 As New CadLib.PointDouble()
                                            Dim pt22 As New CadLib.PointDouble()
                                            CType(uniObj.data(3), CadLib.GraphicsBlock).GetBegEndPoint(pt21, pt22)
                                            Dim dbDis3 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(pt11, pt12, pt21)
                                            Dim dbDis4 As Double = uniObj.data(2).CalcLen
                                            ' The same 0.1 tolerance as in the polyline test is
                                            ' used here, so a 2000 by 1000 union also yields the
                                            ' (a+b)*2 form.
                                            If Math.Abs(dbDis1 - dbDis2) < 0.1 AndAlso Math.Abs(dbDis3 - dbDis4) < 0.1 Then
                                                formula = formula + "(" + Me.CTDbl(dbDis1 / 1000) + "+" + Me.CTDbl(dbDis3 / 1000) + ")*2" + "*" + Me.CTDbl(Ply / 1000) + "+"
                                                Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                                perimeter = perimeter + dbLen
                                            Else
                                                Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                                perimeter = perimeter + dbLen
                                                formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                            End If
                                        ElseIf GraphicsMathLib.ComponentMath.IsSameAngle(dbAngle(1), dbAngle(3)) Then
                                            Dim dbDis1 As Double = uniObj.data(2).CalcLen
                                            Dim dbDis2 As Double = uniObj.data(4).CalcLen
                                            Dim pt11 As New CadLib.PointDouble()
                                            Dim pt12 As New CadLib.PointDouble()
                                            uniObj.data(2).GetBegEndPoint(pt11, pt12)
                                            Dim pt21 As New CadLib.PointDouble()
                                            Dim pt22 As New CadLib.PointDouble()
                                            CType(uniObj.data(4), CadLib.GraphicsBlock).GetBegEndPoint(pt21, pt22)
                                            Dim dbDis3 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(pt11, pt12, pt21)
                                            Dim dbDis4 As Double = uniObj.data(3).CalcLen
                                            If Math.Abs(dbDis1 - dbDis2) < 0.1 AndAlso Math.Abs(dbDis3 - dbDis4) < 0.1 Then
                                                formula = formula + "(" + Me.CTDbl(dbDis1 / 1000) + "+" + Me.CTDbl(dbDis3 / 1000) + ")*2" + "*" + Me.CTDbl(Ply / 1000) + "+"
                                                Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                                perimeter = perimeter + dbLen
                                            Else
                                                Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                                perimeter = perimeter + dbLen
                                                formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                            End If
                                        Else
                                            Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                            perimeter = perimeter + dbLen
                                            formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                        End If
                                    End If
                                Else
                                    ' Unions with any other number of parts get the plain length
                                    ' term.
                                    Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                    perimeter = perimeter + dbLen
                                    formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                                End If
                                ' unionObj end
                            Else
                                ' Loops that are neither polylines nor unions, such as single arcs
                                ' or circles, get the plain length term.
                                Dim dbLen = Me.CTDbl(objGra.CalcLen)
                                perimeter = perimeter + dbLen
                                formula = formula + Me.CTDbl(dbLen / 1000) + "*" + Me.CTDbl(Ply / 1000) + "+"
                            End If
                        End If
                    End If
                End If
            Next
            ' Every term ends in "+", so exactly one trailing plus is removed. What remains is
            ' still longer than on entry.
            If Len(formula) > formulaLen Then
                formula = formula.Substring(0, formula.Length - 1)
            End If
            ' A formula with no new term is kept as passed in, and a Nothing formula comes out as
            ' String.Empty rather than "()".
            If Len(formula) > formulaLen Then
                ' The parentheses enclose the whole formula, including any text the caller passed
                ' in. For example, "A" with one new term becomes "(A+term)".
                formula = "(" + formula + ")"
            Else
                formula = If(formula, String.Empty)
            End If
        End If
        Return area
    End Function

    Partial Private Class CBFSInfo
        ''' <summary>
        ''' Holds one length and three heights, plus one area field per kind. The area names follow
        ''' the names of the ColInter collections in MTJInterElem.
        ''' </summary>
        Public len As Double
        Public upheight As Double
        Public downheight As Double
        Public height As Double
        Public dljcArea As Double
        Public zdArea As Double
        Public jsjArea As Double
        Public jclArea As Double
        Public zjArea As Double
        Public kjzArea As Double
        Public qzArea As Double
        Public GirderArea As Double
        Public llArea As Double
        Public tqArea As Double
        Public xjbArea As Double
    End Class

    ''' <summary>
    ''' Measures the slab-edge elements that intersect elem. It adds their volume to vol and to
    ''' formula, adds the area of their qualifying faces to sideArea and listSideFace, and returns
    ''' the union of their solids in slabSolid. vol and sideArea are added to, not reset.
    ''' </summary>
    Private Sub GetSlabEdgeInfo(ByVal elem As Element, ByRef slabSolid As Solid, ByRef sideArea As Double, ByRef listSideFace As FaceArray, ByVal colInterSlabEdge As Microsoft.VisualBasic.Collection,
                                ByRef formula As String, ByRef vol As Double)
        ' With no intersecting slab edge, the method returns before touching any ByRef output, so
        ' slabSolid keeps the caller's value.
        If colInterSlabEdge Is Nothing OrElse colInterSlabEdge.Count = 0 Then
            Return
        End If

        Dim solidArr() As Solid
        solidArr = Nothing
        Dim formulaLen As Integer = Len(formula)
        Dim solid As Solid
        ' The element's own solids, taken at fine detail level, are merged once here and reused
        ' for every slab edge in the loop.
        Dim elemSolidAll As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
        Dim obj As Object
        For Each obj In colInterSlabEdge
            ' Entries that yield no solid are skipped. They add no volume and no formula term.
            solid = CalcGeometry3D.ExtraSolid(obj)
            If solid Is Nothing Then
                Continue For
            End If
            ' ReDim Preserve with the current Length as the new upper bound grows the array by
            ' exactly one slot. The new solid then goes into the last index.
            If solidArr Is Nothing Then
                ReDim solidArr(0)
            Else
                ReDim Preserve solidArr(solidArr.Length)
            End If
            solidArr(solidArr.Length - 1) = solid

            ' Revit reports volume in cubic feet, so multiplying by 0.3048 cubed gives cubic
            ' metres. For example, 10 cubic feet becomes about 0.2832.
            Dim currentVol As Double = solid.Volume * 0.3048 * 0.3048 * 0.3048
            vol = vol + currentVol
            formula = formula + Me.CTDbl(currentVol) + "+"

            ' Each slab-edge solid is merged with the element's solid. Its faces can then be
            ' tested against the combined body.
            Dim unionBoardSolid As Solid = Intersect.GetUnionSolid(solid, elemSolidAll)

            For Each everyPlanar As Face In solid.Faces
                ' A face counts only when GetNeedDedctionFace returns a non-empty collection for
                ' it against the merged body.
                Dim interSectSolidBefore As Collection = GetNeedDedctionFace(everyPlanar, unionBoardSolid)
                If interSectSolidBefore Is Nothing OrElse interSectSolidBefore.Count = 0 Then
                    Continue For
                End If

                If TypeOf everyPlanar Is PlanarFace Then
                    ' A planar face has a constant normal, so sampling it at UV(0.5, 0.5) is
                    ' enough. Faces whose normal points straight up or down (Z within 0.01 of 1 or
                    ' -1) are skipped, which keeps only side faces.
                    Dim dirc As XYZ = everyPlanar.ComputeNormal(New UV(0.5, 0.5))
                    If (Math.Abs(dirc.Z - 1) < 0.01 OrElse Math.Abs(dirc.Z - (-1)) < 0.01) Then
                        Continue For
                    End If

                    listSideFace.Append(everyPlanar)
                    ' The face area is converted from square feet to square metres. For example,
                    ' 10 square feet adds about 0.929.
                    sideArea += everyPlanar.Area * 0.3048 * 0.3048
                Else
                    ' Curved faces have no single normal to test, so every curved face that passed
                    ' the check above is counted as a side face.
                    listSideFace.Append(everyPlanar)
                    sideArea += everyPlanar.Area * 0.3048 * 0.3048
                End If
            Next
        Next

        ' The solids collected above are merged into one, in the order they were extracted, and
        ' returned through slabSolid.
        slabSolid = Intersect.GetUnionSolid(solidArr)
        ' The trailing "+" is removed, but unlike GetBoardHoleArea the volume terms are not
        ' wrapped in parentheses.
        If Len(formula) > formulaLen Then
            formula = formula.Substring(0, formula.Length - 1)
        End If
    End Sub

End Class
