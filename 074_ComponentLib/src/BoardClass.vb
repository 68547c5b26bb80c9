' Builds, relabels, redraws and copies board outlines. Each board is a pair of CAD objects: an
' outline on one layer and a caption text on another, and both records share one fid taken from
' ProjFid. DrawBoard and CreateOutMidBoard turn a Collection of UserPoint picks into polyline and
' arc pieces and place a label with GetLabLoction. Both then call ApendBoard, which writes the
' outline with AddUnion and the caption with AddFont using one GraphyRec. CreateOutMidBoard walks
' consecutive edges, and GetBoradPartGraphy turns each corner into the next piece while advancing
' a shared running point. Delete, the fno-based ApendBoard overloads and CopyObj expect the
' caption layer number to be the outline layer number plus one.
Imports CadLib
Imports Func

Public Class BoardClass : Inherits BaseComponet
    ''' <summary>
    ''' PBCNO and PBFCNO are the unmapped outline and caption layer numbers. They are shared and
    ''' public, so a change to them affects only instances constructed afterward, because each
    ''' constructor maps them once into RealPBCNO and RealPBFCNO.
    ''' </summary>
    Public Shared PBCNO As Integer = 401
    Public Shared PBFCNO As Integer = 402
    Public RealPBCNO As Integer
    Public RealPBFCNO As Integer
    ''' <summary>
    ''' GetRealCNO maps the shared layer numbers once per instance. ChangeNameCPT, both ApendBoard
    ''' paths and GetOverBoardfid read the mapped values.
    ''' </summary>
    Public Sub New()
        RealPBCNO = GetRealCNO(PBCNO)
        RealPBFCNO = GetRealCNO(PBFCNO)
    End Sub
    ''' <summary>
    ''' Removes the fid from layer fno and from layer fno + 1. Callers must pass the outline layer,
    ''' not the caption layer, or the wrong neighbour layer is hit.
    ''' </summary>
    Public Overrides Function Delete(fno As Integer, fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
    End Function
    ''' <summary>
    ''' Re-types each board in fids. It copies the outline under a new record with a fresh fid and a
    ''' caption for type, copies the old caption text with the new caption under the same record so
    ''' the pair stays linked, then deletes the old pair. The screen is repainted once, after the
    ''' whole batch.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(fids() As Integer, type As Integer)
        Dim i As Integer
        Dim fid As Integer
        Dim PenCode As Integer
        Dim captionStr As String
        Dim tBlk As CadLib.GraphicsBlock
        Dim rec As CadLib.GraphyRec
        For i = 0 To fids.Length - 1
            fid = fids(i)
            tBlk = CadObj.GetObjValue(RealPBCNO, fid)
            ' The value EditLayParam returns for the old outline is kept as the new record's
            ' status, so the layer parameters carry over to the re-typed board.
            PenCode = Func.LayParamClass.EditLayParam(CadObj, RealPBCNO, fid, 0, 0)
            captionStr = Func.DBOperationClass.GetNameByType(type)
            rec = New CadLib.GraphyRec
            rec.status = PenCode
            rec.type = type
            rec.caption = captionStr
            ' A fresh fid is required because the old pair still exists until Delete runs at the
            ' end of this pass.
            rec.fid = ProjFid.NextVal
            CadObj.AppendObject(RealPBCNO, tBlk, rec)
            ' The old caption must be read here, before Delete below removes it. CType throws
            ' InvalidCastException if the object at this fid is not a TextObjectBlock.
            tBlk = CadObj.GetObjValue(RealPBFCNO, fid)
            CType(tBlk, CadLib.TextObjectBlock).TextStr = rec.caption
            ' Appending with the same rec gives the new caption the same fid and caption text as
            ' the new outline.
            CadObj.AppendObject(RealPBFCNO, tBlk, rec)
            ' Delete also clears RealPBCNO + 1, which is where the old caption is expected to sit.
            Delete(RealPBCNO, fid)
        Next
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Rebuilds a board from existing objects. Item 1 of the 1-based Collection is skipped, and
    ''' each later UserPoint names an object by fno and fid. Missing objects are dropped, polylines
    ''' go to LineObjs, and every other object is cast to ArcBlock, so any other type throws. If
    ''' nothing is found, both arrays stay Nothing and are passed on that way.
    ''' </summary>
    Public Sub DrawBoard(BoardPS As Collection)
        Dim LineObjs() As CadLib.PolyLineBlock = Nothing
        Dim ArcObjs() As CadLib.ArcBlock = Nothing
        Dim tObj As CadLib.GraphicsBlock = Nothing
        For i As Integer = 2 To BoardPS.Count
            tObj = CadObj.GetObjValue(CType(BoardPS.Item(i), UserPoint).fno, CType(BoardPS.Item(i), UserPoint).fid)
            If tObj Is Nothing Then
                Continue For
            End If
            If TypeOf tObj Is CadLib.PolyLineBlock Then
                ' Arrays grow by one slot. ReDim(0) gives length 1, and ReDim Preserve(Length)
                ' adds one more, so the newest object always lands at Length - 1.
                If LineObjs Is Nothing Then
                    ReDim LineObjs(0)
                    LineObjs(LineObjs.Length - 1) = CType(tObj, CadLib.PolyLineBlock)
                Else
                    ReDim Preserve LineObjs(LineObjs.Length)
                    LineObjs(LineObjs.Length - 1) = CType(tObj, CadLib.PolyLineBlock)
                End If
            Else
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1) = CType(tObj, CadLib.ArcBlock)
            End If
        Next
        ' The label point comes from the collected pieces, so it depends on which objects survived
        ' the lookup.
        Dim tempPt As CadLib.PointDouble = GetLabLoction(LineObjs, ArcObjs)
        ApendBoard(LineObjs, ArcObjs, tempPt, Me.GetCurType)
    End Sub
    ''' <summary>
    ''' Adds a new board. The status comes from ApendLayParam and one pen code from the type, used
    ''' for the outline's pen and pattern and for the caption. The same graphyrec goes to both
    ''' calls, so the outline and caption share one fid and caption.
    ''' </summary>
    Public Sub ApendBoard(lineObjs As CadLib.PolyLineBlock(), ArcObjs As CadLib.ArcBlock(), temppt As CadLib.PointDouble, type As Integer)
        Dim status As Integer = Func.LayParamClass.ApendLayParam
        Dim pencode As Integer
        Dim graphyrec As CadLib.GraphyRec = New CadLib.GraphyRec
        graphyrec.fid = ProjFid.NextVal
        graphyrec.type = type
        graphyrec.status = status
        graphyrec.caption = Func.DBOperationClass.GetNameByType(graphyrec.type)
        pencode = Func.DBOperationClass.GetLayPenCode(graphyrec.type)
        AddUnion(RealPBCNO, graphyrec, CadObj, lineObjs, ArcObjs, pencode, pencode)
        AddFont(RealPBFCNO, graphyrec, CadObj, temppt, temppt, pencode)
    End Sub
    ''' <summary>
    ''' Rebuilds a board linked to an existing pair at fno and fid. Status comes from EditLayParam,
    ''' and pen codes are copied from the old outline and old caption. If the old outline is
    ''' missing, the pen code stays 0. If only the caption is missing, the caption reuses the
    ''' outline's code, for example outline 7 with no caption gives caption 7.
    ''' </summary>
    Public Sub ApendBoard(lineObjs As CadLib.PolyLineBlock(), ArcObjs As CadLib.ArcBlock(), temppt As CadLib.PointDouble, type As Integer, fno As Integer, fid As Integer)
        Dim status As Integer = Func.LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim graphyrec As CadLib.GraphyRec = New CadLib.GraphyRec
        graphyrec.fid = ProjFid.NextVal
        graphyrec.type = type
        graphyrec.status = status
        graphyrec.caption = Func.DBOperationClass.GetNameByType(graphyrec.type)
        Dim pencode As Integer = 0
        Dim tempblk As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If tempblk IsNot Nothing Then
            pencode = tempblk.PenCode
        End If
        AddUnion(RealPBCNO, graphyrec, CadObj, lineObjs, ArcObjs, pencode, pencode)
        ' The old caption is looked up at fno + 1, the layer paired with the outline layer.
        tempblk = CadObj.GetObjValue(fno + 1, fid)
        If tempblk IsNot Nothing Then
            pencode = tempblk.PenCode
        End If
        AddFont(RealPBFCNO, graphyrec, CadObj, temppt, temppt, pencode)
    End Sub
    ''' <summary>
    ''' Same as the fno-based overload above, but takes a prepared UnionBlock. The pen and pattern
    ''' codes are written onto the caller's object before AddGraphy adds it to RealPBCNO.
    ''' </summary>
    Public Sub ApendBoard(UnionObj As CadLib.UnionBlock, temppt As CadLib.PointDouble, type As Integer, fno As Integer, fid As Integer)
        Dim status As Integer = Func.LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim graphyrec As CadLib.GraphyRec = New CadLib.GraphyRec
        graphyrec.fid = ProjFid.NextVal
        graphyrec.type = type
        graphyrec.status = status
        graphyrec.caption = Func.DBOperationClass.GetNameByType(graphyrec.type)
        Dim pencode As Integer = 0
        Dim tempblk As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If tempblk IsNot Nothing Then
            pencode = tempblk.PenCode
        End If
        UnionObj.PenCode = pencode
        UnionObj.PatternCode = pencode
        Me.AddGraphy(UnionObj, RealPBCNO, graphyrec)
        tempblk = CadObj.GetObjValue(fno + 1, fid)
        If tempblk IsNot Nothing Then
            pencode = tempblk.PenCode
        End If
        AddFont(RealPBFCNO, graphyrec, CadObj, temppt, temppt, pencode)
    End Sub
    ''' <summary>
    ''' Swaps in the given CadCore and fetches parallel FNos and Types arrays for pubid from the
    ''' database. Each FNos entry is mapped with GetRealCNO against PBCNO, and EditObjectOther is
    ''' called on every object of the matching type. There is one repaint per type. If no types are
    ''' returned, nothing is touched.
    ''' </summary>
    Public Overrides Sub ReDraw(theCadobj As CadLib.CadCore, pubid As Integer, graphytype As Integer)
        CadObj = theCadobj
        Dim FNos() As Integer = Nothing
        Dim Types() As Integer = Nothing
        Func.DBOperationClass.GetTypebyPubId(pubid, FNos, Types)
        If Types Is Nothing Then
            Exit Sub
        End If
        Dim fids() As Integer = Nothing
        Dim newfids() As Integer = Nothing
        For i As Integer = 0 To Types.Length - 1
            Dim tempfno As Integer = GetRealCNO(FNos(i), PBCNO)
            GetFidsByType(tempfno, CadObj, Types(i), fids)
            ' Types with no objects on their layer are skipped without a repaint.
            If fids Is Nothing OrElse fids.Length = 0 Then
                Continue For
            End If
            For j As Integer = 0 To fids.Length - 1
                If newfids Is Nothing Then
                    ReDim newfids(0)
                Else
                    ReDim Preserve newfids(newfids.Length)
                End If
                newfids(newfids.Length - 1) = fids(j)
                CadObj.EditObjectOther(tempfno, fids(j))
            Next
            CadObj.Repaint(1)
        Next
    End Sub
    ''' <summary>
    ''' Returns the first size value the database gives for the type, or 0 when there is no size.
    ''' Callers halve the result into an Integer: 300 gives 150, while 25 gives 12.5, which becomes
    ''' 12 because VB rounds half to even.
    ''' </summary>
    Private Function GetGirderWidth(type As Integer) As Integer
        Dim WH As Integer() = Nothing
        Func.DBOperationClass.GetMapInfoSize(type, WH)
        If WH Is Nothing Then
            Return 0
        End If
        Return WH(0)
    End Function
    ''' <summary>
    ''' Builds a board outline inside a closed ring of picks. For k of 2 or more, item k's fid and
    ''' Index describe the edge from point k-1 to point k, and item 1's fid is paired with the edge
    ''' from point 1 to point 2. Every object is read from item 1's fno. Edges whose Index is in
    ''' Indexs are offset by half their girder width. IsOver decides whether overlapping boards are
    ''' replaced or block the new one.
    ''' </summary>
    Public Sub CreateOutMidBoard(BoardPS As Collection, Indexs() As Integer, IsOver As Boolean)
        Dim LineObjs() As CadLib.PolyLineBlock
        Dim ArcObjs() As CadLib.ArcBlock
        Dim tPs() As CadLib.PointDouble
        Dim UnionObjs As New System.Drawing.Drawing2D.GraphicsPath
        Dim fno As Integer
        Dim Obj1, Obj2, tObj As CadLib.GraphicsBlock
        Dim objrec As CadLib.GraphyRec
        Dim interPt As CadLib.PointDouble
        Dim fid, index As Integer
        Dim girderW1, girderW2 As Integer
        Dim Arc As ArcShape
        Dim closeObj As New Func.CloseClass
        ' isInts decides the argument order for every intersection call below. When True, the next
        ' edge is passed first and GetBoradPartGraphy gets IsS = False.
        Dim isInts As Boolean = closeObj.IsInt(CadObj, BoardPS)
        fno = CType(BoardPS.Item(1), UserPoint).fno
        objrec = New CadLib.GraphyRec
        Obj1 = Nothing
        Obj2 = Nothing
        interPt = Nothing
        fid = 0
        index = 0
        ' The closing corner is computed first, between the last edge (Count-1 to Count) and the
        ' first edge (1 to 2), so the running interPt starts there.
        fid = CType(BoardPS.Item(BoardPS.Count), UserPoint).fid
        index = CType(BoardPS.Item(BoardPS.Count), UserPoint).Index
        ' A fid of -1 means no stored object, so the edge is the straight segment between the
        ' picks and gets no offset.
        If fid = -1 Then
            Obj1 = Func.LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(BoardPS.Count - 1), UserPoint).Pt, CType(BoardPS.Item(BoardPS.Count), UserPoint).Pt)
            girderW1 = 0
        Else
            Obj1 = CadObj.GetObjValue(fno, fid)
            ' A stored polyline is replaced by the segment between the two picks. A stored arc
            ' keeps the centre and radius from its bounding rectangle, with angles from the picks,
            ' so only the picked part is used.
            If TypeOf (Obj1) Is CadLib.PolyLineBlock Then
                Obj1 = Func.LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(BoardPS.Count - 1), UserPoint).Pt, CType(BoardPS.Item(BoardPS.Count), UserPoint).Pt)
            Else
                Dim Sp As CadLib.PointDouble = CType(BoardPS.Item(BoardPS.Count - 1), UserPoint).Pt
                Dim Mp As CadLib.PointDouble = CType(BoardPS.Item(BoardPS.Count), UserPoint).Pt
                Dim oPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj1.DblMbr)
                Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(Obj1.DblMbr)
                Dim sa As Double = 0
                Dim ea As Double = 0
                Func.LayerObjectClass.GetBegEndPtAngle(Sp, Mp, CType(Obj1, CadLib.ArcBlock), sa, ea)
                Obj1 = Func.LayerObjectClass.ConstructGraphy(oPt, radius, sa, ea)
            End If
            ' The girder offset applies only when this item's Index is in Indexs. GetRecByfid
            ' refills the shared objrec to get the type.
            If IsContainfid(index, Indexs) Then
                CadObj.GetRecByfid(fno, fid, objrec)
                girderW1 = GetGirderWidth(objrec.type) / 2
            Else
                girderW1 = 0
            End If
        End If
        fid = CType(BoardPS.Item(1), UserPoint).fid
        index = CType(BoardPS.Item(1), UserPoint).Index
        If fid = -1 Then
            Obj2 = Func.LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(1), UserPoint).Pt, CType(BoardPS.Item(2), UserPoint).Pt)
            girderW2 = 0
        Else
            Obj2 = CadObj.GetObjValue(fno, fid)
            If TypeOf (Obj2) Is CadLib.PolyLineBlock Then
                Obj2 = Func.LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(1), UserPoint).Pt, CType(BoardPS.Item(2), UserPoint).Pt)
            Else
                Dim Sp As CadLib.PointDouble = CType(BoardPS.Item(1), UserPoint).Pt
                Dim Mp As CadLib.PointDouble = CType(BoardPS.Item(2), UserPoint).Pt
                Dim oPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj2.DblMbr)
                Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(Obj2.DblMbr)
                Dim sa As Double = 0
                Dim ea As Double = 0
                Func.LayerObjectClass.GetBegEndPtAngle(Sp, Mp, CType(Obj2, CadLib.ArcBlock), sa, ea)
                Obj2 = Func.LayerObjectClass.ConstructGraphy(oPt, radius, sa, ea)
            End If
            If IsContainfid(index, Indexs) Then
                CadObj.GetRecByfid(fno, fid, objrec)
                girderW2 = GetGirderWidth(objrec.type) / 2
            Else
                girderW2 = 0
            End If
        End If
        tObj = Nothing
        If Not isInts Then
            ' The offset corner of the two edges is the start. If none is found, GetPs gives two
            ' points and the second is used, or the first when the operands are swapped.
            interPt = Func.LayerObjectClass.GetTowGraphyIntOutPt(Obj1, girderW1, Obj2, girderW2)
            If Func.ComponentMath.IsPtDblNothing(interPt) Then
                Dim ps() As CadLib.PointDouble = Nothing
                Func.LayerObjectClass.GetPs(Obj1, girderW1, Obj2, girderW2, ps)
                interPt = ps(1)
            End If
        Else
            interPt = Func.LayerObjectClass.GetTowGraphyIntOutPt(Obj2, girderW2, Obj1, girderW1)
            If Func.ComponentMath.IsPtDblNothing(interPt) Then
                Dim ps() As CadLib.PointDouble = Nothing
                Func.LayerObjectClass.GetPs(Obj2, girderW2, Obj1, girderW1, ps)
                interPt = ps(0)
            End If
        End If
        LineObjs = Nothing
        ArcObjs = Nothing
        ' For i below Count, Obj1 is edge i-1 to i and Obj2 is edge i to i+1. At i = Count, Obj2
        ' wraps to edge 1 to 2. With 4 items the corners are at points 2 and 3 and then the
        ' closing corner. The last pass rebuilds the pair used before the loop, so the last piece
        ' ends where interPt began.
        For i As Integer = 2 To BoardPS.Count
            If i = BoardPS.Count Then
                fid = CType(BoardPS.Item(i), UserPoint).fid
                index = CType(BoardPS.Item(i), UserPoint).Index
                If fid = -1 Then
                    Obj1 = Func.LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(BoardPS.Count - 1), UserPoint).Pt, CType(BoardPS.Item(BoardPS.Count), UserPoint).Pt)
                    girderW1 = 0
                Else
                    Obj1 = CadObj.GetObjValue(fno, fid)
                    If TypeOf (Obj1) Is CadLib.PolyLineBlock Then
                        Obj1 = Func.LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(i - 1), UserPoint).Pt, CType(BoardPS.Item(i), UserPoint).Pt)
                    Else 'IS Arc
                        Dim Sp As CadLib.PointDouble = CType(BoardPS.Item(i - 1), UserPoint).Pt
                        Dim Mp As CadLib.PointDouble = CType(BoardPS.Item(i), UserPoint).Pt
                        Dim oPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj1.DblMbr)
                        Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(Obj1.DblMbr)
                        Dim sa As Double = 0
                        Dim ea As Double = 0
                        Func.LayerObjectClass.GetBegEndPtAngle(Sp, Mp, CType(Obj1, CadLib.ArcBlock), sa, ea)
                        Obj1 = Func.LayerObjectClass.ConstructGraphy(oPt, radius, sa, ea)
                    End If
                    If IsContainfid(index, Indexs) Then
                        CadObj.GetRecByfid(fno, fid, objrec)
                        girderW1 = GetGirderWidth(objrec.type) / 2
                    Else
                        girderW1 = 0
                    End If
                End If
                fid = CType(BoardPS.Item(1), UserPoint).fid
                index = CType(BoardPS.Item(1), UserPoint).Index
                If fid = -1 Then
                    Obj2 = Func.LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(1), UserPoint).Pt, CType(BoardPS.Item(2), UserPoint).Pt)
                    girderW2 = 0
                Else
                    Obj2 = CadObj.GetObjValue(fno, fid)
                    If TypeOf (Obj2) Is CadLib.PolyLineBlock Then
                        Obj2 = Func.LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(1), UserPoint).Pt, CType(BoardPS.Item(2), UserPoint).Pt)
                    Else
                        Dim Sp As CadLib.PointDouble = CType(BoardPS.Item(1), UserPoint).Pt
                        Dim Mp As CadLib.PointDouble = CType(BoardPS.Item(2), UserPoint).Pt
                        Dim oPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj2.DblMbr)
                        Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(Obj2.DblMbr)
                        Dim sa As Double = 0
                        Dim ea As Double = 0
                        Func.LayerObjectClass.GetBegEndPtAngle(Sp, Mp, CType(Obj2, CadLib.ArcBlock), sa, ea)
                        Obj2 = Func.LayerObjectClass.ConstructGraphy(oPt, radius, sa, ea)
                    End If
                    If IsContainfid(index, Indexs) Then
                        CadObj.GetRecByfid(fno, fid, objrec)
                        girderW2 = GetGirderWidth(objrec.type) / 2
                    Else
                        girderW2 = 0
                    End If
                End If
            Else
                fid = CType(BoardPS.Item(i), UserPoint).fid
                index = CType(BoardPS.Item(i), UserPoint).Index
                If fid = -1 Then
                    Obj1 = Func.LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(i - 1), UserPoint).Pt, CType(BoardPS.Item(i), UserPoint).Pt)
                    girderW1 = 0
                Else
                    Obj1 = CadObj.GetObjValue(fno, fid)
                    If TypeOf (Obj1) Is CadLib.PolyLineBlock Then
                        Obj1 = Func.LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(i - 1), UserPoint).Pt, CType(BoardPS.Item(i), UserPoint).Pt)
                    Else
                        Dim Sp As CadLib.PointDouble = CType(BoardPS.Item(i - 1), UserPoint).Pt
                        Dim Mp As CadLib.PointDouble = CType(BoardPS.Item(i), UserPoint).Pt
                        Dim oPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj1.DblMbr)
                        Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(Obj1.DblMbr)
                        Dim sa As Double = 0
                        Dim ea As Double = 0
                        Func.LayerObjectClass.GetBegEndPtAngle(Sp, Mp, CType(Obj1, CadLib.ArcBlock), sa, ea)
                        Obj1 = Func.LayerObjectClass.ConstructGraphy(oPt, radius, sa, ea)
                    End If
                    If IsContainfid(index, Indexs) Then
                        CadObj.GetRecByfid(fno, fid, objrec)
                        girderW1 = GetGirderWidth(objrec.type) / 2
                    Else
                        girderW1 = 0
                    End If
                End If
                fid = CType(BoardPS.Item(i + 1), UserPoint).fid
                index = CType(BoardPS.Item(i + 1), UserPoint).Index
                If fid = -1 Then
                    Obj2 = Func.LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(i), UserPoint).Pt, CType(BoardPS.Item(i + 1), UserPoint).Pt)
                    girderW2 = 0
                Else
                    Obj2 = CadObj.GetObjValue(fno, fid)
                    If TypeOf (Obj2) Is CadLib.PolyLineBlock Then
                        Obj2 = Func.LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(i), UserPoint).Pt, CType(BoardPS.Item(i + 1), UserPoint).Pt)
                    Else
                        Dim Sp As CadLib.PointDouble = CType(BoardPS.Item(i), UserPoint).Pt
                        Dim Mp As CadLib.PointDouble = CType(BoardPS.Item(i + 1), UserPoint).Pt
                        Dim oPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj2.DblMbr)
                        Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(Obj2.DblMbr)
                        Dim ag As Double = Func.ComponentMath.GetTowLinesAngle(Sp, Mp, oPt)
                        Dim sa As Double = 0
                        Dim ea As Double = 0
                        Func.LayerObjectClass.GetBegEndPtAngle(Sp, Mp, CType(Obj2, CadLib.ArcBlock), sa, ea)
                        Obj2 = Func.LayerObjectClass.ConstructGraphy(oPt, radius, sa, ea)
                    End If
                    If IsContainfid(index, Indexs) Then
                        CadObj.GetRecByfid(fno, fid, objrec)
                        girderW2 = GetGirderWidth(objrec.type) / 2
                    Else
                        girderW2 = 0
                    End If
                End If
            End If
            ' Both outputs are reset before each corner so a piece from the previous corner cannot
            ' be appended again.
            tPs = Nothing
            Arc = Nothing
            If Not isInts Then
                ' interPt is passed ByRef and moved to the end of the new piece, so each piece
                ' starts where the previous one ended.
                GetBoradPartGraphy(interPt, Obj1, girderW1, Obj2, girderW2, tPs, Arc, True)
            Else
                GetBoradPartGraphy(interPt, Obj2, girderW2, Obj1, girderW1, tPs, Arc, False)
            End If
            ' Three points give two segments. Two points give one segment, which may be merged
            ' into the previous line.
            If tPs IsNot Nothing Then
                If tPs.Length > 2 Then
                    If LineObjs Is Nothing Then
                        ReDim LineObjs(1)
                        LineObjs(0) = Func.LayerObjectClass.ConstructGraphy(tPs(0), tPs(1))
                        LineObjs(1) = Func.LayerObjectClass.ConstructGraphy(tPs(1), tPs(2))
                    Else
                        ReDim Preserve LineObjs(LineObjs.Length + 1)
                        LineObjs(LineObjs.Length - 2) = Func.LayerObjectClass.ConstructGraphy(tPs(0), tPs(1))
                        LineObjs(LineObjs.Length - 1) = Func.LayerObjectClass.ConstructGraphy(tPs(1), tPs(2))
                    End If
                Else
                    If LineObjs Is Nothing Then
                        ReDim LineObjs(0)
                        LineObjs(0) = Func.LayerObjectClass.ConstructGraphy(tPs(0), tPs(1))
                    Else
                        ' If the previous line ends where the new one starts and their
                        ' GetLineAngle values differ by under 0.1, the previous line is stretched
                        ' instead. For example, (0,0)-(5,0) followed by (5,0)-(9,0) becomes
                        ' (0,0)-(9,0).
                        If Func.ComponentMath.IsSamePoint(LineObjs(LineObjs.Length - 1).ps(1), tPs(0)) Then
                            Dim ang1 As Double = Func.ComponentMath.GetLineAngle(LineObjs(LineObjs.Length - 1).ps(0), LineObjs(LineObjs.Length - 1).ps(1))
                            Dim ang2 As Double = Func.ComponentMath.GetLineAngle(tPs(0), tPs(1))
                            If Math.Abs(ang1 - ang2) < 0.1 Then
                                LineObjs(LineObjs.Length - 1) = Func.LayerObjectClass.ConstructGraphy(LineObjs(LineObjs.Length - 1).ps(0), tPs(1))
                            Else
                                ReDim Preserve LineObjs(LineObjs.Length)
                                LineObjs(LineObjs.Length - 1) = Func.LayerObjectClass.ConstructGraphy(tPs(0), tPs(1))
                            End If
                        Else
                            ReDim Preserve LineObjs(LineObjs.Length)
                            LineObjs(LineObjs.Length - 1) = Func.LayerObjectClass.ConstructGraphy(tPs(0), tPs(1))
                        End If
                    End If
                End If
            End If
            ' An arc piece is kept only when its OriginPt was set, which happens only for arc
            ' edges.
            If Not Func.ComponentMath.IsPtDblNothing(Arc.OriginPt) Then
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                    ArcObjs(0) = Func.LayerObjectClass.ConstructGraphy(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                    ArcObjs(ArcObjs.Length - 1) = Func.LayerObjectClass.ConstructGraphy(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle)
                End If
            End If
        Next
        ' Existing boards that overlap the new outline are found before anything is written.
        Dim overfids() As Integer = Nothing
        GetOverBoardfid(LineObjs, ArcObjs, overfids)
        ' When IsOver is True, overlapping boards and their captions are deleted and the new board
        ' is added. When it is False, the new board is added only if nothing overlaps, otherwise
        ' nothing is written.
        If IsOver Then
            If overfids IsNot Nothing Then
                For i As Integer = 0 To overfids.Length - 1
                    Me.Delete(RealPBCNO, overfids(i))
                Next
            End If
            Dim tempPt As New CadLib.PointDouble
            tempPt = GetLabLoction(LineObjs, ArcObjs)
            ApendBoard(LineObjs, ArcObjs, tempPt, Me.GetCurType)
        Else
            If overfids Is Nothing Then
                Dim tempPt As New CadLib.PointDouble
                tempPt = GetLabLoction(LineObjs, ArcObjs)
                ApendBoard(LineObjs, ArcObjs, tempPt, Me.GetCurType())
            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds one area from the new lines and arcs and collects the fids of existing RealPBCNO
    ''' boards that overlap it substantially. It returns True when at least one is found. If the
    ''' area cannot be built, or nothing lies in its bounding rectangle, fids stays Nothing and the
    ''' result is False.
    ''' </summary>
    Private Function GetOverBoardfid(LineObjs() As CadLib.PolyLineBlock, ArcObjs() As CadLib.ArcBlock, ByRef fids() As Integer) As Boolean
        fids = Nothing
        Dim Result As Boolean = False
        Dim MainArea As Double
        Dim minobj As CadLib.GraphicsBlock = Func.LayerObjectClass.ConstructAreaGraphy(LineObjs, ArcObjs)
        If minobj Is Nothing Then
            Return False
        End If
        Dim mbr As New CadLib.MBRVar
        Func.LayerObjectClass.GetMbrValue(minobj, mbr)
        Dim fnds() As Integer = Nothing
        ' Candidates are found by bounding rectangle only, and the real overlap is measured below.
        CadObj.GetLayerObj(RealPBCNO, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fnds, True)
        If fnds Is Nothing Then
            Return False
        End If
        MainArea = minobj.CalcArea
        For i As Integer = 0 To fnds.Length - 1
            Dim tempobj As CadLib.GraphicsBlock = CadObj.GetObjValue(RealPBCNO, fnds(i))
            Dim UnionObjs() As CadLib.UnionBlock = Nothing
            ' Overlap comes back as union pieces whose areas are summed. A board with no overlap
            ' pieces is skipped.
            Func.OverlayClass.GetOverGraphy(CadObj, tempobj, minobj, UnionObjs)
            If UnionObjs Is Nothing Then
                Continue For
            End If
            Dim Area As Double = 0
            For j As Integer = 0 To UnionObjs.Length - 1
                Area = Area + UnionObjs(j).CalcArea
            Next
            ' A board is listed if the overlap covers at least half the new area or at least half
            ' its own area. For example, with a new area of 20, an existing area of 8 and an
            ' overlap of 5, the overlap is below 10 but at least 4, so the board is listed.
            If Area >= MainArea / 2 Then
                If fids Is Nothing Then
                    ReDim fids(0)
                    fids(fids.Length - 1) = fnds(i)
                Else
                    ReDim Preserve fids(fids.Length)
                    fids(fids.Length - 1) = fnds(i)
                End If
            Else
                Dim tempArea As Double = tempobj.CalcArea
                If Area >= tempArea / 2 Then
                    If fids Is Nothing Then
                        ReDim fids(0)
                        fids(fids.Length - 1) = fnds(i)
                    Else
                        ReDim Preserve fids(fids.Length)
                        fids(fids.Length - 1) = fnds(i)
                    End If
                End If
            End If
        Next
        If fids Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Makes one piece running from spt to the offset corner of the two edges, and moves spt to the
    ''' piece's end. length1 and length2 are the offsets. The type test targets the caller's current
    ''' edge, which is obj1 when IsS is True and obj2 otherwise.
    ''' </summary>
    Private Sub GetBoradPartGraphy(ByRef spt As CadLib.PointDouble, obj1 As CadLib.GraphicsBlock, length1 As Integer, obj2 As CadLib.GraphicsBlock, length2 As Integer, ByRef LinePs() As CadLib.PointDouble, ByRef Arc As ArcShape, IsS As Boolean)
        LinePs = Nothing
        Arc = Nothing
        Dim midPt As CadLib.PointDouble = spt
        Dim ps() As CadLib.PointDouble
        Dim tInterPt As New CadLib.PointDouble
        tInterPt = Func.LayerObjectClass.GetTowGraphyIntOutPt(obj1, length1, obj2, length2)
        If IsS Then
            If TypeOf (obj1) Is CadLib.PolyLineBlock Then
                ps = Nothing
                ' With no corner, GetPs gives two points and the piece goes from the running point
                ' through tPs(0) to tPs(1). IsS is True in this branch, so that order is the one
                ' taken.
                If Func.ComponentMath.IsPtDblNothing(tInterPt) Then
                    Dim tPs() As CadLib.PointDouble = Nothing
                    Func.LayerObjectClass.GetPs(obj1, length1, obj2, length2, tPs)
                    ReDim ps(2)
                    ps(0) = midPt
                    If IsS Then
                        ps(1) = tPs(0)
                        ps(2) = tPs(1)
                    Else
                        ps(1) = tPs(1)
                        ps(2) = tPs(0)
                    End If
                    spt = ps(2)
                Else
                    ' With a corner, the piece is one segment from the running point to the
                    ' corner.
                    ReDim ps(1)
                    ps(0) = midPt
                    ps(1) = tInterPt
                    spt = ps(1)
                End If
                LinePs = ps
                Arc = Nothing
            Else
                ps = Nothing
                ' For an arc edge with no corner, the arc runs from the running point to tPs(0)
                ' around the arc's bounding-rectangle centre. Its radius is the running point's
                ' distance from that centre, which keeps the current offset. A line then runs from
                ' tPs(0) to tPs(1), and spt ends at tPs(1).
                If Func.ComponentMath.IsPtDblNothing(tInterPt) Then
                    Dim tPs() As CadLib.PointDouble = Nothing
                    Func.LayerObjectClass.GetPs(obj1, length1, obj2, length2, tPs)
                    ReDim ps(1)
                    ps(0) = tPs(0)
                    ps(1) = tPs(1)
                    LinePs = ps
                    spt = ps(1)
                    Dim st, eT As Double
                    Dim centerPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                    Dim radius As Double = Func.ComponentMath.CalcDistance(midPt, centerPt)
                    st = 0
                    eT = 0
                    Func.LayerObjectClass.GetBegEndPtAngle(midPt, ps(0), obj1, st, eT)
                    Arc.OriginPt = centerPt
                    Arc.Radius = radius
                    Arc.StartAngle = st
                    Arc.EndAngle = eT
                Else
                    ' For an arc edge with a corner, the arc runs from the running point to the
                    ' corner, with angles settled by GetBegEndPtAngle.
                    Dim st, eT As Double
                    Dim centerPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                    Dim radius As Double = Func.ComponentMath.CalcDistance(midPt, centerPt)
                    st = Func.ComponentMath.GetLineAngle(midPt, centerPt)
                    eT = Func.ComponentMath.GetLineAngle(tInterPt, centerPt)
                    Func.LayerObjectClass.GetBegEndPtAngle(midPt, tInterPt, obj1, st, eT)
                    Arc.OriginPt = centerPt
                    Arc.Radius = radius
                    Arc.StartAngle = st
                    Arc.EndAngle = eT
                    spt = tInterPt
                End If
            End If
        Else
            ' Mirror case for swapped operands. Here obj2 is the current edge and GetPs's points
            ' are used in reverse, so the polyline path is midPt, then tPs(1), then tPs(0).
            If TypeOf (obj2) Is CadLib.PolyLineBlock Then
                ps = Nothing
                If Func.ComponentMath.IsPtDblNothing(tInterPt) Then
                    Dim tPs() As CadLib.PointDouble = Nothing
                    Func.LayerObjectClass.GetPs(obj1, length1, obj2, length2, tPs)
                    ReDim ps(2)
                    ps(0) = midPt
                    If IsS Then
                        ps(1) = tPs(0)
                        ps(2) = tPs(1)
                    Else
                        ps(1) = tPs(1)
                        ps(2) = tPs(0)
                    End If
                    spt = ps(2)
                Else
                    ReDim ps(1)
                    ps(0) = midPt
                    ps(1) = tInterPt
                    spt = ps(1)
                End If
                LinePs = ps
                Arc = Nothing
            Else
                ps = Nothing
                ' For a swapped arc edge with no corner, the line runs from tPs(1) to tPs(0) and
                ' the arc runs from the running point to tPs(1), with the centre taken from obj2.
                If Func.ComponentMath.IsPtDblNothing(tInterPt) Then
                    Dim tPs() As CadLib.PointDouble = Nothing
                    Func.LayerObjectClass.GetPs(obj1, length1, obj2, length2, tPs)
                    ReDim ps(1)
                    ps(0) = tPs(1)
                    ps(1) = tPs(0)
                    LinePs = ps
                    spt = ps(1)
                    Dim st, eT As Double
                    Dim centerPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                    Dim radius As Double = Func.ComponentMath.CalcDistance(midPt, centerPt)
                    st = 0
                    eT = 0
                    Func.LayerObjectClass.GetBegEndPtAngle(midPt, ps(0), obj2, st, eT)
                    Arc.OriginPt = centerPt
                    Arc.Radius = radius
                    Arc.StartAngle = st
                    Arc.EndAngle = eT
                Else
                    Dim st, eT As Double
                    Dim centerPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                    Dim radius As Double = Func.ComponentMath.CalcDistance(midPt, centerPt)
                    st = 0
                    eT = 0
                    Func.LayerObjectClass.GetBegEndPtAngle(midPt, tInterPt, obj2, st, eT)
                    Arc.OriginPt = centerPt
                    Arc.Radius = radius
                    Arc.StartAngle = st
                    Arc.EndAngle = eT
                    spt = tInterPt
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Linear search that returns False for a Nothing or empty array. Callers pass a UserPoint's
    ''' Index here, not a fid.
    ''' </summary>
    Private Function IsContainfid(fid As Integer, fids() As Integer) As Boolean
        If fids Is Nothing OrElse fids.Length = 0 Then
            Return False
        End If
        For i As Integer = 0 To fids.Length - 1
            If fids(i) = fid Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Copies boards of comptype from paper yPaperId to paper mPaperId. The target outline and
    ''' caption layers are cleared and the target layers are initialized first. CopyCom then returns
    ''' parallel arrays: types holds source types and fids holds the matching target types. Each
    ''' matching source board is copied with a fresh fid, and its status comes from the source layer
    ''' parameters.
    ''' </summary>
    Public Overrides Sub CopyObj(CadObj As CadLib.CadCore, yPaperId As Integer, mPaperId As Integer, comptype As String)
        Dim cnos(1) As Integer
        ' Layer numbers are mapped per paper through GetRealFno, not taken from RealPBCNO.
        cnos(0) = CadObj.GetRealFno(mPaperId, BoardClass.PBCNO)
        cnos(1) = CadObj.GetRealFno(mPaperId, BoardClass.PBFCNO)
        Dim code As Integer = Func.DBOperationClass.GetLayPenCode(comptype)
        Func.LayerObjectClass.ClearLayer(cnos, code, CadObj)
        Me.InitLayer("板,楼梯", mPaperId)
        Dim realyfno As Integer = 0
        Dim realmfno As Integer = 0
        Dim types() As Integer = Nothing
        Dim fids() As Integer = Nothing
        CopyCom(yPaperId, mPaperId, comptype, types, fids)
        realyfno = CadObj.GetRealFno(yPaperId, BoardClass.PBCNO)
        realmfno = CadObj.GetRealFno(mPaperId, BoardClass.PBCNO)
        If types Is Nothing Then
            Exit Sub
        End If
        For i As Integer = 0 To types.Length - 1
            Dim sfids() As Integer = Nothing
            ' Selects source outlines whose field 2 equals the source type. Types with no objects
            ' are skipped.
            CadObj.GetFidsByField(realyfno, sfids, 2, types(i))
            If sfids Is Nothing OrElse sfids.Length = 0 Then Continue For
            ' fids(i) from CopyCom is the target type for types(i), so the copied boards get that
            ' type and its caption.
            Dim type1 As Integer = fids(i)
            Dim newrec As New CadLib.GraphyRec
            newrec.caption = DBOperationClass.GetNameByType(type1)
            newrec.type = type1
            For j As Integer = 0 To sfids.Length - 1
                Dim fid As Integer = sfids(j)
                Dim apID As Integer = ProjFid.NextVal()
                Dim sta As Integer = LayParamClass.EditLayParam(CadObj, realyfno, fid, 0, 0)
                newrec.status = sta
                newrec.fid = apID
                Dim tBlk As CadLib.GraphicsBlock = CadObj.GetObjValue(realyfno, fid)
                CadObj.AppendObject(realmfno, tBlk, newrec)
                ' The caption is read from realyfno + 1 and written to realmfno + 1 under the same
                ' record as the outline, so the copied pair shares the new fid.
                tBlk = CadObj.GetObjValue(realyfno + 1, fid)
                CadObj.AppendObject(realmfno + 1, tBlk, newrec)
            Next
        Next
    End Sub

End Class
