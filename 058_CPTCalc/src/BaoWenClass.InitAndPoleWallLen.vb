' Resets the per-level intersection collections, then measures how much of a wall or girder line
' is covered by crossing walls and columns. Each measuring routine first filters candidates with
' BaseGraphy.IsCross, using the two height values that MemoryProperDataClass reads for the host
' element and for each candidate. It then overlays plan graphics with GraphicsMathLib to get
' overlap lengths. CalcPoleLen calls GetPoleLen per column, and GetPolelength does the same work
' inline for a girder; both grow the caller's poleAreaGraphys array. CalcLCWallLen takes column
' regions as Poleobjs and shortens or drops a crossing wall segment that a column covers. Counted
' element ids go into the QM3DCheckIdClass passed by reference.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical

Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit

Imports System.Math
Imports CptLib
Imports CadLib
Imports GraphicsMathLib
Imports LockClass
Imports ElevationLib

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

#Region "字段"

#End Region

    ''' <summary>
    ''' Gives every intersection field a new empty Collection, so anything gathered in an earlier
    ''' pass is discarded. Call this before the collections are filled again.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colTwall = New Collection()  '结构墙与外墙相交
        colQwall = New Collection()  '柱在本层与结构墙相交
        colWallLB = New Collection() '墙在本层与结构墙相交
        colWall = New Collection()  '墙在本层与内墙相交
        colFloor = New Collection()
        colPole = New Collection()
        colMCD = New Collection()

        colBayWindow = New Collection()
        colGirder = New Collection()
        colLineBaowen = New Collection()
        colQQ = New Collection()
        colCT = New Collection
        colRoom = New Collection '房间的阳台
    End Sub


    '获取楼板洞口处理条件
    Private Function GetlinearDecoHoleCondition() As Double
        ' Starts at 0, so a missing or empty condition returns 0.
        Dim dcondition As Double = 0

        Dim userath As Double = dcondition
        '排除孔洞条件
        If floorParam.calcCondition.Contains("LinearDecoHoleCondition") Then
            ' An empty value leaves the result at 0. A non-numeric value makes CDbl throw.
            If CType(floorParam.calcCondition("LinearDecoHoleCondition"), CalcCondition).value.Length > 0 Then
                If CType(floorParam.calcCondition("LinearDecoHoleCondition"), CalcCondition).value.Length > 0 Then userath = CDbl(CType(floorParam.calcCondition("LinearDecoHoleCondition"), CalcCondition).value)
            End If
        End If

        ' Scales the stored value by 1,000,000; for example, a condition of 0.5 returns 500000.
        userath = userath * 1000 * 1000
        Return userath
    End Function


    ''' <summary>
    ''' Handles only columns that Judgement.IsGZZ rejects and whose height range crosses the
    ''' girder's. For each one, it adds the lengths of the pieces where girderBWLineGraphy overlays
    ''' the column's area graphic. The total is an Integer, so each piece is rounded as it is added.
    ''' A missing or empty colCrossPole returns 0.
    ''' </summary>
    Private Function GetPolelength(ByVal colCrossPole As Collection, ByVal girderBW As Element, ByVal girderBWLineGraphy As GraphicsBlock, ByRef poleAreaGraphys() As GraphicsBlock, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
        ' 柱的线脚|Pline宽度
        Dim polelength As Integer = 0
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return 0
        End If
        ' 柱宽
        Dim c0, d0 As Integer
        c0 = 0
        d0 = 0


        ' The girder's two height values end up passed to IsCross as (c0, d0), and each column's
        ' as (c3, d3), through the swaps below. resultV is not used afterwards.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, girderBW, c0, d0)

        Dim c As Integer = d0
        Dim d As Integer = c0


        Dim Judgement1 As New Judgement
        For Each pole As Element In colCrossPole

            If Not Judgement1.IsGZZ(m_doc, pole) Then         '在候选柱中，没有构造柱
                '放到 候选柱中，只考虑十字交叉的柱子，如果柱子在墙内，取消。因为内墙在POLE中已经扣除
                Dim c3, d3 As Integer

                c3 = 0
                d3 = 0


                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, c3, d3)


                Dim c1 As Integer = d3
                Dim d1 As Integer = c3

                Dim resultV As Integer = 0
                If BaseGraphy.IsCross(d, c, d1, c1, resultV) = True Then
                    Dim girderpoleBWLineGraphy As GraphicsBlock = Nothing
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, girderpoleBWLineGraphy)

                    If girderpoleBWLineGraphy IsNot Nothing Then
                        Dim LineAreas() As GraphicsBlock = Nothing
                        ' LineAreas receives the parts of the girder line lying inside the column
                        ' area. When it is Nothing, the column is neither counted nor recorded nor
                        ' appended.
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderBWLineGraphy, girderpoleBWLineGraphy, LineAreas)
                        If LineAreas IsNot Nothing Then
                            For Each ele As GraphicsBlock In LineAreas
                                polelength += ele.CalcLen()
                            Next
                            '记录程序是那个单元产生的
                            If QM3DCheckIdClass.colPole.Contains(pole.Id.IntegerValue.ToString) = False Then
                                QM3DCheckIdClass.colPole.Add(pole.Id.IntegerValue, pole.Id.IntegerValue.ToString)
                            End If

                            ' The ByRef array grows by one slot per counted column, and ReDim
                            ' Preserve keeps the entries the caller already had.
                            If poleAreaGraphys Is Nothing Then
                                ReDim poleAreaGraphys(0)
                            Else
                                ReDim Preserve poleAreaGraphys(poleAreaGraphys.Length)
                            End If

                            poleAreaGraphys(poleAreaGraphys.Length - 1) = girderpoleBWLineGraphy
                        End If
                    End If
                End If

            End If

        Next
        Return polelength
    End Function


    ''' <summary>
    ''' 得到柱的扣减 区域，在区域内的墙不予以扣减
    ''' </summary>
    ''' <param name="poleElem"></param>
    ''' <param name="Obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPoleLen(ByVal poleElem As Element, ByVal Obj As GraphicsBlock, ByRef poleAreaGraphys() As GraphicsBlock) As Integer
        ' Returns the length of Obj lying inside the column's area graphic, with each piece
        ' rounded by CInt before summing. A column with no area graphic, a non-positive area or no
        ' overlay result returns Nothing, which the Integer return turns into 0.
        Dim polegraphy As GraphicsBlock = Nothing
        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, poleElem, polegraphy)
        If polegraphy Is Nothing OrElse polegraphy.CalcArea <= 0 Then Return Nothing

        Dim LineAreas() As GraphicsBlock = Nothing
        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Obj, polegraphy, LineAreas)

        If LineAreas Is Nothing Then Return Nothing

        Dim LineAreaLen As Integer = 0
        For i As Integer = 0 To LineAreas.Length - 1
            LineAreaLen += CInt(LineAreas(i).CalcLen)
        Next

        ' Only a column that actually covers part of Obj has its area appended, so poleAreaGraphys
        ' lists just the deducting columns.
        If LineAreaLen > 0 Then
            '储存区域信息
            If poleAreaGraphys Is Nothing Then
                ReDim poleAreaGraphys(0)
            Else
                ReDim Preserve poleAreaGraphys(poleAreaGraphys.Length)
            End If

            poleAreaGraphys(poleAreaGraphys.Length - 1) = polegraphy
        End If

        Return LineAreaLen
    End Function

    ''' <summary>
    ''' 计算墙相交的面积
    ''' </summary>
    ''' <param name="colCrossTwall">外墙可能相交的墙结构</param>
    ''' <param name="gElem">外墙构件</param>
    ''' <param name="TWallLen"></param>
    ''' <remarks></remarks>
    Public Sub CalcLCWallLen(ByVal colCrossTwall As Collection, ByVal gElem As Element, ByRef TWallLen As Integer, ByRef TwallLenWithoutPole As Double, ByVal Poleobjs() As GraphicsBlock, ByVal curWall As Element, ByRef QM3DCheckIdClass As QM3DCheckIdClass)
        ' Both ByRef results are zeroed first, so every early exit still leaves them defined.
        TWallLen = 0
        Dim colCrossTwallExtenAreas As Collection
        TwallLenWithoutPole = 0
        colCrossTwallExtenAreas = New Collection()
        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 Then
            Return
        End If
        '墙体的宽度
        Dim c0, d0 As Integer
        c0 = 0
        d0 = 0
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, gElem, d0, c0)
        Dim c As Integer = d0
        Dim d As Integer = c0

        ' The type of wallObj (PolyLineBlock or ArcBlock) decides between straight and arc
        ' handling below.
        Dim wallObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, gElem)
        Dim outerwalllayerHeight As Double = 0
        ' outerwalllayerHeight feeds the IsAnGirder test that skips parallel walls.
        MemoryProperDataClass.GetGriderHeight(m_doc, gElem, 0, outerwalllayerHeight, m_app)

        If colCrossTwall Is Nothing OrElse colCrossTwall.Count <= 0 Then Exit Sub
        For Each wall As Element In colCrossTwall
            ' The wall currently being processed is excluded by id, so it is never measured
            ' against itself.
            If curWall IsNot Nothing AndAlso wall.Id.IntegerValue = curWall.Id.IntegerValue Then Continue For

            Dim c3, d3 As Integer

            c3 = 0
            d3 = 0
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, wall, c3, d3)

            Dim c1 As Integer = d3
            Dim d1 As Integer = c3


            Dim resultV As Integer = 0
            If BaseGraphy.IsCross(d, c, d1, c1, resultV) = True Then
                '外墙与内墙图形面
                Dim wall1Margie As GraphicsBlock = Nothing
                wall1Margie = BaseGraphy.GetWallMidlineObj(wall)


                ' A crossing wall is skipped without being counted when two things hold. First,
                ' its midline is parallel to a straight host, judged from the first two vertices
                ' of each. Second, IsAnGirder accepts it given its thickness and the layer height.
                If TypeOf (wallObj) Is PolyLineBlock Then '矩形的外墙
                    If TypeOf (wall1Margie) Is PolyLineBlock AndAlso GraphicsMathLib.ComponentMath.IsParallel(CType(wallObj, PolyLineBlock).ps(0), CType(wallObj, PolyLineBlock).ps(1), CType(wall1Margie, PolyLineBlock).ps(0), CType(wall1Margie, PolyLineBlock).ps(1)) Then
                        If BaseGraphy.IsAnGirder(wall1Margie, MemoryProperDataClass.GetWallPlyByType(m_doc, wall), wallObj, outerwalllayerHeight) Then Continue For
                    End If
                Else '弧形的墙
                    ' Same skip for an arc host, using arc parallelism instead of the first two
                    ' vertices.
                    If TypeOf (wall1Margie) Is ArcBlock AndAlso GraphicsMathLib.ComponentMath.IsArcParallel(CType(wallObj, ArcBlock), CType(wall1Margie, ArcBlock)) Then
                        If BaseGraphy.IsAnGirder(wall1Margie, MemoryProperDataClass.GetWallPlyByType(m_doc, wall), wallObj, outerwalllayerHeight) Then Continue For
                    End If
                End If

                Dim wallGraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(wall)

                If wallGraphy IsNot Nothing Then
                    ' The collection is cleared for each wall before LineArea stores values into
                    ' it. Items 1 to 4 of this 1-based Collection are then read as x1, y1, x2, y2
                    ' of the overlap.
                    colCrossTwallExtenAreas.Clear()
                    Dim lineArea As Integer = GraphicsMathLib.ComponentMath.LineArea(wallObj, wallGraphy, colCrossTwallExtenAreas)
                    ' Requires a positive overlap and at least four stored values before items 1
                    ' to 4 are read.
                    If lineArea > 0 AndAlso colCrossTwallExtenAreas.Count >= 4 Then
                        Dim newwallmiddleline As GraphicsBlock = Nothing

                        If TypeOf (wallObj) Is PolyLineBlock Then
                            newwallmiddleline = GraphicsMathLib.LayerObjectClass.ConstructGraphy(New PointDouble(CType(colCrossTwallExtenAreas(1), Double), CType(colCrossTwallExtenAreas(2), Double)), New PointDouble(CType(colCrossTwallExtenAreas(3), Double), CType(colCrossTwallExtenAreas(4), Double)))
                        ElseIf TypeOf (wallObj) Is ArcBlock Then
                            Dim radus As Double = 0
                            Dim P1 As PointDouble = Nothing
                            Dim d11 As Double = 0
                            Dim d12 As Double = 0
                            ' For an arc host, the overlap is rebuilt as an arc using the host's
                            ' centre and radius taken from its bounding rectangle, spanning the
                            ' angles of the two end points. Those points are rounded to Integer
                            ' here, unlike in the straight case.
                            P1 = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(wallObj.DblMbr)
                            radus = GraphicsMathLib.ComponentMath.GetRadiusByMbr(wallObj.DblMbr)

                            GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(New PointDouble(CType(colCrossTwallExtenAreas(1), Integer), CType(colCrossTwallExtenAreas(2), Integer)), New PointDouble(CType(colCrossTwallExtenAreas(3), Integer), CType(colCrossTwallExtenAreas(4), Integer)), wallObj, d11, d12)
                            newwallmiddleline = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(P1, radus, d11, d12)
                        End If
                        Dim polecount As Integer = 0
                        ' TwallLenWithoutPole collects the full overlap length of every wall
                        ' reaching this point, rounded to Integer. This happens before any column
                        ' deduction and before the later at-least-1 check.
                        TwallLenWithoutPole = CType(TwallLenWithoutPole + CType(GraphicsMathLib.ComponentMath.CalcDistance(colCrossTwallExtenAreas(1), colCrossTwallExtenAreas(2), colCrossTwallExtenAreas(3), colCrossTwallExtenAreas(4)), Integer), Double)

                        If Poleobjs IsNot Nothing Then
                            ' Only the first column that either fully contains the overlap or
                            ' overlaps it is used. Exit For leaves polecount below
                            ' Poleobjs.Length, which sends control on to the next wall.
                            For polecount = 0 To Poleobjs.Length - 1
                                Dim tempMbrobj As GraphicsBlock = Nothing
                                GetExtenGraphy(Poleobjs(polecount), 10, tempMbrobj)

                                ' A wall segment fully inside the tempMbrobj built by
                                ' GetExtenGraphy with 10 adds nothing to TWallLen.
                                If GraphicsMathLib.LayerObjectClass.IsFullContain(tempMbrobj, newwallmiddleline) Then
                                    Exit For
                                End If
                                Dim resultarea As New Collection
                                If GraphicsMathLib.ComponentMath.LineArea(newwallmiddleline, Poleobjs(polecount), resultarea) > 0 Then
                                    ' Partial cover adds the overlap length minus the part inside
                                    ' the column, both rounded to Integer; for example, 2400 - 400
                                    ' = 2000. The wall's id is not recorded in colWall on this
                                    ' path.
                                    TWallLen += CType(CType(GraphicsMathLib.ComponentMath.CalcDistance(colCrossTwallExtenAreas(1), colCrossTwallExtenAreas(2), colCrossTwallExtenAreas(3), colCrossTwallExtenAreas(4)), Integer) - _
                                                    CType(GraphicsMathLib.ComponentMath.CalcDistance(resultarea(1), resultarea(2), _
                                        resultarea(3), resultarea(4)), Integer), Integer)
                                    Exit For
                                End If
                            Next
                            ' When no column matched, the finished For loop leaves polecount equal
                            ' to Poleobjs.Length, so the full length is added below. An empty
                            ' array leaves polecount at 0 and also falls through.
                            If polecount < Poleobjs.Length Then
                                Continue For
                            End If
                        End If
                        Dim mydistance As Double = CType(GraphicsMathLib.ComponentMath.CalcDistance(colCrossTwallExtenAreas(1), colCrossTwallExtenAreas(2), colCrossTwallExtenAreas(3), colCrossTwallExtenAreas(4)), Integer)
                        ' Lengths below 1 after rounding are ignored. Only walls counted here have
                        ' their id recorded.
                        If mydistance >= 1 Then
                            TWallLen = CType(TWallLen + mydistance, Integer)
                            If QM3DCheckIdClass.colWall.Contains(wall.Id.IntegerValue.ToString) = False Then
                                QM3DCheckIdClass.colWall.Add(wall.Id.IntegerValue, wall.Id.IntegerValue.ToString)
                            End If
                        End If

                    End If

                End If
                '可以相交
            End If

        Next wall

    End Sub

    ''' <summary>
    ''' 获取 线形构建 的中线
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetGroupItems(ByVal doc As Document, ByVal elem As Element) As Curve
        ' Returns the curve of the first DetailLine or DetailArc member, in GetMemberIds order. A
        ' non-group element, or a group without such members, gives Nothing.
        If TypeOf elem Is Group Then
            Dim gp As Group = elem
            Dim ids As List(Of ElementId) = gp.GetMemberIds
            For Each id As ElementId In ids
                If TypeOf doc.GetElement(id) Is DetailLine OrElse TypeOf doc.GetElement(id) Is DetailArc Then
                    Return CType(doc.GetElement(id).Location, LocationCurve).Curve
                End If
            Next
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' 墙扣除管线以外的部分
    ''' 得到可能与墙相交的柱长度
    ''' </summary>
    ''' <param name="colCrossPole">可能与墙相交的所有柱</param>
    ''' <param name="wall">所判断的墙</param>
    ''' <param name="obj">墙的编制 管线 区域</param>
    ''' <param name="IsNotContainGZZ">墙中不含构制柱 柱的遮挡后，墙内的宽度值</param>
    ''' <param name="poleAreaGraphys">扣减柱，计算面积扣减柱内面积的 （包括全构造柱+其他柱，构造柱+其他柱时为构造柱的区域）</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcPoleLen(ByVal colCrossPole As Collection, ByVal wall As Element, ByVal obj As GraphicsBlock, ByVal IsNotContainGZZ As Boolean, ByRef poleAreaGraphys() As GraphicsBlock) As Double
        ' Returns Nothing, which is 0 as a Double, when there is no wall graphic or no candidate
        ' column.
        If obj Is Nothing Then Return Nothing

        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return Nothing
        End If

        ' 柱宽
        Dim c0, d0 As Integer
        Dim PoleLen As Integer = 0

        d0 = 0
        c0 = 0
        ' The wall's height values come from its own Document while the columns use m_doc. Both
        ' pairs reach IsCross in the order their getters return them.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, d0, c0)

        Dim c As Integer = c0
        Dim d As Integer = d0

        ' With IsNotContainGZZ set, columns that Judgement.IsGZZ accepts are left out. Otherwise
        ' every column whose height range crosses the wall's is measured.
        If IsNotContainGZZ Then
            Dim Judgement1 As New Judgement
            For Each pole As Element In colCrossPole
                If Not Judgement1.IsGZZ(m_doc, pole) Then
                    Dim c3, d3 As Integer
                    d3 = 0
                    c3 = 0
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, d3, c3)


                    Dim c1 As Integer = c3
                    Dim d1 As Integer = d3

                    Dim resultV As Integer = 0
                    If BaseGraphy.IsCross(d, c, d1, c1, resultV) = True Then
                        ' GetPoleLen both returns the covered length of obj and appends the
                        ' column's area to poleAreaGraphys, so the array grows with each deducting
                        ' column.
                        PoleLen += GetPoleLen(pole, obj, poleAreaGraphys)
                    End If

                End If
            Next
        Else
            For Each pole As Element In colCrossPole
                Dim c3, d3 As Integer

                d3 = 0
                c3 = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, c3, d3)


                Dim c1 As Integer = d3
                Dim d1 As Integer = c3

                Dim resultV As Integer = 0
                If BaseGraphy.IsCross(d, c, d1, c1, resultV) = True Then
                    PoleLen += GetPoleLen(pole, obj, poleAreaGraphys)
                End If
            Next
        End If

        Return PoleLen
    End Function
End Class
