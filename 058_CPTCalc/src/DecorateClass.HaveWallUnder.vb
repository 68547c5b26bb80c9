' Works out how a girder's calculation object relates to the walls beneath it, through four
' variants of one routine on the DecorateClass partial class. Each variant reads the girder's
' bottom heights and walks the candidate walls. It keeps those whose height range meets the girder
' bottom and whose midline passes that variant's alignment test, and turns each kept wall into a
' buffer area offset by half the wall width. HaveWallUnder, HaveWallUnder1 and HaveWallUnder2 cut
' those buffers away from the girder object and return the leftover pieces through reCalcObjs,
' where True means nothing is left to calculate. HaveWallUnder3 instead collects the pieces of the
' girder that lie over the buffers and returns True when reCalcObjs ends up holding any. Heights
' are compared in whole millimetres, converted from Revit's internal feet by the factor 304.8.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports CadLib.CADCommand
Imports ElevationLib
Imports Func
Imports GraphicsMathLib
Imports RevitGeometryLib
Imports System.Runtime.CompilerServices
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns True when the girder needs no further calculation and False when reCalcObjs holds
    ''' the pieces still to calculate; a girder with no qualifying wall comes back whole as a
    ''' one-item array. A wall counts only if its solid bounding box meets the girder bottom, its
    ''' midline is parallel to the girder line, it runs in the same direction as the calc object,
    ''' and its buffer overlaps the girder area.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function HaveWallUnder(colCrossWall As Collection, girderElem As Element, griderAreaObj As GraphicsBlock,
                                   griderLineObj As GraphicsBlock, griderCalcObj As GraphicsBlock, girderPly As Integer,
                                   ByRef reCalcObjs() As GraphicsBlock) As Boolean
        ' A missing calc object is reported as nothing to calculate, and reCalcObjs is left as the
        ' caller passed it.
        If griderCalcObj Is Nothing Then
            Return True
        End If
        Dim moveVec As New PointDouble
        griderCalcObj.GetBegEndPoint(moveVec, New PointDouble)
        Dim haveWall As Boolean = False
        Dim wallMidLine As GraphicsBlock = Nothing
        Dim lineNextToObjs() As GraphicsBlock = Nothing
        ' With no candidate walls the whole calc object is handed back unchanged, and False
        ' signals that it still has to be calculated.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) Then
            haveWall = False
            ReDim reCalcObjs(0)
            reCalcObjs(0) = griderCalcObj
            Return False
        End If
        Dim absoluteBottomNum As Double = 0
        Dim relativeBottomNum As Double = 0
        ' The helper fills the relative bottom before the absolute one, so these two ByRef
        ' arguments must stay in this order.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, relativeBottomNum, absoluteBottomNum)
        ' Rounding to whole millimetres puts the girder bottoms on the same integer grid as the
        ' wall heights. For example, 2999.6 becomes 3000, and CInt rounds exact halves to even.
        ' The variable itself stays a Double.
        absoluteBottomNum = CInt(absoluteBottomNum)
        relativeBottomNum = CInt(relativeBottomNum)
        For Each pWall As Element In colCrossWall
            ' Walls without solid geometry at fine detail cannot give a height range and are
            ' skipped.
            Dim wallSolids() As Solid = CalcGeometry3D.GetSolids(pWall, False, ViewDetailLevel.Fine)
            If (wallSolids Is Nothing OrElse wallSolids.Length = 0) Then
                Continue For
            End If
            ' The union of all solids yields one bounding box, so the wall's top and bottom span
            ' every piece of it.
            Dim unionSolid As Solid = Intersect.GetUnionSolid(wallSolids)
            Dim wallBox As BoundingBoxXYZ = unionSolid.GetBoundingBox()
            Dim wallUpLine, wallDownLine As Integer
            ' The box transform origin's Z is added before converting feet to millimetres; a top
            ' at 10 ft with origin 0 gives 3048.
            wallUpLine = CInt((wallBox.Max.Z + wallBox.Transform.Origin.Z) * 304.8)
            wallDownLine = CInt((wallBox.Min.Z + wallBox.Transform.Origin.Z) * 304.8)
            ' A wall qualifies by height either when IsCross accepts its range against the girder
            ' bottoms or when its top sits on the girder's relative bottom. Both sides are whole
            ' numbers, so the 0.00001 test is in effect an equality.
            If IsCross(absoluteBottomNum, relativeBottomNum, wallUpLine, wallDownLine, 0) OrElse
                Math.Abs(relativeBottomNum - wallUpLine) < 0.00001 Then
                ' A wall whose midline cannot be built is ignored, and the search continues with
                ' the next wall.
                wallMidLine = GetWallMidlineObj(pWall)
                If wallMidLine Is Nothing Then
                    Continue For
                End If
                Dim pWallWidth As Double = 0
                ' Only Wall elements supply a width; any other element in the collection gets a
                ' buffer offset of 0.
                If TypeOf pWall Is Wall Then
                    Dim pWallWall As Wall = pWall
                    pWallWidth = pWallWall.Width * 304.8
                End If
                ' The parallel test uses the unextended midline. The extension through
                ' neighbouring walls in colCrossWall is applied only after the wall is known to be
                ' parallel.
                If IsParallelObj(griderLineObj, wallMidLine) Then
                    wallMidLine = GetExtendWallLocation(wallMidLine, pWall, colCrossWall)
                    ' The buffer is built with half the wall width as its offset, for example 120
                    ' for a 240 mm wall.
                    Dim bufferWallObj As GraphicsBlock = GetAreaObj(wallMidLine, pWallWidth / 2)
                    ' Only walls that share the calc object's direction and whose buffer overlaps
                    ' the girder area become cutters. haveWall is set only here, together with
                    ' storing a buffer.
                    If IsSameDirect(griderCalcObj, wallMidLine) AndAlso IsOverGraphy(bufferWallObj, griderAreaObj) Then
                        haveWall = True
                        ' The array grows by one slot per qualifying wall, and ReDim Preserve
                        ' keeps the earlier buffers.
                        If lineNextToObjs Is Nothing Then
                            ReDim lineNextToObjs(0)
                        Else
                            ReDim Preserve lineNextToObjs(lineNextToObjs.Length)
                        End If
                        lineNextToObjs(lineNextToObjs.Length - 1) = bufferWallObj
                    End If
                End If
            End If
        Next
        If haveWall Then
            If lineNextToObjs Is Nothing Then Return True
            ' Pieces start as the whole calc object and are cut by each buffer in turn, so every
            ' buffer acts on what the previous ones left. For example, a 0–6000 piece cut by a
            ' buffer over 2000–4000 is replaced by whatever parts GetOverNotObj1Line returns
            ' outside the buffer, such as 0–2000 and 4000–6000.
            Dim layerObjs() As GraphicsBlock = {griderCalcObj}
            For Each lineObj In lineNextToObjs
                Dim tmpObjs() As GraphicsBlock = Nothing
                For Each loopObj In layerObjs
                    ' A piece for which IsFullContain holds is dropped, and so is one for which
                    ' IsOnObjPath holds; neither is copied to the next layer.
                    If IsFullContain(loopObj, lineObj) Then Continue For
                    If Not IsOnObjPath(lineObj, loopObj) Then
                        Dim notOverObjs() As GraphicsBlock = Nothing
                        GetOverNotObj1Line(GraphicsMathLib.PubModule.CadObj, loopObj, lineObj, notOverObjs)
                        ' When no leftover parts come back, the piece is kept whole for the next
                        ' buffer.
                        If notOverObjs Is Nothing OrElse notOverObjs.Length = 0 Then
                            If tmpObjs Is Nothing Then
                                ReDim tmpObjs(0)
                            Else
                                ReDim Preserve tmpObjs(tmpObjs.Length)
                            End If
                            tmpObjs(tmpObjs.Length - 1) = loopObj
                        Else
                            For Each notOverObj In notOverObjs
                                If tmpObjs Is Nothing Then
                                    ReDim tmpObjs(0)
                                Else
                                    ReDim Preserve tmpObjs(tmpObjs.Length)
                                End If
                                tmpObjs(tmpObjs.Length - 1) = notOverObj
                            Next
                        End If
                    End If
                Next
                ' Once every piece has been dropped, nothing remains to cut, so the loop stops and
                ' the result becomes Nothing.
                If tmpObjs Is Nothing Then
                    layerObjs = Nothing
                    Exit For
                End If
                layerObjs = tmpObjs
            Next
            ' reCalcObjs is Nothing when the buffers removed every piece, which the True result
            ' reports. Otherwise it holds the remaining pieces and False is returned.
            reCalcObjs = layerObjs
            If reCalcObjs Is Nothing Then
                Return True
            End If
            Return False
        End If
        ' Walls were present but none qualified, so the girder is returned whole for calculation.
        ReDim reCalcObjs(0)
        reCalcObjs(0) = griderCalcObj
        Return False
    End Function
    ''' <summary>
    ''' Has the same return contract as HaveWallUnder, with three differences. Wall heights come
    ''' from GetWallAbsoluteUDHeight instead of the wall's solids. Alignment is judged by
    ''' HaveGirderUnderWall1 with a reach of twice girderPly plus the wall width. Each buffer is
    ''' built around the wall midline after it is moved by its distance to the calc object. haveWall
    ''' is set before the direction and overlap test, so a wall can pass alignment without adding
    ''' any buffer.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function HaveWallUnder1(colCrossWall As Collection, girderElem As Element, griderAreaObj As GraphicsBlock,
        griderLineObj As GraphicsBlock, griderCalcObj As GraphicsBlock, girderPly As Integer,
        ByRef reCalcObjs() As GraphicsBlock) As Boolean
        '仅考虑墙、线上的情况
        If griderCalcObj Is Nothing Then
            Return True
        End If
        Dim moveVec As New PointDouble
        griderCalcObj.GetBegEndPoint(moveVec, New PointDouble)
        Dim haveWall As Boolean = False
        Dim wallMidLine As GraphicsBlock = Nothing
        Dim lineNextToObjs() As GraphicsBlock = Nothing
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) Then
            haveWall = False
            ReDim reCalcObjs(0)
            reCalcObjs(0) = griderCalcObj
            Return False
        End If
        Dim absoluteBottomNum As Double = 0
        Dim relativeBottomNum As Double = 0
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, relativeBottomNum, absoluteBottomNum)
        absoluteBottomNum = CInt(absoluteBottomNum)
        relativeBottomNum = CInt(relativeBottomNum)
        For Each pWall As Element In colCrossWall
            Dim wallUpLine As Integer = 0
            Dim wallDownLine As Integer = 0
            ' This call fills the wall bottom before the wall top, the reverse of the argument
            ' order in the girder call above.
            MemoryProperDataClass.GetWallAbsoluteUDHeight(pWall.Document, pWall, wallDownLine, wallUpLine)
            wallUpLine = CInt(wallUpLine)
            wallDownLine = CInt(wallDownLine)
            ' Unlike the solid-based variants, there is no separate check for a wall top lying
            ' exactly at the girder bottom; only IsCross decides.
            If IsCross(absoluteBottomNum, relativeBottomNum,
                        wallUpLine, wallDownLine, 0) Then
                wallMidLine = GetWallMidlineObj(pWall)
                wallMidLine = GetExtendWallLocation(wallMidLine, pWall, colCrossWall)
                If wallMidLine Is Nothing Then
                    Continue For
                End If
                Dim pWallWidth As Double = 0
                If TypeOf pWall Is Wall Then
                    Dim pWallWall As Wall = pWall
                    pWallWidth = pWallWall.Width * 304.8
                End If
                ' The reach passed is twice girderPly plus the wall width; for a girder thickness
                ' of 200 and a 240 mm wall that is 640.
                If HaveGirderUnderWall1(griderLineObj, girderPly * 2 + pWallWidth,
                    wallMidLine) Then
                    haveWall = True
                    Dim bufferWallObj As GraphicsBlock = GetAreaObj(wallMidLine, pWallWidth / 2)
                    If IsSameDirect(griderCalcObj, wallMidLine) AndAlso IsOverGraphy1(bufferWallObj,
                                                                                      griderAreaObj) Then
                        ' A distance of -1 ends the whole method with True. reCalcObjs stays as
                        ' the caller passed it, and any later walls are not examined.
                        Dim towObjDist As Double = GetTowObjDist(griderCalcObj, wallMidLine)
                        If towObjDist = -1 Then Return True
                        ' The midline is shifted by that distance using the calc object's start
                        ' point held in moveVec. The buffer is then built around the shifted line,
                        ' so the cut is made where the moved line lies rather than at the wall's
                        ' own midline.
                        Dim moveObj As GraphicsBlock = GetMoveObj(wallMidLine, towObjDist, moveVec)
                        If lineNextToObjs Is Nothing Then
                            ReDim lineNextToObjs(0)
                        Else
                            ReDim Preserve lineNextToObjs(lineNextToObjs.Length)
                        End If
                        lineNextToObjs(lineNextToObjs.Length - 1) = GetAreaObj(moveObj, pWallWidth / 2)
                    End If
                End If
            End If
        Next
        If haveWall Then
            ' This is reached when some wall passed the alignment test but none passed the
            ' direction and overlap test; the girder is then reported as needing no further
            ' calculation.
            If lineNextToObjs Is Nothing Then Return True
            ' The cutting below matches HaveWallUnder: pieces are cut buffer by buffer, and a
            ' piece with no leftover parts is kept whole.
            Dim layerObjs() As GraphicsBlock = {griderCalcObj}
            For Each lineObj In lineNextToObjs
                Dim tmpObjs() As GraphicsBlock = Nothing
                For Each loopObj In layerObjs
                    If IsFullContain(loopObj, lineObj) Then Continue For
                    If Not IsOnObjPath(lineObj, loopObj) Then
                        Dim notOverObjs() As GraphicsBlock = Nothing
                        GetOverNotObj1Line(GraphicsMathLib.PubModule.CadObj, loopObj, lineObj, notOverObjs)
                        If notOverObjs Is Nothing OrElse notOverObjs.Length = 0 Then
                            If tmpObjs Is Nothing Then
                                ReDim tmpObjs(0)
                            Else
                                ReDim Preserve tmpObjs(tmpObjs.Length)
                            End If
                            tmpObjs(tmpObjs.Length - 1) = loopObj
                        Else
                            For Each notOverObj In notOverObjs
                                If tmpObjs Is Nothing Then
                                    ReDim tmpObjs(0)
                                Else
                                    ReDim Preserve tmpObjs(tmpObjs.Length)
                                End If
                                tmpObjs(tmpObjs.Length - 1) = notOverObj
                            Next
                        End If
                    End If
                Next
                If tmpObjs Is Nothing Then
                    layerObjs = Nothing
                    Exit For
                End If
                layerObjs = tmpObjs
            Next
            ' Nothing here means every piece was removed, so True is returned.
            reCalcObjs = layerObjs
            If reCalcObjs Is Nothing Then
                Return True
            End If
            Return False
        End If
        ' No wall passed the alignment test, so the girder goes back whole.
        ReDim reCalcObjs(0)
        reCalcObjs(0) = griderCalcObj
        Return False
    End Function
    ''' <summary>
    ''' Selects walls like HaveWallUnder, using the solid bounding box and parallelism. Builds
    ''' buffers like HaveWallUnder1, around the moved midline. Its cutting rule is stricter: a piece
    ''' is carried forward only as the leftover parts GetOverNotObj1Line returns, so a piece with no
    ''' leftover parts disappears.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function HaveWallUnder2(colCrossWall As Collection, girderElem As Element, griderAreaObj As GraphicsBlock,
                                    griderLineObj As GraphicsBlock, griderCalcObj As GraphicsBlock, girderPly As Integer,
                                    ByRef reCalcObjs() As GraphicsBlock) As Boolean
        If griderCalcObj Is Nothing Then
            Return True
        End If
        Dim moveVec As New PointDouble
        griderCalcObj.GetBegEndPoint(moveVec, New PointDouble)
        Dim haveWall As Boolean = False
        Dim wallMidLine As GraphicsBlock = Nothing
        Dim lineNextToObjs() As GraphicsBlock = Nothing
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) Then
            haveWall = False
            ReDim reCalcObjs(0)
            reCalcObjs(0) = griderCalcObj
            Return False
        End If
        Dim absoluteBottomNum As Double = 0
        Dim relativeBottomNum As Double = 0
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, relativeBottomNum, absoluteBottomNum)
        absoluteBottomNum = CInt(absoluteBottomNum)
        relativeBottomNum = CInt(relativeBottomNum)
        For Each pWall As Element In colCrossWall
            Dim wallSolids() As Solid = CalcGeometry3D.GetSolids(pWall, False, ViewDetailLevel.Fine)
            If (wallSolids Is Nothing OrElse wallSolids.Length = 0) Then
                Continue For
            End If
            Dim unionSolid As Solid = Intersect.GetUnionSolid(wallSolids)
            Dim wallBox As BoundingBoxXYZ = unionSolid.GetBoundingBox()
            Dim wallUpLine, wallDownLine As Integer
            wallUpLine = CInt((wallBox.Max.Z + wallBox.Transform.Origin.Z) * 304.8)
            wallDownLine = CInt((wallBox.Min.Z + wallBox.Transform.Origin.Z) * 304.8)
            If IsCross(absoluteBottomNum, relativeBottomNum, wallUpLine, wallDownLine, 0) OrElse
                Math.Abs(relativeBottomNum - wallUpLine) < 0.00001 Then
                wallMidLine = GetWallMidlineObj(pWall)
                If wallMidLine Is Nothing Then
                    Continue For
                End If
                Dim pWallWidth As Double = 0
                If TypeOf pWall Is Wall Then
                    Dim pWallWall As Wall = pWall
                    pWallWidth = pWallWall.Width * 304.8
                End If
                If IsParallelObj(griderLineObj, wallMidLine) Then
                    wallMidLine = GetExtendWallLocation(wallMidLine, pWall, colCrossWall)
                    Dim bufferWallObj As GraphicsBlock = GetAreaObj(wallMidLine, pWallWidth / 2)
                    If IsSameDirect(griderCalcObj, wallMidLine) AndAlso IsOverGraphy(bufferWallObj, griderAreaObj) Then
                        haveWall = True
                        ' As in HaveWallUnder1, -1 ends the method at once with True and leaves
                        ' reCalcObjs untouched.
                        Dim towObjDist As Double = GetTowObjDist(griderCalcObj, wallMidLine)
                        If towObjDist = -1 Then Return True
                        Dim moveObj As GraphicsBlock = GetMoveObj(wallMidLine, towObjDist, moveVec)
                        If lineNextToObjs Is Nothing Then
                            ReDim lineNextToObjs(0)
                        Else
                            ReDim Preserve lineNextToObjs(lineNextToObjs.Length)
                        End If
                        lineNextToObjs(lineNextToObjs.Length - 1) = GetAreaObj(moveObj, pWallWidth / 2)
                    End If
                End If
            End If
        Next
        If haveWall Then
            If lineNextToObjs Is Nothing Then Return True
            Dim layerObjs() As GraphicsBlock = {griderCalcObj}
            For Each lineObj In lineNextToObjs
                Dim tmpObjs() As GraphicsBlock = Nothing
                For Each loopObj In layerObjs
                    If IsFullContain(loopObj, lineObj) Then Continue For
                    If Not IsOnObjPath(lineObj, loopObj) Then
                        Dim notOverObjs() As GraphicsBlock = Nothing
                        GetOverNotObj1Line(GraphicsMathLib.PubModule.CadObj, loopObj, lineObj, notOverObjs)
                        ' The empty branch is what drops a piece with no leftover parts, whereas
                        ' HaveWallUnder keeps such a piece whole.
                        If notOverObjs Is Nothing OrElse notOverObjs.Length = 0 Then
                        Else
                            For Each notOverObj In notOverObjs
                                If tmpObjs Is Nothing Then
                                    ReDim tmpObjs(0)
                                Else
                                    ReDim Preserve tmpObjs(tmpObjs.Length)
                                End If
                                tmpObjs(tmpObjs.Length - 1) = notOverObj
                            Next
                        End If
                    End If
                Next
                If tmpObjs Is Nothing Then
                    layerObjs = Nothing
                    Exit For
                End If
                layerObjs = tmpObjs
            Next
            ' When every piece is gone, True is returned without writing reCalcObjs, so the
            ' caller's array survives; only a non-empty result is assigned.
            If layerObjs Is Nothing Then
                Return True
            Else
                reCalcObjs = layerObjs
            End If
            If reCalcObjs Is Nothing Then
                Return True
            End If
            Return False
        End If
        ' No qualifying wall was found, so the girder goes back whole for calculation.
        ReDim reCalcObjs(0)
        reCalcObjs(0) = griderCalcObj
        Return False
    End Function
    ''' <summary>
    ''' Appends to reCalcObjs the pieces of the girder calc object that lie over qualifying walls.
    ''' Wall selection and buffer building match HaveWallUnder2. The result is False with no walls,
    ''' no qualifying wall or no overlap. A missing calc object or a -1 wall distance gives True.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function HaveWallUnder3(colCrossWall As Collection, girderElem As Element, griderAreaObj As GraphicsBlock,
                                    griderLineObj As GraphicsBlock, griderCalcObj As GraphicsBlock, girderPly As Integer,
                                    ByRef reCalcObjs() As GraphicsBlock) As Boolean
        If griderCalcObj Is Nothing Then
            Return True
        End If
        Dim moveVec As New PointDouble
        griderCalcObj.GetBegEndPoint(moveVec, New PointDouble)
        Dim haveWall As Boolean = False
        Dim wallMidLine As GraphicsBlock = Nothing
        Dim lineNextToObjs() As GraphicsBlock = Nothing
        ' Unlike the other variants, an empty wall collection returns False without writing
        ' reCalcObjs.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) Then
            haveWall = False
            Return False
        End If
        Dim absoluteBottomNum As Double = 0
        Dim relativeBottomNum As Double = 0
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, relativeBottomNum, absoluteBottomNum)
        absoluteBottomNum = CInt(absoluteBottomNum)
        relativeBottomNum = CInt(relativeBottomNum)
        For Each pWall As Element In colCrossWall
            Dim wallSolids() As Solid = CalcGeometry3D.GetSolids(pWall, False, ViewDetailLevel.Fine)
            If (wallSolids Is Nothing OrElse wallSolids.Length = 0) Then
                Continue For
            End If
            Dim unionSolid As Solid = Intersect.GetUnionSolid(wallSolids)
            Dim wallBox As BoundingBoxXYZ = unionSolid.GetBoundingBox()
            Dim wallUpLine, wallDownLine As Integer
            wallUpLine = CInt((wallBox.Max.Z + wallBox.Transform.Origin.Z) * 304.8)
            wallDownLine = CInt((wallBox.Min.Z + wallBox.Transform.Origin.Z) * 304.8)
            If IsCross(absoluteBottomNum, relativeBottomNum, wallUpLine, wallDownLine, 0) OrElse
                Math.Abs(relativeBottomNum - wallUpLine) < 0.00001 Then
                wallMidLine = GetWallMidlineObj(pWall)
                If wallMidLine Is Nothing Then
                    Continue For
                End If
                Dim pWallWidth As Double = 0
                If TypeOf pWall Is Wall Then
                    Dim pWallWall As Wall = pWall
                    pWallWidth = pWallWall.Width * 304.8
                End If
                If IsParallelObj(griderLineObj, wallMidLine) Then
                    wallMidLine = GetExtendWallLocation(wallMidLine, pWall, colCrossWall)
                    Dim bufferWallObj As GraphicsBlock = GetAreaObj(wallMidLine, pWallWidth / 2)
                    If IsSameDirect(griderCalcObj, wallMidLine) AndAlso IsOverGraphy(bufferWallObj, griderAreaObj) Then
                        haveWall = True
                        Dim towObjDist As Double = GetTowObjDist(griderCalcObj, wallMidLine)
                        If towObjDist = -1 Then Return True
                        Dim moveObj As GraphicsBlock = GetMoveObj(wallMidLine, towObjDist, moveVec)
                        If lineNextToObjs Is Nothing Then
                            ReDim lineNextToObjs(0)
                        Else
                            ReDim Preserve lineNextToObjs(lineNextToObjs.Length)
                        End If
                        lineNextToObjs(lineNextToObjs.Length - 1) = GetAreaObj(moveObj, pWallWidth / 2)
                    End If
                End If
            End If
        Next
        If haveWall Then
            If lineNextToObjs Is Nothing Then Return False
            Dim holeAreaPts() As PointDouble = Nothing
            ' The point list starts with the calc object's own ends, so the split segments cover
            ' its full length.
            ReDim holeAreaPts(1)
            griderCalcObj.GetBegEndPoint(holeAreaPts(0), holeAreaPts(1))
            Dim overBottomObjs() As GraphicsBlock = Nothing
            For Each loopObj In lineNextToObjs
                Dim overobjs() As GraphicsBlock = Nothing
                ' Each overlap of the calc object with a buffer is recorded both as an object and
                ' as its two end points, appended as a pair.
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, griderCalcObj, loopObj, overobjs)
                If overobjs Is Nothing OrElse overobjs.Length = 0 Then Continue For
                For Each overObj In overobjs
                    If overBottomObjs Is Nothing Then
                        ReDim overBottomObjs(0)
                    Else
                        ReDim Preserve overBottomObjs(overBottomObjs.Length)
                    End If
                    overBottomObjs(overBottomObjs.Length - 1) = overObj
                    Dim tmpPts() As PointDouble = New PointDouble(1) {}
                    overObj.GetBegEndPoint(tmpPts(0), tmpPts(1))
                    If holeAreaPts Is Nothing Then
                        ReDim holeAreaPts(1)
                    Else
                        ' ReDim Preserve to Length + 1 raises the upper bound by two, giving
                        ' exactly the slots filled below; for example, 2 points grow to 4, with
                        ' indices 2 and 3 new.
                        ReDim Preserve holeAreaPts(holeAreaPts.Length + 1)
                    End If
                    holeAreaPts(holeAreaPts.Length - 2) = tmpPts(0)
                    holeAreaPts(holeAreaPts.Length - 1) = tmpPts(1)
                Next
            Next
            ' No overlap with any buffer means no piece lies over a wall.
            If overBottomObjs Is Nothing Then Return False
            '过滤截取的所有点
            ComponentMath.OrderLineArc(holeAreaPts, griderCalcObj)
            ' After OrderLineArc arranges the points with respect to the calc object, each
            ' consecutive pair forms a candidate segment. Zero-length pairs caused by shared
            ' points are skipped.
            For lineCount = 0 To holeAreaPts.Length - 2
                If IsSamePoint(holeAreaPts(lineCount), holeAreaPts(lineCount + 1)) Then Continue For
                ' A segment counts as over a wall when its start matches an overlap part's start
                ' or IsBreakLine holds for that start against a part; matching a part's end only
                ' moves on to the next part. For example, with ends 0 and 6000 and an overlap of
                ' 2000–4000 ordered as 0, 2000, 4000, 6000, segment 2000–4000 is taken because
                ' 2000 is a part start.
                Dim isNextCrossline As Boolean = True
                For allCrossCount = 0 To overBottomObjs.Length - 1
                    Dim tmpPts() As PointDouble = New PointDouble(1) {}
                    overBottomObjs(allCrossCount).GetBegEndPoint(tmpPts(0), tmpPts(1))
                    ' Each part's ends are ordered in the same way as the point list, so "start"
                    ' refers to the same side for both.
                    ComponentMath.OrderLineArc(tmpPts, griderCalcObj)
                    If IsSamePoint(holeAreaPts(lineCount), tmpPts(0)) Then
                        isNextCrossline = False
                        Exit For
                    ElseIf IsSamePoint(holeAreaPts(lineCount), tmpPts(1)) Then
                        Continue For
                    ElseIf IsBreakLine(tmpPts(0), tmpPts(1), holeAreaPts(lineCount)) Then
                        isNextCrossline = False
                        Exit For
                    End If
                Next
                If Not isNextCrossline Then
                    ' A polyline calc object gives a straight segment between the two points. Any
                    ' other object is rebuilt as an arc, using the centre and radius derived from
                    ' its DblMbr and the angles of the two points.
                    If TypeOf griderCalcObj Is PolyLineBlock Then
                        If reCalcObjs Is Nothing Then
                            ReDim reCalcObjs(0)
                        Else
                            ReDim Preserve reCalcObjs(reCalcObjs.Length)
                        End If
                        reCalcObjs(reCalcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(holeAreaPts(lineCount), holeAreaPts(lineCount + 1))
                    Else
                        If reCalcObjs Is Nothing Then
                            ReDim reCalcObjs(0)
                        Else
                            ReDim Preserve reCalcObjs(reCalcObjs.Length)
                        End If
                        Dim begAngle As Double = 0.0R
                        Dim endAngle As Double = 0.0R
                        Dim origionPt As PointDouble = ComponentMath.GetOriginPtByMbr(griderCalcObj.DblMbr)
                        Dim newR As Double = ComponentMath.GetRadiusByMbr(griderCalcObj.DblMbr)
                        LayerObjectClass.GetBegEndPtAngle(holeAreaPts(lineCount), holeAreaPts(lineCount + 1), griderCalcObj, begAngle, endAngle)
                        reCalcObjs(reCalcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(origionPt, newR, begAngle, endAngle)
                    End If
                End If
            Next
            ' reCalcObjs may already hold items passed in by the caller, in which case True is
            ' returned even when no segment was added here.
            If reCalcObjs Is Nothing Then
                Return False
            End If
            Return True
        End If
        ' No qualifying wall was found, so the result is False and reCalcObjs is untouched.
        Return False
    End Function
End Class
