' A drawing tool that the CAD host drives through the overridden event handlers builds closed
' outlines and stores them on the RealJKKWCNO layer, each with a text label on RealJKKWFCNO. Init
' shows a dialog and then branches on the shared style: 1 traces every object on the
' LayMTJClass.MTCNO layer, 3 uses the wall layer, 2 hands interactive area drawing to
' DrawAreaModleClass, and 4 waits for a selection that is processed on right click. In the tracing
' paths, edges are copied onto the TCNO layer through GirderBreakClass. CloseClass then finds the
' largest closed areas and offsets them by ExtendLen, and ApendJKKW1 writes each result. An
' outline and its label share one GraphyRec and fid, and the label layer is treated as outline
' layer + 1 by Delete and CopyObj.
Imports CadLib
Imports Func

Public Class JKKWClass
    Inherits BaseClass

    ''' <summary>
    ''' Base layer numbers for outlines and labels; GetRealCNO maps them to the layer numbers
    ''' actually used.
    ''' </summary>
    Public Shared JKKWCNO As Integer = 822
    Public Shared JKKWFCNO As Integer = 823

    ''' <summary>
    ''' Field initializers run at construction, so the real layer numbers are fixed for this
    ''' instance's lifetime.
    ''' </summary>
    Public RealJKKWCNO As Integer = GetRealCNO(JKKWCNO)
    Public RealJKKWFCNO As Integer = GetRealCNO(JKKWFCNO)
    ''' <summary>
    ''' Mode that every event handler branches on; only 1 to 4 have behaviour, and Init reads it
    ''' after its dialog closes. Being Shared, it keeps its value across instances.
    ''' </summary>
    Public Shared style As Integer = 0
    ''' <summary>
    ''' Distance passed to TransformIntOutClose1 when closed areas are converted; Shared, so the
    ''' last value stays for later runs.
    ''' </summary>
    Public Shared ExtendLen As Integer = 0
    ''' <summary>
    ''' Created only by Init in style 2; TextEnter, MouseMove, RightClick and LeftClick dereference
    ''' it whenever style is 2.
    ''' </summary>
    Dim DrawAreaObj As DrawAreaModleClass

    Public Sub New()

    End Sub

    ''' <summary>
    ''' In style 2 the key goes to the area drawer, and the tool resets only when that returns
    ''' False; in any other style every key resets. Init calls KeyPress(0) on each exit path to end
    ''' the tool.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If style = 2 Then
            If DrawAreaObj Is Nothing Then
                ResetState()
                Exit Sub
            End If
            If DrawAreaObj.subKeyPress(key) = False Then
                ResetState()
            End If
        Else
            ResetState()
        End If
    End Sub

    Public Overrides Sub Init()
        ' Nothing can be created without a current component row; the message asks the user to add
        ' one first.
        If IsCurRow() = False Then
            MsgBox("请先添加构件")
            KeyPress(0)
            Return
        End If

        Dim dlg As New JKKWDlg
        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            KeyPress(0)
            Return
        End If

        ' Both layers are prepared before any branch, so they exist even in the interactive
        ' styles.
        InitLayer("基坑开挖")
        InitLayer("临时图层")

        If style = 1 Then

            ' Regeneration replaces the existing outlines; cancelling the confirmation leaves
            ' everything untouched and ends the tool.
            If IsContinu() = False Then
                KeyPress(0)
                Exit Sub
            End If
            ' Temporary drawing is cleared before tracing and again afterwards, bracketing the
            ' edges that CreateJKKWByMTJ writes onto the TCNO layer.
            DeleteTempDrawing()
            Dim dlg1 As New JKKWExtendDlg
            If dlg1.ShowDialog <> Windows.Forms.DialogResult.OK Then
                KeyPress(0)
                Return
            End If

            Dim proc As New MarqueeProgressClass
            proc.StartProgress("正在生成基坑...")
            ' Finally ends the progress display even if creation throws.
            Try
                CreateJKKWByMTJ(ExtendLen)
            Finally
                proc.EndProgress()
            End Try

            DeleteTempDrawing()
            CadObj.Repaint(1)
            KeyPress(0)
        ElseIf style = 3 Then
            If IsContinu() = False Then
                KeyPress(0)
                Exit Sub
            End If

            DeleteTempDrawing()
            Dim dlg1 As New JKKWExtendDlg
            If dlg1.ShowDialog <> Windows.Forms.DialogResult.OK Then
                KeyPress(0)
                Return
            End If

            Dim proc As New MarqueeProgressClass
            proc.StartProgress("正在生成基坑...")

            Try
                ' In this mode the outlines come from closed areas on the wall layer itself, so
                ' nothing is traced first.
                Dim fno As Integer = GetRealCNO(WallClass.QCNO)
                CreateJKKWByOutWall(fno, ExtendLen)
            Finally
                proc.EndProgress()
            End Try

            DeleteTempDrawing()
            CadObj.Repaint(1)
            KeyPress(0)
        ElseIf style = 2 Then
            ' A fresh drawer is made on every Init, so no points carry over from an earlier
            ' session.
            DrawAreaObj = New DrawAreaModleClass
            With DrawAreaObj
                .subInit(CadObj, False)
                CadObj.Repaint(1)
            End With
        ElseIf style = 4 Then
            ' Style 4 only switches to selection here; the work happens in RightClick.
            SetSingleMTJInitState()
        End If

    End Sub

    ''' <summary>
    ''' On OK, every outline on RealJKKWCNO is removed through Delete, which also drops its label,
    ''' and True is returned; on an empty layer Fids stays Nothing and it still returns True. Cancel
    ''' returns False with nothing deleted.
    ''' </summary>
    Private Function IsContinu() As Boolean
        If MsgBox("将删除原有基坑是否继续", MsgBoxStyle.OkCancel, "是否删除基坑") = MsgBoxResult.Ok Then

            Dim Fids() As Integer = Nothing
            CadObj.GetAllObjs(RealJKKWCNO, Fids)
            If Not Fids Is Nothing Then
                Dim i As Integer
                For i = 0 To Fids.Length - 1
                    Delete(RealJKKWCNO, Fids(i))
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
    ''' Style 2 turns the drawn regions into outlines; style 4 converts the selected objects; any
    ''' other style just ends the tool.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 2 Then
            ' False from the drawer means the user abandoned the region, so parameters are cleared
            ' and the tool exits as on Escape.
            If DrawAreaObj.subRightClick(X, Y, ret) = False Then
                DrawAreaObj.ClearParam()
                KeyPress(27)
                Return
            End If
            Dim AreaRecs() As Collection = Nothing
            ' Each collection returned is one region's boundary points, passed whole to DrawJKKW.
            DrawAreaObj.CreateArea(AreaRecs)
            If Not AreaRecs Is Nothing Then

                ' Called once before all regions from this click are drawn.
                CadObj.NewStep()

                Dim i As Integer
                For i = 0 To AreaRecs.Length - 1
                    DrawJKKW(AreaRecs(i))
                Next

            End If
            ' Clearing and then re-initialising keeps the tool in drawing mode for the next
            ' region.
            DrawAreaObj.ClearParam()
            DrawAreaObj.InitParam()
            CadObj.Repaint(1)

        ElseIf style = 4 Then

            Dim Fids() As Integer = Nothing
            ' Only selected objects that pass FilterFid are used; with none the tool exits as on
            ' Escape.
            FilterFid(CadObj.SelectFid, Fids)
            If Fids Is Nothing Then
                KeyPress(27)
                Return
            End If
            Dim dlg1 As New JKKWExtendDlg
            If dlg1.ShowDialog <> Windows.Forms.DialogResult.OK Then
                KeyPress(0)
                Return
            End If

            Dim fno As Integer
            ' The layer to read from is derived from the first selected layer number, and every
            ' selected fid is read from that one layer.
            fno = Swalefno(CadObj.SelectFno(0), LayMTJClass.MTCNO)

            Dim i As Integer
            For i = 0 To Fids.Length - 1
                Dim Obj As GraphicsBlock = CadObj.GetObjValue(fno, Fids(i))
                ' A new tracer per object, so each selection is closed and converted on its own.
                Dim comp As New GirderBreakClass
                comp.CadObj = CadObj
                comp.fno = GetRealCNO(TCNO)

                ' Clears the previous object's traced edges before this one is drawn.
                DeleteTempDrawing()

                '满堂基
                If TypeOf Obj Is PolyLineBlock Then
                    ' Each consecutive pair of points gives a segment, then a final segment closes
                    ' the ring; with 4 points that is 0-1, 1-2, 2-3 and then 3-0.
                    Dim ps() As PointDouble = CType(Obj, PolyLineBlock).ps
                    If ps Is Nothing Then Return
                    Dim j As Integer
                    For j = 0 To ps.Length - 2
                        comp.DrawLine(ps(j), ps(j + 1), 0)
                    Next
                    comp.DrawLine(ps(ps.Length - 1), ps(0), 0)
                ElseIf TypeOf Obj Is UnionBlock Then '满堂基不规则
                    For Each g As Object In CType(Obj, UnionBlock).data
                        If TypeOf g Is PolyLineBlock Then
                            Dim Pt1 As New PointDouble
                            Dim Pt2 As New PointDouble
                            CType(g, PolyLineBlock).GetBegEndPoint(Pt1, Pt2)
                            comp.DrawLine(Pt1, Pt2, 0)

                        ElseIf TypeOf g Is ArcBlock Then
                            Dim pt As PointDouble = GetOriginPtByMbr(CType(g, ArcBlock).DblMbr)
                            Dim r As Double = GetRadiusByMbr(CType(g, ArcBlock).DblMbr)
                            ' Angles are mirrored and the ends swapped: StartAng 30 and EndAng 90
                            ' become an arc from 270 to 330.
                            Dim Ang2 As Double = 360 - CType(g, ArcBlock).EndAng
                            Dim Ang1 As Double = 360 - CType(g, ArcBlock).StartAng
                            comp.DrawArc(pt, r, Ang2, Ang1, 0)
                        End If

                    Next

                ElseIf TypeOf Obj Is EllipseBlock Then '独立满堂基
                    ' Drawn as a full 0 to 360 circle whose centre and radius come from the
                    ' bounding rectangle.
                    Dim pt As PointDouble = GetOriginPtByMbr(CType(Obj, ArcBlock).DblMbr)
                    Dim r As Double = GetRadiusByMbr(CType(Obj, ArcBlock).DblMbr)
                    comp.DrawArc(pt, r, 0, 360, 0)
                Else

                    Dim pt As PointDouble = GetOriginPtByMbr(CType(Obj, ArcBlock).DblMbr)
                    Dim r As Double = GetRadiusByMbr(CType(Obj, ArcBlock).DblMbr)
                    Dim Ang2 As Double = 360 - CType(Obj, ArcBlock).EndAng
                    Dim Ang1 As Double = 360 - CType(Obj, ArcBlock).StartAng
                    comp.DrawArc(pt, r, Ang2, Ang1, 0)
                End If

                Dim cls As New CloseClass
                cls.CalParamNotCheck(CadObj, comp.fno)

                Dim CloseInfos() As Collection = Nothing
                Dim StartPs() As Collection = Nothing
                cls.GetMaxCloseArea(CadObj, CloseInfos, StartPs)
                ' An object whose edges give no closed area is skipped; only the first closed area
                ' found is used.
                If CloseInfos Is Nothing OrElse CloseInfos.Length = 0 Then Continue For
                Dim Closes As Collection = Nothing
                ' The closed area is offset by ExtendLen into Closes, a collection of CloseInfo,
                ' which ApendJKKW1 stores.
                cls.TransformIntOutClose1(CadObj, CloseInfos(0), StartPs(0), Closes, False, ExtendLen)
                ApendJKKW1(Closes, GetCurType())

            Next

            ' Returns to selection so the user can pick further objects.
            SetSingleMTJInitState()
        Else
            KeyPress(0)
        End If

    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        If style = 2 Then
            ' In style 2 clicks feed points to the drawer; in style 4 they select objects.
            DrawAreaObj.subLeftClick(X, Y, ret)

        ElseIf style = 4 Then
            CadObj.GetSelectedObj()
        End If

    End Sub

    ''' <summary>
    ''' The outline and its label share one fid, with the label on the next layer number, so both
    ''' are removed together.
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
    ''' Selection is limited to the two LayMTJClass layers so only those objects can be picked.
    ''' </summary>
    Private Sub SetSingleMTJInitState()
        SetMTJVisible()
        ReDim CNOArry(1)
        CNOArry(0) = CadObj.GetRealFno(LayMTJClass.MTCNO)
        CNOArry(1) = CadObj.GetRealFno(LayMTJClass.MTFCNO)
        CadObj.SetTool(ToolInfo.mtdl, CNOArry, True)
        CadObj.SetTipInfo(TipType.selObj, "选择满堂基", "")
        CadObj.SetCursor(CursorType.sele)
        CadObj.SetStatusTip("选择满堂基")
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Unlike style 4, all objects are traced onto one layer together, so CloseClass sees them
    ''' jointly and every closed area found becomes an outline.
    ''' </summary>
    Private Sub CreateJKKWByMTJ(ByVal ExtenLen As Integer)
        Dim GirderObj As New GirderBreakClass
        GirderObj.CadObj = CadObj
        GirderObj.fno = GetRealCNO(TCNO)
        Dim MTFids() As Integer = Nothing
        Dim MTFno As Integer
        MTFno = GetRealCNO(LayMTJClass.MTCNO)


        CadObj.GetAllObjs(MTFno, MTFids)
        '绘制闭合区
        If Not MTFids Is Nothing Then
            For Each fid As Integer In MTFids
                Dim mtjObj As GraphicsBlock = CadObj.GetObjValue(MTFno, fid)
                ' Entries that no longer resolve to an object are skipped.
                If mtjObj Is Nothing Then Continue For
                If TypeOf mtjObj Is PolyLineBlock Then
                    Dim ps() As PointDouble = CType(mtjObj, PolyLineBlock).ps
                    If ps Is Nothing Then Continue For
                    Dim j As Integer
                    For j = 0 To ps.Length - 2
                        GirderObj.DrawLine(ps(j), ps(j + 1), 0)
                    Next
                    GirderObj.DrawLine(ps(ps.Length - 1), ps(0), 0)

                ElseIf TypeOf mtjObj Is UnionBlock Then
                    For Each g As Object In CType(mtjObj, UnionBlock).data
                        If TypeOf g Is PolyLineBlock Then
                            Dim Pt1 As New PointDouble
                            Dim Pt2 As New PointDouble
                            CType(g, PolyLineBlock).GetBegEndPoint(Pt1, Pt2)
                            GirderObj.DrawLine(Pt1, Pt2, 0)
                        ElseIf TypeOf g Is ArcBlock Then
                            Dim pt As PointDouble = GetOriginPtByMbr(CType(g, ArcBlock).DblMbr)
                            Dim r As Double = GetRadiusByMbr(CType(g, ArcBlock).DblMbr)
                            Dim Ang2 As Double = 360 - CType(g, ArcBlock).EndAng
                            Dim Ang1 As Double = 360 - CType(g, ArcBlock).StartAng
                            GirderObj.DrawArc(pt, r, Ang2, Ang1, 0)
                        End If

                    Next

                End If


            Next
        End If


        Dim cls As New CloseClass
        Dim CloseInfos() As Collection = Nothing
        Dim startPs() As Collection = Nothing
        cls.CalParam(CadObj, GetRealCNO(TCNO))
        cls.GetMaxCloseArea(CadObj, CloseInfos, startPs)
        ' With no closed area, selection is cleared and nothing is written.
        If CloseInfos Is Nothing OrElse CloseInfos.Length = 0 Then
            CadObj.ClearSelected(True)
            Return
        End If
        ' Called once before all outlines from this run are appended.
        CadObj.NewStep()
        Dim i As Integer
        For i = 0 To CloseInfos.Length - 1
            Dim Closes As Collection = Nothing
            ' CloseInfos(i) and startPs(i) are used as a pair for the same area.
            cls.TransformIntOutClose1(CadObj, CloseInfos(i), startPs(i), Closes, False, ExtendLen)
            ApendJKKW1(Closes, GetCurType())
        Next

        cls = Nothing

    End Sub

    ''' <summary>
    ''' Works like CreateJKKWByMTJ but reads closed areas directly from layer fno; returns False
    ''' when none is found, True otherwise.
    ''' </summary>
    Private Function CreateJKKWByOutWall(ByVal fno As Integer, ByVal ExtendLen As Integer) As Boolean
        Dim cls As New CloseClass
        Dim CloseInfos() As Collection = Nothing
        Dim startPs() As Collection = Nothing
        cls.CalParam(CadObj, fno)
        cls.GetMaxCloseArea(CadObj, CloseInfos, startPs)
        If CloseInfos Is Nothing OrElse CloseInfos.Length = 0 Then
            CadObj.ClearSelected(True)
            Return False
        End If
        Dim i As Integer
        For i = 0 To CloseInfos.Length - 1
            Dim Closes As Collection = Nothing
            cls.TransformIntOutClose1(CadObj, CloseInfos(i), startPs(i), Closes, False, ExtendLen)

            ApendJKKW1(Closes, GetCurType())

        Next

        cls = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Copies outlines and labels from paper yPaperId to paper mPaperId: the target layers are
    ''' cleared first, then CopyCom reports the copied component layer numbers and their types.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim pens() As Integer = New Integer(1) {}
        pens(0) = CadObj.GetRealFno(mPaperId, JKKWCNO)
        pens(1) = CadObj.GetRealFno(mPaperId, JKKWFCNO)

        ClearLayer(pens, GetLayPenCode(comptype), CadObj)
        InitLayer("基坑开挖", mPaperId)

        Dim ycno As Integer = 0
        Dim mcno As Integer = 0
        Dim Fnos() As Integer = Nothing
        Dim types() As Integer = Nothing

        CopyCom(yPaperId, mPaperId, comptype, Fnos, types)

        Dim fid As Integer = 0
        ycno = CadObj.GetRealFno(yPaperId, JKKWCNO)
        mcno = CadObj.GetRealFno(mPaperId, JKKWCNO)

        ' Without copied components there is nothing to link outlines to, so the target stays
        ' cleared.
        If Fnos Is Nothing Then Return

        '保存fid
        Dim mFids() As Integer = Nothing
        Dim mygrec As New GraphyRec
        Dim i As Integer
        For i = 0 To Fnos.Length - 1
            mFids = Nothing
            ' Source outlines are found by matching field 2 against each copied component layer
            ' number; mFids is reset first so an earlier result is never reused.
            CadObj.GetFidsByField(ycno, mFids, 2, Fnos(i))
            If mFids Is Nothing OrElse mFids.Length = 0 Then Continue For
            Dim tp As Integer = types(i)
            mygrec.caption = GetNameByType(tp)
            mygrec.type = tp
            Dim j As Integer
            For j = 0 To mFids.Length - 1
                Dim yfno As Integer = mFids(j)
                ' A new fid is used for both the outline and its label copy, keeping the fno+1
                ' pairing that Delete relies on; mygrec is reused, but every field that changes is
                ' set before each append.
                Dim nfid As Integer = ProjFid.NextVal
                Dim status As Integer = EditLayParam(CadObj, ycno, yfno, 0, 0)
                mygrec.status = status
                mygrec.fid = nfid
                Dim obj As GraphicsBlock = CadObj.GetObjValue(ycno, yfno)
                CadObj.AppendObject(mcno, obj, mygrec)
                obj = CadObj.GetObjValue(ycno + 1, yfno)
                CadObj.AppendObject(mcno + 1, obj, mygrec)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns False unless some boundary point from index 2 refers to an object whose record type
    ''' is 1, and unless the rebuilt boundary encloses an area of at least 40000. For example, a 150
    ''' by 200 rectangle gives 30000 and fails, while a 200 by 200 rectangle gives 40000 and passes.
    ''' </summary>
    Private Function IsRightData(ByVal midPs As Collection) As Boolean
        Dim lines As New Collection
        Dim i As Integer
        ' Collections are 1-based and each edge runs from point i-1 to point i, so the scan starts
        ' at 2.
        For i = 2 To midPs.Count
            Dim mtjgrec As New GraphyRec
            Dim usrpt As UserPoint = midPs(i)

            Dim Obj As GraphicsBlock = CadObj.GetObjValue(usrpt.fno, usrpt.fid, mtjgrec)
            If mtjgrec.type = 1 Then
                Exit For
            End If
        Next
        ' If the loop finished without Exit For, i is Count + 1, meaning no type-1 object was
        ' found.
        If i > midPs.Count Then
            Return False
        End If

        For i = 2 To midPs.Count
            Dim usrpt As UserPoint = midPs(i)
            ' An fid of -1 marks a free segment, which becomes a straight line from the previous
            ' point.
            If usrpt.fid = -1 Then
                lines.Add(LineObj(CType(midPs(i - 1), UserPoint).Pt, CType(midPs(i), UserPoint).Pt))
            Else
                Dim Obj As GraphicsBlock = CadObj.GetObjValue(CType(midPs(i), UserPoint).fno, CType(midPs(i), UserPoint).fid)
                If Obj Is Nothing Then
                    Continue For
                End If
                If TypeOf Obj Is PolyLineBlock Then
                    lines.Add(LineObj(CType(midPs(i - 1), UserPoint).Pt, CType(midPs(i), UserPoint).Pt))
                Else
                    Dim pt As PointDouble = GetOriginPtByMbr(Obj.DblMbr)
                    Dim str As Double = 0
                    Dim ed As Double = 0
                    ' For an arc object, only the part between the two boundary points is kept,
                    ' with angles from GetBegEndPtAngle.
                    GetBegEndPtAngle(CType(midPs(i - 1), UserPoint).Pt, CType(midPs(i), UserPoint).Pt, CType(Obj, ArcBlock), str, ed)
                    lines.Add(ArcObj(pt, GetRadiusByMbr(Obj.DblMbr), str, ed))
                End If
            End If
        Next
        Dim unionObj As New UnionBlock

        unionObj.data = lines
        If unionObj.CalcArea() < 40000 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' With Nothing there is nothing to store. Otherwise each CloseInfo's Obj becomes a member of
    ''' one UnionBlock, and a label is placed at GetLabLoction of that union under the same record.
    ''' </summary>
    Private Sub ApendJKKW1(ByVal midps As Collection, ByVal type As Integer)
        If midps Is Nothing Then Exit Sub
        Dim penCode As Integer = GetLayPenCode(type)
        Dim data As New Collection
        '保存闭合边
        Dim i As Integer
        For i = 1 To midps.Count
            data.Add(CType(midps(i), CloseInfo).Obj)
        Next
        Dim grec As New GraphyRec
        Dim status As Integer = ApendLayParam()
        grec.fid = ProjFid.NextVal
        grec.type = type
        grec.status = status
        grec.caption = DBOperationClass.GetNameByType(grec.type)
        Dim untObj As UnionBlock = AddUnion(RealJKKWCNO, grec, CadObj, data, penCode, 0)
        Dim lab As PointDouble = GetLabLoction(untObj)
        AddFont(RealJKKWFCNO, grec, CadObj, lab, lab, penCode)
    End Sub

    ''' <summary>
    ''' Obj must be a UnionBlock, because it is cast to one for the label position.
    ''' </summary>
    Sub ApendJKKW(ByVal Obj As GraphicsBlock, ByVal type As Integer)
        Dim penCode As Integer = GetLayPenCode(type)
        '添加平面图信息
        Dim grec As New GraphyRec
        Dim status As Integer = ApendLayParam()
        grec.fid = ProjFid.NextVal
        grec.type = type
        grec.status = status
        grec.caption = DBOperationClass.GetNameByType(grec.type)
        AddGraphy(Obj, RealJKKWCNO, grec)

        Dim lab As PointDouble = GetLabLoction(CType(Obj, UnionBlock))
        AddFont(RealJKKWFCNO, grec, CadObj, lab, lab, penCode)
    End Sub

    ''' <summary>
    ''' Status comes from the existing object at fno/fid. Pens are copied from that object and from
    ''' its label on fno + 1; the outline pen stays 0 if the source is missing, and the label falls
    ''' back to the outline pen.
    ''' </summary>
    Sub ApendJKKW(ByVal lineObjs() As PolyLineBlock, ByVal ArcObjs() As ArcBlock, ByVal temppt As PointDouble, ByVal type As Integer, ByVal fno As Integer, ByVal fid As Integer)
        Dim status As Integer = EditLayParam(CadObj, fno, fid)
        Dim grec As New GraphyRec
        grec.fid = ProjFid.NextVal
        grec.type = type
        grec.status = status
        grec.caption = DBOperationClass.GetNameByType(grec.type)
        '添加平面图信息

        Dim pen As Integer = 0
        Dim Obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If Obj IsNot Nothing Then
            pen = Obj.PenCode
        End If

        AddUnion(RealJKKWCNO, grec, CadObj, lineObjs, ArcObjs, pen, 0)

        Obj = CadObj.GetObjValue(fno + 1, fid)
        If Obj IsNot Nothing Then
            pen = Obj.PenCode
        End If
        AddFont(RealJKKWFCNO, grec, CadObj, temppt, temppt, pen)

    End Sub

    ''' <summary>
    ''' Rebuilds the boundary the same way as IsRightData: free segments and polylines become lines,
    ''' other objects become arcs trimmed between the points.
    ''' </summary>
    Private Sub ApendJKKW(ByVal midps As Collection, ByVal type As Integer)
        Dim penCode As Integer = GetLayPenCode(type)
        '保存闭合边
        Dim lines As New Collection
        Dim i As Integer
        For i = 2 To midps.Count
            Dim usrpt As UserPoint = midps(i)

            If usrpt.fid = -1 Then
                lines.Add(LineObj(CType(midps(i - 1), UserPoint).Pt, CType(midps(i), UserPoint).Pt))
            Else
                Dim Obj As GraphicsBlock = CadObj.GetObjValue(CType(midps(i), UserPoint).fno, CType(midps(i), UserPoint).fid)
                If Obj Is Nothing Then
                    Continue For
                End If
                If TypeOf Obj Is PolyLineBlock Then
                    lines.Add(LineObj(CType(midps(i - 1), UserPoint).Pt, CType(midps(i), UserPoint).Pt))
                Else
                    Dim pt As PointDouble = GetOriginPtByMbr(Obj.DblMbr)
                    Dim str As Double = 0
                    Dim ed As Double = 0
                    GetBegEndPtAngle(CType(midps(i - 1), UserPoint).Pt, CType(midps(i), UserPoint).Pt, CType(Obj, ArcBlock), str, ed)
                    lines.Add(ArcObj(pt, GetRadiusByMbr(Obj.DblMbr), str, ed))
                End If
            End If
        Next
        Dim grec As New GraphyRec
        Dim status As Integer = ApendLayParam()
        grec.fid = ProjFid.NextVal
        grec.type = type
        grec.status = status
        grec.caption = DBOperationClass.GetNameByType(grec.type)
        Dim untObj As UnionBlock = AddUnion(RealJKKWCNO, grec, CadObj, lines, penCode, 0)
        Dim lab As PointDouble = GetLabLoction(untObj)
        AddFont(RealJKKWFCNO, grec, CadObj, lab, lab, penCode)
    End Sub

    ''' <summary>
    ''' Sorts the objects referenced by boundary points from index 2 into line and arc arrays,
    ''' growing each by one element per object, then stores them as one outline.
    ''' </summary>
    Sub DrawJKKW(ByVal BoardPS As Collection)
        Dim lineObjs() As PolyLineBlock = Nothing
        Dim ArcObjs() As ArcBlock = Nothing
        Dim Obj As GraphicsBlock = Nothing

        Dim i As Integer
        For i = 2 To BoardPS.Count
            Obj = CadObj.GetObjValue(CType(BoardPS(i), UserPoint).fno, CType(BoardPS(i), UserPoint).fid)
            If TypeOf Obj Is PolyLineBlock Then
                If lineObjs Is Nothing Then

                    ReDim lineObjs(0)
                    lineObjs(lineObjs.Length - 1) = Obj
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                    lineObjs(lineObjs.Length - 1) = Obj
                End If
            Else
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1) = Obj
            End If
        Next

        ' The label position is derived from both arrays, so either may be Nothing.
        Dim temppt As PointDouble = GetLabLoction(lineObjs, ArcObjs)

        ApendJKKW(lineObjs, ArcObjs, temppt, GetCurType())

    End Sub

    ''' <summary>
    ''' The pen comes from the layer pen code for the type and is used for both the outline and its
    ''' label.
    ''' </summary>
    Sub ApendJKKW(ByVal lineObjs() As PolyLineBlock, ByVal ArcObjs() As ArcBlock, ByVal temppt As PointDouble, ByVal type As Integer)
        Dim status As Integer = ApendLayParam()
        Dim grec As New GraphyRec
        grec.fid = ProjFid.NextVal
        grec.type = type
        grec.status = status
        grec.caption = DBOperationClass.GetNameByType(grec.type)
        '添加平面图信息
        Dim PenCode As Integer = DBOperationClass.GetLayPenCode(grec.type)
        AddUnion(RealJKKWCNO, grec, CadObj, lineObjs, ArcObjs, PenCode, 0)

        AddFont(RealJKKWFCNO, grec, CadObj, temppt, temppt, PenCode)

    End Sub


End Class
