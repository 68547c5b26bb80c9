' Works out the total area of the openings in one floor slab and builds, alongside it, a perimeter
' total and a formula string for the openings' edges. GetBoardEdgeColl supplies one collection of
' edge pieces per candidate outline. Each piece set becomes a GraphicsBlock, which must lie fully
' inside boardObj and exceed the size threshold before anything is counted. Its area, optionally
' reduced by overlapping column, wall and beam shapes, goes into the return value. Its outline
' length goes into the ByRef perimeter, and a term goes into the ByRef formula. The formula is
' trimmed and wrapped in brackets only after the loop.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

Imports BaseControlLib.ControlClass
Imports Func.StringEncryOper
Imports ComponentLib.MComponent
Imports System.Math
Imports ComponentProper.CProperty

Imports CadLib
Imports CadLib.ThermicModule
Imports ComponentLib
Imports Graphics2DLib
Imports Graphics2DLib.Graphics2D
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports CptLib
Imports BaseControlLib

Imports RevitGeometryLib.GeometryClass
Imports RevitCXConversionLib
Imports RevitLib


Partial Public Class MTJJYClass
    Inherits BaseGraphy

    ' 目的：计算板孔洞面积
    Public Function GetBoardHoleArea(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, _
                                       ByVal elem As Element, ByVal condition As Double, ByVal boardObj As GraphicsBlock, ByVal colPoleWallGirderAreaParam As Collection, ByRef formula As String, ByRef perimeter As Double) As Double
        ' The result actually comes from the Return area at the end; this assignment is
        ' overwritten by it.
        GetBoardHoleArea = 0.0

        ' Each item of colecoll is itself a Collection of edge pieces describing one outline;
        ' Nothing or an empty result leaves area at 0 and formula untouched.
        Dim colecoll As Collection = GetBoardEdgeColl(doc, app, elem)
        Dim area As Double = 0
        If colecoll Is Nothing = False AndAlso colecoll.Count > 0 Then
            Dim edgecoll As Collection
            For Each edgecoll In colecoll
                Dim obj As GraphicsBlock = Nothing, blnSuccess As Boolean
                ' Joins the edge pieces into a single shape. If the join fails, that outline is
                ' skipped without affecting area, perimeter or formula.
                blnSuccess = Graphics2D.GetGraphyByObjCol(edgecoll, obj)
                '孔洞在板内部
                If blnSuccess = True AndAlso LayerObjectClass.IsFullContain(boardObj, obj) = True Then
                    '孔洞面积大于条件面积
                    If CTDbl(obj.CalcArea()) > condition * 1000 * 1000 Then
                        '考虑计算轮廓面和柱墙梁板重叠影响
                        If colPoleWallGirderAreaParam Is Nothing = False AndAlso colPoleWallGirderAreaParam.Count > 0 Then
                            ' curObj describes this opening to GetOverObjWithoutRepeat, carrying
                            ' the current element's id and the class's UpHeight and DownHeight.
                            Dim curObj As OverObjClass
                            curObj = New OverObjClass
                            curObj.obj = obj
                            curObj.id = curEle.Id.IntegerValue
                            curObj.upHeight = UpHeight
                            curObj.downHeight = DownHeight
                            Dim colOverObj As Collection = New Collection
                            ' Only entries whose shape OverlayClass.IsOverGraphy1 reports as
                            ' overlapping this opening are passed on for de-duplication.
                            For Each halfobj As OverObjClass In colPoleWallGirderAreaParam
                                If OverlayClass.IsOverGraphy1(obj, halfobj.obj) Then
                                    colOverObj.Add(halfobj, Nothing, Nothing, Nothing)
                                End If
                            Next
                            Dim colOnly As Collection = Nothing
                            ' colOnly comes back from GetOverObjWithoutRepeat as the overlapping
                            ' shapes to subtract; it may stay Nothing, which leaves sumArea at 0.
                            GetOverObjWithoutRepeat(curObj, Nothing, Nothing, colOverObj, colOnly)
                            Dim sumArea As Double = 0.0
                            If colOnly IsNot Nothing AndAlso colOnly.Count > 0 Then
                                For ni As Integer = 1 To colOnly.Count
                                    Dim halfobj As OverObjClass = colOnly.Item(ni)
                                    ' The full CalcArea of each kept entry is subtracted, and
                                    ' entries with a zero id add nothing.
                                    If IsDBNull(halfobj.id) = False AndAlso halfobj.id <> 0 Then
                                        sumArea = sumArea + halfobj.obj.CalcArea()
                                    End If
                                Next
                            End If
                            ' A negative remainder is dropped rather than added. For example, an
                            ' opening of 2,000,000 with kept entries of 500,000 and 300,000 adds
                            ' 1,200,000, while entries summing to 2,500,000 add nothing. The
                            ' perimeter and formula below are still extended in that case.
                            If obj.CalcArea() - sumArea > 0 Then
                                area = area + (obj.CalcArea() - sumArea)
                            End If
                        Else
                            ' With no column, wall or beam shapes supplied, the opening's whole
                            ' area counts.
                            area = area + obj.CalcArea()
                        End If

                        ' From here on, every accepted opening adds its full CalcLen to perimeter,
                        ' whichever branch runs. Only the text of the formula term differs between
                        ' branches.
                        If TypeOf obj Is PolyLineBlock Then
                            Dim polyobj As PolyLineBlock = obj
                            '有顶点的是矩形
                            If polyobj.ps.Length = 4 Then
                                '获取孔洞周长
                                Dim extLen As Double = CTDbl(obj.CalcLen())
                                perimeter = perimeter + extLen
                                ' Each term has the form length/1000 * Ply/1000 followed by a
                                ' plus, with the operators passed through ChangeAutoAccount4. For
                                ' example, an outline length of 12000 with Ply 120 yields 12,
                                ' times, 0.12, plus.
                                formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                            ElseIf polyobj.ps.Length = 5 Then    '五边形
                                '根据角度不一样分成两组，每组两边相等
                                Dim angle1(3) As Double, idx As Integer
                                ' angle1 holds the direction of the first four edges, ps(0)-ps(1)
                                ' through ps(3)-ps(4). Only edges 0 and 2, or 1 and 3, are
                                ' compared afterwards.
                                For idx = 0 To 3
                                    angle1(idx) = GetLineAngle(CType(obj, PolyLineBlock).ps(idx), CType(obj, PolyLineBlock).ps(idx + 1))
                                Next
                                ' When edges 0 and 2 share a direction, they are the compared pair
                                ' and edge 1, ps(1) to ps(2), joins them. If neither pair matches,
                                ' the full outline length is used for this opening.
                                If IsSameAngle(angle1(0), angle1(2)) Then
                                    Dim len1 As Double, len2 As Double, len4 As Double, len5 As Double
                                    ' len1 and len2 are the two same-direction edges, len5 is the
                                    ' edge joining them, and len4 is the GetPtToLine result for
                                    ' ps(0), ps(1), ps(2), which is checked against len5.
                                    len1 = CalcDistance(CType(obj, PolyLineBlock).ps(0), CType(obj, PolyLineBlock).ps(1))
                                    len2 = CalcDistance(CType(obj, PolyLineBlock).ps(2), CType(obj, PolyLineBlock).ps(3))
                                    len4 = GetPtToLine(CType(obj, PolyLineBlock).ps(0), CType(obj, PolyLineBlock).ps(1), CType(obj, PolyLineBlock).ps(2))
                                    len5 = CalcDistance(CType(obj, PolyLineBlock).ps(1), CType(obj, PolyLineBlock).ps(2))
                                    '长边1与长边2长度相等
                                    If Abs(len1 - len2) < 100 * 0.001 Then
                                        ' Both checks use a tolerance of 0.1. For example, len1
                                        ' 3000, len2 3000.05 and len4 = len5 = 1500 pass both. Any
                                        ' larger mismatch falls back to the outline-length term.
                                        If Abs(len4 - len5) < 100 * 0.001 Then
                                            ' Writes (len1 + len4)*2 * Ply instead of the outline
                                            ' length. For the example above that is (3+1.5)*2*0.12
                                            ' when Ply is 120. The perimeter still takes
                                            ' obj.CalcLen, so the two totals can differ for this
                                            ' shape.
                                            formula = formula & ChangeAutoAccount4("(") & CTDbl(len1 / 1000) & ChangeAutoAccount4("+") & CTDbl(len4 / 1000) & ChangeAutoAccount4(")*2") & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                            Dim extLen As Double = CTDbl(obj.CalcLen())
                                            perimeter = perimeter + extLen
                                        Else
                                            Dim extLen As Double = CTDbl(obj.CalcLen())
                                            perimeter = perimeter + extLen
                                            formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                        End If
                                    Else
                                        Dim extLen As Double = CTDbl(obj.CalcLen())
                                        perimeter = perimeter + extLen
                                        formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                    End If
                                ElseIf IsSameAngle(angle1(1), angle1(3)) Then
                                    ' Same test shifted by one vertex: edges 1 and 3 are the pair,
                                    ' and edge 2, ps(2) to ps(3), joins them.
                                    Dim len1 As Double, len2 As Double, len4 As Double, len5 As Double
                                    len1 = CalcDistance(CType(obj, PolyLineBlock).ps(1), CType(obj, PolyLineBlock).ps(2))
                                    len2 = CalcDistance(CType(obj, PolyLineBlock).ps(3), CType(obj, PolyLineBlock).ps(4))
                                    len4 = GetPtToLine(CType(obj, PolyLineBlock).ps(1), CType(obj, PolyLineBlock).ps(2), CType(obj, PolyLineBlock).ps(3))
                                    len5 = CalcDistance(CType(obj, PolyLineBlock).ps(2), CType(obj, PolyLineBlock).ps(3))
                                    '长边1与长边2长度相等
                                    If Abs(len1 - len2) < 100 * 0.001 Then
                                        If Abs(len4 - len5) < 100 * 0.001 Then
                                            formula = formula & ChangeAutoAccount4("(") & CTDbl(len1 / 1000) & ChangeAutoAccount4("+") & CTDbl(len4 / 1000) & ChangeAutoAccount4(")*2") & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                            Dim extLen As Double = CTDbl(obj.CalcLen())
                                            perimeter = perimeter + extLen
                                        Else
                                            Dim extLen As Double = CTDbl(obj.CalcLen())
                                            perimeter = perimeter + extLen
                                            formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                        End If
                                    Else
                                        Dim extLen As Double = CTDbl(obj.CalcLen())
                                        perimeter = perimeter + extLen
                                        formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                    End If
                                Else
                                    Dim extLen As Double = CTDbl(obj.CalcLen())
                                    perimeter = perimeter + extLen
                                    formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                End If
                            Else
                                Dim extLen As Double = CTDbl(obj.CalcLen())
                                perimeter = perimeter + extLen
                                formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                            End If
                        ElseIf TypeOf obj Is UnionBlock Then
                            Dim obj2 As UnionBlock = DirectCast(obj, UnionBlock)
                            ' data is indexed from 1 here, so data(1) and data(2) are the two
                            ' pieces of a two-piece outline.
                            If obj2.data.Count = 2 Then
                                '两个元素的组合单元，可能：两条线（但不是完全），圆弧+线，两个圆弧
                                Dim subobj1 As GraphicsBlock = obj2.data(1)
                                Dim subobj2 As GraphicsBlock = obj2.data(2)
                                If TypeOf subobj1 Is ArcBlock Then
                                    If TypeOf subobj2 Is ArcBlock Then  '两个圆弧
                                        '获取孔洞周长
                                        Dim extLen As Double = CTDbl(obj.CalcLen())
                                        perimeter = perimeter + extLen
                                        formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                    Else                                '圆弧+线
                                        ' Whatever the mix of arcs and lines, every two-piece
                                        ' sub-branch ends with the same outline-length term.
                                        Dim arcPt As PointDouble = GetOriginPtByMbr(subobj1.DblMbr)
                                        Dim radius1 As Double = GetRadiusByMbr(subobj1.DblMbr)
                                        Dim endAng As Double = CType(subobj1, ArcBlock).EndAng
                                        Dim startAng As Double = CType(subobj1, ArcBlock).StartAng
                                        Dim extLen As Double = CTDbl(obj.CalcLen())
                                        perimeter = perimeter + extLen
                                        formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                    End If
                                Else
                                    If TypeOf subobj2 Is ArcBlock Then     '圆弧+线
                                        Dim arcPt As PointDouble = GetOriginPtByMbr(subobj2.DblMbr)
                                        Dim radius1 As Double = GetRadiusByMbr(subobj2.DblMbr)
                                        Dim endAng As Double = CType(subobj2, ArcBlock).EndAng
                                        Dim startAng As Double = CType(subobj2, ArcBlock).StartAng
                                        Dim extLen As Double = CTDbl(obj.CalcLen())
                                        perimeter = perimeter + extLen
                                        formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                    Else
                                        Dim extLen As Double = CTDbl(obj.CalcLen())
                                        perimeter = perimeter + extLen
                                        formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                    End If
                                End If
                            ElseIf obj2.data.Count = 3 Then
                                ' For three pieces, the loop counts arcs and records the end
                                ' points of piece 1 in pt1 and pt2. pt3 is set to the end point of
                                ' piece 2 that piece 1 does not share. Arc pieces leave these
                                ' points at their defaults.
                                Dim pt1 As New PointDouble, pt2 As New PointDouble, pt3 As New PointDouble
                                Dim idx As Integer = 0, arcnum As Integer = 0
                                For idx = 1 To obj2.data.Count
                                    If TypeOf obj2.data(idx) Is ArcBlock Then
                                        arcnum = arcnum + 1
                                    Else
                                        If idx = 1 Then
                                            DirectCast(obj2.data(idx), GraphicsBlock).GetBegEndPoint(pt1, pt2)
                                        ElseIf idx = 2 Then
                                            Dim pt30 As New PointDouble, pt31 As New PointDouble
                                            DirectCast(obj2.data(idx), GraphicsBlock).GetBegEndPoint(pt30, pt31)
                                            If IsSamePoint(pt30, pt1) Or IsSamePoint(pt30, pt2) Then
                                                pt3 = pt31
                                            Else
                                                pt3 = pt30
                                            End If
                                        End If
                                    End If
                                Next
                                '按有圆弧的方式计算
                                If arcnum > 0 Then
                                    ' Any number of arcs gives the outline-length term.
                                    If arcnum = 1 Then
                                        Dim extLen As Double = CTDbl(obj.CalcLen())
                                        perimeter = perimeter + extLen
                                        formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                    Else
                                        Dim extLen As Double = CTDbl(obj.CalcLen())
                                        perimeter = perimeter + extLen
                                        formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                    End If
                                Else
                                    ' An outline of three straight pieces also ends in the
                                    ' outline-length term.
                                    Dim len1 As Double, len2 As Double
                                    len1 = CalcDistance(pt1, pt2)
                                    len2 = GetPtToLine(pt1, pt2, pt3)
                                    Dim extLen As Double = CTDbl(obj.CalcLen())
                                    perimeter = perimeter + extLen
                                    formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                End If
                            ElseIf obj2.data.Count = 4 Then
                                ' Four-piece outlines are handled like the pentagon case, but
                                ' using pieces rather than vertices: piece k+1 gives the direction
                                ' stored in angle1(k).
                                Dim uObj As UnionBlock = obj
                                Dim angle1(3) As Double, idx As Integer
                                Dim idx2 As Integer = 0
                                ' The loop stops at the first arc, leaving idx at 0 to 3. A loop
                                ' that completes without an arc leaves idx at 4, as a VB For
                                ' counter steps past its end value.
                                For idx = 0 To 3
                                    Dim grObj As GraphicsBlock = uObj.data(idx + 1)
                                    If TypeOf grObj Is ArcBlock Then
                                        Exit For
                                    End If
                                    Dim pt1 As New PointDouble, pt2 As New PointDouble
                                    grObj.GetBegEndPoint(pt1, pt2)
                                    angle1(idx) = GetLineAngle(pt1, pt2)
                                Next
                                ' idx <= 3 therefore means an arc was found. Such outlines take
                                ' the outline-length term, since their angle1 entries are
                                ' incomplete.
                                If idx <= 3 Then
                                    Dim extLen As Double = CTDbl(obj.CalcLen())
                                    perimeter = perimeter + extLen
                                    formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                Else
                                    ' Pieces 1 and 3 are the pair. len4 comes from GetPtToLine on
                                    ' the start and end of piece 1 and the start of piece 3, and
                                    ' len5 is the length of piece 2. The same 0.1 tolerances
                                    ' decide between the bracketed term and the outline length.
                                    If IsSameAngle(angle1(0), angle1(2)) Then
                                        Dim len1 As Double, len2 As Double, len4 As Double, len5 As Double
                                        len1 = CType(uObj.data(1), GraphicsBlock).CalcLen()
                                        len2 = CType(uObj.data(3), GraphicsBlock).CalcLen()
                                        Dim pt1 As New PointDouble, pt2 As New PointDouble, pt3 As New PointDouble, pt4 As New PointDouble
                                        CType(uObj.data(1), GraphicsBlock).GetBegEndPoint(pt1, pt2)
                                        CType(uObj.data(3), GraphicsBlock).GetBegEndPoint(pt3, pt4)
                                        len4 = GetPtToLine(pt1, pt2, pt3)
                                        len5 = CType(uObj.data(2), GraphicsBlock).CalcLen()
                                        '长边1与长边2长度相等
                                        If Abs(len1 - len2) < 100 * 0.001 Then
                                            If Abs(len4 - len5) < 100 * 0.001 Then
                                                formula = formula & ChangeAutoAccount4("(") & CTDbl(len1 / 1000) & ChangeAutoAccount4("+") & CTDbl(len4 / 1000) & ChangeAutoAccount4(")*2") & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                                Dim extLen As Double = CTDbl(obj.CalcLen())
                                                perimeter = perimeter + extLen
                                            Else
                                                Dim extLen As Double = CTDbl(obj.CalcLen())
                                                perimeter = perimeter + extLen
                                                formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                            End If
                                        Else
                                            Dim extLen As Double = CTDbl(obj.CalcLen())
                                            perimeter = perimeter + extLen
                                            formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                        End If
                                    ElseIf IsSameAngle(angle1(1), angle1(3)) Then
                                        ' Shifted pair: pieces 2 and 4 are compared, and piece 3
                                        ' joins them.
                                        Dim len1 As Double, len2 As Double, len4 As Double, len5 As Double
                                        len1 = CType(uObj.data(2), GraphicsBlock).CalcLen()
                                        len2 = CType(uObj.data(4), GraphicsBlock).CalcLen()
                                        Dim pt1 As New PointDouble, pt2 As New PointDouble, pt3 As New PointDouble, pt4 As New PointDouble
                                        CType(uObj.data(2), GraphicsBlock).GetBegEndPoint(pt1, pt2)
                                        CType(uObj.data(4), GraphicsBlock).GetBegEndPoint(pt3, pt4)
                                        len4 = GetPtToLine(pt1, pt2, pt3)
                                        len5 = CType(uObj.data(3), GraphicsBlock).CalcLen()
                                        '长边1与长边2长度相等
                                        If Abs(len1 - len2) < 100 * 0.001 Then
                                            If Abs(len4 - len5) < 100 * 0.001 Then
                                                formula = formula & ChangeAutoAccount4("(") & CTDbl(len1 / 1000) & ChangeAutoAccount4("+") & CTDbl(len4 / 1000) & ChangeAutoAccount4(")*2") & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                                Dim extLen As Double = CTDbl(obj.CalcLen())
                                                perimeter = perimeter + extLen
                                            Else
                                                Dim extLen As Double = CTDbl(obj.CalcLen())
                                                perimeter = perimeter + extLen
                                                formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                            End If
                                        Else
                                            Dim extLen As Double = CTDbl(obj.CalcLen())
                                            perimeter = perimeter + extLen
                                            formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                        End If
                                    Else
                                        Dim extLen As Double = CTDbl(obj.CalcLen())
                                        perimeter = perimeter + extLen
                                        formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                                    End If
                                End If
                            Else
                                ' Unions of any other piece count use the outline-length term.
                                Dim extLen As Double = CTDbl(obj.CalcLen())
                                perimeter = perimeter + extLen
                                formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                            End If
                        Else
                            ' Shapes that are neither PolyLineBlock nor UnionBlock, such as a
                            ' single closed piece, use the outline-length term.
                            Dim extLen As Double = CTDbl(obj.CalcLen())
                            perimeter = perimeter + extLen
                            formula = formula & CTDbl(extLen / 1000) & ChangeAutoAccount4("*") & CTDbl(Ply / 1000) & ChangeAutoAccount4("+")
                        End If
                    End If
                End If
            Next

            ' Drops the last character of the whole formula, including anything the caller passed
            ' in. This runs once after all openings, not per term.
            If formula Is Nothing = False AndAlso formula.Length > 0 Then formula = formula.Substring(0, formula.Length - 1)
            ' A Nothing formula compares equal to String.Empty in VB, so it ends as String.Empty
            ' rather than being wrapped.
            If formula <> String.Empty Then
                formula = ChangeAutoAccount4("(") & formula & ChangeAutoAccount4(")")
            Else
                formula = String.Empty
            End If
        End If

        ' area holds only openings that passed both the containment and threshold tests, less any
        ' overlap subtraction. A board with no openings returns 0.
        Return area
    End Function

End Class
