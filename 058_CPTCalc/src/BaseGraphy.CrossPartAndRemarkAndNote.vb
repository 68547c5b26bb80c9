' Works out how 2D line and arc graphics blocks overlap, reads comment and model parameters from
' Revit elements, filters count items, and adds up formwork and brushing lengths along a girder
' side face. GetNotOverPart gets each overlap between a source block and a set of mask blocks from
' LayerObjectClass.GetCrossPartObj and projects the overlap ends onto the source. It then cuts the
' source at those points and keeps only the pieces that no mask covers. GetCrossPartObj and
' GetCrossPartLen share one case analysis: the first returns the overlapping piece as a new block,
' the second returns its length rounded to an integer. GetGirderMouldLengthCurve walks an ordered
' chain of face edges, converts Revit's internal feet to millimetres, and adds the results onto
' totals supplied by the caller.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports GraphicsMathLib
Imports RevitLib

Partial Public Class BaseGraphy

    ''' <summary>
    ''' 掩码图形对象
    ''' </summary>
    ''' <param name="srcObj">原始对象</param>
    ''' <param name="objs">掩码轮廓集合</param>
    ''' <param name="reObjs">返回的对象集合</param>
    Public Shared Sub GetNotOverPart(ByVal srcObj As GraphicsBlock, ByVal objs() As GraphicsBlock, _
                                     ByRef reObjs() As GraphicsBlock)

        ' With no masks the source comes back whole; this path and the no-overlap path below
        ' replace reObjs, while the piece-building loops append to it.
        If objs Is Nothing Then
            ReDim reObjs(0 To 0)
            reObjs(0) = srcObj
            Exit Sub
        End If

        ' Holds a start and end point for each overlap found, so its length stays even and
        ' consecutive pairs later mark cut points.
        Dim mappingPts() As PointDouble = Nothing
        Dim origStart As PointDouble = New PointDouble
        Dim origEnd As PointDouble = New PointDouble
        srcObj.GetBegEndPoint(origStart, origEnd)

        For i As Integer = 0 To objs.Length - 1
            ' Each overlap's ends are dropped perpendicularly onto the source's start-end line, so
            ' every cut point lies on the source even when a mask sits slightly off it.
            Dim obj As GraphicsBlock = LayerObjectClass.GetCrossPartObj(srcObj, objs(i))
            If obj IsNot Nothing Then
                If mappingPts Is Nothing Then
                    ReDim mappingPts(0 To 1)
                Else
                    ReDim Preserve mappingPts(0 To mappingPts.Length + 1)
                End If

                Dim start1 As PointDouble = New PointDouble
                Dim end1 As PointDouble = New PointDouble
                obj.GetBegEndPoint(start1, end1)
                mappingPts(mappingPts.Length - 2) = ComponentMath.NormalLineInterSect(start1, origStart, origEnd)
                mappingPts(mappingPts.Length - 1) = ComponentMath.NormalLineInterSect(end1, origStart, origEnd)
            End If
        Next

        ' Without any overlap the source is returned unchanged; otherwise its own ends are added
        ' so the cuts span the whole source. Example: source (0,0)-(100,0) with one mask over x
        ' 30..60 gives points 30, 60, 0, 100, which become pieces 0-30, 30-60 and 60-100.
        If mappingPts Is Nothing Then
            ReDim reObjs(0 To 0)
            reObjs(0) = srcObj
            Exit Sub
        Else
            ReDim Preserve mappingPts(0 To mappingPts.Length + 1)
            mappingPts(mappingPts.Length - 2) = origStart
            mappingPts(mappingPts.Length - 1) = origEnd
        End If


        If TypeOf (srcObj) Is PolyLineBlock Then
            ' The pair walk below relies on this call arranging mappingPts in order along srcObj;
            ' zero-length pairs from repeated points are skipped.
            ComponentMath.OrderLineArc(mappingPts, srcObj)

            For j As Integer = 0 To mappingPts.Length - 2
                If Not ComponentMath.IsSamePoint(mappingPts(j), mappingPts(j + 1)) Then
                    ' i is declared outside the loop so its value survives it; it reaches
                    ' objs.Length only when no Exit For ran, meaning no mask lies on the piece.
                    Dim i As Integer = 0
                    For i = 0 To objs.Length - 1
                        Dim start1 As PointDouble = New PointDouble
                        Dim end1 As PointDouble = New PointDouble
                        objs(i).GetBegEndPoint(start1, end1)

                        If ComponentMath.IsLineOnLine(mappingPts(j), mappingPts(j + 1), start1, end1) Then
                            Exit For
                        End If
                    Next

                    If i >= objs.Length Then
                        ' Pieces are appended to whatever reObjs held on entry, so a caller
                        ' wanting only this source's pieces passes Nothing.
                        If reObjs Is Nothing Then
                            ReDim reObjs(0 To 0)
                        Else
                            ReDim Preserve reObjs(0 To reObjs.Length)
                        End If
                        reObjs(reObjs.Length - 1) = LayerObjectClass.ConstructGraphy(mappingPts(j), mappingPts(j + 1))
                    End If
                End If
            Next
        Else
            ' Every source that is not a PolyLineBlock is cast to ArcBlock here, so other block
            ' types throw.
            OverlayClass.OrderArc(mappingPts, CType(srcObj, ArcBlock))

            Dim startAng, endAng As Double
            startAng = 0.0 : endAng = 0.0
            ' Centre and radius come from the source's bounding rectangle, and they are used for
            ' every piece and for every mask test.
            Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(srcObj.DblMbr)
            Dim rad As Double = ComponentMath.GetRadiusByMbr(srcObj.DblMbr)
            For j As Integer = 0 To mappingPts.Length - 2
                If Not ComponentMath.IsSamePoint(mappingPts(j), mappingPts(j + 1)) Then
                    LayerObjectClass.GetBegEndPtAngle(mappingPts(j), mappingPts(j + 1), srcObj, startAng, endAng)

                    Dim isFind As Boolean = False
                    For i As Integer = 0 To objs.Length - 1
                        ' Mask angles go through the same 360-minus flip as in GetCrossPartObj,
                        ' e.g. StartAng 30 and EndAng 90 become 270..330; each mask must be an
                        ' ArcBlock for the cast.
                        Dim startAng1 As Double = 360.0 - CType(objs(i), ArcBlock).EndAng
                        Dim endAng1 As Double = 360.0 - CType(objs(i), ArcBlock).StartAng
                        If ComponentMath.IsArcOnArc(center, rad, startAng, endAng, center, rad, startAng1, endAng1) Then
                            isFind = True
                            Exit For
                        End If
                    Next

                    If Not isFind Then
                        If reObjs Is Nothing Then
                            ReDim reObjs(0 To 0)
                        Else
                            ReDim Preserve reObjs(0 To reObjs.Length)
                        End If
                        ' An uncovered sub-arc is rebuilt on the source's centre and radius from
                        ' the angles that GetBegEndPtAngle returned.
                        reObjs(reObjs.Length - 1) = LayerObjectClass.ConstructGraphy1(center, rad, startAng, endAng)
                    End If
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' 返回重叠的部分的图形
    ''' </summary>
    ''' <param name="obj1">第一个图形对象</param>
    ''' <param name="obj2">第二个图形对象</param>
    ''' <returns>重叠的部分的图形</returns>
    Public Function GetCrossPartObj(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As GraphicsBlock
        ' A missing block on either side means no overlap.
        If obj1 Is Nothing Or obj2 Is Nothing Then
            Return Nothing
        End If

        ' Only vertices ps(0) and ps(1) of each polyline are read, so each one is treated as a
        ' single straight segment.
        If TypeOf (obj1) Is PolyLineBlock Then
            If TypeOf (obj2) Is PolyLineBlock Then
                Dim srcStart As PointDouble = CType(obj1, PolyLineBlock).ps(0)
                Dim srcEnd As PointDouble = CType(obj1, PolyLineBlock).ps(1)
                ' obj2's ends are projected onto obj1's line, so the test below compares two
                ' intervals on one line.
                Dim ptSt As PointDouble = ComponentMath.NormalLineInterSect(CType(obj2, PolyLineBlock).ps(0), srcStart, srcEnd)
                Dim ptEnd As PointDouble = ComponentMath.NormalLineInterSect(CType(obj2, PolyLineBlock).ps(1), srcStart, srcEnd)

                If Not ComponentMath.IsParallel(srcStart, srcEnd, ptSt, ptEnd) Then Return Nothing
                ' The branches read IsBreakLine(a, b, p) as "p falls on segment a-b"; each
                ' combination of which projected ends lie on the source picks the two endpoints
                ' that bound the shared interval.
                If ComponentMath.IsBreakLine(srcStart, srcEnd, ptSt) Or ComponentMath.IsBreakLine(srcStart, srcEnd, ptEnd) Then
                    If ComponentMath.IsBreakLine(srcStart, srcEnd, ptSt) AndAlso ComponentMath.IsBreakLine(srcStart, srcEnd, ptEnd) Then
                        ' CInt rounds to the nearest integer, so an overlap shorter than half a
                        ' drawing unit counts as none.
                        If CInt(ComponentMath.CalcDistance(ptSt, ptEnd)) = 0 Then Return Nothing
                        Return LayerObjectClass.ConstructGraphy(ptSt, ptEnd)
                    ElseIf ComponentMath.IsBreakLine(srcStart, srcEnd, ptSt) Then
                        If ComponentMath.IsBreakLine(ptSt, ptEnd, srcStart) AndAlso ComponentMath.IsBreakLine(ptSt, ptEnd, srcEnd) Then
                            If CInt(ComponentMath.CalcDistance(srcStart, srcEnd)) = 0 Then Return Nothing
                            Return LayerObjectClass.ConstructGraphy(srcStart, srcEnd)
                        ElseIf ComponentMath.IsBreakLine(ptSt, ptEnd, srcStart) Then
                            If CInt(ComponentMath.CalcDistance(srcStart, ptSt)) = 0 Then Return Nothing
                            Return LayerObjectClass.ConstructGraphy(srcStart, ptSt)
                        Else
                            If CInt(ComponentMath.CalcDistance(srcEnd, ptSt)) = 0 Then Return Nothing
                            Return LayerObjectClass.ConstructGraphy(srcEnd, ptSt)
                        End If
                    Else
                        If ComponentMath.IsBreakLine(ptSt, ptEnd, srcStart) AndAlso ComponentMath.IsBreakLine(ptSt, ptEnd, srcEnd) Then
                            If CInt(ComponentMath.CalcDistance(srcStart, srcEnd)) = 0 Then Return Nothing
                            Return LayerObjectClass.ConstructGraphy(srcStart, srcEnd)
                        ElseIf ComponentMath.IsBreakLine(ptSt, ptEnd, srcStart) Then
                            If CInt(ComponentMath.CalcDistance(srcStart, ptEnd)) = 0 Then Return Nothing
                            Return LayerObjectClass.ConstructGraphy(srcStart, ptEnd)
                        Else
                            If CInt(ComponentMath.CalcDistance(srcEnd, ptEnd)) = 0 Then Return Nothing
                            Return LayerObjectClass.ConstructGraphy(srcEnd, ptEnd)
                        End If
                    End If
                Else
                    ' When neither projected end is on the source, the only overlap left is the
                    ' source lying wholly inside obj2's projection.
                    If ComponentMath.IsBreakLine(ptSt, ptEnd, srcStart) AndAlso ComponentMath.IsBreakLine(ptSt, ptEnd, srcEnd) Then
                        If CInt(ComponentMath.CalcDistance(srcStart, srcEnd)) = 0 Then Return Nothing
                        Return LayerObjectClass.ConstructGraphy(srcStart, srcEnd)
                    Else
                        Return Nothing
                    End If
                End If
            Else
                Return Nothing
            End If
        ElseIf TypeOf (obj1) Is ArcBlock Then
            If TypeOf (obj2) Is ArcBlock Then
                Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                Dim rad As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                Dim rad1 As Double = ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                Dim center1 As PointDouble = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                ' Radii are compared within 5 drawing units and the centers must coincide; obj1's
                ' center is then used for both arcs.
                If Math.Abs(rad - rad1) > 5 Then Return Nothing
                If Not ComponentMath.IsSamePoint(center, center1) Then Return Nothing

                ' The stored angles are flipped as 360 minus the opposite end, which also swaps
                ' start and end.
                Dim startAng As Double = 360.0 - CType(obj1, ArcBlock).EndAng
                Dim endAng As Double = 360.0 - CType(obj1, ArcBlock).StartAng
                Dim startAng1 As Double = 360.0 - CType(obj2, ArcBlock).EndAng
                Dim endAng1 As Double = 360.0 - CType(obj2, ArcBlock).StartAng
                ' All four end points are placed on obj1's circle with obj1's radius, which the
                ' 5-unit radius check above permits.
                Dim st As PointDouble = ComponentMath.GetExtendPt(center, startAng, rad)
                Dim ed As PointDouble = ComponentMath.GetExtendPt(center, endAng, rad)
                Dim st1 As PointDouble = ComponentMath.GetExtendPt(center, startAng1, rad)
                Dim ed1 As PointDouble = ComponentMath.GetExtendPt(center, endAng1, rad)
                ' ang is obj1's sweep measured from its start point st; ang1 and ang2 place obj2's
                ' start and end from that same point.
                Dim ang As Double = ComponentMath.GetTowLinesAngle(st, ed, center)
                Dim ang1 As Double = ComponentMath.GetTowLinesAngle(st, st1, center)
                Dim ang2 As Double = ComponentMath.GetTowLinesAngle(st, ed1, center)

                ' IsArcContainArc holds as soon as an end or the midpoint of one arc lies inside the
                ' other, so this returns Nothing only for arcs that do not overlap.
                If Not ComponentMath.IsArcContainArc(center, rad1, startAng1, endAng1, center, rad, startAng, endAng) _
                    AndAlso Not ComponentMath.IsArcContainArc(center, rad, startAng, endAng, center, rad1, startAng1, endAng1) Then Return Nothing

                ' Both obj2 ends inside obj1's sweep with its start before its end returns obj2
                ' itself; with that order reversed, the result is Nothing.
                If ang >= ang1 AndAlso ang >= ang2 Then
                    If ang1 < ang2 Then
                        Return obj2
                    Else
                        Return Nothing
                    End If
                ElseIf ang >= ang1 Then
                    Return LayerObjectClass.ConstructGraphy(center, rad, startAng1, endAng)       '修改：天正定义的角度可以大于360度，所以要砍掉超出的部分，找到逆时针方向的交点
                ElseIf ang >= ang2 Then
                    Return LayerObjectClass.ConstructGraphy(center, rad, startAng, endAng1)       '修改：天正定义的角度可以大于360度，所以要砍掉超出的部分，找到逆时针方向的交点
                Else
                    ' With neither end of obj2 inside obj1, obj1 is returned whole when obj2's
                    ' start lies further from st than its end; otherwise the result is Nothing.
                    If ang1 > ang2 Then
                        Return obj1
                    Else
                        Return Nothing
                    End If
                End If
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' 返回重叠的部分的长度
    ''' </summary>
    ''' <param name="obj1">第一个图形对象</param>
    ''' <param name="obj2">第二个图形对象</param>
    ''' <returns>重叠的部分的长度</returns>
    Public Shared Function GetCrossPartLen(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Integer
        ' Uses the same case analysis as GetCrossPartObj but returns the overlap length rounded by
        ' CInt, with 0 meaning no overlap.
        If obj1 Is Nothing Or obj2 Is Nothing Then
            Return 0
        End If

        If TypeOf (obj1) Is PolyLineBlock Then
            If TypeOf (obj2) Is PolyLineBlock Then
                Dim srcStart As PointDouble = CType(obj1, PolyLineBlock).ps(0)
                Dim srcEnd As PointDouble = CType(obj1, PolyLineBlock).ps(1)
                Dim ptSt As PointDouble = ComponentMath.NormalLineInterSect(CType(obj2, PolyLineBlock).ps(0), srcStart, srcEnd)
                Dim ptEnd As PointDouble = ComponentMath.NormalLineInterSect(CType(obj2, PolyLineBlock).ps(1), srcStart, srcEnd)

                If Not ComponentMath.IsParallel(srcStart, srcEnd, ptSt, ptEnd) Then Return 0
                If ComponentMath.IsBreakLine(srcStart, srcEnd, ptSt) Or ComponentMath.IsBreakLine(srcStart, srcEnd, ptEnd) Then
                    If ComponentMath.IsBreakLine(srcStart, srcEnd, ptSt) AndAlso ComponentMath.IsBreakLine(srcStart, srcEnd, ptEnd) Then
                        ' Short overlaps are not filtered here; a length under half a unit simply
                        ' rounds to 0.
                        Return CInt(ComponentMath.CalcDistance(ptSt, ptEnd))
                    ElseIf ComponentMath.IsBreakLine(srcStart, srcEnd, ptSt) Then
                        If ComponentMath.IsBreakLine(ptSt, ptEnd, srcStart) AndAlso ComponentMath.IsBreakLine(ptSt, ptEnd, srcEnd) Then
                            Return CInt(ComponentMath.CalcDistance(srcStart, srcEnd))      'obj1
                        ElseIf ComponentMath.IsBreakLine(ptSt, ptEnd, srcStart) Then
                            Return CInt(ComponentMath.CalcDistance(srcStart, ptSt))
                        Else
                            Return CInt(ComponentMath.CalcDistance(srcEnd, ptSt))
                        End If
                    Else
                        If ComponentMath.IsBreakLine(ptSt, ptEnd, srcStart) AndAlso ComponentMath.IsBreakLine(ptSt, ptEnd, srcEnd) Then
                            Return CInt(ComponentMath.CalcDistance(srcStart, srcEnd))      'obj1
                        ElseIf ComponentMath.IsBreakLine(ptSt, ptEnd, srcStart) Then
                            Return CInt(ComponentMath.CalcDistance(srcStart, ptEnd))
                        Else
                            Return CInt(ComponentMath.CalcDistance(srcEnd, ptEnd))
                        End If
                    End If
                Else
                    If ComponentMath.IsBreakLine(ptSt, ptEnd, srcStart) AndAlso ComponentMath.IsBreakLine(ptSt, ptEnd, srcEnd) Then
                        Return CInt(ComponentMath.CalcDistance(srcStart, srcEnd))
                    Else
                        Return 0
                    End If
                End If
            Else
                Return 0
            End If
        ElseIf TypeOf (obj1) Is ArcBlock Then
            If TypeOf (obj2) Is ArcBlock Then
                ' No radius, centre or containment test comes first here, so the result rests on
                ' the angle comparison alone, measured on obj1's circle.
                Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                Dim rad As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                Dim center1 As PointDouble = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                Dim rad1 As Double = ComponentMath.GetRadiusByMbr(obj2.DblMbr)

                Dim startAng As Double = 360.0 - CType(obj1, ArcBlock).EndAng
                Dim endAng As Double = 360.0 - CType(obj1, ArcBlock).StartAng
                Dim startAng1 As Double = 360.0 - CType(obj2, ArcBlock).EndAng
                Dim endAng1 As Double = 360.0 - CType(obj2, ArcBlock).StartAng
                Dim st As PointDouble = ComponentMath.GetExtendPt(center, startAng, rad)
                Dim ed As PointDouble = ComponentMath.GetExtendPt(center, endAng, rad)
                Dim st1 As PointDouble = ComponentMath.GetExtendPt(center, startAng1, rad)
                Dim ed1 As PointDouble = ComponentMath.GetExtendPt(center, endAng1, rad)
                Dim ang As Double = ComponentMath.GetTowLinesAngle(st, ed, center)
                Dim ang1 As Double = ComponentMath.GetTowLinesAngle(st, st1, center)
                Dim ang2 As Double = ComponentMath.GetTowLinesAngle(st, ed1, center)

                If ang >= ang1 AndAlso ang >= ang2 Then
                    If ang1 < ang2 Then
                        ' obj2 lies fully inside obj1, so its own length is the overlap.
                        Return CInt(obj2.CalcLen)
                    Else
                        Return 0
                    End If
                ElseIf ang >= ang1 Then
                    ' Arc length is the angle span as a fraction of 360 times 2πr; e.g. a 45° span
                    ' with rad 1000 gives 785.4, returned as 785.
                    Return CInt(((endAng - startAng1) * rad / 360.0) * Math.PI * 2)
                ElseIf ang >= ang2 Then
                    Return CInt(((endAng1 - startAng) * rad / 360.0) * Math.PI * 2)
                Else
                    If ang1 > ang2 Then
                        Return CInt(obj1.CalcLen)
                    Else
                        Return 0
                    End If
                End If
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' 判定当前项在过滤过程中是否满足条件
    ''' </summary>
    ''' <param name="countItemID">当前ID</param>
    Function IsCalcCurCountItem(ByVal countItemID As Integer, ByVal result As Double, _
                                ByRef qdCountItem As Collection) As Boolean
        ' Items missing from the floor's quota table never pass the filter.
        If Not floorParam.qddeItem.Contains(CStr(countItemID)) Then Return False

        Dim parentID As String = CType(floorParam.qddeItem.Item(CStr(countItemID)), QDDEItemDetail).parentID
        ' A top-level item records its value on first sight; later calls pass only if that
        ' recorded value is above zero.
        If parentID Is Nothing OrElse parentID.Length = 0 Then
            If (qdCountItem.Contains(CStr(countItemID))) Then
                If CDbl(qdCountItem.Item(CStr(countItemID))) > 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                ' The first call passes even if result is zero or negative. Example: item 7 with
                ' result 0 is stored and returns True, but the next call for item 7 returns False.
                qdCountItem.Add(result, CStr(countItemID))
                Return True
            End If
        Else
            ' A child item passes only if its parent was recorded earlier with a positive value;
            ' when the parent is absent no Return runs and the function yields Boolean's default,
            ' False, so parents must be processed first.
            If (qdCountItem.Contains(parentID)) Then
                If CDbl(qdCountItem.Item(parentID)) > 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' 获取实体的备注和注释的信息
    ''' </summary>
    Public Function GetRemarkAndNote(ByVal elem As Autodesk.Revit.DB.Element) As String
        Dim remarkandnote As String = String.Empty
        Dim coment As String = ""
        Try

            ' The parameter is read from Me.curEle, not from elem; any exception during the lookup
            ' leaves the result empty.
            If RevitVersionClass.GetElemParameter(Me.curEle, "注释").HasValue Then
                coment = RevitVersionClass.GetElemParameter(Me.curEle, "注释").AsString()
            End If
            If coment IsNot Nothing AndAlso coment.Length > 0 Then
                ' Two trailing spaces separate this text from whatever the caller appends.
                remarkandnote = coment & "  "
            End If
        Catch ex As Exception

        End Try
        Return remarkandnote
    End Function

    ''' <summary>
    ''' 获取实体类型的注释/型号信息
    ''' </summary>
    Public Function GetTypeRemarkAndNote(ByVal elem As Autodesk.Revit.DB.Element) As String
        Dim remarkandnote As String = String.Empty
        Dim coment As String = ""
        Try

            ' Reads the model parameter from elem's type element, fetched through m_doc, rather
            ' than from the instance; any failure returns an empty string.
            If RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), "型号").HasValue Then
                coment = RevitVersionClass.GetElemParameter(m_doc.GetElement(elem.GetTypeId), "型号").AsString
            End If
            If coment IsNot Nothing AndAlso coment.Length > 0 Then
                remarkandnote = coment
            End If
        Catch ex As Exception

        End Try
        Return remarkandnote
    End Function

    ''' <summary>
    ''' Splits a girder side face's ordered edge chain into formwork length and brushing length in
    ''' millimetres, and lists the edges that count as formwork. Both lengths are added onto the
    ''' caller's values, so the caller must zero them first. If sideFace is Nothing, nothing is
    ''' assigned at all.
    ''' </summary>
    Public Sub GetGirderMouldLengthCurve(ByVal doc As Document, ByVal sideFace As Face, ByRef templeteLen As Double, ByRef brushLen As Double, ByRef topestCurve As Curve, ByRef lowestCurve As Curve, ByRef calcMouldCurve As Collection)
        If sideFace Is Nothing Then Exit Sub

        ' calcMouldCurve is replaced only after the null check, so an empty or failed ordering
        ' leaves it as a new, empty collection.
        calcMouldCurve = New Collection
        Dim cas As New CurveArray

        ' GetCurves fills the edge array and hands back the lowest and topmost curves; OrderLines
        ' then chains the edges starting from lowestCurve.
        GetCurves(sideFace, cas, lowestCurve, topestCurve)
        Dim orderedLines As CurveArray = OrderLines(lowestCurve, cas)
        If orderedLines Is Nothing Then Exit Sub
        If orderedLines.Size = 0 Then Exit Sub

        ' rightPt tracks the chain's current leading end, starting at the right-hand end of the
        ' first edge, because IsMoreRight(a, b) is read as "b lies right of a".
        Dim pta As XYZ = orderedLines.Item(0).GetEndPoint(0)
        Dim ptb As XYZ = orderedLines.Item(0).GetEndPoint(1)
        Dim rightPt As XYZ = Nothing
        If IsMoreRight(pta, ptb) Then
            rightPt = ptb
        Else
            rightPt = pta
        End If

        ' 304.8 converts Revit's internal feet to millimetres; the first edge always counts toward
        ' both lengths. Example: a 2 ft edge adds 609.6 to each.
        brushLen = brushLen + orderedLines.Item(0).Length * 304.8
        templeteLen = templeteLen + orderedLines.Item(0).Length * 304.8
        calcMouldCurve.Add(orderedLines.Item(0))
        For i As Integer = 1 To orderedLines.Size - 1
            pta = orderedLines.Item(i).GetEndPoint(0)
            ptb = orderedLines.Item(i).GetEndPoint(1)

            ' Edges whose ends differ in height by less than 0.01 ft count as horizontal; such an
            ' edge counts as formwork only when the chain moves rightward along it.
            If Math.Abs(pta.Z - ptb.Z) < 0.01 Then
                ' When pta is not the shared end, ptb is assumed to be without a check, so the
                ' walk depends on OrderLines joining edges end to end.
                If IsTwoPointAlmostEqual(pta, rightPt) Then  '此时ptb为右点
                    If IsMoreRight(pta, ptb) Then   '如果ptb在pta的右侧，则上移
                        templeteLen = templeteLen + orderedLines.Item(i).Length * 304.8
                        calcMouldCurve.Add(orderedLines.Item(i))
                    End If
                    rightPt = ptb
                Else
                    If IsMoreRight(ptb, pta) Then
                        templeteLen = templeteLen + orderedLines.Item(i).Length * 304.8
                        calcMouldCurve.Add(orderedLines.Item(i))
                    End If
                    rightPt = pta
                End If
            Else
                ' A non-horizontal edge always counts as formwork; only the leading end is
                ' advanced.
                If IsTwoPointAlmostEqual(pta, rightPt) Then  '此时ptb为右点
                    rightPt = ptb
                Else
                    rightPt = pta
                End If
                templeteLen = templeteLen + orderedLines.Item(i).Length * 304.8
                calcMouldCurve.Add(orderedLines.Item(i))
            End If

            ' Every edge in the chain, whatever its direction, adds to the brushing length.
            brushLen = brushLen + orderedLines.Item(i).Length * 304.8
        Next
    End Sub

End Class
