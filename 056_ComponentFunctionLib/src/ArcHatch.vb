' Holds plain data classes for curves, wall edges and check results, and orders a set of line and
' arc segments into one connected chain. OrderGrapy picks a start segment by its leftmost
' endpoint, records for every endpoint the nearest endpoint of another segment, and groups
' endpoints into joints through AllPsIndexOf. GetNextPt then walks from the start segment in both
' directions across joints where two ends pick each other as nearest, marking ends taken in
' GraphyPoint.IsUser so a walk stops at a segment already used. The result is the backward chain
' reversed, then the start segment, then the forward chain, and the whole result is reversed when
' IsFX finds the first two items out of order.
Imports RevitDevHelper
Imports CadLib
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath

''' <summary>
''' Data holder with no behaviour; every field starts as Nothing or False, so a reader has to check
''' the Revit references before using them.
''' </summary>
Public Class CustomCurveData
    Public Curve As Autodesk.Revit.DB.Curve = Nothing
    Public HostElemId As Autodesk.Revit.DB.ElementId = Nothing
    Public DecorateWallId As Autodesk.Revit.DB.ElementId = Nothing    '用于记录装饰边的基础主体墙 
    '在100%放置6501 软垂的部分放置时，由6507生成时，记录这批边是由软垂引起的，  'def = false， (引发判断大窗口时的 境界点)在放置6507 时, （def = true），  在按软垂放置时，曲线之和=50， 所以不用连接
    'def = true时，记录软垂边界-》 在执行 WriteCenterLine 时， 查找这条边界的点，将可能是境界的点的bInspect = true， 避免生成构件 墙时，连接
    Public bInspectEx As Boolean = False

    Public InspectCurve As Autodesk.Revit.DB.Curve = Nothing
End Class

''' <summary>
''' Wall edge record; Curve and HostId start as Nothing and LinkCount at zero, while the two link
''' lists are created with each instance.
''' </summary>
Public Class WallCurveData
    Public Index As Integer = 0
    Public Curve As Autodesk.Revit.DB.Curve = Nothing
    Public HostId As Autodesk.Revit.DB.ElementId = Nothing
    ''' <summary>
    ''' Both link lists start empty rather than Nothing for every new instance, so code can add to
    ''' them straight away.
    ''' </summary>
    Public LinkPt1Curves As New List(Of WallCurveData)
    Public LinkPt2Curves As New List(Of WallCurveData)
    Public LinkCount As Integer = 0
    Public bOut As Boolean = False

    Public unUseed As Integer = 0
End Class

''' <summary>
''' Pairs a curve with one flag; neither field has an initializer, so curve starts as Nothing and
''' bOther as False.
''' </summary>
Public Class CurveData_CBFS
    Public curve As Autodesk.Revit.DB.Curve
    Public bOther As Boolean
End Class


''' <summary>
''' All members are Shared and keep no state between calls; each call to OrderGrapy builds its own
''' point list and joint table.
''' </summary>
Public Class OrderGirderClass
    ''' <summary>
    ''' One endpoint of one segment during a call to OrderGrapy: curindex and curpt give the segment
    ''' and the endpoint, minIndex and minPt give the nearest endpoint found on any other segment,
    ''' and IsUser marks the end as taken by a walk.
    ''' </summary>
    Public Class GraphyPoint
        Public curindex As Integer
        Public curpt As PointDouble
        Public minPt As PointDouble
        ''' <summary>
        ''' Stays -1 when no other segment qualifies, for example when only one segment is passed
        ''' in.
        ''' </summary>
        Public minIndex As Integer
        Public IsUser As Boolean
    End Class

    ''' <summary>
    ''' Orders objs into a chain and appends the blocks, with the matching entries of types, to
    ''' reobjs and retypes. types is indexed in step with objs, so it must be at least as long.
    ''' Segments that neither walk reaches are left out of the result. When reobjs already holds
    ''' items on entry, the new items go after them.
    ''' </summary>
    Public Shared Sub OrderGrapy(ByVal objs() As GraphicsBlock, types() As Integer, ByRef reobjs() As GraphicsBlock, ByRef retypes() As Integer)
        Dim AllPsArray As New ArrayList
        Dim linkPsCol As New Collection

        Dim minIndex As Integer = 0
        ' Both values start at Double.MaxValue, so the first segment always becomes the starting
        ' candidate.
        Dim minCur As Double = Double.MaxValue
        Dim mingc As Double = Double.MaxValue

        ' Picks the segment whose left point has the smallest X and breaks ties on a smaller Y.
        ' Example: left points (2,5), (1,7), (1,3) give index 1 after the second segment and index
        ' 2 after the third.
        For i As Integer = 0 To objs.Length - 1
            Dim bpt As New PointDouble
            Dim ept As New PointDouble
            objs(i).GetBegEndPoint(bpt, ept)

            Dim leftPt As New PointDouble
            Dim rightPt As New PointDouble
            GetLocationLeftAndRight(bpt, ept, leftPt, rightPt)
            If leftPt.X < minCur Then
                minCur = leftPt.X
                mingc = leftPt.Y
                minIndex = i
            End If

            ' A tie on X moves the start only when Y is below the Y stored with minCur. mingc is
            ' not updated here, so later ties are still compared with that first Y.
            If leftPt.X = minCur AndAlso leftPt.Y < mingc Then
                minIndex = i
            End If
        Next

        ' For each endpoint of segment i, finds the closest endpoint of any other segment. For
        ' each j the nearer of j's two ends is taken, and it replaces the best so far only if it
        ' is strictly closer, so among equal distances the lower j wins.
        For i As Integer = 0 To objs.Length - 1
            Dim bpt As New PointDouble
            Dim ept As New PointDouble
            objs(i).GetBegEndPoint(bpt, ept)

            Dim nextbpMinLen As Double = Double.MaxValue
            Dim nextepMinLen As Double = Double.MaxValue
            Dim nextbpMinPt As New PointDouble
            Dim nextepMinPt As New PointDouble
            Dim nextbpMinIndex As Integer = -1
            Dim nextepMinIndex As Integer = -1
            For j As Integer = 0 To objs.Length - 1
                If i = j Then
                    Continue For
                End If
                Dim sbp As New PointDouble
                Dim sep As New PointDouble
                objs(j).GetBegEndPoint(sbp, sep)
                Dim len1 As Double = CalcDistance(bpt, sbp)
                Dim len2 As Double = CalcDistance(bpt, sep)

                ' When both ends of j are the same distance away, len1 < len2 is false and j's end
                ' point sep is used.
                If len1 < len2 Then
                    If nextbpMinLen > len1 Then
                        nextbpMinLen = len1
                        nextbpMinPt = sbp
                        nextbpMinIndex = j
                    End If
                Else
                    If nextbpMinLen > len2 Then

                        nextbpMinLen = len2
                        nextbpMinPt = sep
                        nextbpMinIndex = j
                    End If
                End If

                len1 = CalcDistance(ept, sbp)
                len2 = CalcDistance(ept, sep)

                If len1 < len2 Then
                    If nextepMinLen > len1 Then
                        nextepMinLen = len1
                        nextepMinPt = sbp
                        nextepMinIndex = j
                    End If
                Else
                    If nextepMinLen > len2 Then

                        nextepMinLen = len2
                        nextepMinPt = sep
                        nextepMinIndex = j
                    End If
                End If
            Next

            ' Both ends are stored as GraphyPoint records that share curindex, which is how the
            ' walk later finds the far end of the same segment.
            Dim bgpt As New GraphyPoint
            bgpt.curindex = i
            bgpt.curpt = bpt
            bgpt.IsUser = False

            Dim egpt As New GraphyPoint
            egpt.curindex = i
            egpt.curpt = ept
            egpt.IsUser = False

            bgpt.minIndex = nextbpMinIndex
            bgpt.minPt = nextbpMinPt

            egpt.minIndex = nextepMinIndex
            egpt.minPt = nextepMinPt

            ' Endpoints that IsSamePoint treats as equal share one slot in AllPsArray, so a slot
            ' index identifies a joint. ArrayList.Add returns the new slot index when a point is
            ' first seen.
            Dim endIndex As Integer = AllPsIndexOf(AllPsArray, bpt)
            Dim startIndex As Integer = AllPsIndexOf(AllPsArray, ept)
            If endIndex = -1 Then
                endIndex = AllPsArray.Add(bpt)
            End If
            If startIndex = -1 Then
                startIndex = AllPsArray.Add(ept)
            End If
            ' linkPsCol maps the slot index, as a string key, to a Collection of every GraphyPoint
            ' lying at that joint; a joint where three segments meet holds three records.
            Dim _Col1 As Collection = Nothing
            If linkPsCol.Contains(endIndex.ToString) Then
                _Col1 = linkPsCol(endIndex.ToString)
            Else
                _Col1 = New Collection
                linkPsCol.Add(_Col1, endIndex.ToString)
            End If

            _Col1.Add(bgpt)


            Dim _Col2 As Collection = Nothing
            If linkPsCol.Contains(startIndex.ToString) Then
                _Col2 = linkPsCol(startIndex.ToString)
            Else
                _Col2 = New Collection
                linkPsCol.Add(_Col2, startIndex.ToString)
            End If

            _Col2.Add(egpt)
        Next

        Dim preObjIndexs As New Collection
        Dim nextObjIndexs As New Collection
        ' ComponentMath.OrderLineArc puts the start segment's endpoints in order before the walks.
        ' The forward walk leaves from lPt(1) and the backward walk from lPt(0).
        Dim FoundObj As GraphicsBlock = objs(minIndex)

        Dim bufPt1 As New PointDouble
        Dim bufPt2 As New PointDouble
        FoundObj.GetBegEndPoint(bufPt1, bufPt2)
        Dim lPt(1) As PointDouble
        lPt(0) = bufPt1
        lPt(1) = bufPt2
        ComponentMath.OrderLineArc(lPt, FoundObj)
        bufPt1 = lPt(0)
        bufPt2 = lPt(1)

        Dim _index As Integer = AllPsIndexOf(AllPsArray, bufPt2)
        Dim findGPt As GraphyPoint = Nothing
        ' Finds the start segment's own record at that end and marks it taken, so no walk can
        ' arrive at this end again.
        Dim _col As Collection = linkPsCol(_index.ToString)
        For j As Integer = 1 To _col.Count
            If CType(_col(j), GraphyPoint).curindex = minIndex Then
                findGPt = _col(j)
                findGPt.IsUser = True
                Exit For
            End If
        Next

        ' Each step appends the index of the segment reached. The loop ends when GetNextPt finds
        ' no untaken neighbour that matches both ways.
        Do
            Dim findGPt2 As GraphyPoint = Nothing

            Dim rt As Boolean = GetNextPt(AllPsArray, linkPsCol, objs, findGPt, findGPt2)
            If rt = False Then
                Exit Do
            End If

            findGPt = findGPt2
            nextObjIndexs.Add(findGPt2.curindex)
        Loop

        ' The backward walk leaves from the other end of the start segment and collects indexes in
        ' the order it meets them, moving away from the start.
        _index = AllPsIndexOf(AllPsArray, bufPt1)

        _col = linkPsCol(_index.ToString)
        For j As Integer = 1 To _col.Count
            If CType(_col(j), GraphyPoint).curindex = minIndex Then
                findGPt = _col(j)
                Exit For
            End If
        Next

        Do
            Dim findGPt2 As GraphyPoint = Nothing

            Dim rt As Boolean = GetNextPt(AllPsArray, linkPsCol, objs, findGPt, findGPt2)
            If rt = False Then
                Exit Do
            End If

            findGPt = findGPt2
            preObjIndexs.Add(findGPt2.curindex)
        Loop

        ' Backward indexes are added last to first, so the result runs from the far end of the
        ' backward walk up to the start. Example: the backward walk meets 4 then 7 and the forward
        ' walk meets 2, giving 7, 4, start, 2.
        If preObjIndexs.Count > 0 Then

            For i As Integer = preObjIndexs.Count To 1 Step -1
                Dim pindex As Integer = preObjIndexs(i)

                ' Each item added grows both arrays by one with ReDim Preserve, which keeps reobjs
                ' and retypes the same length.
                If reobjs Is Nothing Then
                    ReDim reobjs(0)
                    ReDim retypes(0)
                Else
                    ReDim Preserve reobjs(reobjs.Length)
                    ReDim Preserve retypes(retypes.Length)
                End If

                reobjs(reobjs.Length - 1) = objs(pindex)
                retypes(retypes.Length - 1) = types(pindex)

            Next
        End If

        If reobjs Is Nothing Then
            ReDim reobjs(0)
            ReDim retypes(0)
        Else
            ReDim Preserve reobjs(reobjs.Length)
            ReDim Preserve retypes(retypes.Length)
        End If

        reobjs(reobjs.Length - 1) = objs(minIndex)
        retypes(retypes.Length - 1) = types(minIndex)

        If nextObjIndexs.Count > 0 Then
            For i As Integer = 1 To nextObjIndexs.Count
                Dim nindex As Integer = nextObjIndexs(i)

                If reobjs Is Nothing Then
                    ReDim reobjs(0)
                    ReDim retypes(0)
                Else
                    ReDim Preserve reobjs(reobjs.Length)
                    ReDim Preserve retypes(retypes.Length)
                End If

                reobjs(reobjs.Length - 1) = objs(nindex)
                retypes(retypes.Length - 1) = types(nindex)

            Next
        End If

        ' IsFX compares the first two items. When it returns True, both arrays are rebuilt in
        ' reverse so the chain runs the other way, including any items that were already in reobjs
        ' before the call.
        If objs.Length > 1 Then
            If OrderGirderClass.IsFX(reobjs(0), reobjs(1)) Then
                Dim undername2(reobjs.Length - 1) As CadLib.GraphicsBlock
                Dim undername3(reobjs.Length - 1) As Integer

                For i As Integer = reobjs.Length - 1 To 0 Step -1
                    undername2(reobjs.Length - 1 - i) = reobjs(i)
                    undername3(reobjs.Length - 1 - i) = retypes(i)
                Next
                reobjs = undername2
                retypes = undername3
            End If
        End If

    End Sub

    ''' <summary>
    ''' Orders the two endpoints along the segment's larger span. When the X span is smaller than
    ''' the Y span, MinPointToY is applied, otherwise MinPointToX, so equal spans use X. Example:
    ''' (0,0)-(1,10) has spans 1 and 10 and is ordered by Y. OrderGrapy uses only LeftCurve.
    ''' </summary>
    Public Shared Sub GetLocationLeftAndRight(ByVal bpt As PointDouble, ByVal ept As PointDouble, ByRef LeftCurve As PointDouble, ByRef RightCurve As PointDouble)
        Dim pt() As CadLib.PointDouble = Nothing

        ReDim pt(1)
        pt(0) = bpt
        pt(1) = ept
        If Math.Abs(pt(0).X - pt(1).X) < Math.Abs(pt(0).Y - pt(1).Y) Then
            ComponentMath.MinPointToY(pt)
        Else
            ComponentMath.MinPointToX(pt)
        End If
        LeftCurve = pt(0)
        RightCurve = pt(1)
    End Sub

    ''' <summary>
    ''' Does the same chaining as the overload with types but returns only the blocks. Its
    ''' thresholds start at 1 instead of Double.MaxValue.
    ''' </summary>
    Public Shared Sub OrderGrapy(ByVal objs() As GraphicsBlock, ByRef reobjs() As GraphicsBlock)
        Dim AllPsArray As New ArrayList
        Dim linkPsCol As New Collection

        Dim minIndex As Integer = 0
        ' Because minCur starts at 1, a segment becomes the start only if its left X is below 1.
        ' Example: left X values 5 and 3 leave minIndex at 0, while 0.4 and -2 pick the second
        ' segment.
        Dim minCur As Double = 1
        Dim mingc As Double = 1

        For i As Integer = 0 To objs.Length - 1
            Dim bpt As New PointDouble
            Dim ept As New PointDouble
            objs(i).GetBegEndPoint(bpt, ept)

            Dim leftPt As New PointDouble
            Dim rightPt As New PointDouble
            GetLocationLeftAndRight(bpt, ept, leftPt, rightPt)

            If leftPt.X < minCur Then
                minCur = leftPt.X
                mingc = leftPt.Y
                minIndex = i
            End If
            If leftPt.X = minCur AndAlso leftPt.Y < mingc Then
                minIndex = i
            End If
        Next

        For i As Integer = 0 To objs.Length - 1
            Dim bpt As New PointDouble
            Dim ept As New PointDouble
            objs(i).GetBegEndPoint(bpt, ept)

            ' Starting at 1 means only endpoints closer than 1 unit are recorded as neighbours. An
            ' end whose nearest other endpoint is 2 units away keeps minIndex at -1 and a new
            ' PointDouble as minPt.
            Dim nextbpMinLen As Double = 1
            Dim nextepMinLen As Double = 1
            Dim nextbpMinPt As New PointDouble
            Dim nextepMinPt As New PointDouble
            Dim nextbpMinIndex As Integer = -1
            Dim nextepMinIndex As Integer = -1
            For j As Integer = 0 To objs.Length - 1
                If i = j Then
                    Continue For
                End If
                Dim sbp As New PointDouble
                Dim sep As New PointDouble
                objs(j).GetBegEndPoint(sbp, sep)
                Dim len1 As Double = CalcDistance(bpt, sbp)
                Dim len2 As Double = CalcDistance(bpt, sep)
                If len1 < len2 Then
                    If nextbpMinLen > len1 Then
                        nextbpMinLen = len1
                        nextbpMinPt = sbp
                        nextbpMinIndex = j

                    End If
                Else
                    If nextbpMinLen > len2 Then

                        nextbpMinLen = len2
                        nextbpMinPt = sep
                        nextbpMinIndex = j
                    End If
                End If
                len1 = CalcDistance(ept, sbp)
                len2 = CalcDistance(ept, sep)
                If len1 < len2 Then
                    If nextepMinLen > len1 Then
                        nextepMinLen = len1
                        nextepMinPt = sbp
                        nextepMinIndex = j
                    End If
                Else
                    If nextepMinLen > len2 Then

                        nextepMinLen = len2
                        nextepMinPt = sep
                        nextepMinIndex = j
                    End If
                End If
            Next
            Dim bgpt As New GraphyPoint
            bgpt.curindex = i
            bgpt.curpt = bpt
            bgpt.IsUser = False

            Dim egpt As New GraphyPoint
            egpt.curindex = i
            egpt.curpt = ept
            egpt.IsUser = False

            bgpt.minIndex = nextbpMinIndex
            bgpt.minPt = nextbpMinPt

            egpt.minIndex = nextepMinIndex
            egpt.minPt = nextepMinPt

            Dim endIndex As Integer = AllPsIndexOf(AllPsArray, bpt)
            Dim startIndex As Integer = AllPsIndexOf(AllPsArray, ept)
            If endIndex = -1 Then
                endIndex = AllPsArray.Add(bpt)
            End If
            If startIndex = -1 Then
                startIndex = AllPsArray.Add(ept)
            End If
            Dim _Col1 As Collection = Nothing
            If linkPsCol.Contains(endIndex.ToString) Then
                _Col1 = linkPsCol(endIndex.ToString)
            Else
                _Col1 = New Collection
                linkPsCol.Add(_Col1, endIndex.ToString)
            End If

            _Col1.Add(bgpt)

            Dim _Col2 As Collection = Nothing
            If linkPsCol.Contains(startIndex.ToString) Then
                _Col2 = linkPsCol(startIndex.ToString)
            Else
                _Col2 = New Collection
                linkPsCol.Add(_Col2, startIndex.ToString)
            End If

            _Col2.Add(egpt)
        Next

        Dim preObjIndexs As New Collection
        Dim nextObjIndexs As New Collection
        Dim FoundObj As GraphicsBlock = objs(minIndex)

        Dim bufPt1 As New PointDouble
        Dim bufPt2 As New PointDouble
        FoundObj.GetBegEndPoint(bufPt1, bufPt2)
        Dim lPt(1) As PointDouble
        lPt(0) = bufPt1
        lPt(1) = bufPt2
        ComponentMath.OrderLineArc(lPt, FoundObj)

        bufPt1 = lPt(0)
        bufPt2 = lPt(1)

        Dim _index As Integer = AllPsIndexOf(AllPsArray, bufPt2)
        Dim findGPt As GraphyPoint = Nothing
        Dim _col As Collection = linkPsCol(_index.ToString)
        For j As Integer = 1 To _col.Count
            If CType(_col(j), GraphyPoint).curindex = minIndex Then
                findGPt = _col(j)
                findGPt.IsUser = True
                Exit For
            End If
        Next
        Do
            Dim findGPt2 As GraphyPoint = Nothing
            Dim rt As Boolean = GetNextPt(AllPsArray, linkPsCol, objs, findGPt, findGPt2)
            If rt = False Then
                Exit Do
            End If
            findGPt = findGPt2
            nextObjIndexs.Add(findGPt2.curindex)
        Loop

        _index = AllPsIndexOf(AllPsArray, bufPt1)
        _col = linkPsCol(_index.ToString)
        For j As Integer = 1 To _col.Count
            If CType(_col(j), GraphyPoint).curindex = minIndex Then
                findGPt = _col(j)
                Exit For
            End If
        Next
        Do
            Dim findGPt2 As GraphyPoint = Nothing
            Dim rt As Boolean = GetNextPt(AllPsArray, linkPsCol, objs, findGPt, findGPt2)
            If rt = False Then
                Exit Do
            End If
            findGPt = findGPt2
            preObjIndexs.Add(findGPt2.curindex)
        Loop

        ' Builds the same order as the other overload: the backward walk reversed, then the start
        ' segment, then the forward walk.
        If preObjIndexs.Count > 0 Then
            For i As Integer = preObjIndexs.Count To 1 Step -1
                Dim pindex As Integer = preObjIndexs(i)
                If reobjs Is Nothing Then
                    ReDim reobjs(0)
                Else
                    ReDim Preserve reobjs(reobjs.Length)
                End If
                reobjs(reobjs.Length - 1) = objs(pindex)
            Next
        End If
        If reobjs Is Nothing Then
            ReDim reobjs(0)
        Else
            ReDim Preserve reobjs(reobjs.Length)
        End If
        reobjs(reobjs.Length - 1) = objs(minIndex)
        If nextObjIndexs.Count > 0 Then
            For i As Integer = 1 To nextObjIndexs.Count
                Dim nindex As Integer = nextObjIndexs(i)
                If reobjs Is Nothing Then
                    ReDim reobjs(0)
                Else
                    ReDim Preserve reobjs(reobjs.Length)
                End If
                reobjs(reobjs.Length - 1) = objs(nindex)
            Next
        End If

        ' Reverses the single array when IsFX says the first two items are out of order.
        If objs.Length > 1 Then
            If OrderGirderClass.IsFX(reobjs(0), reobjs(1)) Then
                Dim undername2(reobjs.Length - 1) As CadLib.GraphicsBlock

                For i As Integer = reobjs.Length - 1 To 0 Step -1
                    undername2(reobjs.Length - 1 - i) = reobjs(i)
                Next
                reobjs = undername2

            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves from one endpoint across the joint to the far end of the next segment, and marks
    ''' both ends of that segment. Returns False when there is no next segment.
    ''' </summary>
    Private Shared Function GetNextPt(ByVal AllPs As ArrayList, ByVal linkPsCol As Collection, ByVal Objs() As GraphicsBlock, _
     ByVal curGPt As GraphyPoint, ByRef nextGpt As GraphyPoint) As Boolean

        ' The current end's nearest point must be one of the indexed endpoints; if it is not,
        ' there is no joint to cross.
        Dim psby As PointDouble = curGPt.minPt
        Dim indexespsby As Integer = AllPsIndexOf(AllPs, psby)
        If indexespsby = -1 Then
            Return False
        End If

        ' Among the records at that joint, a record from another segment is accepted only if its
        ' own nearest point is the current end, so both ends must have picked each other.
        Dim col As Collection = linkPsCol(indexespsby.ToString)
        For i As Integer = 1 To col.Count
            Dim ntgpt As OrderGirderClass.GraphyPoint = col(i)
            If ntgpt.curindex = curGPt.curindex Then
                Continue For
            End If
            If IsSamePoint(curGPt.curpt, ntgpt.minPt) = True Then
                Dim nextPt As New PointDouble
                Dim bufbp As New PointDouble
                Dim bufep As New PointDouble
                Objs(ntgpt.curindex).GetBegEndPoint(bufbp, bufep)
                ' The far end is whichever endpoint of the candidate does not match the joint
                ' point. Example: a candidate from (10,0) to (10,5) reached at (10,0) continues
                ' from (10,5).
                If IsSamePoint(bufbp, curGPt.minPt) Then
                    nextPt = bufep
                Else
                    nextPt = bufbp
                End If
                ' Looks up the far end's joint and the candidate's own record there, which becomes
                ' the next current end.
                indexespsby = AllPsIndexOf(AllPs, nextPt)
                Dim _col As Collection = linkPsCol(indexespsby.ToString)
                For j As Integer = 1 To _col.Count
                    Dim bgpt As GraphyPoint = _col(j)
                    If bgpt.curindex = ntgpt.curindex Then
                        ' Both ends of a segment taken are marked, so a walk stops as soon as
                        ' the far end it would arrive at belongs to a segment already taken.
                        If bgpt.IsUser Then
                            Return False
                        Else
                            bgpt.IsUser = True
                            ntgpt.IsUser = True
                            nextGpt = bgpt
                            Return True
                        End If
                    End If
                Next
            Else
                Continue For
            End If
        Next

        ' Reached when no record at the joint comes from another segment and matches both ways.
        Return False
    End Function

    ''' <summary>
    ''' Linear search that returns the first slot whose point matches by IsSamePoint, or -1 for an
    ''' empty list or no match. OrderGrapy calls it once per endpoint, so building the index takes
    ''' time proportional to the square of the segment count.
    ''' </summary>
    Private Shared Function AllPsIndexOf(ByVal AddPs As ArrayList, ByVal pt As PointDouble) As Integer
        If AddPs.Count = 0 Then
            Return -1
        End If
        For i As Integer = 0 To AddPs.Count - 1
            Dim bufpt As PointDouble = CType(AddPs(i), PointDouble)
            If IsSamePoint(bufpt, pt) Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Returns True unless preObj's first point comes before behidObj's. Each block's endpoints are
    ''' ordered by OrderLineArc against a new PolyLineBlock. The first points are then compared by Y
    ''' when their X values differ by less than 1, and by X otherwise. Example: first points (0,5)
    ''' and (0.5,2) differ in X by 0.5, and 5 is not below 2, so the result is True.
    ''' </summary>
    Private Shared Function IsFX(ByVal preObj As GraphicsBlock, ByVal behidObj As GraphicsBlock) As Boolean
        Dim Pt1(1) As PointDouble
        preObj.GetBegEndPoint(Pt1(0), Pt1(1))
        Dim lb As New PolyLineBlock
        OrderLineArc(Pt1, lb)
        Dim Pt2(1) As PointDouble
        behidObj.GetBegEndPoint(Pt2(0), Pt2(1))
        Dim lb2 As New PolyLineBlock
        OrderLineArc(Pt2, lb2)

        If Math.Abs(Pt1(0).X - Pt2(0).X) < 1 Then
            If Pt1(0).Y < Pt2(0).Y Then
                Return False
            Else
                Return True
            End If
        Else
            If Pt1(0).X < Pt2(0).X Then
                Return False
            Else
                Return True
            End If

        End If
    End Function

End Class

''' <summary>
''' Record of one check outcome. Every field starts as an empty string rather than Nothing, so
''' callers can read them without a Nothing check.
''' </summary>
Public Class CheckResult
    Public FunctionName As String = ""
    Public ElemID As String = ""
    Public RepeatElemID As String = ""
    Public RoomID As String = ""
    Public FailReason As String = ""
    '处理方式添加
    Public ProcessingMode As String = ""

End Class
