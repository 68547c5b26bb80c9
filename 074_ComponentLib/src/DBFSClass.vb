' Builds bottom-slab waterproofing areas as CAD objects, each stored as a boundary union on one
' layer plus a text label written under the same GraphyRec, and therefore the same fid. Init
' requires a current component row and an OK from the dialog, then branches on the shared style.
' Style 1 deletes the existing waterproofing after confirmation and builds areas automatically
' from closed regions traced in CreateDBFS. Style 2 passes mouse, key and text events to a
' DrawAreaModleClass so the user outlines areas, which RightClick then turns into objects. Both
' paths end in ApendDBFS, and CopyObj duplicates the pairs between papers under fresh fids.
Imports Func
Imports CadLib
Imports Func.Func

Public Class DBFSClass
    Inherits BaseClass
    ''' <summary>
    ''' DBFSCNO numbers the waterproofing bodies and DBFSFCNO their labels; these shared values are
    ''' mapped per paper with GetRealFno in CopyObj.
    ''' </summary>
    Public Shared DBFSCNO As Integer = 813
    Public Shared DBFSFCNO As Integer = 814
    ''' <summary>
    ''' Shared, so one mode applies to every instance; Init reads it after the dialog returns OK,
    ''' and every event handler checks for 2 before touching DrawAreaObj.
    ''' </summary>
    Public Shared style As Integer = 0
    ''' <summary>
    ''' Mapped through GetRealCNO once, when the instance is constructed; AddUnion writes bodies
    ''' here and AddFont writes labels to RealDBFSFCNO.
    ''' </summary>
    Public RealDBFSCNO As Integer = GetRealCNO(DBFSCNO)
    Public RealDBFSFCNO As Integer = GetRealCNO(DBFSFCNO)
    ''' <summary>
    ''' Only created by Init in style 2; while it is Nothing, KeyPress resets the state directly.
    ''' </summary>
    Dim DrawAreaObj As DrawAreaModleClass

    ''' <summary>
    ''' Other methods call KeyPress(0) to end the command; the state is reset when no drawing helper
    ''' exists or when the helper's subKeyPress returns False.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If DrawAreaObj Is Nothing Then
            ResetState()
        Else
            If Not (DrawAreaObj.subKeyPress(key)) Then
                ResetState()
            End If
        End If
    End Sub

    Public Overrides Sub Init()


        ' Without a current row, the user is told to add a component first and the command ends
        ' before any layer is created.
        If Not (IsCurRow()) Then
            MsgBox("请先添加构件")
            KeyPress(0)
            Exit Sub
        End If
        '底板防水
        Dim dlg As DBFSdlg = New DBFSdlg
        ' Any dialog result other than OK ends the command with no layers initialised.
        If (dlg.ShowDialog() <> Windows.Forms.DialogResult.OK) Then
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("底板防水")
        InitLayer("临时图层")
        ' Automatic mode: if the user declines deleting the old waterproofing, nothing is
        ' generated.
        If (style = 1) Then
            If Not (IsContinu()) Then
                KeyPress(0)
                Exit Sub
            End If
            DeleteTempDrawing()
            Dim prg As New Func.MarqueeProgressClass
            prg.StartProgress("正在生成底板防水...")
            ' Finally closes the progress marquee even if CreateDBFS throws; the exception still
            ' propagates, so the cleanup, repaint and reset after it are skipped.
            Try
                CreateDBFS()
            Finally
                prg.EndProgress()
            End Try
            DeleteTempDrawing()

            CadObj.Repaint(1)
            KeyPress(0)
            Exit Sub
        ElseIf style = 2 Then
            ' Interactive mode: a new helper is built on each Init, and the command stays active
            ' so LeftClick and RightClick can drive it until a reset.
            DrawAreaObj = New DrawAreaModleClass
            DrawAreaObj.subInit(CadObj, False)
            CadObj.Repaint(1)

        End If

    End Sub

    '询问是否删除前将原有底板防水
    Private Function IsContinu() As Boolean
        ' OK removes every waterproofing body through Delete, which also removes the object at fno
        ' + 1 with the same fid, and returns True; Cancel keeps them and returns False so Init
        ' stops.
        If MsgBox("将删除原有底板防水是否继续", MsgBoxStyle.OkCancel, "是否删除底板防水") = MsgBoxResult.Ok Then

            Dim fids As Integer() = Nothing
            CadObj.GetAllObjs(RealDBFSCNO, fids)
            ' A Nothing result from GetAllObjs skips the loop, so an empty layer still counts as
            ' confirmed.
            If Not fids Is Nothing Then
                For i As Integer = 0 To fids.Length - 1
                    Delete(RealDBFSCNO, fids(i))
                Next
            End If
            Return True
        End If
        Return False
    End Function

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If style = 2 Then
            DrawAreaObj.subTextEnter(Value1, Value2)
        End If
    End Sub


    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)

        If style = 2 Then
            DrawAreaObj.subMouseMove(p)
        End If
    End Sub

    ''' <summary>
    ''' A right-click closes the current outline; if the helper rejects it, its parameters are
    ''' cleared and Escape ends the command. Outside style 2 a right-click simply ends the command.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        If style = 2 Then
            If Not (DrawAreaObj.subRightClick(X, Y, ret)) Then
                DrawAreaObj.ClearParam()
                KeyPress(Keys.Escape)
                Exit Sub
            End If
            Dim midps As Collection() = Nothing
            ' CreateArea returns each closed region as a point collection; NewStep is called once
            ' before the loop, so all regions from one click are appended after the same step.
            DrawAreaObj.CreateArea(midps)
            If Not (midps Is Nothing) Then
                CadObj.NewStep()
                For i As Integer = 0 To midps.Length - 1

                    ApendDBFS(midps(i), GetCurType())
                Next i
            End If
            ' Clearing and reinitialising the helper lets the user outline the next area without
            ' running Init again.
            DrawAreaObj.ClearParam()
            DrawAreaObj.InitParam()
            CadObj.Repaint(1)
        Else
            KeyPress(0)

        End If
    End Sub


    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 2 Then
            DrawAreaObj.subLeftClick(X, Y, ret)
        End If
    End Sub

    ''' <summary>
    ''' Removes the body at fno and the object at fno + 1 under the same fid, matching the pairs
    ''' that CopyObj copies.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
    End Function
    Public Overrides Sub Leave()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' The target paper's layers are cleared for the pen code of comptype before anything is
    ''' copied, so the target ends up empty when CopyCom returns no types. The CadObj parameter
    ''' shadows the inherited field, so every call here uses the core passed in.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim fnos(1) As Integer
        fnos(0) = CadObj.GetRealFno(mPaperId, DBFSCNO)
        fnos(1) = CadObj.GetRealFno(mPaperId, DBFSFCNO)
        Dim paperlaycode As Integer = DBOperationClass.GetLayPenCode(comptype)
        LayerObjectClass.ClearLayer(fnos, paperlaycode, CadObj)
        InitLayer("底板防水", mPaperId)
        Dim CopyTypes As Integer() = Nothing
        Dim CopyPreTypes As Integer() = Nothing
        ' CopyTypes and CopyPreTypes are read as parallel arrays: objects of source type
        ' CopyTypes(i) are written with type CopyPreTypes(i) and that type's caption.
        CopyCom(yPaperId, mPaperId, comptype, CopyTypes, CopyPreTypes)
        Dim paperfno As Integer = 0
        Dim newpaperfno As Integer = 0
        paperfno = CadObj.GetRealFno(yPaperId, DBFSCNO)
        newpaperfno = CadObj.GetRealFno(mPaperId, DBFSCNO)
        If (CopyTypes Is Nothing) Then Exit Sub
        For i As Integer = 0 To CopyTypes.Length - 1
            Dim fids As Integer() = Nothing
            LayerObjectClass.GetFidsByType(paperfno, CadObj, CopyTypes(i), fids)
            If fids Is Nothing OrElse fids.Length = 0 Then
                Continue For
            End If
            Dim type As Integer = CopyPreTypes(i)
            Dim Newgrec As New CadLib.GraphyRec
            Newgrec.caption = DBOperationClass.GetNameByType(type)
            Newgrec.type = type
            ' Each source object gets a new fid from ProjFid.NextVal and a status from
            ' EditLayParam; the objects at paperfno and paperfno + 1 are copied under that one
            ' fid, so each pair stays linked.
            For j As Integer = 0 To fids.Length - 1
                Dim fid As Integer = fids(j)
                Dim Newfid = ProjFid.NextVal()
                Dim status = LayParamClass.EditLayParam(CadObj, paperfno, fid, 0, 0)
                Newgrec.fid = Newfid
                Newgrec.status = status
                Dim objBlock = CadObj.GetObjValue(paperfno, fid)
                CadObj.AppendObject(newpaperfno, objBlock, Newgrec)
                objBlock = CadObj.GetObjValue(paperfno + 1, fid)
                CadObj.AppendObject(newpaperfno + 1, objBlock, Newgrec)
            Next
        Next
    End Sub


    ''' <summary>
    ''' Edges from the MTCNO layer are drawn into a GirderBreakClass on the TCNO layer with flag 1,
    ''' and edges from the CTCNO layer with flag 0. CloseClass then finds maximal closed regions on
    ''' the TCNO layer, IsRightData filters them, and each survivor is appended.
    ''' </summary>
    Private Sub CreateDBFS()
        Dim girderBreakObj As New GirderBreakClass
        girderBreakObj.CadObj = CadObj
        girderBreakObj.fno = GetRealCNO(BaseComponet.TCNO)
        Dim mtids As Integer() = Nothing
        Dim mtfno As Integer = GetRealCNO(LayMTJClass.MTCNO)
        CadObj.GetAllObjs(mtfno, mtids)
        If Not (mtids Is Nothing) Then
            For Each mtid As Integer In mtids
                Dim blkObj = CadObj.GetObjValue(mtfno, mtid)
                If (blkObj Is Nothing) Then Continue For
                If (TypeOf (blkObj) Is PolyLineBlock) Then

                    Dim ps As PointDouble() = DirectCast(blkObj, PolyLineBlock).ps
                    If (ps Is Nothing) Then
                        Continue For
                    End If
                    ' A polyline is drawn vertex pair by vertex pair, so n vertices give n - 1
                    ' segments and a single vertex gives none.
                    For j As Integer = 0 To ps.Length - 2
                        girderBreakObj.DrawLine(ps(j), ps(j + 1), 1)
                    Next
                ElseIf (TypeOf (blkObj) Is UnionBlock) Then
                    ' Inside a union, each polyline member is drawn as one straight segment from
                    ' its begin point to its end point, ignoring any inner vertices.
                    For Each obj In DirectCast(blkObj, UnionBlock).data
                        If TypeOf (obj) Is PolyLineBlock Then
                            Dim sp As New PointDouble
                            Dim ep As New PointDouble
                            DirectCast(obj, PolyLineBlock).GetBegEndPoint(sp, ep)
                            girderBreakObj.DrawLine(sp, ep, 1)
                        ElseIf TypeOf (obj) Is ArcBlock Then
                            Dim centerPt As PointDouble = ComponentMath.GetOriginPtByMbr(DirectCast(obj, GraphicsBlock).DblMbr)
                            Dim radius As Double = ComponentMath.GetRadiusByMbr(DirectCast(obj, GraphicsBlock).DblMbr)
                            ' Angles are mirrored across the horizontal axis and their ends
                            ' swapped, which keeps the sweep length: an arc from 30 to 90 is drawn
                            ' from 270 to 330.
                            Dim startAng As Double = 360 - DirectCast(obj, ArcBlock).EndAng
                            Dim endAng As Double = 360 - DirectCast(obj, ArcBlock).StartAng
                            girderBreakObj.DrawArc(centerPt, radius, startAng, endAng, 1)
                        End If
                    Next
                End If
            Next
        End If

        ' Same edge extraction as above for the CTCNO objects, drawn with flag 0.
        Dim ctfids As Integer() = Nothing
        Dim ctfno As Integer
        ctfno = GetRealCNO(DJCTClass.CTCNO)
        CadObj.GetAllObjs(ctfno, ctfids)
        If Not (ctfids Is Nothing) Then
            For Each ctid As Integer In ctfids
                Dim blkObj = CadObj.GetObjValue(ctfno, ctid)
                If (blkObj Is Nothing) Then
                    Continue For
                End If
                If (TypeOf (blkObj) Is PolyLineBlock) Then

                    Dim ps As PointDouble() = DirectCast(blkObj, PolyLineBlock).ps
                    If (ps Is Nothing) Then
                        Continue For
                    End If
                    For j As Integer = 0 To ps.Length - 2
                        girderBreakObj.DrawLine(ps(j), ps(j + 1), 0)
                    Next
                ElseIf (TypeOf (blkObj) Is UnionBlock) Then
                    For Each obj In DirectCast(blkObj, UnionBlock).data
                        If TypeOf (obj) Is PolyLineBlock Then
                            Dim sp As New PointDouble
                            Dim ep As New PointDouble
                            DirectCast(obj, PolyLineBlock).GetBegEndPoint(sp, ep)
                            girderBreakObj.DrawLine(sp, ep, 0)
                        ElseIf TypeOf (obj) Is ArcBlock Then
                            Dim centerPt As PointDouble = ComponentMath.GetOriginPtByMbr(DirectCast(obj, GraphicsBlock).DblMbr)
                            Dim radius As Double = ComponentMath.GetRadiusByMbr(DirectCast(obj, GraphicsBlock).DblMbr)
                            Dim startAng As Double = 360 - DirectCast(obj, ArcBlock).EndAng
                            Dim endAng As Double = 360 - DirectCast(obj, ArcBlock).StartAng
                            girderBreakObj.DrawArc(centerPt, radius, startAng, endAng, 0)
                        End If
                    Next
                End If
            Next
        End If

        Dim closeCalObj As New Func.CloseClass
        Dim LineObjC As Collection() = Nothing
        Dim midpsC As Collection() = Nothing
        Dim projfnos As Integer() = New Integer() {GetRealCNO(BaseComponet.TCNO)}
        closeCalObj.CalParamNotCheck(CadObj, projfnos)
        closeCalObj.GetMaxCloseArea(CadObj, LineObjC, midpsC)

        ' With no closed region found, the selection is cleared and no step is opened.
        If (LineObjC Is Nothing OrElse LineObjC.Length = 0) Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If
        CadObj.NewStep()
        For i As Integer = 0 To LineObjC.Length - 1
            If Not (IsRightData(LineObjC(i))) Then
                Continue For
            End If
            ApendDBFS(LineObjC(i), GetCurType())
        Next
        closeCalObj = Nothing

    End Sub
    ''' <summary>
    ''' Accepts a region only if at least one boundary object has a record of type 1 and the
    ''' enclosed area is at least 40000.
    ''' </summary>
    Private Function IsRightData(ByVal midPs As Collection) As Boolean
        Dim claculatePs As New Collection

        Dim i As Integer = 0
        ' i is declared outside the loop, so a search without a match leaves it at Count + 1. For
        ' example, Count = 5 with no match ends with i = 6 and returns False; with Count below 2
        ' the loop never runs, i stays 2, and the region is rejected.
        For i = 2 To midPs.Count
            Dim gra As New GraphyRec
            Dim startpt As CadLib.GraphicsBlock = CadObj.GetObjValue(CType(midPs(i), UserPoint).fno, CType(midPs(i), UserPoint).fid, gra)
            If gra.type = 1 Then
                Exit For
            End If
        Next
        If (i > midPs.Count) Then
            Return False
        End If

        ' Item 1 is only a start point; each later point closes a segment from the previous one.
        ' fid = -1 gives a plain line, and otherwise preup holds the current point, whose object
        ' decides line versus arc.
        For i = 2 To midPs.Count
            Dim curup As UserPoint = midPs(i)
            Dim preup As UserPoint
            If curup.fid = -1 Then
                claculatePs.Add(LineObj(CType(midPs(i - 1), UserPoint).Pt, CType(midPs(i), UserPoint).Pt))
            Else
                preup = midPs(i)

                Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(preup.fno, preup.fid)
                If (obj Is Nothing) Then
                    Continue For
                End If
                If TypeOf (obj) Is PolyLineBlock Then

                    claculatePs.Add(LineObj(CType(midPs(i - 1), UserPoint).Pt, CType(midPs(i), UserPoint).Pt))
                Else

                    ' Any object that is not a polyline is treated as an ArcBlock: its centre and
                    ' radius come from its bounding rectangle, and GetBegEndPtAngle limits it to
                    ' the part between the two points.
                    Dim originPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                    Dim begAng As Double = 0.0
                    Dim endAng As Double = 0
                    LayerObjectClass.GetBegEndPtAngle(CType(midPs(i - 1), UserPoint).Pt, CType(midPs(i), UserPoint).Pt, CType(obj, ArcBlock), begAng, endAng)
                    claculatePs.Add(ArcObj(originPt, ComponentMath.GetRadiusByMbr(obj.DblMbr), begAng, endAng))
                End If
            End If

        Next

        Dim unionBorad As New UnionBlock
        unionBorad.data = claculatePs

        ' For example, a 200 by 200 square has area exactly 40000 and is kept, while 199 by 200
        ' gives 39800 and is rejected.
        If (unionBorad.CalcArea() < 40000) Then
            Return False
        End If
        Return True




    End Function
    ''' <summary>
    ''' Rebuilds the boundary from the point chain with the same rules as IsRightData, then writes
    ''' the body and its label.
    ''' </summary>
    Private Sub ApendDBFS(ByVal midps As Collection, ByVal type As Integer)
        Dim paperlaycode As Integer = DBOperationClass.GetLayPenCode(type)
        Dim ps As New Collection
        For i As Integer = 2 To midps.Count
            Dim curup As UserPoint = midps(i)
            Dim preup As CadLib.GraphicsBlock
            If curup.fid = -1 Then
                ps.Add(LineObj(CType(midps(i - 1), UserPoint).Pt, CType(midps(i), UserPoint).Pt))
            Else
                preup = CadObj.GetObjValue(CType(midps(i), UserPoint).fno, CType(midps(i), UserPoint).fid)
                If (preup Is Nothing) Then
                    Continue For
                End If
                If TypeOf (preup) Is PolyLineBlock Then

                    ps.Add(LineObj(CType(midps(i - 1), UserPoint).Pt, CType(midps(i), UserPoint).Pt))
                Else

                    Dim originPt As PointDouble = ComponentMath.GetOriginPtByMbr(preup.DblMbr)
                    Dim begAng As Double = 0.0
                    Dim endAng As Double = 0
                    LayerObjectClass.GetBegEndPtAngle(CType(midps(i - 1), UserPoint).Pt, CType(midps(i), UserPoint).Pt, CType(preup, ArcBlock), begAng, endAng)
                    ps.Add(ArcObj(originPt, ComponentMath.GetRadiusByMbr(preup.DblMbr), begAng, endAng))
                End If
            End If

        Next

        Dim grec As New GraphyRec

        Dim status As Integer = LayParamClass.ApendLayParam()
        grec.fid = ProjFid.NextVal
        grec.type = type
        grec.status = status
        grec.caption = DBOperationClass.GetNameByType(grec.type)
        ' The body and label share grec, so they get the same fid; the label's two insertion
        ' points are both the location GetLabLoction computes from the new union.
        Dim blockObj As UnionBlock = AddUnion(RealDBFSCNO, grec, CadObj, ps, paperlaycode, 0)
        Dim temppt As PointDouble = GetLabLoction(blockObj)
        AddFont(RealDBFSFCNO, grec, CadObj, temppt, temppt, paperlaycode)



    End Sub

    ''' <summary>
    ''' Unlike the Collection overload, each boundary object from item 2 onward is used whole rather
    ''' than cut between its points. The arrays grow by one element per object with ReDim Preserve.
    ''' </summary>
    Public Sub DrawDBFS(ByVal BoardPS As Collection)

        Dim lineObjs As CadLib.PolyLineBlock() = Nothing
        Dim arcObjs As CadLib.ArcBlock() = Nothing
        Dim cadobj_ As CadLib.GraphicsBlock = Nothing
        For i As Integer = 2 To BoardPS.Count
            cadobj_ = CadObj.GetObjValue(DirectCast(BoardPS(i), UserPoint).fno, DirectCast(BoardPS(i), UserPoint).fid)
            If TypeOf (cadobj_) Is PolyLineBlock Then
                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                    lineObjs(lineObjs.Length - 1) = DirectCast(cadobj_, PolyLineBlock)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                    lineObjs(lineObjs.Length - 1) = DirectCast(cadobj_, PolyLineBlock)
                End If
            Else
                If arcObjs Is Nothing Then
                    ReDim arcObjs(0)
                Else
                    ReDim Preserve arcObjs(arcObjs.Length)
                End If
                ' Anything that is not a polyline is cast to ArcBlock.
                arcObjs(arcObjs.Length - 1) = DirectCast(cadobj_, ArcBlock)
            End If
        Next
        Dim temppt As PointDouble = GetLabLoction(lineObjs, arcObjs)
        ApendDBFS(lineObjs, arcObjs, temppt, GetCurType())
    End Sub

    ''' <summary>
    ''' Array-based counterpart of the Collection overload: the record gets a new fid, the type's
    ''' status, caption and pen code, and AddUnion and AddFont write the body and label under it.
    ''' </summary>
    Public Sub ApendDBFS(ByVal lineObjs As PolyLineBlock(), ByVal ArcObjs As ArcBlock(), ByVal temppt As PointDouble, ByVal type As Integer)
        Dim status As Integer = LayParamClass.ApendLayParam()
        Dim grec As New GraphyRec
        grec.fid = ProjFid.NextVal
        grec.type = type
        grec.status = status
        grec.caption = DBOperationClass.GetNameByType(grec.type)
        Dim paperlaycode As Integer = DBOperationClass.GetLayPenCode(grec.type)
        AddUnion(RealDBFSCNO, grec, CadObj, lineObjs, ArcObjs, paperlaycode, 0)
        AddFont(RealDBFSFCNO, grec, CadObj, temppt, temppt, paperlaycode)
    End Sub
End Class
