' Gathers the walls, boards, poles and girders around the current element and turns them into TJX
' lengths, heights and areas. GetSubQQ and GetSubTJX narrow colQQ and colTJX to elements whose
' line graphic overlaps CurGraphy. GetNQMDDHeight reads a height from a crossing board,
' CalcPoleLen and GirderKJPoleAndBiggerLen total overlap lengths with poles, and getGirderArea
' adds strip areas along girders. GetTJXParam runs the per-wall pass, setting the lineDecoUpHeight
' and lineDecoDownHeight fields that getGirderArea reads. It writes TJXParam as a flat collection
' of ten positional entries per wall.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports CadLib.ArcBlock
Imports ElevationLib
Imports Func
Imports GraphicsMathLib
Imports LockClass
Imports RevitLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Rebuilds colCrossQQ from scratch, so anything the caller held is dropped. An element is kept
    ''' only when its component line graphic overlaps CurGraphy, and colQQ order is preserved.
    ''' </summary>
    Private Sub GetSubQQ(ByRef colCrossQQ As Collection)
        colCrossQQ = New Collection
        For Each eleQQ As Element In colQQ
            Dim LineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, eleQQ)
            Dim ObjQQ As GraphicsBlock = CurGraphy
            If OverlayClass.IsOverLineGraphy(LineObj, ObjQQ) Then
                colCrossQQ.Add(eleQQ)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same filter as GetSubQQ, applied to colTJX. An empty colTJX still yields a new, non-Nothing
    ''' collection.
    ''' </summary>
    Private Sub GetSubTJX(ByRef colCrossTJX As Collection)
        colCrossTJX = New Collection
        For Each eleTJX As Element In colTJX
            Dim LineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, eleTJX)
            Dim ObjTJX As GraphicsBlock = CurGraphy
            If OverlayClass.IsOverLineGraphy(LineObj, ObjTJX) Then
                colCrossTJX.Add(eleTJX)
            End If
        Next
    End Sub
    '工具函数
    '根据插层得到内墙面的上下高
    Private Function GetNQMDDHeight(ByVal colCrossTp As Collection, ByVal NQM As Element, Optional ByRef IsNum As Boolean = False) As Double
        ' Returns the value for the first board in collection order that qualifies. The result is
        ' 0 when none does, and IsNum is then left as the caller passed it.
        If colCrossTp Is Nothing OrElse colCrossTp.Count = 0 Then Return 0
        Dim NQMDown As Integer = 0, NQMUp As Double = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, NQM, NQMDown, NQMUp)
        Dim WallObj As GraphicsBlock = BaseGraphy.GetWallGraphy(NQM)
        Dim BoardDown As Integer = 0, BoardUp As Double = 0
        Dim TpObj As GraphicsBlock = Nothing
        For Each eleTp As Element In colCrossTp
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, eleTp, BoardDown, BoardUp)
            ' A board counts only if its absolute height range meets the wall's and its bottom
            ' area overlaps the wall's plan graphic.
            If BaseGraphy.IsCross(NQMDown, NQMUp, BoardDown, BoardUp) = True Then
                TpObj = BaseGraphy.GetBoardBottomAreaObj(eleTp)
                If OverlayClass.IsOverGraphy(WallObj, TpObj) = True Then
                    Dim bmsd As String = RevitDBOClass.GetPropertyValue(eleTp, "bmsd", m_doc)
                    If Not bmsd Is Nothing Then
                        ' A numeric bmsd is taken directly as the height and flagged with IsNum =
                        ' True.
                        If IsNumeric(bmsd) = True Then
                            IsNum = True
                            Return CDbl(bmsd)
                        Else
                            ' Text bmsd counts only when the wall top is at or below the board top
                            ' and the text names one of the two C20 concrete materials. The result
                            ' is board top plus 2 minus wall top, e.g. BoardUp 3000 and NQMUp 2990
                            ' give 12.
                            If Not NQMUp > BoardUp Then
                                If bmsd.Contains("C20mm细石混凝土") OrElse bmsd.Contains("C20细石混凝土") Then
                                    IsNum = False
                                    Return BoardUp + 2 - NQMUp
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Return 0
    End Function
    Private Function CalcPoleLen(ByVal colCrossPole As Collection, ByVal wall As Element, ByVal isT As Boolean, ByRef PoleObjs() As GraphicsBlock) As Double
        Dim PoleLen As Double = 0
        ' Returns the summed length of the wall line lying inside crossing poles. Each
        ' contributing pole area is appended to PoleObjs without clearing what the caller already
        ' put there.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Return 0
        Dim wallDown As Integer = 0, WallUp As Integer = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallDown, WallUp)
        Dim LineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)
        Dim eleKJ As Element
        For Each eleKJ In colCrossPole
            Dim groundKJ As Integer = 0, elevationKJ As Integer = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, eleKJ, groundKJ, elevationKJ)
            ' Only poles whose absolute height range meets the wall's are measured.
            If BaseGraphy.IsCross(wallDown, WallUp, groundKJ, elevationKJ) = True Then
                Dim lenKJ As Double = 0
                Dim objsKJ() As GraphicsBlock = Nothing
                Dim KJObj As GraphicsBlock = Nothing
                If MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, eleKJ, KJObj) Then
                    ' Splits the wall line by the pole area and sums the pieces inside, e.g.
                    ' pieces of 300 and 200 add 500.
                    OverlayClass.GetOverObj1Graphy(CadObj, LineObj, KJObj, objsKJ)
                    If Not objsKJ Is Nothing AndAlso objsKJ.Length <> 0 Then
                        For Each obj As GraphicsBlock In objsKJ
                            lenKJ += obj.CalcLen
                        Next
                        ' A pole with zero overlap length is neither counted nor recorded.
                        If lenKJ <> 0 Then
                            PoleLen += lenKJ
                            ' Grows the array by one slot each time, so the last index holds the
                            ' pole just added.
                            If PoleObjs Is Nothing Then
                                ReDim PoleObjs(0)
                            Else
                                ReDim Preserve PoleObjs(PoleObjs.Length)
                            End If
                            PoleObjs(PoleObjs.Length - 1) = KJObj
                        End If
                    End If
                End If
            End If
        Next
        Return PoleLen
    End Function
    '过滤正常梁
    Private Function getGirderArea(ByVal colCrossGirder As Collection, ByVal Obj As GraphicsBlock, ByVal wallElem As Element, ByRef formula As String, ByRef colAddBottomGirder As Collection) As Double
        ' Returns the area of strips between Obj and parallel girders, building a matching text in
        ' formula. Girders whose id is already a key in colAddBottomGirder are skipped, and each
        ' girder used is added there, so calls sharing that collection count a girder once.
        ' colAddBottomGirder must not be Nothing.
        If Obj Is Nothing Then Return 0
        ' Arc graphics give 0.
        If TypeOf Obj Is ArcBlock Then Return 0
        Dim totalArea As Double = 0

        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return 0

        Dim girderDown As Integer = 0, girderUp As Integer = 0
        ' The vertical window comes from the lineDecoUpHeight and lineDecoDownHeight fields, which
        ' GetTJXParam sets for each wall it visits.
        girderUp = lineDecoUpHeight
        girderDown = lineDecoDownHeight
        Dim wallObj As GraphicsBlock = BaseGraphy.GetWallGraphy(wallElem)
        Dim width As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wallElem)
        Dim wallObjLP As PointDouble, wallObjR As PointDouble
        ' End points of the wall's component line, used below to tell which side of the wall the
        ' girder starts on.
        MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wallElem).GetBegEndPoint(wallObjLP, wallObjR)
        For Each eleBK As Element In colCrossGirder
            If colAddBottomGirder.Contains(eleBK.Id.IntegerValue) = False Then
                Dim groundBK As Integer = 0, elevationBK As Integer = 0
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, eleBK, elevationBK, groundBK)
                If BaseGraphy.IsCross(girderUp, girderDown, groundBK, elevationBK) = True Then
                    Dim BKObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(eleBK)
                    If OverlayClass.IsOverGraphy(wallObj, BKObj) = True Then
                        Dim bkObjtp As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, eleBK)
                        If bkObjtp IsNot Nothing AndAlso TypeOf bkObjtp Is PolyLineBlock Then
                            Dim ObjLPTp As PointDouble, ObjRPTp As PointDouble
                            Dim bkObjLPtp As PointDouble, bkObjRPtp As PointDouble
                            Obj.GetBegEndPoint(ObjLPTp, ObjRPTp)
                            bkObjtp.GetBegEndPoint(bkObjLPtp, bkObjRPtp)
                            If ComponentMath.IsParallel(ObjLPTp, ObjRPTp, bkObjLPtp, bkObjRPtp) Then
                                ' ptToLineDist is how far Obj's start lies from the girder line;
                                ' bkWallToPoleDist is how far the girder's start lies from the
                                ' wall line.
                                Dim ptToLineDist As Double = ComponentMath.GetPtToLine(bkObjLPtp, bkObjRPtp, ObjLPTp)
                                Dim bkWallToPoleDist As Double = ComponentMath.GetPtToLine(wallObjLP, wallObjR, bkObjLPtp)
                                Dim tjxdg As Integer = 0, tjxdx As Integer = 0
                                MemoryProperDataClass.GetGriderHeight(m_doc, eleBK, tjxdx, tjxdg, m_app)
                                ' Only girders lying within half of tjxdg of Obj are used, e.g.
                                ' tjxdg 400 admits offsets under 200.
                                If tjxdg / 2 - ptToLineDist > 0 Then
                                    ' Shifts Obj by that offset toward the girder start and keeps
                                    ' the part lying on the girder line.
                                    Dim lenCrossArea As GraphicsBlock = LayerObjectClass.GetMoveObj(Obj, CInt(ptToLineDist), bkObjLPtp)
                                    Dim crossParentKJObj As GraphicsBlock = LayerObjectClass.GetCrossPartObj(lenCrossArea, bkObjtp)
                                    If Not crossParentKJObj Is Nothing Then
                                        ' The part's length already taken up by crossing poles is
                                        ' subtracted from the strip length.
                                        Dim lenGirder As Double = GirderKJPoleAndBiggerLen(eleBK, crossParentKJObj)
                                        ' A girder starting beyond half the wall thickness from
                                        ' the wall line gets height tjxdg/2 plus the offset,
                                        ' otherwise tjxdg/2 minus it. E.g. tjxdg 400, offset 50,
                                        ' part 3000 and pole overlap 500 give 2500 × 250 = 625000
                                        ' or 2500 × 150 = 375000.
                                        If bkWallToPoleDist > width / 2 Then
                                            totalArea += (crossParentKJObj.CalcLen - lenGirder) * (tjxdg / 2 + ptToLineDist)
                                            ' The formula text is in metres, with both factors
                                            ' divided by 1000 and joined by the Ren6 and Ren3
                                            ' resource strings.
                                            formula &= CTDbl((crossParentKJObj.CalcLen - lenGirder) / 1000) & ExternalStrings.GetString("Ren6") & CTDbl((tjxdg / 2 + ptToLineDist) / 1000) & ExternalStrings.GetString("Ren3")
                                        Else
                                            totalArea += (crossParentKJObj.CalcLen - lenGirder) * (tjxdg / 2 - ptToLineDist)
                                            formula &= CTDbl((crossParentKJObj.CalcLen - lenGirder) / 1000) & ExternalStrings.GetString("Ren6") & CTDbl((tjxdg / 2 - ptToLineDist) / 1000) & ExternalStrings.GetString("Ren3")
                                        End If
                                        ' The id is stored as both item and key, so the Contains
                                        ' check above finds it on later passes.
                                        colAddBottomGirder.Add(eleBK.Id.IntegerValue, eleBK.Id.IntegerValue)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return totalArea
    End Function
    '梁和柜子搭接长度（带相交），用踢脚线长度扣除，LB1中用
    Private Function GirderKJPoleAndBiggerLen(ByVal girderElem As Element, ByVal girderObj As GraphicsBlock) As Double
        ' Sums how much of girderObj lies inside the plan areas of poles whose height range meets
        ' the girder's. Poles that IsGZZ reports as fixed are left out, and an empty colPole gives
        ' 0.
        Dim totalGriderLenB As Integer = 0
        If colPole Is Nothing OrElse colPole.Count = 0 Then Return 0
        Dim girderDown As Integer = 0, girderUp As Integer = 0
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, girderUp, girderDown)
        Dim GJZZ As New Judgement
        If colPole IsNot Nothing And colPole.Count > 0 Then
            For Each elepole As Element In colPole
                If GJZZ.IsGZZ(m_doc, elepole) = False Then '过滤固定柜子
                    Dim groundKJ As Integer = 0, elevationKJ As Integer = 0
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elepole, groundKJ, elevationKJ)
                    If BaseGraphy.IsCross(girderDown, girderUp, groundKJ, elevationKJ) = True Then
                        Dim KJObj As GraphicsBlock = Nothing
                        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elepole, KJObj)
                        If KJObj IsNot Nothing Then
                            ' Each pole's crossing length is held as Integer before it is added.
                            Dim lenB As Integer = GraphyMath.GetLineAreaCrossLen(girderObj, KJObj)
                            If lenB <> 0 Then totalGriderLenB += lenB
                        End If
                    End If
                End If
            Next
        End If
        Return totalGriderLenB
    End Function
    Private Sub GetTJXParam(ByVal tjxGraphy As GraphicsBlock, ByVal wlist As List(Of Wall), ByRef TJXParam As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass, ByRef mlcParam As Collection)
        ' Both output collections are replaced at the start, so an empty wlist returns two empty
        ' collections.
        TJXParam = New Collection
        mlcParam = New Collection
        If wlist Is Nothing OrElse wlist.Count = 0 Then Return

        Dim roomDown As Integer = 0, roomUp As Integer = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, roomDown, roomUp)
        ' roomDown, roomUp and roomH come from curEle and are the same for every wall.
        Dim roomH As Integer = GetWallHeight(m_doc, curEle)

        Dim lenVal As Integer = 0
        Dim width As Double = 0
        Dim tjxHeight As Integer = 0
        Dim nqLen As Double = 0
        Dim ChuangParam As Collection = Nothing
        Dim qmdArea As Double = 0
        Dim qmdStr As String = String.Empty

        For index As Integer = 0 To wlist.Count - 1
            Dim nTjxHeight As Integer = 0
            Dim curWall As Element = wlist(index)
            Dim LineObj1 As GraphicsBlock = Nothing

            '【1】内侧踢脚线取与墙面平行中线，外侧取与实体的同向边 
            Dim TjxObjUp As GraphicsBlock = Nothing
            '【2】幕墙要提为墙裙-踢脚线的限高
            GetLineDecorateUpDownheight(m_doc, curWall, curEle, lineDecoUpHeight, lineDecoDownHeight)
            ' The call above refreshes lineDecoUpHeight and lineDecoDownHeight for this wall; they
            ' are copied to intOutUpHeight and intOutDownHeight below.
            Dim TjxObjDown As GraphicsBlock = Nothing
            Dim WallParallel As GraphicsBlock() = GetWallSideParallelMidLine(curWall, True)
            ' Starting at Integer.MaxValue lets the first candidate win. The loop ends with the
            ' wall side line nearest tjxGraphy by absolute distance, and dist holds that distance.
            Dim dist As Double = Integer.MaxValue
            If Not WallParallel Is Nothing Then
                For Each TjxObj As GraphicsBlock In WallParallel
                    Dim nDist As Double = Math.Abs(GetTwoObjDist(tjxGraphy, TjxObj))
                    If nDist < dist Then
                        TjxObjDown = TjxObj
                        dist = nDist
                    End If
                Next
            End If
            Dim lineobj0 As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curWall)
            ' TjxObjUp is built only when tjxGraphy runs parallel to the wall; otherwise it stays
            ' Nothing and the fallback group below is written. A wall with no nearest side line,
            ' or whose shifted overlap is empty, is skipped.
            If LayerObjectClass.IsParallelObj(tjxGraphy, lineobj0) = True Then
                LineObj1 = TjxObjDown
                If LineObj1 Is Nothing Then Continue For
                If TypeOf (tjxGraphy) Is PolyLineBlock Then LineObj1 = GetWallExtensionSideLine(curWall, LineObj1, Me.colWallLB) '与墙平行的线长度截取
                Dim pt1 As New PointDouble, pt2 As New PointDouble
                LineObj1.GetBegEndPoint(pt1, pt2)
                ' Shifts tjxGraphy by dist toward the side line's start and keeps its overlap with
                ' that line as the run along this wall.
                Dim movelineobj As GraphicsBlock = LayerObjectClass.GetMoveObj(tjxGraphy, dist, pt1)
                TjxObjUp = LayerObjectClass.GetCrossPartObj(LineObj1, movelineobj)
                If TjxObjUp Is Nothing Then Continue For
            End If
            Dim LineObj3 As GraphicsBlock = Nothing
            '扣除墙线装饰拓扑
            Dim TjxObjDowndeco As GraphicsBlock = GetDecorateMoveToWallLocationLine(curWall, curEle)
            ' LineObj3 is the part of the wall line under the decoration line, and the door,
            ' window and MLC routines measure against it.
            LineObj3 = LayerObjectClass.GetCrossPartObj(lineobj0, TjxObjDowndeco)
            intOutUpHeight = lineDecoUpHeight
            intOutDownHeight = lineDecoDownHeight

            ChuangParam = New Collection
            ' The fallback writes one ten-entry group from the whole tjxGraphy length and the room
            ' heights, then returns at once, so later walls are not processed. Its sixth entry is
            ' roomDown, where the normal group holds wall thickness.
            If TjxObjUp Is Nothing Then
                TJXParam.Add(tjxGraphy.CalcLen)
                If Not LayerObjectClass.IsParallelObj(tjxGraphy, lineobj0) Then TJXParam.Add(0) Else TJXParam.Add(0)
                TJXParam.Add(0)
                If Not GetWallHeight(m_doc, curWall) = 0 Then
                    TJXParam.Add(roomH)
                Else
                    TJXParam.Add(0)
                End If
                TJXParam.Add(New Collection)
                TJXParam.Add(roomDown)
                TJXParam.Add(roomUp)
                TJXParam.Add(ChuangParam)
                TJXParam.Add(qmdArea)
                TJXParam.Add(qmdStr)
                Return
            End If

            lenVal = TjxObjUp.CalcLen
            Dim mcdformula As String = ""
            ' The door, window and MLC routines share ChuangParam and mcdformula. The mccd value
            ' from CalcTJXQQMLCLength is then added to nTjxHeight.
            CalcDoorArea(Me.colMCD, LineObj3, nTjxHeight, curWall, ChuangParam, mcdformula, Nothing, Nothing, QM3DCheckIdClass, False)
            CalcTJXWindowParam(Me.colMCD, LineObj3, nTjxHeight, curWall, ChuangParam, mcdformula, Nothing, Nothing, QM3DCheckIdClass)

            Dim mccd As Double = CalcTJXQQMLCLength(Me.colMCD, Me.curEle, curWall)
            nTjxHeight += mccd
            Dim mlcFormula As String = String.Empty
            CalcMLCArea(Me.colMCD, LineObj3, Me.curEle, curWall, mlcFormula, 0, Nothing, mlcParam, QM3DCheckIdClass, True)
            Dim qmdAreaTp As Double = CalcTJXQQMLCArea(Me.colMCD, Me.curEle, curWall, mlcFormula, QM3DCheckIdClass)
            ' qmdArea and qmdStr are running totals across walls, so each group carries the sum up
            ' to and including its own wall. Each wall's formula is wrapped in Ren4 and Ren5.
            qmdArea += qmdAreaTp
            If qmdStr = "" Then
                qmdStr = ExternalStrings.GetString("Ren4") & mlcFormula & ExternalStrings.GetString("Ren5")
            Else
                qmdStr &= ExternalStrings.GetString("Ren4") & mlcFormula & ExternalStrings.GetString("Ren5")
            End If

            width = MemoryProperDataClass.GetWallPlyByType(m_doc, curWall)

            Dim collTjxQMlen As New Collection '这个是全部需要样式的空剪部分

            GetTJXWindowParam(Me.colMCD, curWall, LineObj3, collTjxQMlen, QM3DCheckIdClass) '普通量木作一段 

            tjxHeight = roomH

            ' The normal group holds ten positional entries: run length, nqLen, nTjxHeight, room
            ' height, cut pieces, wall thickness, room top, ChuangParam, running area and running
            ' formula. Readers rely on this order and count.
            TJXParam.Add(lenVal)
            TJXParam.Add(nqLen)
            TJXParam.Add(nTjxHeight)
            TJXParam.Add(tjxHeight)
            TJXParam.Add(collTjxQMlen)
            TJXParam.Add(width)
            TJXParam.Add(roomUp)
            TJXParam.Add(ChuangParam)
            TJXParam.Add(qmdArea)
            TJXParam.Add(qmdStr)
        Next
    End Sub
End Class
