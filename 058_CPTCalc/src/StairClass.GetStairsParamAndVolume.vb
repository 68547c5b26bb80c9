' Reads a stair element's sketch profiles and turns them into the lengths, board contours,
' vertical outline and wall-occlusion sets the class needs. It also separately sums the solid
' volume of a stair's runs and landings. GetStairsParam works on the sketch loops in the order
' Revit returns them. It picks out four-edge and three-edge loops by position, measures distances
' and edge lengths between them, and builds GraphicsBlock contours through Graphics2D. It then
' splits contour edges by whether they lie on crossing walls and returns them in a positional
' Collection, so callers depend on that order. GetStairsVolume is independent and only reads solid
' geometry.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports System.Math
Imports CADLib
Imports GraphicsMathLib
Imports Graphics2DLib

Imports CptLib
Imports BaseControlLib
Imports RevitLib
Partial Public Class StairClass
    Inherits BaseGraphy
#Region "获取楼梯中心线轮廓"
    ''' <summary>
    ''' 获取楼梯的中心线轮廓  double,double ,AreaContourColInfInfArray （面积轮廓中心线：面积，中心线长度，轮廓集） 2014-07-23
    ''' </summary>
    Private Function GetStairsParam(ByVal doc As Document, ByVal elem As Element, ByVal colCrossWall As Collection) As Collection
        ' The returned Collection is 1-based and positional; every path that does not return
        ' Nothing adds exactly eight items at the end, with zeros and empty collections wherever a
        ' step found nothing.
        Dim resultCol As New Collection
        Dim listSkt As New List(Of ElementId)
        ' In single-component mode the sketch ids are found on the spot; otherwise they come from
        ' PubModule.SketchStairsProfileIDs, a Collection keyed by the element id as a string and
        ' filled outside this method.
        If PubModule.IsSingleComponentCalc = True Then
            If elem.Category IsNot Nothing Then
                ' Only elements of this one category id go through the delete-and-rollback lookup;
                ' any other element leaves listSkt empty, and the rest of the method then yields
                ' zeros and empty collections.
                If elem.Category.Id.IntegerValue = -2000120 Then
                    Dim cTrans As New Transaction(doc, pub.Language.LanguageString(4055))
                    cTrans.Start()
                    ' Deleting the element inside a transaction that is then rolled back returns
                    ' the ids of the element and everything Revit deletes with it, including its
                    ' sketches, while the rollback leaves the model unchanged.
                    listSkt = CType(doc.Delete(elem.Id), List(Of ElementId))
                    cTrans.RollBack()
                End If
            End If
        Else
            If IsNothing(PubModule.SketchStairsProfileIDs) = False AndAlso PubModule.SketchStairsProfileIDs.Count > 0 Then
                If PubModule.SketchStairsProfileIDs.Contains(CStr(elem.Id.IntegerValue)) Then
                    listSkt = CType(PubModule.SketchStairsProfileIDs.Item(CStr(elem.Id.IntegerValue)), List(Of ElementId))
                End If
            Else
                ' Nothing is returned only when batch mode has no cached ids at all; an element
                ' that is absent from a non-empty cache falls through with an empty id list.
                Return Nothing
            End If
        End If
        Dim listSketch As New List(Of Element)
        For Each iskt As ElementId In listSkt
            Dim skt As Element = doc.GetElement(iskt)
            ' Only Sketch elements are kept; the other ids in the list are ignored.
            If TypeOf (skt) Is Sketch Then
                listSketch.Add(skt)
            End If
        Next
        Dim casCrv As New CurveArray
        Dim col2DCurve As New Collection
        If listSketch.Count > 0 Then
            Dim casAllCurve As New CurveArray
            For Each skt As Element In listSketch
                If TypeOf (skt) Is Sketch Then
                    Dim casArr As CurveArrArray = CType(skt, Sketch).Profile
                    If casArr.Size > 0 Then
                        Dim itorCas As CurveArrArrayIterator = casArr.ForwardIterator
                        ' Each non-empty loop of every sketch is added to col2DCurve in iteration
                        ' order, so the 1-based positions used below depend on Revit's loop order
                        ' and on empty loops being skipped.
                        Do While itorCas.MoveNext
                            If TypeOf (itorCas.Current) Is CurveArray Then
                                Dim casTem As CurveArray = CType(itorCas.Current, CurveArray)
                                If casTem.Size > 0 Then
                                    For Each crv As Curve In casTem
                                        casAllCurve.Append(crv)
                                    Next
                                    col2DCurve.Add(casTem)
                                End If
                            End If
                        Loop
                    End If
                End If
            Next
        End If

        Dim col2DCurveSort As New Collection
        Dim col2DCurveSort2 As New Collection
        Dim lngIndex2D As Integer = 1
        Dim lngIndex2D_4 As Integer = 1
        Dim lngIndex2D_2 As Integer = 1
        If col2DCurve.Count > 0 Then
            For i As Integer = 1 To col2DCurve.Count
                ' Four-edge loops other than the very first loop are treated as boards. The first
                ' one found sets lngIndex2D_4, any later one overwrites lngIndex2D_2, and at most
                ' two are kept in col2DCurveSort. Both indexes start at 1, which later code reads
                ' as "not found".
                If CType(col2DCurve.Item(i), CurveArray).Size = 4 AndAlso i <> 1 Then
                    If lngIndex2D_4 = 1 Then
                        lngIndex2D_4 = i
                    Else
                        lngIndex2D_2 = i
                    End If
                    If col2DCurveSort.Count < 2 Then
                        col2DCurveSort.Add(col2DCurve.Item(i))
                    End If
                End If
                ' The scan stops at the first three-edge loop seen after at least one board, so
                ' lngIndex2D_2 can only point to a board before it, and lngIndex2D records the
                ' triangle's position.
                If CType(col2DCurve.Item(i), CurveArray).Size = 3 AndAlso col2DCurveSort.Count > 0 Then
                    col2DCurveSort2.Add(CType(col2DCurve.Item(i), CurveArray))
                    lngIndex2D = i
                    Exit For
                End If
            Next
        End If
        ' A neighbour of the triangle is added: the previous loop if it has more than one curve,
        ' else the next loop if it exists and has one or two curves, else the previous loop
        ' anyway. Example: loops sized 4,4,1,3,2 put the triangle at 4, the previous loop has one
        ' curve, so loop 5 with two curves is taken.
        If lngIndex2D > 1 Then
            If CType(col2DCurve.Item(lngIndex2D - 1), CurveArray).Size > 1 Then
                col2DCurveSort2.Add(col2DCurve.Item(lngIndex2D - 1))
            ElseIf (lngIndex2D < col2DCurve.Count) Then
                If (CType(col2DCurve.Item(lngIndex2D + 1), CurveArray).Size >= 1 AndAlso CType(col2DCurve.Item(lngIndex2D + 1), CurveArray).Size < 3) Then
                    col2DCurveSort2.Add(col2DCurve.Item(lngIndex2D + 1))
                Else
                    col2DCurveSort2.Add(col2DCurve.Item(lngIndex2D - 1))
                End If
            Else
                col2DCurveSort2.Add(col2DCurve.Item(lngIndex2D - 1))
            End If
        End If
        Dim col2DAllCurve As New Collection
        Dim col2DAllCurveSort As New Collection
        ' col2DAllCurveSort keeps only the triangle group's curves for endpoint matching, while
        ' col2DAllCurve also receives the connecting board edges in the next step.
        For Each ccc As CurveArray In col2DCurveSort2
            For Each cc As Curve In ccc
                col2DAllCurveSort.Add(cc)
                col2DAllCurve.Add(cc)
            Next
        Next
        Dim col2DAllCurveSort2 As New Collection
        ' For each board, the edges within 0.01 of its shortest edge are kept. Example: edges 1.2,
        ' 3.0, 1.205, 3.0 give a minimum of 1.2, so 1.2 and 1.205 are kept and both 3.0 edges are
        ' dropped.
        For Each ccc As CurveArray In col2DCurveSort
            Dim pp As Double = ccc.Item(0).Length
            For Each cc As Curve In ccc
                If pp > cc.Length Then
                    pp = cc.Length
                End If
            Next
            For Each cc As Curve In ccc
                If Math.Abs(cc.Length - pp) < 0.01 Then
                    col2DAllCurveSort2.Add(cc)
                End If
            Next
        Next
        If col2DAllCurveSort.Count > 0 AndAlso col2DAllCurveSort2.Count > 0 Then
            ' A short board edge joins col2DAllCurve if either of its end points matches either
            ' end point of any triangle-group curve within 0.01 on every axis; Exit For adds it at
            ' most once.
            For Each crv2 As Curve In col2DAllCurveSort2
                Dim p1 As XYZ = crv2.GetEndPoint(0)
                Dim p2 As XYZ = crv2.GetEndPoint(1)
                For Each crv As Curve In col2DAllCurveSort
                    Dim p11 As XYZ = crv.GetEndPoint(0)
                    Dim p21 As XYZ = crv.GetEndPoint(1)
                    If (Math.Abs(p1.X - p11.X) < 0.01 AndAlso Math.Abs(p1.Y - p11.Y) < 0.01 AndAlso Math.Abs(p1.Z - p11.Z) < 0.01) OrElse
                           (Math.Abs(p1.X - p21.X) < 0.01 AndAlso Math.Abs(p1.Y - p21.Y) < 0.01 AndAlso Math.Abs(p1.Z - p21.Z) < 0.01) OrElse
                           (Math.Abs(p2.X - p11.X) < 0.01 AndAlso Math.Abs(p2.Y - p11.Y) < 0.01 AndAlso Math.Abs(p2.Z - p11.Z) < 0.01) OrElse
                           (Math.Abs(p2.X - p21.X) < 0.01 AndAlso Math.Abs(p2.Y - p21.Y) < 0.01 AndAlso Math.Abs(p2.Z - p21.Z) < 0.01) Then
                        col2DAllCurve.Add(crv2)
                        Exit For
                    End If
                Next
            Next
        End If

        Dim dblLen As Double = 0
        Dim dblLen1 As Double = 0
        Dim tt As CurveArray = Nothing
        ' The loop right after the first board supplies the reference direction; with no board
        ' found, lngIndex2D_4 is still 1, so loop 2 is used instead.
        If col2DCurve.Count > 0 AndAlso lngIndex2D_4 < col2DCurve.Count Then
            tt = col2DCurve.Item(lngIndex2D_4 + 1)
        End If
        Dim GoupTem As GraphicsBlock = Nothing
        If IsNothing(tt) = False AndAlso tt.Size >= 1 Then
            Dim col2DCurveSortTem As New Collection
            ' Only Line and Arc curves are wrapped; any other curve type leaves the collection
            ' empty, and GoupTem may then stay Nothing.
            If TypeOf (tt.Item(0)) Is Line Then
                col2DCurveSortTem.Add(CType(tt.Item(0), Line))
            ElseIf TypeOf (tt.Item(0)) Is Arc Then
                col2DCurveSortTem.Add(CType(tt.Item(0), Arc))
            End If
            Graphics2D.GetGraphyByObjCol(col2DCurveSortTem, GoupTem)
        End If

        ' The test amounts to Count = 2, because both boards are needed to measure the gap between
        ' them.
        If col2DCurveSort.Count > 1 AndAlso col2DCurveSort.Count = 2 Then
            Dim caT As CurveArray = CType(col2DCurveSort.Item(1), CurveArray)
            Dim col2DCurveSortTem As New Collection
            ' Edges parallel to the reference curve are dropped, keeping the board's edges that
            ' run across that direction. An edge is also dropped when either block is Nothing, so
            ' a missing reference leaves both lists empty.
            For Each crv As Curve In caT
                Dim col2DCurveSortTem1 As New Collection
                If TypeOf (crv) Is Line Then
                    col2DCurveSortTem1.Add(CType(crv, Line))
                ElseIf TypeOf (crv) Is Arc Then
                    col2DCurveSortTem1.Add(CType(crv, Arc))
                End If
                Dim GoupTem1 As GraphicsBlock = Nothing
                Graphics2D.GetGraphyByObjCol(col2DCurveSortTem1, GoupTem1)
                If IsNothing(GoupTem) = False AndAlso IsNothing(GoupTem1) = False Then
                    If LayerObjectClass.IsParallelObj(GoupTem1, GoupTem) = False Then
                        col2DCurveSortTem.Add(crv)
                    End If
                End If
            Next

            Dim caT2 As CurveArray = CType(col2DCurveSort.Item(2), CurveArray)
            Dim col2DCurveSortTem3 As New Collection
            For Each crv As Curve In caT2
                Dim col2DCurveSortTem2 As New Collection
                If TypeOf (crv) Is Line Then
                    col2DCurveSortTem2.Add(CType(crv, Line))
                ElseIf TypeOf (crv) Is Arc Then
                    col2DCurveSortTem2.Add(CType(crv, Arc))
                End If
                Dim GoupTem1 As GraphicsBlock = Nothing
                Graphics2D.GetGraphyByObjCol(col2DCurveSortTem2, GoupTem1)
                If IsNothing(GoupTem) = False AndAlso IsNothing(GoupTem1) = False Then
                    If LayerObjectClass.IsParallelObj(GoupTem1, GoupTem) = False Then
                        col2DCurveSortTem3.Add(crv)
                    End If
                End If
            Next

            Dim co1_1 As GraphicsBlock = Nothing
            Dim co1_2 As GraphicsBlock = Nothing
            Dim co2_1 As GraphicsBlock = Nothing
            Dim co2_2 As GraphicsBlock = Nothing
            ' Edge blocks are built only when exactly two edges survived; otherwise the matching
            ' co variables stay Nothing and are passed on as such.
            If col2DCurveSortTem.Count = 2 Then
                Dim grOupTem1_tem As New Collection
                If TypeOf col2DCurveSortTem.Item(1) Is Line Then
                    grOupTem1_tem.Add(CType(col2DCurveSortTem.Item(1), Line))
                ElseIf TypeOf col2DCurveSortTem.Item(1) Is Arc Then
                    grOupTem1_tem.Add(CType(col2DCurveSortTem.Item(1), Arc))
                End If
                Graphics2D.GetGraphyByObjCol(grOupTem1_tem, co1_1)
                Dim grOupTem2_tem As New Collection
                If TypeOf col2DCurveSortTem.Item(2) Is Line Then
                    grOupTem2_tem.Add(CType(col2DCurveSortTem.Item(2), Line))
                ElseIf TypeOf col2DCurveSortTem.Item(2) Is Arc Then
                    grOupTem2_tem.Add(CType(col2DCurveSortTem.Item(2), Arc))
                End If
                Graphics2D.GetGraphyByObjCol(grOupTem2_tem, co1_2)
            End If
            If col2DCurveSortTem3.Count = 2 Then
                Dim grOupTem1_tem As New Collection
                If TypeOf col2DCurveSortTem3.Item(1) Is Line Then
                    grOupTem1_tem.Add(CType(col2DCurveSortTem3.Item(1), Line))
                ElseIf TypeOf col2DCurveSortTem3.Item(1) Is Arc Then
                    grOupTem1_tem.Add(CType(col2DCurveSortTem3.Item(1), Arc))
                End If
                Graphics2D.GetGraphyByObjCol(grOupTem1_tem, co2_1)

                Dim grOupTem2_tem As New Collection
                If TypeOf col2DCurveSortTem3.Item(2) Is Line Then
                    grOupTem2_tem.Add(CType(col2DCurveSortTem3.Item(2), Line))
                ElseIf TypeOf col2DCurveSortTem3.Item(2) Is Arc Then
                    grOupTem2_tem.Add(CType(col2DCurveSortTem3.Item(2), Arc))
                End If
                Graphics2D.GetGraphyByObjCol(grOupTem2_tem, co2_2)
            End If

            ' dblLen becomes the smallest of the four distances between the two remaining edges of
            ' the first board and the two of the second board.
            Dim dblTemDis_1_1 As Double = GetTowObjDist(co1_1, co2_1)
            Dim dblTemDis_1_2 As Double = GetTowObjDist(co1_1, co2_2)
            If dblTemDis_1_1 > dblTemDis_1_2 Then
                dblTemDis_1_1 = dblTemDis_1_2
            End If
            Dim dblTemDis_2_1 As Double = GetTwoObjDist(co1_2, co2_1)
            If dblTemDis_1_1 > dblTemDis_2_1 Then
                dblTemDis_1_1 = dblTemDis_2_1
            End If
            Dim dblTemDis_2_2 As Double = GetTwoObjDist(co1_2, co2_2)
            If dblTemDis_1_1 > dblTemDis_2_2 Then
                dblTemDis_1_1 = dblTemDis_2_2
            End If

            dblLen = dblTemDis_1_1

            ' dblLen1 is the shortest CalcLen of the four edge blocks, starting from the Integer
            ' maximum as a sentinel; if any block is missing it stays 0.
            If IsNothing(co1_1) = False AndAlso IsNothing(co1_2) = False AndAlso IsNothing(co2_1) = False AndAlso IsNothing(co2_2) = False Then
                dblLen1 = 2 ^ 31 - 1
                If dblLen1 > co1_1.CalcLen Then
                    dblLen1 = co1_1.CalcLen
                End If
                If dblLen1 > co1_2.CalcLen Then
                    dblLen1 = co1_2.CalcLen
                End If
                If dblLen1 > co2_1.CalcLen Then
                    dblLen1 = co2_1.CalcLen
                End If
                If dblLen1 > co2_2.CalcLen Then
                    dblLen1 = co2_2.CalcLen
                End If
            End If
        End If

        '*******计算梯板的面积***************************
        Dim dblStairHoleArea As Double = 0
        If IsNothing(elem.Category) = False Then
            If elem.Category.Id.IntegerValue = -2000120 Then
                ' The parameter read depends on the category id and is scaled by 304.8, the number
                ' of millimetres in a foot; any other category leaves the value at 0.
                dblStairHoleArea = elem.Parameter(CType(-1007206, BuiltInParameter)).AsDouble * 304.8
            ElseIf elem.Category.Id.IntegerValue = -2000919 Then
                dblStairHoleArea = elem.Parameter(CType(-1151307, BuiltInParameter)).AsDouble * 304.8
            End If
        End If
        Dim lngPailftNum As Integer = 0
        Dim lngPailftNum1 As Integer = 0
        ' With only one board (lngIndex2D_2 still 1), every one-curve loop in the list is counted
        ' and 2 is added. Example: three one-curve loops give 5.
        If lngIndex2D_4 > 1 AndAlso lngIndex2D_2 = 1 Then
            For Each ccs As CurveArray In col2DCurve
                If ccs.Size = 1 Then
                    lngPailftNum = lngPailftNum + 1
                End If
            Next
            lngPailftNum = lngPailftNum + 2
        End If
        ' With two boards, one-curve loops before the second board are counted for the first
        ' board. One-curve loops after it whose length in millimetres matches dblStairLen within
        ' 0.01 are counted for the second, and each count then gets 2 added.
        If lngIndex2D_4 > 1 AndAlso lngIndex2D_2 > 1 Then
            Dim dblStairLen As Double = 0
            ' dblStairLen stays 0 only when no profile follows the second four-edge profile.
            If (lngIndex2D_2 + 1) <= col2DCurve.Count Then
                ' This is the length in millimetres of the first curve in the loop right after the
                ' second board, and later one-curve loops are matched against it.
                dblStairLen = (CType(col2DCurve.Item(lngIndex2D_2 + 1), CurveArray)).Item(0).Length * 304.8
            End If
            For i As Integer = 1 To col2DCurve.Count
                If i < lngIndex2D_2 AndAlso CType(col2DCurve.Item(i), CurveArray).Size = 1 Then
                    lngPailftNum = lngPailftNum + 1
                End If
                If i > lngIndex2D_2 AndAlso CType(col2DCurve.Item(i), CurveArray).Size = 1 _
                    AndAlso Math.Abs(dblStairLen - (CType(col2DCurve.Item(i), CurveArray)).Item(0).Length * 304.8) < 0.01 Then
                    lngPailftNum1 = lngPailftNum1 + 1
                End If
            Next
            lngPailftNum = lngPailftNum + 2
            lngPailftNum1 = lngPailftNum1 + 2
        End If

        '*************************求表面积***********************

        Dim colAreaContourCol As New Collection
        If col2DCurveSort.Count > 0 Then
            ' For each board whose contour block is built, colAreaContourCol receives three
            ' entries: the block, the count times the category parameter, and the area value. The
            ' occlusion step below reads it in strides of three.
            For i As Integer = 1 To col2DCurveSort.Count

                Dim colType1 As New Collection

                Dim AreaTem As Double = 0
                Dim AreaTem1 As Double = 0
                For Each crv As Curve In col2DCurveSort.Item(i)
                    If TypeOf (crv) Is Line Then
                        colType1.Add(CType(crv, Line))
                    ElseIf TypeOf (crv) Is Arc Then
                        colType1.Add(CType(crv, Arc))
                    End If
                Next

                '获得轮廓对象组
                Dim GoupArea As GraphicsBlock = Nothing
                Graphics2D.GetGraphyByObjCol(colType1, GoupArea)
                If IsNothing(GoupArea) = False Then
                    colAreaContourCol.Add(GoupArea)
                End If
                If IsNothing(GoupArea) = False Then
                    '计算轮廓的面积
                    Dim area As Double = 0
                    Dim AreaCtlTem As GraphicsBlock = GoupArea
                    Dim areaTe As Double = 0
                    ' AreaTem1 is passed to CalcArea along with area, and afterwards the smaller
                    ' of the two is kept.
                    If CalcArea(AreaCtlTem, area, AreaTem1, areaTe) Then
                        If area < AreaTem1 Then
                            AreaTem1 = area
                        End If
                    End If
                End If
                ' The first board uses lngPailftNum and the second uses lngPailftNum1. Example: a
                ' count of 5 with a parameter of 150 gives 750.
                If i <= 1 Then
                    AreaTem = lngPailftNum * dblStairHoleArea
                Else
                    AreaTem = lngPailftNum1 * dblStairHoleArea
                End If
                colAreaContourCol.Add(AreaTem)

                colAreaContourCol.Add(AreaTem1)
            Next

        End If

        '******************表面积计算完成******************************

        '*******************求立面积***********************************
        Dim GroupTem2 As GraphicsBlock = Nothing
        ' The vertical outline is a single block built from the triangle group plus the matched
        ' short board edges.
        If col2DAllCurve.Count > 0 Then
            Dim collTem1 As New Collection
            For Each crv As Curve In col2DAllCurve
                If TypeOf (crv) Is Line Then
                    collTem1.Add(CType(crv, Line))
                ElseIf TypeOf (crv) Is Arc Then
                    collTem1.Add(CType(crv, Arc))
                End If
            Next
            Graphics2D.GetGraphyByObjCol(collTem1, GroupTem2)
        End If
        Dim col2NoPaiCurve1 As New Collection
        Dim col2NoPaiCurve3 As New Collection
        Dim coverAreaW As New Collection
        Dim coverAreaW1 As New Collection
        ' Occlusion is worked out only when crossing walls are given; otherwise all four occlusion
        ' collections are returned empty.
        If IsNothing(colCrossWall) = False AndAlso colCrossWall.Count > 0 Then
            ''先处理梯板的遮挡关系
            If colAreaContourCol.Count > 0 Then
                Dim AreaA As Double = 0
                Dim AreaB As Double = 0

                ' AreaA and AreaB are the first-curve lengths, in millimetres, of the loops after
                ' the first and second board; each stays 0 when no such loop exists.
                If col2DCurve.Count > 0 Then
                    If lngIndex2D_4 < col2DCurve.Count Then
                        AreaA = (CType(col2DCurve.Item(lngIndex2D_4 + 1), CurveArray)).Item(0).Length * 304.8
                    End If
                    If lngIndex2D_2 < col2DCurve.Count Then
                        AreaB = (CType(col2DCurve.Item(lngIndex2D_2 + 1), CurveArray)).Item(0).Length * 304.8
                    End If
                End If
                '获得所有轮廓的边线集合
                For i As Integer = 1 To colAreaContourCol.Count Step 3
                    ' Each board contour is split into edge blocks, and each edge is tested
                    ' against every crossing wall that passes IsTWall or IsQWall.
                    Dim co1 As Collection = TransAreaobjToLineObj(CType(colAreaContourCol.Item(i), GraphicsBlock))
                    For Each cct As GraphicsBlock In co1
                        Dim blnIs As Boolean = False
                        For Each elemCutWallTem As Element In colCrossWall
                            If IsTWall(elemCutWallTem) OrElse IsQWall(elemCutWallTem) Then
                                Dim grtem As GraphicsBlock = GetWallGraphy(elemCutWallTem)

                                Dim crvLiN = GetWallMidlineObj(elemCutWallTem)

                                ' An edge counts as covered when it is parallel to the wall's
                                ' midline and lies over the wall's outline. It is added with the
                                ' board's count-based value once for each wall that covers it.
                                If LayerObjectClass.IsParallelObj(crvLiN, cct) = True Then

                                    If OverlayClass.IsLineOverAreaGraphy(cct, grtem) = True Then
                                        coverAreaW.Add(cct)
                                        coverAreaW.Add(colAreaContourCol.Item(i + 1))

                                        blnIs = True
                                    End If
                                End If
                            End If
                        Next
                        If blnIs = False Then
                            ' An edge covered by no wall goes to the uncovered list, unless its
                            ' CalcLen is within 2 of AreaA or AreaB, in which case it goes to
                            ' neither list.
                            If Math.Abs(AreaA - cct.CalcLen) < 2 OrElse Math.Abs(AreaB - cct.CalcLen) < 2 Then
                            Else
                                col2NoPaiCurve1.Add(cct)
                                col2NoPaiCurve1.Add(colAreaContourCol.Item(i + 1))
                            End If
                        End If
                    Next

                Next
            End If

            If IsNothing(GroupTem2) = False Then
                ' For the vertical outline, the parts of each edge that overlap a wall outline, as
                ' returned by GetOverObj1Graphy, go to coverAreaW1. An edge that overlaps no wall
                ' goes to col2NoPaiCurve3 whole.
                Dim co1 As Collection = TransAreaobjToLineObj(GroupTem2)
                If IsNothing(co1) = False AndAlso co1.Count > 0 Then
                    For Each cct As GraphicsBlock In co1
                        Dim blnIs As Boolean = False
                        For Each elemCutWallTem As Element In colCrossWall
                            If IsTWall(elemCutWallTem) OrElse IsQWall(elemCutWallTem) Then
                                Dim grtem As GraphicsBlock = GetWallGraphy(elemCutWallTem)
                                Dim collWall As GraphicsBlock() = Nothing
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, cct, grtem, collWall)
                                If IsNothing(collWall) = False Then
                                    blnIs = True
                                    For Each crv As GraphicsBlock In collWall
                                        coverAreaW1.Add(crv)
                                    Next
                                End If
                            End If
                        Next
                        If blnIs = False Then
                            col2NoPaiCurve3.Add(cct)
                        End If
                    Next
                End If
            End If
        End If
        '***********************************************************************
        resultCol.Add(dblLen)       '长度
        resultCol.Add(dblLen1)
        resultCol.Add(colAreaContourCol)    '表面积部分
        resultCol.Add(GroupTem2)        '竖面部分
        resultCol.Add(coverAreaW)           '表面积被遮挡的墙边
        resultCol.Add(coverAreaW1)          '竖面部分被遮挡的墙身红线
        resultCol.Add(col2NoPaiCurve1)      '表面积未被遮挡
        resultCol.Add(col2NoPaiCurve3)      '竖面部分未被遮挡

        Return resultCol
    End Function
#End Region

#Region "计算楼梯体积"
    ''' <summary>
    ''' 计算楼梯的体积
    ''' </summary>
    Private Function GetStairsVolume(ByVal doc As Document, ByVal elem As Element)
        ' Anything that is not Stairs returns 0; the return type is not declared, so the Double
        ' comes back as Object.
        Dim ss As Double = 0
        If TypeOf (elem) Is Autodesk.Revit.DB.Architecture.Stairs Then
            Dim lstStairRun As List(Of ElementId) = CType(CType(elem, Architecture.Stairs).GetStairsRuns, List(Of ElementId))
            Dim lstStairLanding As List(Of ElementId) = CType(CType(elem, Architecture.Stairs).GetStairsLandings, List(Of ElementId))
            If IsNothing(lstStairRun) = False AndAlso lstStairRun.Count > 0 Then
                Dim sol() As Solid = Nothing
                For Each ie As ElementId In lstStairRun
                    Dim ele As Element = doc.GetElement(ie)
                    ' Solids are read at fine detail level for each run and then each landing, and
                    ' elements without solids add nothing. Volumes in cubic feet are converted to
                    ' cubic metres with 0.3048 cubed; for example, 10 cubic feet adds about 0.283.
                    sol = CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine)
                    If IsNothing(sol) = False Then
                        For Each sols As Solid In sol
                            ss = ss + sols.Volume * 0.3048 * 0.3048 * 0.3048
                        Next
                    End If
                Next
            End If
            If IsNothing(lstStairLanding) = False AndAlso lstStairLanding.Count > 0 Then
                Dim sol() As Solid = Nothing
                For Each ie As ElementId In lstStairLanding
                    sol = CalcGeometry3D.GetSolids(doc.GetElement(ie), False, ViewDetailLevel.Fine)
                    If IsNothing(sol) = False Then
                        For Each sols As Solid In sol
                            ss = ss + sols.Volume * 0.3048 * 0.3048 * 0.3048
                        Next
                    End If
                Next
            End If
        End If
        Return ss
    End Function
#End Region

End Class
