' Adjusts the heights of selected columns, wall columns, walls, girders and LBQHJDClass components
' so they follow the slab polygons on the current floor's slab layer. LeftClick and KeyPress build
' the selection, and RightClick drives the whole batch. Columns and wall columns keep their shape
' and get one new height from the first slab that contains their insertion point. Walls, girders
' and LBQHJDClass components are cut by BreakObjByboard into pieces at slab boundaries, and the
' Line/Arc Adjust helpers redraw each piece on the component's consecutive layers (fno, fno+1,
' ...) under a new fid. Each piece takes slab heights from GetTipBaordParam and
' GetCPTHeightByTipboard, or its old parameters when no slab covers it, and the source component
' is deleted afterwards. SetInitState restores the tool after each batch so the next selection
' starts empty.
Imports CadLib
Imports Cad3DLib
Imports Func
Imports Func.ComponentMath

''' <summary>
''' The work is split into search and cutting (RightClick, BreakObjByboard), height and parameter
''' lookup (GetTipBaordParam, IsQLType, EditCptParam) and redraw helpers per component family and
''' per shape, line or arc.
''' </summary>
Public Class ComReBoardHeightClass
    Inherits BaseComponet
    ''' <summary>
    ''' Layer numbers and fids held by the tool; SetInitState sets both to Nothing on every reset,
    ''' and no other member in this class reads or writes them.
    ''' </summary>
    Private CptFnos() As Integer
    Private CptFids() As Integer

    ''' <summary>
    ''' Does no setup; the tool state is built later by Init through SetInitState.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Activation entry point: puts the selectable layer set, the prompts and the cursor in place
    ''' through SetInitState.
    ''' </summary>
    Public Overrides Sub Init()
        SetInitState()
    End Sub

    ''' <summary>
    ''' Typed values are ignored; this tool reacts only to clicks and key presses.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub
    ''' <summary>
    ''' Runs the adjustment over every selected component, choosing a branch from the family code of
    ''' its layer. Columns and wall columns keep their geometry and only get new height parameters.
    ''' Walls, girders and LBQHJDClass components are split by BreakObjByboard, each piece is
    ''' redrawn through the matching Adjust or AdjustHeight helper under a new fid, and then the
    ''' component's graphics are deleted by their shared fid. A piece with no overlapping slab keeps
    ''' its old parameters, a piece on one slab uses that slab, and a piece on several slabs uses
    ''' the highest one.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim bfnos As Integer() = Nothing
        Dim bfids As Integer() = Nothing
        ' Filterfnofids reduces the raw selection to the parallel arrays bfnos and bfids; an empty
        ' result means nothing usable was picked, and KeyPress(27) then resets the tool just as an
        ' Escape press would.
        Filterfnofids(CadObj.SelectFno, CadObj.SelectFid, bfnos, bfids)
        If bfnos Is Nothing Then
            KeyPress(27)
            Exit Sub
        End If
        ' Called once, before the first edit of the batch and after the empty-selection exit, so
        ' nothing is started when the selection yields no component.
        CadObj.NewStep()
        Dim pc As New Func.MarqueeProgressClass
        pc.StartProgress("正在随板调整...")
        ' The Finally closes the progress display even when an edit throws; SetInitState after End
        ' Try runs only when the loop finishes without an exception propagating.
        Try
            ' QBfno is the BoardClass.PBCNO slab layer on paper 2 of the current floor; every slab
            ' lookup in this method searches only this one layer.
            Dim QBfno As Integer = Func.PaperClass.GetPaperId(2, Func.PaperClass.Getlayerfrom(CadObj.CurPaper))
            QBfno = GetRealCNO(QBfno, BoardClass.PBCNO)
            ' bfnos and bfids are parallel, one entry per selected component; CompFno is the
            ' family code that picks a branch, and a component whose code matches no branch is
            ' left untouched.
            For i As Integer = 0 To bfids.Length - 1
                Dim Pfno As Integer = Func.LayerObjectClass.GetPaperIdByFno(bfnos(i))
                Dim CompFno As Integer = Func.LayerObjectClass.GetFNO(bfnos(i))
                If CompFno = PoleClass.ZCNO Or CompFno = PoleClass.ZFCNO Then 'Column
                    ' tempFno is the layer the column is read from and the base for the
                    ' recolouring done inside PoleAdjustHeight, which targets tempFno+1.
                    Dim tempFno As Integer = Func.LayerObjectClass.Swalefno(bfnos(i), PoleClass.ZCNO)
                    Dim tempRec As New GraphyRec
                    Dim tempObj As CadLib.GraphicsBlock = CadObj.GetObjValue(tempFno, bfids(i), tempRec)
                    If tempObj Is Nothing Then
                        Continue For
                    End If
                    Dim tempMbr As New MBRVar
                    Func.LayerObjectClass.GetMbrValue(tempObj, tempMbr)
                    Dim BoardObjFids As Integer() = Nothing
                    ' The bounding-box search only yields candidates; the IsOverGraphy test below
                    ' keeps the slabs whose outline really overlaps the column.
                    CadObj.GetLayerObj(QBfno, tempMbr.XMin, tempMbr.YMin, tempMbr.XMax, tempMbr.YMax, BoardObjFids, True)
                    If BoardObjFids Is Nothing Then
                        Continue For
                    End If
                    For j As Integer = 0 To BoardObjFids.Length - 1
                        Dim OBJ As CadLib.GraphicsBlock = CadObj.GetObjValue(QBfno, BoardObjFids(j))
                        If Func.OverlayClass.IsOverGraphy(tempObj, OBJ) Then
                            ' PoleAdjustHeight returns True only after it has written new
                            ' parameters, which needs the column's insertion point to lie inside
                            ' the slab; Exit For then stops at the first such slab, so later
                            ' overlapping slabs in the list are not tried.
                            If PoleAdjustHeight(tempFno, bfids(i), QBfno, BoardObjFids(j)) Then
                                Exit For
                            End If
                        End If
                    Next
                ElseIf CompFno = QFGGirderClass.QFGLCNO Or CompFno = QFGGirderClass.QFGLCNO1 Or CompFno = QFGGirderClass.QFGLFCNO Then 'QiangZhu
                    ' Wall-column branch: the same slab search as for columns, but
                    ' QPoleAdjustHeight recolours tempFno+2 instead of tempFno+1.
                    Dim tempFno As Integer = Func.LayerObjectClass.Swalefno(bfnos(i), QFGGirderClass.QFGLCNO)
                    Dim tempRec As New GraphyRec
                    Dim tempObj As CadLib.GraphicsBlock = CadObj.GetObjValue(tempFno, bfids(i), tempRec)
                    If tempObj Is Nothing Then
                        Continue For
                    End If
                    Dim RecCaption As String = Func.DBOperationClass.GetClassName(tempRec.type)
                    ' Only components whose class name, looked up from the record type, equals
                    ' this literal are adjusted; every other record in this family is skipped.
                    If RecCaption <> "墙构造柱" Then
                        Continue For
                    End If
                    Dim tempMbr As New MBRVar
                    Func.LayerObjectClass.GetMbrValue(tempObj, tempMbr)
                    Dim BoardObjFids As Integer() = Nothing
                    CadObj.GetLayerObj(QBfno, tempMbr.XMin, tempMbr.YMin, tempMbr.XMax, tempMbr.YMax, BoardObjFids, True)
                    If BoardObjFids Is Nothing Then
                        Continue For
                    End If
                    For j As Integer = 0 To BoardObjFids.Length - 1
                        Dim OBJ As CadLib.GraphicsBlock = CadObj.GetObjValue(QBfno, BoardObjFids(j))
                        If Func.OverlayClass.IsOverGraphy(tempObj, OBJ) Then
                            If QPoleAdjustHeight(tempFno, bfids(i), QBfno, BoardObjFids(j)) Then
                                Exit For
                            End If
                        End If
                    Next
                ElseIf CompFno = WallClass.QCNO Or CompFno = WallClass.QCNO1 Or CompFno = WallClass.QCNO2 Or CompFno = WallClass.QFCNO Then 'qiang
                    ' Wall branch: same split-and-redraw flow as the girder and LBQHJDClass
                    ' branches, using WallAdjust for uncovered pieces and WallAdjustHeight for
                    ' covered ones.
                    Dim tempFno As Integer = Func.LayerObjectClass.Swalefno(bfnos(i), WallClass.QCNO)
                    Dim tempRec As New GraphyRec
                    Dim tempObj As CadLib.GraphicsBlock = CadObj.GetObjValue(tempFno, bfids(i), tempRec)
                    If tempObj Is Nothing Then
                        Continue For
                    End If
                    ' Type 0 is the record type LineWallAdjust and ArcWallAdjust give to the short
                    ' divider lines they draw at cut points, so skipping it keeps dividers from
                    ' earlier runs from being treated as walls; -1 is skipped as well.
                    If tempRec.type = -1 Or tempRec.type = 0 Then
                        Continue For
                    End If
                    Dim Rectype As String = Func.DBOperationClass.GetClassName(tempRec.type)
                    ' Walls whose class name is either of these two literals are left exactly as
                    ' they are.
                    If Rectype = "栏板" Or Rectype = "栏杆" Then
                        Continue For
                    End If
                    Dim objs As CadLib.GraphicsBlock() = Nothing
                    ' A False result (the wall cannot be read or no slab overlaps it) skips the
                    ' component entirely, including the deletes at the end of the branch, so the
                    ' wall stays as drawn.
                    If Not BreakObjByboard(tempFno, bfids(i), QBfno, objs) Then
                        Continue For
                    End If
                    If objs Is Nothing Then
                        Continue For
                    End If
                    ' Each piece is searched against the slab layer again by its own bounding box;
                    ' reObjFids collects the fids of slabs that truly overlap the piece, growing
                    ' by one slot with ReDim Preserve for each hit.
                    For j As Integer = 0 To objs.Length - 1
                        Dim tempfids() As Integer = Nothing
                        Dim tempMbr As New MBRVar
                        Func.LayerObjectClass.GetMbrValue(objs(j), tempMbr)
                        CadObj.GetLayerObj(QBfno, tempMbr.XMin, tempMbr.YMin, tempMbr.XMax, tempMbr.YMax, tempfids, True)
                        ' No slab near this piece at all, so WallAdjust redraws it with height
                        ' data copied from the wall it was cut from.
                        If tempfids Is Nothing Then
                            WallAdjust(tempFno, bfids(i), objs(j))
                        Else
                            Dim reObjFids() As Integer = Nothing
                            For k As Integer = 0 To tempfids.Length - 1
                                Dim tempobj2 As CadLib.GraphicsBlock = CadObj.GetObjValue(QBfno, tempfids(k))
                                If tempobj2 Is Nothing Then
                                    Continue For
                                End If
                                If Func.OverlayClass.IsOverGraphy(tempobj2, objs(j)) Then
                                    If reObjFids Is Nothing Then
                                        ReDim Preserve reObjFids(0)
                                    Else
                                        ReDim Preserve reObjFids(reObjFids.Length)
                                    End If
                                    reObjFids(reObjFids.Length - 1) = tempfids(k)
                                End If
                            Next
                            If reObjFids Is Nothing Then
                                WallAdjust(tempFno, bfids(i), objs(j))
                            Else
                                ' Exactly one overlapping slab: the piece takes that slab's
                                ' heights directly, with no comparison needed.
                                If reObjFids.Length = 1 Then
                                    WallAdjustHeight(tempFno, bfids(i), objs(j), QBfno, reObjFids(0))
                                Else
                                    ' The best height starts at Integer.MinValue and is compared as
                                    ' Integer, so any slab can win, even one whose height is zero
                                    ' or negative.
                                    Dim maxHeight As Integer = Integer.MinValue
                                    Dim maxFid As Integer = 0
                                    For k As Integer = 0 To reObjFids.Length - 1
                                        ' GetCptUpHeight gets the slab fid and the current floor
                                        ' height. The slab with the greatest result wins, and on a
                                        ' tie the earlier entry in reObjFids keeps the place
                                        ' because the test is strictly greater.
                                        Dim UpDownHeight As Integer = Func.UpDownHeightClass.GetCptUpHeight(CadObj, QBfno, reObjFids(k), Func.PaperClass.GetFloorHeight(Func.PaperClass.Getlayerfrom(CadObj.CurPaper)))
                                        If UpDownHeight > maxHeight Then
                                            maxHeight = UpDownHeight
                                            maxFid = reObjFids(k)
                                        End If
                                    Next
                                    WallAdjustHeight(tempFno, bfids(i), objs(j), QBfno, maxFid)
                                End If

                            End If
                        End If
                    Next
                    ' The wall is removed only after all of its pieces have been redrawn under
                    ' fresh fids; the four deletes cover layers tempFno to tempFno+3, the same
                    ' four layers the wall helpers write.
                    CadObj.DeleteObject(tempFno, bfids(i))
                    CadObj.DeleteObject(tempFno + 1, bfids(i))
                    CadObj.DeleteObject(tempFno + 2, bfids(i))
                    CadObj.DeleteObject(tempFno + 3, bfids(i))
                ElseIf CompFno = GirderClass.LCNO Or CompFno = GirderClass.LCNO1 Or CompFno = GirderClass.MSCNO Or CompFno = GirderClass.LFCNO Then 'girder
                    ' Girder branch: the same split-and-redraw flow as walls, with GirderAdjust
                    ' for uncovered pieces and GirderAdjustHeight for covered ones, and no type or
                    ' class-name filter.
                    Dim tempFno As Integer = Func.LayerObjectClass.Swalefno(bfnos(i), GirderClass.LCNO)
                    Dim tempRec As New GraphyRec
                    Dim tempObj As CadLib.GraphicsBlock = CadObj.GetObjValue(tempFno, bfids(i), tempRec)
                    If tempObj Is Nothing Then
                        Continue For
                    End If
                    Dim objs As CadLib.GraphicsBlock() = Nothing
                    If Not BreakObjByboard(tempFno, bfids(i), QBfno, objs) Then
                        Continue For
                    End If
                    If objs Is Nothing Then
                        Continue For
                    End If
                    For j As Integer = 0 To objs.Length - 1
                        Dim tempfids() As Integer = Nothing
                        Dim tempMbr As New MBRVar
                        Func.LayerObjectClass.GetMbrValue(objs(j), tempMbr)
                        CadObj.GetLayerObj(QBfno, tempMbr.XMin, tempMbr.YMin, tempMbr.XMax, tempMbr.YMax, tempfids, True)
                        If tempfids Is Nothing Then
                            GirderAdjust(tempFno, bfids(i), objs(j))
                        Else
                            Dim reObjFids() As Integer = Nothing
                            For k As Integer = 0 To tempfids.Length - 1
                                Dim tempobj2 As CadLib.GraphicsBlock = CadObj.GetObjValue(QBfno, tempfids(k))
                                If tempobj2 Is Nothing Then
                                    Continue For
                                End If
                                If Func.OverlayClass.IsOverGraphy(tempobj2, objs(j)) Then
                                    If reObjFids Is Nothing Then
                                        ReDim Preserve reObjFids(0)
                                    Else
                                        ReDim Preserve reObjFids(reObjFids.Length)
                                    End If
                                    reObjFids(reObjFids.Length - 1) = tempfids(k)
                                End If
                            Next
                            If reObjFids Is Nothing Then
                                GirderAdjust(tempFno, bfids(i), objs(j))
                            Else
                                If reObjFids.Length = 1 Then
                                    GirderAdjustHeight(tempFno, bfids(i), objs(j), QBfno, reObjFids(0))
                                Else
                                    ' With several slabs, the comparison point comes from the
                                    ' whole girder (tempObj), not from the current piece: the
                                    ' centre of its bounding box for a polyline, or the point on
                                    ' the arc at the middle of its angle range.
                                    Dim TipboardObjPs As New PointDouble
                                    If TypeOf (tempObj) Is PolyLineBlock Then 'line
                                        TipboardObjPs = Func.ComponentMath.GetOriginPtByMbr(tempObj.DblMbr)
                                    ElseIf TypeOf (tempObj) Is ArcBlock Then 'Arc
                                        Dim tempcenterpt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(tempObj.DblMbr)
                                        Dim tempR As Double = Func.ComponentMath.GetRadiusByMbr(tempObj.DblMbr)
                                        ' Stored arc angles are turned into 360 minus the value
                                        ' before averaging, the convention used wherever arc ends
                                        ' are rebuilt in this class. Example: StartAng 30 and
                                        ' EndAng 90 give 330 and 270, so the point lies at 300
                                        ' degrees from the centre at radius r.
                                        Dim tempEndAng As Double = 360 - CType(tempObj, ArcBlock).EndAng
                                        Dim tempStartAng As Double = 360 - CType(tempObj, ArcBlock).StartAng
                                        TipboardObjPs = Func.ComponentMath.GetExtendPt(tempcenterpt, (tempEndAng + tempStartAng) / 2, tempR)
                                    Else
                                        ' A component that is neither a polyline nor an arc skips
                                        ' to the next piece, and this piece gets no redraw.
                                        Continue For
                                    End If
                                    ' Double.MinValue lets any slab height win, so maxFid always
                                    ' ends as one of the entries in reObjFids, which holds at
                                    ' least two fids in this branch.
                                    Dim maxHeight As Double = Double.MinValue
                                    Dim maxFid As Integer = 0
                                    For k As Integer = 0 To reObjFids.Length - 1
                                        ' Unlike the wall branch, each slab is measured with
                                        ' GetCPTBoardUpHeight, which also receives the comparison
                                        ' point TipboardObjPs.
                                        Dim UpDownHeight As Double = Func.UpDownHeightClass.GetCPTBoardUpHeight(CadObj, QBfno, reObjFids(k), TipboardObjPs, Func.PaperClass.GetFloorHeight(Func.PaperClass.Getlayerfrom(CadObj.CurPaper)))
                                        If UpDownHeight > maxHeight Then
                                            maxHeight = UpDownHeight
                                            maxFid = reObjFids(k)
                                        End If
                                    Next
                                    GirderAdjustHeight(tempFno, bfids(i), objs(j), QBfno, maxFid)
                                End If

                            End If
                        End If
                    Next
                    ' Deletes the four layers the girder helpers write, gfno to gfno+3, after
                    ' every piece has been redrawn.
                    CadObj.DeleteObject(tempFno, bfids(i))
                    CadObj.DeleteObject(tempFno + 1, bfids(i))
                    CadObj.DeleteObject(tempFno + 2, bfids(i))
                    CadObj.DeleteObject(tempFno + 3, bfids(i))
                ElseIf CompFno = LBQHJDClass.HJDCNO Or CompFno = LBQHJDClass.HJDCNO1 Or CompFno = LBQHJDClass.HJDFCNO Then 'Niu
                    Dim tempFno As Integer = Func.LayerObjectClass.Swalefno(bfnos(i), LBQHJDClass.HJDCNO)
                    Dim tempRec As New GraphyRec
                    Dim tempObj As CadLib.GraphicsBlock = CadObj.GetObjValue(tempFno, bfids(i), tempRec)
                    If tempObj Is Nothing Then
                        Continue For
                    End If
                    Dim objs As CadLib.GraphicsBlock() = Nothing
                    If Not BreakObjByboard(tempFno, bfids(i), QBfno, objs) Then
                        Continue For
                    End If
                    If objs Is Nothing Then
                        Continue For
                    End If
                    For j As Integer = 0 To objs.Length - 1
                        Dim tempfids() As Integer = Nothing
                        Dim tempMbr As New MBRVar
                        Func.LayerObjectClass.GetMbrValue(objs(j), tempMbr)
                        CadObj.GetLayerObj(QBfno, tempMbr.XMin, tempMbr.YMin, tempMbr.XMax, tempMbr.YMax, tempfids, True)
                        If tempfids Is Nothing Then
                            LBQHJDAdjust(tempFno, bfids(i), objs(j))
                        Else
                            Dim reObjFids() As Integer = Nothing
                            For k As Integer = 0 To tempfids.Length - 1
                                Dim tempobj2 As CadLib.GraphicsBlock = CadObj.GetObjValue(QBfno, tempfids(k))
                                If tempobj2 Is Nothing Then
                                    Continue For
                                End If
                                If Func.OverlayClass.IsOverGraphy(tempobj2, objs(j)) Then
                                    If reObjFids Is Nothing Then
                                        ReDim Preserve reObjFids(0)
                                    Else
                                        ReDim Preserve reObjFids(reObjFids.Length)
                                    End If
                                    reObjFids(reObjFids.Length - 1) = tempfids(k)
                                End If
                            Next
                            If reObjFids Is Nothing Then
                                LBQHJDAdjust(tempFno, bfids(i), objs(j))
                            Else
                                If reObjFids.Length = 1 Then
                                    LBQHJDAdjustHeight(tempFno, bfids(i), objs(j), QBfno, reObjFids(0))
                                Else
                                    Dim TipboardObjPs As New PointDouble
                                    If TypeOf (tempObj) Is PolyLineBlock Then 'line
                                        TipboardObjPs = Func.ComponentMath.GetOriginPtByMbr(tempObj.DblMbr)
                                    ElseIf TypeOf (tempObj) Is ArcBlock Then 'Arc
                                        Dim tempcenterpt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(tempObj.DblMbr)
                                        Dim tempR As Double = Func.ComponentMath.GetRadiusByMbr(tempObj.DblMbr)
                                        Dim tempEndAng As Double = 360 - CType(tempObj, ArcBlock).EndAng
                                        Dim tempStartAng As Double = 360 - CType(tempObj, ArcBlock).StartAng
                                        TipboardObjPs = Func.ComponentMath.GetExtendPt(tempcenterpt, (tempEndAng + tempStartAng) / 2, tempR)
                                    Else
                                        Continue For
                                    End If
                                    Dim maxHeight As Double = Double.MinValue
                                    Dim maxFid As Integer = 0
                                    For k As Integer = 0 To reObjFids.Length - 1
                                        Dim UpDownHeight As Double = Func.UpDownHeightClass.GetCPTBoardUpHeight(CadObj, QBfno, reObjFids(k), TipboardObjPs, Func.PaperClass.GetFloorHeight(Func.PaperClass.Getlayerfrom(CadObj.CurPaper)))
                                        If UpDownHeight > maxHeight Then
                                            maxHeight = UpDownHeight
                                            maxFid = reObjFids(k)
                                        End If
                                    Next
                                    LBQHJDAdjustHeight(tempFno, bfids(i), objs(j), QBfno, maxFid)
                                End If

                            End If
                        End If
                    Next
                    ' These components are written on three layers by the LBQHJDClass helpers, so
                    ' only tempFno to tempFno+2 are deleted.
                    CadObj.DeleteObject(tempFno, bfids(i))
                    CadObj.DeleteObject(tempFno + 1, bfids(i))
                    CadObj.DeleteObject(tempFno + 2, bfids(i))
                End If
            Next
        Finally
            pc.EndProgress()
        End Try
        ' Resets the selection and the tool so the next click starts a new batch.
        SetInitState()
    End Sub
    ''' <summary>
    ''' Cuts the component fno/fid into consecutive pieces at the boundaries of slabs on layer bfno.
    ''' It gathers the overlap pieces with every candidate slab, drops pieces contained in others,
    ''' then orders the component's own two end points together with all piece end points along the
    ''' component and turns each pair of neighbouring distinct points into a new line or arc.
    ''' Example: a wall from (0,0) to (10000,0) with one slab covering x 2000 to 6000 gives points
    ''' 0, 10000, 2000, 6000, ordered to 0, 2000, 6000, 10000, and three pieces. Returns False when
    ''' the component cannot be read or no slab overlaps it.
    ''' </summary>
    Private Function BreakObjByboard(ByVal fno As Integer, ByVal fid As Integer, ByVal bfno As Integer, ByRef reobjs() As CadLib.GraphicsBlock) As Boolean
        reobjs = Nothing
        Dim TipboardH As Integer = Func.PaperClass.GetFloorHeight(Func.PaperClass.Getlayerfrom(CadObj.CurPaper))
        Dim objrec As New CadLib.GraphyRec
        Dim subobj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, objrec)
        If subobj Is Nothing Then
            Return False
        End If
        Dim tempmbr As New CadLib.MBRVar
        Func.LayerObjectClass.GetMbrValue(subobj, tempmbr)
        Dim BoardfIds() As Integer = Nothing
        ' Candidate slabs come from a bounding-box search; GetOverObj1Graphy below returns the
        ' actual overlap pieces, or Nothing when a candidate does not overlap.
        CadObj.GetLayerObj(bfno, tempmbr.XMin, tempmbr.YMin, tempmbr.XMax, tempmbr.YMax, BoardfIds, True)
        If BoardfIds Is Nothing Then
            Return False
        End If
        Dim objs() As CadLib.GraphicsBlock = Nothing
        Dim objfids() As Integer = Nothing
        For i As Integer = 0 To BoardfIds.Length - 1
            Dim qobj As CadLib.GraphicsBlock = CadObj.GetObjValue(bfno, BoardfIds(i))
            Dim reobj() As CadLib.GraphicsBlock = Nothing
            Func.OverlayClass.GetOverObj1Graphy(CadObj, subobj, qobj, reobj)
            If reobj Is Nothing Then
                Continue For
            End If
            ' Keeps only maximal pieces: a new piece that contains an earlier one blanks that
            ' entry to Nothing, while a new piece contained in an earlier one leaves the While
            ' early, so k stays below objs.Length and the piece is not appended.
            For j As Integer = 0 To reobj.Length - 1
                ' objfids is grown in step with objs and records which slab each kept piece came
                ' from.
                If objs Is Nothing Then
                    ReDim objs(0)
                    ReDim objfids(0)
                    objs(objs.Length - 1) = reobj(j)
                    objfids(objfids.Length - 1) = BoardfIds(i)
                Else
                    Dim k As Integer = 0
                    While k <= objs.Length - 1
                        If Func.LayerObjectClass.LineArecObjsContain(reobj(j), objs(k)) Then
                            objs(k) = Nothing
                        ElseIf Func.LayerObjectClass.LineArecObjsContain(objs(k), reobj(j)) Then
                            Exit While
                        End If

                        k += 1
                    End While
                    If k >= objs.Length Then
                        ReDim Preserve objs(objs.Length)
                        ReDim Preserve objfids(objfids.Length)
                        objs(objs.Length - 1) = reobj(j)
                        objfids(objfids.Length - 1) = BoardfIds(i)
                    End If
                End If
            Next
        Next
        ' objs is still Nothing here only when no candidate slab overlapped the component at all.
        If objs Is Nothing Then
            Return False
        End If
        ' IntPs starts with the component's own two end points, so the first and last pieces reach
        ' the component's ends even where no slab covers them.
        Dim IntPs(1) As CadLib.PointDouble
        Dim tempbpt As New CadLib.PointDouble
        Dim tempept As New CadLib.PointDouble
        subobj.GetBegEndPoint(tempbpt, tempept)
        IntPs(0) = tempbpt
        IntPs(1) = tempept

        ' Entries blanked during the containment pass are skipped; each kept piece adds two
        ' points, hence the growth by two and the writes to the last two slots.
        For i As Integer = 0 To objs.Length - 1
            If objs(i) Is Nothing Then
                Continue For
            End If
            objs(i).GetBegEndPoint(tempbpt, tempept)
            ReDim Preserve IntPs(IntPs.Length + 1)
            IntPs(IntPs.Length - 2) = tempbpt
            IntPs(IntPs.Length - 1) = tempept
        Next
        Func.ComponentMath.OrderLineArc(IntPs, subobj)
        ' Neighbouring points that coincide, for example where two slabs share an edge or a piece
        ' ends at the component's end, would give zero-length pieces, so such pairs are skipped.
        For i As Integer = 0 To IntPs.Length - 2
            If Func.ComponentMath.IsSamePoint(IntPs(i), IntPs(i + 1)) Then
                Continue For
            End If
            If reobjs Is Nothing Then
                ReDim Preserve reobjs(0)
            Else
                ReDim Preserve reobjs(reobjs.Length)
            End If
            ' A polyline component yields straight pieces; anything else is rebuilt as an arc on
            ' the centre and radius taken from the component's MBR, with start and end angles that
            ' GetBegEndPtAngle computes for the two points.
            If TypeOf (subobj) Is PolyLineBlock Then
                reobjs(reobjs.Length - 1) = Func.LayerObjectClass.ConstructGraphy(IntPs(i), IntPs(i + 1))
            Else
                Dim Cptc As PointDouble = Func.ComponentMath.GetOriginPtByMbr(subobj.DblMbr)
                Dim r As Double = Func.ComponentMath.GetRadiusByMbr(subobj.DblMbr)
                Dim s As Double = 0
                Dim e As Double = 0
                Func.LayerObjectClass.GetBegEndPtAngle(IntPs(i), IntPs(i + 1), subobj, s, e)
                reobjs(reobjs.Length - 1) = Func.LayerObjectClass.ConstructGraphy(Cptc, r, s, e)
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Builds the selection one click at a time. A stored selection in SetToolClass.SelectFnos with
    ''' no current CAD selection resets the tool before the new pick is read.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If SetToolClass.SelectFnos IsNot Nothing Then
            If CadObj.SelectFno Is Nothing Then
                SetInitState()
            End If
        End If
        CadObj.GetSelectedObj()
        ' The first pick records the object and fixes the first layer through SetFirstFno; later
        ' picks go through SetStartSelectCpt with the stored layer list, followed by a repaint.
        If SetToolClass.SelectFnos Is Nothing Then
            AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
            SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos)
        Else
            SetStartSelectCpt(CadObj.SelectFno, CadObj.SelectFid, SetToolClass.SelectFnos)
            CadObj.Repaint(1)
        End If
    End Sub
    ''' <summary>
    ''' S in either case sets SetToolClass.IsSameCPT; Escape (27) or 0 calls ResetState, and every
    ''' other key is ignored. RightClick sends 27 itself when the filtered selection is empty.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If "s"c = Chr(key) Or "S"c = Chr(key) Then
            SetToolClass.IsSameCPT = True
        ElseIf key = 27 Or key = 0 Then
            ResetState()
        End If
    End Sub
    ''' <summary>
    ''' Puts the tool back at its start: the 16 selectable layers, an empty selection, prompts and
    ''' cursor, cleared SetToolClass parameters and cleared CptFnos/CptFids. Paper 1 supplies the
    ''' two column layers, paper 2 the four girder layers, and paper 3 the wall, QFGGirderClass and
    ''' LBQHJDClass layers, each built by GetRealCNO from the paper id and the family code.
    ''' </summary>
    Private Sub SetInitState()
        Dim pzwfno As String = "柱网平面图"
        Dim jzfno As String = "结构平面图"
        Dim zwfno As String = "建筑平面图"
        Dim InitFnos() As Integer = Nothing
        Dim pzwPfno As Integer = Func.PaperClass.GetPaperId(1, Func.PaperClass.Getlayerfrom(CadObj.CurPaper))
        Dim jzPfno As Integer = Func.PaperClass.GetPaperId(2, Func.PaperClass.Getlayerfrom(CadObj.CurPaper))
        Dim zwPfno As Integer = Func.PaperClass.GetPaperId(3, Func.PaperClass.Getlayerfrom(CadObj.CurPaper))
        ' ReDim with 15 gives 16 slots, indices 0 to 15, one per GetRealCNO call below; adding a
        ' family means raising this bound as well.
        ReDim InitFnos(15)
        InitFnos(0) = GetRealCNO(pzwPfno, PoleClass.ZCNO)
        InitFnos(1) = GetRealCNO(pzwPfno, PoleClass.ZFCNO)
        InitFnos(2) = GetRealCNO(jzPfno, GirderClass.LCNO)
        InitFnos(3) = GetRealCNO(jzPfno, GirderClass.LCNO1)
        InitFnos(4) = GetRealCNO(jzPfno, GirderClass.LFCNO)
        InitFnos(5) = GetRealCNO(jzPfno, GirderClass.MSCNO)
        InitFnos(6) = GetRealCNO(zwPfno, WallClass.QCNO)
        InitFnos(7) = GetRealCNO(zwPfno, WallClass.QCNO1)
        InitFnos(8) = GetRealCNO(zwPfno, WallClass.QCNO2)
        InitFnos(9) = GetRealCNO(zwPfno, WallClass.QFCNO)
        InitFnos(10) = GetRealCNO(zwPfno, QFGGirderClass.QFGLCNO)
        InitFnos(11) = GetRealCNO(zwPfno, QFGGirderClass.QFGLCNO1)
        InitFnos(12) = GetRealCNO(zwPfno, QFGGirderClass.QFGLFCNO)
        InitFnos(13) = GetRealCNO(zwPfno, LBQHJDClass.HJDCNO)
        InitFnos(14) = GetRealCNO(zwPfno, LBQHJDClass.HJDCNO1)
        InitFnos(15) = GetRealCNO(zwPfno, LBQHJDClass.HJDFCNO)
        CadObj.SetTool(ToolInfo.Format_InfoConsult, InitFnos, True)
        CadObj.ClearSelected(True)
        CadObj.SetStatusTip("框选时按S则只选择同名构件")
        CadObj.SetTipInfo(TipType.SelectPoint, "请选择随板调整高度的构件", "")
        CadObj.SetCursor(2)
        SetToolClass.InitParam()
        CptFids = Nothing
        CptFnos = Nothing
    End Sub
    ''' <summary>
    ''' Appends to bfnos every entry of sfnos whose code part, the value Mod 100000, is one of the
    ''' two slab codes PBCNO or PBFCNO. Entries already in bfnos are kept, and a Nothing sfnos
    ''' leaves bfnos unchanged. Example: 1234567 has code part 34567.
    ''' </summary>
    Private Sub SetCptBoard(ByVal sfnos() As Integer, ByRef bfnos() As Integer)
        If sfnos Is Nothing Then
            Exit Sub
        End If
        For i As Integer = 0 To sfnos.Length - 1
            Dim layCode As Integer = sfnos(i) Mod 100000
            If layCode = BoardClass.PBCNO OrElse layCode = BoardClass.PBFCNO Then
                If bfnos Is Nothing Then
                    ReDim Preserve bfnos(0)
                Else
                    ReDim Preserve bfnos(bfnos.Length)
                End If
                bfnos(bfnos.Length - 1) = sfnos(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds a two-slot array holding the PBCNO and PBFCNO slab layers on the paper that
    ''' GetPaperId finds by name for the current floor.
    ''' </summary>
    Private Sub GetBoardfnos(ByVal fnos() As Integer)
        Dim templay As Integer = Func.PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim BoardfnoLayer As Integer = Func.PaperClass.GetPaperId("结构平面图", templay)
        ReDim fnos(1)
        fnos(0) = GetRealCNO(BoardfnoLayer, BoardClass.PBCNO)
        fnos(1) = GetRealCNO(BoardfnoLayer, BoardClass.PBFCNO)
    End Sub
    ''' <summary>
    ''' Returns through fnos nine layers, each paired with a paper looked up by name: two column
    ''' codes, three girder codes (LCNO, LCNO1, LFCNO) and four wall codes. Unlike SetInitState it
    ''' leaves out MSCNO and the QFGGirderClass and LBQHJDClass codes.
    ''' </summary>
    Private Sub GetCPTFnos(ByRef fnos() As Integer)
        Dim templay As Integer = Func.PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim cptLayer(2) As Integer
        cptLayer(0) = Func.PaperClass.GetPaperId("柱网平面图", templay)
        cptLayer(1) = Func.PaperClass.GetPaperId("结构平面图", templay)
        cptLayer(2) = Func.PaperClass.GetPaperId("建筑平面图", templay)
        ReDim fnos(8)
        fnos(0) = GetRealCNO(cptLayer(0), PoleClass.ZCNO)
        fnos(1) = GetRealCNO(cptLayer(0), PoleClass.ZFCNO)
        fnos(2) = GetRealCNO(cptLayer(1), GirderClass.LCNO)
        fnos(3) = GetRealCNO(cptLayer(1), GirderClass.LCNO1)
        fnos(4) = GetRealCNO(cptLayer(1), GirderClass.LFCNO)

        fnos(5) = GetRealCNO(cptLayer(2), WallClass.QCNO)
        fnos(6) = GetRealCNO(cptLayer(2), WallClass.QCNO1)
        fnos(7) = GetRealCNO(cptLayer(2), WallClass.QCNO2)
        fnos(8) = GetRealCNO(cptLayer(2), WallClass.QFCNO)
    End Sub
    ''' <summary>
    ''' Sorts Angles ascending in place by swapping each later smaller value into slot i. Example:
    ''' {30, 10, 20} becomes {10, 30, 20} after i = 0 and {10, 20, 30} after i = 1. A Nothing array
    ''' is returned untouched, and a one-element array never enters the loops.
    ''' </summary>
    Private Sub OrderAngles(ByRef Angles() As Double)
        If Angles Is Nothing Then
            Exit Sub
        End If
        Dim tempAng As Double = 0
        For i As Integer = 0 To Angles.Length - 2
            For j As Integer = i To Angles.Length - 1
                If Angles(i) > Angles(j) Then
                    tempAng = Angles(i)
                    Angles(i) = Angles(j)
                    Angles(j) = tempAng
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns in Cps the points where obj crosses BoardObj together with obj's own two end points,
    ''' put in order along obj. For an arc the order is by angle from the arc's start, and only
    ''' points within the arc's sweep are kept.
    ''' </summary>
    Private Sub GetCrossPs(ByVal obj As CadLib.GraphicsBlock, ByVal BoardObj As CadLib.GraphicsBlock, ByRef Cps() As CadLib.PointDouble)
        Cps = Nothing
        Dim bpt As New CadLib.PointDouble
        Dim ept As New CadLib.PointDouble
        obj.GetBegEndPoint(bpt, ept)
        ReDim Cps(1)
        Cps(0) = bpt
        Cps(1) = ept
        Dim col As Collection = Nothing
        ' When LineArea reports no crossing (a result of zero or less), Cps holds just the two end
        ' points in their original order.
        If Func.ComponentMath.LineArea(obj, BoardObj, col) <= 0 Then
            Exit Sub
        End If
        Dim Cp As CadLib.PointDouble
        ' The collection holds coordinates flat and 1-based, x then y, so stepping by 2 reads one
        ' point per pass. Values are rounded to Integer by CInt, and crossings that coincide with
        ' an end point are dropped as duplicates.
        For j As Integer = 1 To col.Count Step 2
            Cp = New CadLib.PointDouble(CInt(col(j)), CInt(col(j + 1)))
            If Func.ComponentMath.IsSamePoint(bpt, Cp) Or Func.ComponentMath.IsSamePoint(ept, Cp) Then
                Continue For
            End If
            ReDim Preserve Cps(Cps.Length)
            Cps(Cps.Length - 1) = Cp
        Next
        If Cps Is Nothing Then
            Exit Sub
        End If
        If Cps.Length = 0 Then
            Exit Sub
        End If
        If TypeOf (obj) Is PolyLineBlock Then
            ' Cps(0) and Cps(1) are still the end points here. When they lie within 1 unit in X
            ' the line is treated as vertical and sorted by Y, otherwise by X.
            If Math.Abs(Cps(0).X - Cps(1).X) < 1 Then
                Func.ComponentMath.MinPointToY(Cps)
            Else
                Func.ComponentMath.MinPointToX(Cps)
            End If
        ElseIf TypeOf (obj) Is ArcBlock Then
            Dim OriginPt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim R As Double = Func.ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ' Both arc ends are rebuilt from 360 minus EndAng and 360 minus StartAng, so bpt is
            ' the end built from EndAng; BptToOrigintAng is the angle GetTowLinesAngle gives
            ' between bpt and ept about the centre.
            Dim PointAng1 As Double = 360 - CType(obj, ArcBlock).EndAng
            Dim PointAng2 As Double = 360 - CType(obj, ArcBlock).StartAng
            bpt = Func.ComponentMath.GetExtendPt(OriginPt, PointAng1, R)
            ept = Func.ComponentMath.GetExtendPt(OriginPt, PointAng2, R)
            Dim BptToOrigintAng As Double = Func.ComponentMath.GetTowLinesAngle(bpt, ept, OriginPt)
            Dim CpsAngles() As Double = Nothing
            For j As Integer = 0 To Cps.Length - 1
                Dim tempAng As Double = Func.ComponentMath.GetTowLinesAngle(bpt, Cps(j), OriginPt)
                ' Points whose angle from bpt exceeds the arc's own sweep by 1 or more are
                ' dropped, which keeps the points on the arc with a one-degree tolerance.
                If BptToOrigintAng + 1 > tempAng Then
                    If CpsAngles Is Nothing Then
                        ReDim Preserve CpsAngles(0)
                    Else
                        ReDim Preserve CpsAngles(CpsAngles.Length)
                    End If
                    CpsAngles(CpsAngles.Length - 1) = tempAng
                End If
            Next
            OrderAngles(CpsAngles)
            If CpsAngles Is Nothing Then
                Exit Sub
            End If
            ' Cps is rebuilt from the sorted angles: each point is placed at PointAng1 plus its
            ' angle from bpt, at radius R. Example: PointAng1 270 and angles 0, 15, 40 give points
            ' at 270, 285 and 310 degrees.
            Cps = Nothing
            For j As Integer = 0 To CpsAngles.Length - 1
                Dim Aj As Double = CpsAngles(j) + PointAng1
                If Cps Is Nothing Then
                    ReDim Preserve Cps(0)
                Else
                    ReDim Preserve Cps(Cps.Length)
                End If
                Cps(Cps.Length - 1) = Func.ComponentMath.GetExtendPt(OriginPt, Aj, R)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Classifies how a component's height data is stored, which the Adjust helpers use to copy it
    ''' onto new pieces. It returns 3 when the item ids or the property record cannot be read, 0
    ''' when the property's last output equals 1, 1 when the item point is empty by IsPtDblNothing,
    ''' and 2 otherwise. Callers branch only on 0, 1 and 2, so for 3 the status they write stays at
    ''' its initial 0.
    ''' </summary>
    Private Function IsQLType(ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim status As Integer = 0
        Dim tempRec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, tempRec)
        Dim cptproid As Integer = 0
        If Not Func.LayParamClass.Getlay_cpt_itemIds(tempRec.status, cptproid, Nothing, Nothing, Nothing) Then
            Return 3
        End If
        Dim proid As Integer = 0
        Dim itmpt1 As New CadLib.PointDouble
        If Not Func.LayParamClass.Getlay_cpt_property(cptproid, itmpt1, Nothing, Nothing, Nothing, Nothing, Nothing, proid) Then
            Return 3
        End If
        If proid = 1 Then
            Return 0
        End If
        If Func.ComponentMath.IsPtDblNothing(itmpt1) Then
            Return 1
        Else
            Return 2
        End If
    End Function
    ''' <summary>
    ''' Reads a slab's height data into pt1, pt2, angle and height, returning False only when the
    ''' slab's item ids or its tipboard parameters cannot be read. A slab without a tipboard item
    ''' (boardItmProid = 0) returns angle 0, leaves pt1 and pt2 as passed in, and takes height from
    ''' its property record. Otherwise all four values come from GetLay_cpt_tipboard_param.
    ''' </summary>
    Private Function GetTipBaordParam(ByVal fno As Integer, ByVal fid As Integer, ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByRef angle As Double, ByRef height As Double) As Boolean
        Dim tempRec As New CadLib.GraphyRec
        Dim boardFloor As Integer
        Dim boardHeight As Integer
        Dim bhZhe As String
        Dim KListH As Integer
        Dim BhZheHight As String
        Dim BTopHeight As String
        CadObj.GetRecByfid(fno, fid, tempRec)
        Dim boardCptProid As Integer = 0
        Dim boardItmProid As Integer = 0
        Dim BoardProid As Integer = 0
        If Not Func.LayParamClass.Getlay_cpt_itemIds(tempRec.status, boardCptProid, Nothing, boardItmProid, BoardProid) Then
            Return False
        End If
        If boardItmProid = 0 Then
            angle = 0
            bhZhe = ""
            BhZheHight = ""
            BTopHeight = ""
            KListH = 0
            ' bhZhe is passed in two ByRef positions, so the value tested below is whichever one
            ' the call writes last; with KListH = 1 it is replaced by the type's instance
            ' parameter.
            Func.LayParamClass.Getlay_cpt_property(boardCptProid, Nothing, bhZhe, Nothing, bhZhe, BhZheHight, BTopHeight, KListH)
            If KListH = 1 Then
                bhZhe = Func.DBOperationClass.GetInsProperPapram(tempRec.type, "楼层 顶标高(mm)")
                BTopHeight = Func.DBOperationClass.GetInsProperPapram(tempRec.type, "支撑点底标高(mm)")
            End If
            ' A non-numeric value falls back to the floor height of the slab's own paper layer; a
            ' numeric one is rounded by CInt. Example: "3000.6" gives 3001.
            If Not IsNumeric(bhZhe) Then
                boardFloor = CInt(fno / 10000)
                boardHeight = Func.PaperClass.Getlayerfrom(Func.LayerObjectClass.GetPaperIdByFno(fno))
                height = Func.PaperClass.GetFloorHeight(boardHeight)
            Else
                height = CInt(bhZhe)
            End If
            Return True
        Else
            If Not Func.LayParamClass.GetLay_cpt_tipboard_param(boardItmProid, pt1.X, pt1.Y, pt2.X, pt2.Y, angle, height) Then
                Return False
            Else
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Redraws one covered girder piece with heights from slab bfno/bfid. The piece's two end
    ''' points become cPs, so the loop in the Line or Arc helper runs exactly once, while gfno/gfid
    ''' still address the girder being split, which supplies the pens, the width and the existing
    ''' record.
    ''' </summary>
    Private Sub GirderAdjustHeight(ByVal gfno As Integer, ByVal gfid As Integer, ByVal gObj As CadLib.GraphicsBlock, ByVal bfno As Integer, ByVal bfid As Integer)
        Dim TipboardObj As CadLib.GraphicsBlock = CadObj.GetObjValue(bfno, bfid)
        If TipboardObj Is Nothing Then
            Exit Sub
        End If
        Dim cPs(1) As PointDouble
        gObj.GetBegEndPoint(cPs(0), cPs(1))
        If TypeOf (gObj) Is PolyLineBlock Then
            LineGirderAdjust(cPs, gfno, gfid, bfno, bfid)
        Else
            ArcGirderAdjust(cPs, gfno, gfid, bfno, bfid)
        End If
    End Sub
    ''' <summary>
    ''' For each consecutive pair in cPs, writes a new parameter record with the slab heights at
    ''' both ends and adds a new girder: left and right edge lines offset by half the width on gfno
    ''' and gfno+1, and two texts along the left edge on gfno+2 and gfno+3.
    ''' </summary>
    Private Sub LineGirderAdjust(ByVal cPs() As PointDouble, ByVal gfno As Integer, ByVal gfid As Integer, ByVal bfno As Integer, ByVal bfid As Integer)
        Dim GirderObj1 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno, gfid)
        If GirderObj1 Is Nothing Then
            Exit Sub
        End If
        Dim Girderobj1Pat As Integer = GirderObj1.PenCode  '梁轮廓梁线
        Dim GirderObj2 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno + 1, gfid)
        If GirderObj2 Is Nothing Then
            Exit Sub
        End If
        Dim Girderobj1PenCode As Integer = GirderObj2.PatternCode
        Dim girderObj3 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno + 2, gfid)
        If girderObj3 Is Nothing Then
            Exit Sub
        End If
        Dim Girderobj2Pat As Integer = girderObj3.PenCode
        Dim bPt As New PointDouble
        Dim ePt As New PointDouble
        Dim GirderObjRec As New GraphyRec
        GirderObj1.GetBegEndPoint(bPt, ePt)
        CadObj.GetRecByfid(gfno, gfid, GirderObjRec)
        ' Gwidth here is the full girder width, looked up from the type's public id and graphic
        ' type.
        Dim Gwidth As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(GirderObjRec.type), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(GirderObjRec.type)))
        Dim tempbpt As New PointDouble
        Dim tempept As New PointDouble
        Dim tempFloorHeight As Double = 0
        Dim tempKListHeight As Double = 0
        ' GetTipBaordParam's angle and height outputs land in tempFloorHeight and tempKListHeight,
        ' which are passed on as the last two arguments of GetCPTHeightByTipboard. A slab that
        ' cannot be read makes the method return before drawing anything.
        If Not GetTipBaordParam(bfno, bfid, tempbpt, tempept, tempFloorHeight, tempKListHeight) Then
            Exit Sub
        End If
        Dim tipboardObj As CadLib.GraphicsBlock = CadObj.GetObjValue(bfno, bfid)
        Dim centerAng As Double = GetLineAngle(cPs(0), cPs(cPs.Length - 1)) + 90
        Dim lastPt As New PointDouble
        For i As Integer = 1 To cPs.Length - 1
            Dim b As String = ""
            Dim e As String = ""
            ' b and e are the slab heights at the start and end of the piece, held as strings for
            ' the parameter record.
            b = GetCPTHeightByTipboard(cPs(i - 1), tempbpt, tempept, tempFloorHeight, tempKListHeight)
            e = GetCPTHeightByTipboard(cPs(i), tempbpt, tempept, tempFloorHeight, tempKListHeight)
            Dim btheight As String = ""
            Dim etheight As String = ""
            Dim temproid As Integer = 0
            ' The existing bottom and support heights of the girder are carried over; when the
            ' record holds none, the girder type's instance parameters for the two literal keys
            ' are used instead.
            LayParamClass.GetLayParam(CadObj, gfno, gfid, Nothing, btheight, etheight)
            If btheight = "" Then
                btheight = Func.DBOperationClass.GetInsProperPapram(GirderObjRec.type, "楼层 底标高(mm)")
            End If
            If etheight = "" Then
                etheight = Func.DBOperationClass.GetInsProperPapram(GirderObjRec.type, "支撑点底标高(mm)")
            End If
            ' EditLayParam returns the id of the new parameter record, which becomes the piece's
            ' status; the fid comes fresh from ProjFid so the piece does not clash with the girder
            ' that RightClick deletes afterwards.
            temproid = Func.LayParamClass.EditLayParam(CadObj, gfno, gfid, b, cPs(i - 1), e, cPs(i), btheight, etheight, 0)
            GirderObjRec.status = temproid
            GirderObjRec.fid = ProjFid.NextVal()
            Dim CpsL() As PointDouble = Nothing
            Dim CpsR() As PointDouble = Nothing
            ' The caption is the type name for the first three adds and switches to the type
            ' description for the last text, so this order has to be kept.
            GirderObjRec.caption = Func.DBOperationClass.GetNameByType(GirderObjRec.type)
            ' GetGirderPs offsets the piece to each side by half the width, rounded by CInt.
            ' Example: a width of 300 gives offsets of 150.
            Func.GraphySizeClass.GetGirderPs(cPs(i - 1), cPs(i), CInt(Gwidth / 2), CpsL, CpsR)
            AddLines(gfno, GirderObjRec, CadObj, CpsL, Girderobj1Pat, 0)
            AddLines(gfno + 1, GirderObjRec, CadObj, CpsR, Girderobj1Pat, Girderobj1PenCode)
            AddLineFont(gfno + 2, GirderObjRec, CadObj, CpsL(0), CpsL(1), Gwidth, Girderobj1Pat + 1)
            GirderObjRec.caption = Func.DBOperationClass.GetdescriptByType(GirderObjRec.type)
            AddLineFont(gfno + 3, GirderObjRec, CadObj, CpsL(0), CpsL(1), Gwidth - GirderClass.FontSize, Girderobj1Pat)
        Next
    End Sub
    ''' <summary>
    ''' Arc counterpart of LineGirderAdjust. Each piece is an arc on the girder's centre and radius
    ''' from its MBR, with inner and outer arcs at radius minus and plus Gwidth joined by two
    ''' straight end lines, all added as one union on gfno+1. Here Gwidth already holds half the
    ''' girder width.
    ''' </summary>
    Private Sub ArcGirderAdjust(ByVal cPs() As PointDouble, ByVal gfno As Integer, ByVal gfid As Integer, ByVal bfno As Integer, ByVal bfid As Integer)

        Dim GirderObj1 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno, gfid)
        Dim cptNameObj1 As TextObjectBlock
        Dim GirderObj1Pat As Integer = GirderObj1.PenCode  '梁轮廓梁线
        Dim GirderObj2 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno + 1, gfid)
        Dim GirderObj2Pen As Integer = GirderObj2.PatternCode  '梁补充线，填充线线型
        Dim girderObj3 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno + 2, gfid)
        Dim GirderObj2Pat As Integer = girderObj3.PenCode  '梁标注
        Dim GirderObjRec As New GraphyRec
        CadObj.GetRecByfid(gfno, gfid, GirderObjRec)
        Dim Gwidth As Integer = CInt(Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(GirderObjRec.type), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(GirderObjRec.type))) / 2)
        Dim tempbpt As New PointDouble
        Dim tempept As New PointDouble
        Dim tempFloorHeight As Double = 0
        Dim tempKListHeight As Double = 0
        If Not GetTipBaordParam(bfno, bfid, tempbpt, tempept, tempFloorHeight, tempKListHeight) Then
            Exit Sub
        End If
        Dim tipboardObj As CadLib.GraphicsBlock = CadObj.GetObjValue(bfno, bfid)
        Dim centerAng As Double = 0
        Dim Cr As Double
        Dim bAngTemp As Double
        Dim eAngTemp As Double
        Dim EenterPt As PointDouble = GetOriginPtByMbr(GirderObj1.DblMbr)
        Cr = GetRadiusByMbr(GirderObj1.DblMbr)
        ' Arc ends are rebuilt at 360 minus the stored angles; bPt, the end built from EndAng, is
        ' the reference from which each cut point's position along the arc is measured.
        bAngTemp = 360 - CType(GirderObj1, ArcBlock).EndAng
        eAngTemp = 360 - CType(GirderObj1, ArcBlock).StartAng
        Dim bPt As PointDouble = ComponentMath.GetExtendPt(EenterPt, bAngTemp, Cr)
        Dim ePt As PointDouble = ComponentMath.GetExtendPt(EenterPt, eAngTemp, Cr)
        Dim tempbang As Double = 0
        Dim tempeang As Double = 0
        cptNameObj1 = New CadLib.TextObjectBlock
        cptNameObj1.TextSize = GirderClass.FontSize
        For i As Integer = 1 To cPs.Length - 1
            Dim tempang1 As Double = GetLineAngle(cPs(i - 1), EenterPt)
            Dim tempang2 As Double = GetLineAngle(cPs(i), EenterPt)
            Dim tempang3 As Double = (tempang1 + tempang2) / 2
            Dim tempCpt As PointDouble = ComponentMath.GetExtendPt(EenterPt, tempang3, Cr)
            Dim b As String = ""
            Dim e As String = ""
            b = GetCPTHeightByTipboard(cPs(i - 1), tempbpt, tempept, tempFloorHeight, tempKListHeight)
            e = GetCPTHeightByTipboard(cPs(i), tempbpt, tempept, tempFloorHeight, tempKListHeight)
            Dim ang1 As Double = 0
            Dim ang2 As Double = 0
            ' ang1 and ang2 measure how far each cut point lies from bPt along the arc, forced to
            ' 0 when a point is bPt itself; the nearer point becomes the start angle, so the piece
            ' runs in the arc's direction whatever the order of cPs.
            ang1 = GetTowLinesAngle(bPt, cPs(i - 1), EenterPt)
            ang2 = GetTowLinesAngle(bPt, cPs(i), EenterPt)
            If IsSamePoint(bPt, cPs(i - 1)) Then
                ang1 = 0
            End If
            If IsSamePoint(bPt, cPs(i)) Then
                ang2 = 0
            End If
            If ang1 < ang2 Then
                bAngTemp = GetLineAngle(cPs(i - 1), EenterPt)
                eAngTemp = GetLineAngle(cPs(i), EenterPt)
            Else
                bAngTemp = GetLineAngle(cPs(i), EenterPt)
                eAngTemp = GetLineAngle(cPs(i - 1), EenterPt)
            End If
            ' Keeps the sweep positive when the piece crosses 0 degrees. Example: a start of 350
            ' and an end of 20 become 350 and 380, a 30-degree arc.
            If bAngTemp > eAngTemp Then
                eAngTemp = eAngTemp + 360
            End If
            Dim btheight As String = ""
            Dim etheight As String = ""
            Dim temproid As Integer = 0
            LayParamClass.GetLayParam(CadObj, gfno, gfid, Nothing, btheight, etheight)
            If btheight = "" Then
                btheight = Func.DBOperationClass.GetInsProperPapram(GirderObjRec.type, "楼层 底标高(mm)")
            End If
            If etheight = "" Then
                etheight = Func.DBOperationClass.GetInsProperPapram(GirderObjRec.type, "支撑点底标高(mm)")
            End If
            temproid = Func.LayParamClass.EditLayParam(CadObj, gfno, gfid, b, cPs(i - 1), e, cPs(i), btheight, etheight, 0)
            GirderObjRec.fid = ProjFid.NextVal()
            GirderObjRec.status = temproid
            GirderObjRec.caption = Func.DBOperationClass.GetNameByType(GirderObjRec.type)
            AddArc(gfno, GirderObjRec, CadObj, EenterPt, Cr, bAngTemp, eAngTemp, GirderObj1Pat)
            Dim Tarc(1) As PolyLineBlock
            Dim QARCS1() As PointDouble = Nothing
            Dim QARCS2() As PointDouble = Nothing
            ' GetArcTowPs gives the two end points of the inner and of the outer arc; the lines
            ' between matching ends close the outline.
            ComponentMath.GetArcTowPs(EenterPt, Cr - Gwidth, bAngTemp, eAngTemp, QARCS1)
            ComponentMath.GetArcTowPs(EenterPt, Cr + Gwidth, bAngTemp, eAngTemp, QARCS2)
            Tarc(0) = LineObj(QARCS1(0), QARCS2(0))
            Tarc(1) = LineObj(QARCS1(1), QARCS2(1))
            Dim TARCGs(1) As ArcBlock
            TARCGs(0) = ArcObj(EenterPt, Cr - Gwidth, bAngTemp, eAngTemp)
            TARCGs(1) = ArcObj(EenterPt, Cr + Gwidth, bAngTemp, eAngTemp)
            AddUnion(gfno + 1, GirderObjRec, CadObj, Tarc, TARCGs, GirderObj1Pat, GirderObj2Pen)
            AddArcFont(gfno + 2, GirderObjRec, CadObj, EenterPt, Cr, bAngTemp, eAngTemp, Gwidth, GirderObj1Pat + 1)
            GirderObjRec.caption = Func.DBOperationClass.GetdescriptByType(GirderObjRec.type)
            AddArcFont(gfno + 3, GirderObjRec, CadObj, EenterPt, Cr, bAngTemp, eAngTemp, Gwidth - GirderClass.FontSize, GirderObj1Pat + 1)
        Next
    End Sub
    ''' <summary>
    ''' Redraws a girder piece that lies on no slab, copying the girder's height data instead of
    ''' taking new heights. IsQLType picks the way: 0 creates a default record, 1 copies the stored
    ''' begin, end and flag strings, and 2 re-reads the point-based values with this piece's end
    ''' points passed in. A failed read returns before anything is drawn.
    ''' </summary>
    Private Sub GirderAdjust(ByVal gfno As Integer, ByVal gfid As Integer, ByVal obj As CadLib.GraphicsBlock)
        Dim GirderObj2 As CadLib.GraphicsBlock
        Dim girderObj3 As CadLib.GraphicsBlock
        Dim subObjRec As New CadLib.GraphyRec
        Dim subObj As GraphicsBlock = CadObj.GetObjValue(gfno, gfid, subObjRec)
        If subObj Is Nothing Then
            Exit Sub
        End If
        Dim Girderobj1Pat As Integer = subObj.PenCode  '梁轮廓梁线
        GirderObj2 = CadObj.GetObjValue(gfno + 1, gfid)
        If GirderObj2 Is Nothing Then
            Exit Sub
        End If
        Dim Girderobj1PenCode As Integer = GirderObj2.PatternCode   '梁补充线，填充线线型
        girderObj3 = CadObj.GetObjValue(gfno + 2, gfid)
        If girderObj3 Is Nothing Then
            Exit Sub
        End If
        Dim Girderobj2Pat As Integer = girderObj3.PenCode
        Dim SfidRepid As Integer = 0
        Dim IsQL As Integer = IsQLType(gfno, gfid)  '构件形式
        Dim Gwidth As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(subObjRec.type), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(subObjRec.type)))
        If TypeOf (obj) Is PolyLineBlock Then
            Dim bPt As New PointDouble
            Dim ePt As New PointDouble
            obj.GetBegEndPoint(bPt, ePt)
            Dim b As String = ""
            Dim e As String = ""
            Dim IsProper As String = ""
            If IsQL = 0 Then
                SfidRepid = Func.LayParamClass.ApendLayParam()
            ElseIf IsQL = 1 Then
                If Not Func.LayParamClass.GetLayParam(CadObj, gfno, gfid, b, e, IsProper) Then
                    Exit Sub
                End If
                SfidRepid = Func.LayParamClass.ApendLayParam(b, e, IsProper)
            ElseIf IsQL = 2 Then
                Dim xtpt As String = ""
                Dim ytpt As String = ""
                Dim btpt As String = ""
                Dim etpt As String = ""
                If Not Func.LayParamClass.GetLayParam(CadObj, gfno, gfid, bPt, btpt, ePt, etpt, xtpt, ytpt) Then
                    Exit Sub
                End If
                SfidRepid = Func.LayParamClass.ApendLayParam(btpt, bPt, etpt, ePt, xtpt, ytpt, 0)
            End If
            subObjRec.status = SfidRepid
            subObjRec.fid = ProjFid.NextVal()
            Dim CpsL() As PointDouble = Nothing
            Dim CpsR() As PointDouble = Nothing
            subObjRec.caption = Func.DBOperationClass.GetNameByType(subObjRec.type)
            ' Polyline piece: Gwidth is the full width and is halved for the edge offsets, while
            ' the first text gets Gwidth and the second Gwidth minus GirderClass.FontSize.
            Func.GraphySizeClass.GetGirderPs(bPt, ePt, CInt(Gwidth / 2), CpsL, CpsR)
            AddLines(gfno, subObjRec, CadObj, CpsL, Girderobj1Pat, 0)
            AddLines(gfno + 1, subObjRec, CadObj, CpsR, Girderobj1Pat, Girderobj1PenCode)
            AddLineFont(gfno + 2, subObjRec, CadObj, CpsL(0), CpsL(1), Gwidth, Girderobj2Pat)
            subObjRec.caption = Func.DBOperationClass.GetdescriptByType(subObjRec.type)
            AddLineFont(gfno + 3, subObjRec, CadObj, CpsL(0), CpsL(1), Gwidth - GirderClass.FontSize, Girderobj1Pat)
        Else
            Dim bPt As New PointDouble
            Dim ePt As New PointDouble
            obj.GetBegEndPoint(bPt, ePt)
            Dim b As String = ""
            Dim e As String = ""
            Dim IsProper As String = ""
            If IsQL = 0 Then
                SfidRepid = Func.LayParamClass.ApendLayParam()
            ElseIf IsQL = 1 Then
                If Not Func.LayParamClass.GetLayParam(CadObj, gfno, gfid, b, e, IsProper) Then
                    Exit Sub
                End If
                SfidRepid = Func.LayParamClass.ApendLayParam(b, e, IsProper)
            ElseIf IsQL = 2 Then
                Dim xtpt As String = ""
                Dim ytpt As String = ""
                Dim btpt As String = ""
                Dim etpt As String = ""
                If Not Func.LayParamClass.GetLayParam(CadObj, gfno, gfid, bPt, btpt, ePt, etpt, xtpt, ytpt) Then
                    Exit Sub
                End If
                SfidRepid = Func.LayParamClass.ApendLayParam(btpt, bPt, etpt, ePt, xtpt, ytpt, 0)
            End If
            subObjRec.status = SfidRepid
            subObjRec.fid = ProjFid.NextVal()
            ' Arc piece: the girder's start point C1Pt, rebuilt from 360 minus EndAng, decides
            ' which piece end comes first, and the edge arcs sit at radius minus and plus half the
            ' width rounded by CInt.
            Dim bAng As Double = 0
            Dim Originpt As PointDouble = GetOriginPtByMbr(subObj.DblMbr)
            Dim Cr As Double
            Dim bAngTemp As Double
            Dim eAngTemp As Double
            Dim C1Pt As PointDouble
            Dim C2Pt As PointDouble
            Cr = GetRadiusByMbr(subObj.DblMbr)
            bAngTemp = 360 - CType(subObj, ArcBlock).EndAng
            eAngTemp = 360 - CType(subObj, ArcBlock).StartAng
            C1Pt = GetExtendPt(Originpt, bAngTemp, Cr)
            C2Pt = GetExtendPt(Originpt, eAngTemp, Cr)
            Dim ang1 As Double = 0
            Dim ang2 As Double = 0
            Dim bAngTemp1 As Double = 0
            Dim eAngTemp1 As Double = 0
            ang1 = GetTowLinesAngle(C1Pt, bPt, Originpt)
            ang2 = GetTowLinesAngle(C1Pt, ePt, Originpt)
            If ang1 < ang2 Then
                bAngTemp1 = GetLineAngle(bPt, Originpt)
                eAngTemp1 = GetLineAngle(ePt, Originpt)
            Else
                bAngTemp1 = GetLineAngle(ePt, Originpt)
                eAngTemp1 = GetLineAngle(bPt, Originpt)
            End If
            If bAngTemp1 > eAngTemp1 Then
                eAngTemp1 = eAngTemp1 + 360
            End If
            subObjRec.caption = Func.DBOperationClass.GetNameByType(subObjRec.type)
            AddArc(gfno, subObjRec, CadObj, Originpt, Cr, bAngTemp1, eAngTemp1, Girderobj1Pat)
            Dim Tarc(1) As PolyLineBlock
            Dim QARCS1() As PointDouble = Nothing
            Dim QARCS2() As PointDouble = Nothing
            ComponentMath.GetArcTowPs(Originpt, Cr - CInt(Gwidth / 2), bAngTemp1, eAngTemp1, QARCS1)
            ComponentMath.GetArcTowPs(Originpt, Cr + CInt(Gwidth / 2), bAngTemp1, eAngTemp1, QARCS2)
            Tarc(0) = LineObj(QARCS1(0), QARCS2(0))
            Tarc(1) = LineObj(QARCS1(1), QARCS2(1))
            Dim TARCGs(1) As ArcBlock
            TARCGs(0) = ArcObj(Originpt, Cr - CInt(Gwidth / 2), bAngTemp1, eAngTemp1)
            TARCGs(1) = ArcObj(Originpt, Cr + CInt(Gwidth / 2), bAngTemp1, eAngTemp1)
            AddUnion(gfno + 1, subObjRec, CadObj, Tarc, TARCGs, Girderobj1Pat, Girderobj1PenCode)
            AddArcFont(gfno + 2, subObjRec, CadObj, Originpt, Cr, bAngTemp1, eAngTemp1, Gwidth, Girderobj2Pat)
            subObjRec.caption = Func.DBOperationClass.GetdescriptByType(subObjRec.type)
            AddArcFont(gfno + 3, subObjRec, CadObj, Originpt, Cr, bAngTemp1, eAngTemp1, Gwidth - GirderClass.FontSize, Girderobj2Pat)
        End If
    End Sub
    ''' <summary>
    ''' Same steps as GirderAdjust for LBQHJDClass components, with the width from GetHJDWidth and
    ''' only three layers written: edges or the centre arc on gfno, the outline or union on gfno+1,
    ''' and one text on gfno+2.
    ''' </summary>
    Private Sub LBQHJDAdjust(ByVal gfno As Integer, ByVal gfid As Integer, ByVal obj As CadLib.GraphicsBlock)
        Dim GirderObj2 As CadLib.GraphicsBlock
        Dim girderObj3 As CadLib.GraphicsBlock
        Dim subObjRec As New CadLib.GraphyRec
        Dim subObj As GraphicsBlock = CadObj.GetObjValue(gfno, gfid, subObjRec)
        If subObj Is Nothing Then
            Exit Sub
        End If
        Dim Girderobj1Pat As Integer = subObj.PenCode  '梁轮廓梁线
        GirderObj2 = CadObj.GetObjValue(gfno + 1, gfid)
        If GirderObj2 Is Nothing Then
            Exit Sub
        End If
        Dim Girderobj1PenCode As Integer = GirderObj2.PatternCode   '梁补充线，填充线线型
        girderObj3 = CadObj.GetObjValue(gfno + 2, gfid)
        If girderObj3 Is Nothing Then
            Exit Sub
        End If
        Dim Girderobj2Pat As Integer = girderObj3.PenCode
        Dim SfidRepid As Integer = 0
        Dim IsQL As Integer = IsQLType(gfno, gfid)  '构件形式
        Dim Gwidth As Integer = Func.GraphySizeClass.GetHJDWidth(Func.DBOperationClass.GetPubId(subObjRec.type))
        If TypeOf (obj) Is PolyLineBlock Then
            Dim bPt As New PointDouble
            Dim ePt As New PointDouble
            obj.GetBegEndPoint(bPt, ePt)
            Dim b As String = ""
            Dim e As String = ""
            Dim IsProper As String = ""
            If IsQL = 0 Then
                SfidRepid = Func.LayParamClass.ApendLayParam()
            ElseIf IsQL = 1 Then
                If Not Func.LayParamClass.GetLayParam(CadObj, gfno, gfid, b, e, IsProper) Then
                    Exit Sub
                End If
                SfidRepid = Func.LayParamClass.ApendLayParam(b, e, IsProper)
            ElseIf IsQL = 2 Then
                Dim xtpt As String = ""
                Dim ytpt As String = ""
                Dim btpt As String = ""
                Dim etpt As String = ""
                If Not Func.LayParamClass.GetLayParam(CadObj, gfno, gfid, bPt, btpt, ePt, etpt, xtpt, ytpt) Then
                    Exit Sub
                End If
                SfidRepid = Func.LayParamClass.ApendLayParam(btpt, bPt, etpt, ePt, xtpt, ytpt, 0)
            End If
            subObjRec.status = SfidRepid
            subObjRec.fid = ProjFid.NextVal()
            Dim CpsL() As PointDouble = Nothing
            Dim CpsR() As PointDouble = Nothing
            subObjRec.caption = Func.DBOperationClass.GetNameByType(subObjRec.type)
            Func.GraphySizeClass.GetGirderPs(bPt, ePt, CInt(Gwidth / 2), CpsL, CpsR)
            AddLines(gfno, subObjRec, CadObj, CpsL, Girderobj1Pat, 0)
            AddLines(gfno + 1, subObjRec, CadObj, CpsR, Girderobj1Pat, Girderobj1PenCode)
            AddLineFont(gfno + 2, subObjRec, CadObj, CpsL(0), CpsL(1), Gwidth, Girderobj2Pat)
        Else
            Dim bPt As New PointDouble
            Dim ePt As New PointDouble
            obj.GetBegEndPoint(bPt, ePt)
            Dim b As String = ""
            Dim e As String = ""
            Dim IsProper As String = ""
            If IsQL = 0 Then
                SfidRepid = Func.LayParamClass.ApendLayParam()
            ElseIf IsQL = 1 Then
                If Not Func.LayParamClass.GetLayParam(CadObj, gfno, gfid, b, e, IsProper) Then
                    Exit Sub
                End If
                SfidRepid = Func.LayParamClass.ApendLayParam(b, e, IsProper)
            ElseIf IsQL = 2 Then
                Dim xtpt As String = ""
                Dim ytpt As String = ""
                Dim btpt As String = ""
                Dim etpt As String = ""
                If Not Func.LayParamClass.GetLayParam(CadObj, gfno, gfid, bPt, btpt, ePt, etpt, xtpt, ytpt) Then
                    Exit Sub
                End If
                SfidRepid = Func.LayParamClass.ApendLayParam(btpt, bPt, etpt, ePt, xtpt, ytpt, 0)
            End If
            subObjRec.status = SfidRepid
            subObjRec.fid = ProjFid.NextVal()
            Dim bAng As Double = 0
            Dim Originpt As PointDouble = GetOriginPtByMbr(subObj.DblMbr)
            Dim Cr As Double
            Dim bAngTemp As Double
            Dim eAngTemp As Double
            Dim C1Pt As PointDouble
            Dim C2Pt As PointDouble
            Cr = GetRadiusByMbr(subObj.DblMbr)
            bAngTemp = 360 - CType(subObj, ArcBlock).EndAng
            eAngTemp = 360 - CType(subObj, ArcBlock).StartAng
            C1Pt = GetExtendPt(Originpt, bAngTemp, Cr)
            C2Pt = GetExtendPt(Originpt, eAngTemp, Cr)
            Dim ang1 As Double = 0
            Dim ang2 As Double = 0
            Dim bAngTemp1 As Double = 0
            Dim eAngTemp1 As Double = 0
            ang1 = GetTowLinesAngle(C1Pt, bPt, Originpt)
            ang2 = GetTowLinesAngle(C1Pt, ePt, Originpt)
            If ang1 < ang2 Then
                bAngTemp1 = GetLineAngle(bPt, Originpt)
                eAngTemp1 = GetLineAngle(ePt, Originpt)
            Else
                bAngTemp1 = GetLineAngle(ePt, Originpt)
                eAngTemp1 = GetLineAngle(bPt, Originpt)
            End If
            If bAngTemp1 > eAngTemp1 Then
                eAngTemp1 = eAngTemp1 + 360
            End If
            subObjRec.caption = Func.DBOperationClass.GetNameByType(subObjRec.type)
            AddArc(gfno, subObjRec, CadObj, Originpt, Cr, bAngTemp1, eAngTemp1, Girderobj1Pat)
            Dim Tarc(1) As PolyLineBlock
            Dim QARCS1() As PointDouble = Nothing
            Dim QARCS2() As PointDouble = Nothing
            ComponentMath.GetArcTowPs(Originpt, Cr - CInt(Gwidth / 2), bAngTemp1, eAngTemp1, QARCS1)
            ComponentMath.GetArcTowPs(Originpt, Cr + CInt(Gwidth / 2), bAngTemp1, eAngTemp1, QARCS2)
            Tarc(0) = LineObj(QARCS1(0), QARCS2(0))
            Tarc(1) = LineObj(QARCS1(1), QARCS2(1))
            Dim TARCGs(1) As ArcBlock
            TARCGs(0) = ArcObj(Originpt, Cr - CInt(Gwidth / 2), bAngTemp1, eAngTemp1)
            TARCGs(1) = ArcObj(Originpt, Cr + CInt(Gwidth / 2), bAngTemp1, eAngTemp1)
            AddUnion(gfno + 1, subObjRec, CadObj, Tarc, TARCGs, Girderobj1Pat, Girderobj1PenCode)
            AddArcFont(gfno + 2, subObjRec, CadObj, Originpt, Cr, bAngTemp1, eAngTemp1, Gwidth, Girderobj2Pat)
        End If
    End Sub
    ''' <summary>
    ''' Counterpart of GirderAdjustHeight for LBQHJDClass pieces; cPs holds the piece's two ends, so
    ''' the line or arc helper loops once.
    ''' </summary>
    Private Sub LBQHJDAdjustHeight(ByVal gfno As Integer, ByVal gfid As Integer, ByVal gObj As CadLib.GraphicsBlock, ByVal bfno As Integer, ByVal bfid As Integer)
        Dim TipboardObj As CadLib.GraphicsBlock = CadObj.GetObjValue(bfno, bfid)
        If TipboardObj Is Nothing Then
            Exit Sub
        End If
        Dim cPs(1) As PointDouble
        gObj.GetBegEndPoint(cPs(0), cPs(1))
        If TypeOf (gObj) Is PolyLineBlock Then
            LineLBQHJDAdjust(cPs, gfno, gfid, bfno, bfid)
        Else
            ArcLBQHJDAdjust(cPs, gfno, gfid, bfno, bfid)
        End If
    End Sub
    ''' <summary>
    ''' Works like LineGirderAdjust, but the new record is made by ApendLayParam from the slab
    ''' heights and points, with "0" for the other two strings, instead of editing the existing
    ''' record; no description text is added on gfno+3.
    ''' </summary>
    Private Sub LineLBQHJDAdjust(ByVal cPs() As PointDouble, ByVal gfno As Integer, ByVal gfid As Integer, ByVal bfno As Integer, ByVal bfid As Integer)
        Dim GirderObj1 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno, gfid)
        If GirderObj1 Is Nothing Then
            Exit Sub
        End If
        Dim Girderobj1Pat As Integer = GirderObj1.PenCode  '梁轮廓梁线
        Dim GirderObj2 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno + 1, gfid)
        If GirderObj2 Is Nothing Then
            Exit Sub
        End If
        Dim Girderobj1PenCode As Integer = GirderObj2.PatternCode
        Dim girderObj3 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno + 2, gfid)
        If girderObj3 Is Nothing Then
            Exit Sub
        End If
        Dim Girderobj2Pat As Integer = girderObj3.PenCode
        Dim bPt As New PointDouble
        Dim ePt As New PointDouble
        Dim GirderObjRec As New GraphyRec
        GirderObj1.GetBegEndPoint(bPt, ePt)
        CadObj.GetRecByfid(gfno, gfid, GirderObjRec)
        ' GetHJDWidth takes only the public id, whereas the girder helpers also pass the graphic
        ' type; the value is the full width here.
        Dim Gwidth As Integer = Func.GraphySizeClass.GetHJDWidth(Func.DBOperationClass.GetPubId(GirderObjRec.type))
        Dim tempbpt As New PointDouble
        Dim tempept As New PointDouble
        Dim tempFloorHeight As Double = 0
        Dim tempKListHeight As Double = 0
        If Not GetTipBaordParam(bfno, bfid, tempbpt, tempept, tempFloorHeight, tempKListHeight) Then
            Exit Sub
        End If
        Dim tipboardObj As CadLib.GraphicsBlock = CadObj.GetObjValue(bfno, bfid)
        Dim centerAng As Double = GetLineAngle(cPs(0), cPs(cPs.Length - 1)) + 90
        Dim lastPt As New PointDouble
        For i As Integer = 1 To cPs.Length - 1

            Dim b As String = ""
            Dim e As String = ""
            b = GetCPTHeightByTipboard(cPs(i - 1), tempbpt, tempept, tempFloorHeight, tempKListHeight)
            e = GetCPTHeightByTipboard(cPs(i), tempbpt, tempept, tempFloorHeight, tempKListHeight)
            ' The fresh record carries only the slab heights at the two ends and the two end
            ' points; nothing is read back from the component's own parameter record.
            Dim temproid As Integer = Func.LayParamClass.ApendLayParam(b, cPs(i - 1), e, cPs(i), "0", "0", 0)
            GirderObjRec.status = temproid
            GirderObjRec.fid = ProjFid.NextVal()
            Dim CpsL() As PointDouble = Nothing
            Dim CpsR() As PointDouble = Nothing
            GirderObjRec.caption = Func.DBOperationClass.GetNameByType(GirderObjRec.type)
            Func.GraphySizeClass.GetGirderPs(cPs(i - 1), cPs(i), CInt(Gwidth / 2), CpsL, CpsR)
            AddLines(gfno, GirderObjRec, CadObj, CpsL, Girderobj1Pat, 0)
            AddLines(gfno + 1, GirderObjRec, CadObj, CpsR, Girderobj1Pat, Girderobj1PenCode)
            AddLineFont(gfno + 2, GirderObjRec, CadObj, CpsL(0), CpsL(1), Gwidth, Girderobj1Pat + 1)
        Next
    End Sub
    ''' <summary>
    ''' Arc counterpart of LineLBQHJDAdjust; the angle ordering and the outline construction follow
    ''' ArcGirderAdjust.
    ''' </summary>
    Private Sub ArcLBQHJDAdjust(ByVal cPs() As PointDouble, ByVal gfno As Integer, ByVal gfid As Integer, ByVal bfno As Integer, ByVal bfid As Integer)

        Dim GirderObj1 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno, gfid)
        Dim cptNameObj1 As TextObjectBlock
        Dim GirderObj1Pat As Integer = GirderObj1.PenCode  '梁轮廓梁线
        Dim GirderObj2 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno + 1, gfid)
        Dim GirderObj2Pen As Integer = GirderObj2.PatternCode  '梁补充线，填充线线型
        Dim girderObj3 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno + 2, gfid)
        Dim GirderObj2Pat As Integer = girderObj3.PenCode  '梁标注
        Dim GirderObjRec As New GraphyRec
        CadObj.GetRecByfid(gfno, gfid, GirderObjRec)
        ' Halved and rounded once here, so Cr minus Gwidth and Cr plus Gwidth are the edge radii
        ' used below.
        Dim Gwidth As Integer = CInt(Func.GraphySizeClass.GetHJDWidth(Func.DBOperationClass.GetPubId(GirderObjRec.type)) / 2)
        Dim tempbpt As New PointDouble
        Dim tempept As New PointDouble
        Dim tempFloorHeight As Double = 0
        Dim tempKListHeight As Double = 0
        If Not GetTipBaordParam(bfno, bfid, tempbpt, tempept, tempFloorHeight, tempKListHeight) Then
            Exit Sub
        End If
        Dim tipboardObj As CadLib.GraphicsBlock = CadObj.GetObjValue(bfno, bfid)
        Dim centerAng As Double = 0
        Dim Cr As Double
        Dim bAngTemp As Double
        Dim eAngTemp As Double
        Dim EenterPt As PointDouble = GetOriginPtByMbr(GirderObj1.DblMbr)
        Cr = GetRadiusByMbr(GirderObj1.DblMbr)
        bAngTemp = 360 - CType(GirderObj1, ArcBlock).EndAng
        eAngTemp = 360 - CType(GirderObj1, ArcBlock).StartAng
        Dim bPt As PointDouble = ComponentMath.GetExtendPt(EenterPt, bAngTemp, Cr)
        Dim ePt As PointDouble = ComponentMath.GetExtendPt(EenterPt, eAngTemp, Cr)
        Dim tempbang As Double = 0
        Dim tempeang As Double = 0
        cptNameObj1 = New CadLib.TextObjectBlock
        cptNameObj1.TextSize = GirderClass.FontSize
        For i As Integer = 1 To cPs.Length - 1
            Dim tempang1 As Double = GetLineAngle(cPs(i - 1), EenterPt)
            Dim tempang2 As Double = GetLineAngle(cPs(i), EenterPt)
            Dim tempang3 As Double = (tempang1 + tempang2) / 2
            Dim tempCpt As PointDouble = ComponentMath.GetExtendPt(EenterPt, tempang3, Cr)
            Dim b As String = ""
            Dim e As String = ""
            b = GetCPTHeightByTipboard(cPs(i - 1), tempbpt, tempept, tempFloorHeight, tempKListHeight)
            e = GetCPTHeightByTipboard(cPs(i), tempbpt, tempept, tempFloorHeight, tempKListHeight)
            Dim ang1 As Double = 0
            Dim ang2 As Double = 0
            ang1 = GetTowLinesAngle(bPt, cPs(i - 1), EenterPt)
            ang2 = GetTowLinesAngle(bPt, cPs(i), EenterPt)
            If IsSamePoint(bPt, cPs(i - 1)) Then
                ang1 = 0
            End If
            If IsSamePoint(bPt, cPs(i)) Then
                ang2 = 0
            End If
            If ang1 < ang2 Then
                bAngTemp = GetLineAngle(cPs(i - 1), EenterPt)
                eAngTemp = GetLineAngle(cPs(i), EenterPt)
            Else
                bAngTemp = GetLineAngle(cPs(i), EenterPt)
                eAngTemp = GetLineAngle(cPs(i - 1), EenterPt)
            End If
            If bAngTemp > eAngTemp Then
                eAngTemp = eAngTemp + 360
            End If
            Dim temproid As Integer = Func.LayParamClass.ApendLayParam(b, cPs(i - 1), e, cPs(i), "0", "0", 0)
            GirderObjRec.fid = ProjFid.NextVal()
            GirderObjRec.status = temproid
            GirderObjRec.caption = Func.DBOperationClass.GetNameByType(GirderObjRec.type)
            AddArc(gfno, GirderObjRec, CadObj, EenterPt, Cr, bAngTemp, eAngTemp, GirderObj1Pat)
            Dim Tarc(1) As PolyLineBlock
            Dim QARCS1() As PointDouble = Nothing
            Dim QARCS2() As PointDouble = Nothing
            ComponentMath.GetArcTowPs(EenterPt, Cr - Gwidth, bAngTemp, eAngTemp, QARCS1)
            ComponentMath.GetArcTowPs(EenterPt, Cr + Gwidth, bAngTemp, eAngTemp, QARCS2)
            Tarc(0) = LineObj(QARCS1(0), QARCS2(0))
            Tarc(1) = LineObj(QARCS1(1), QARCS2(1))
            Dim TARCGs(1) As ArcBlock
            TARCGs(0) = ArcObj(EenterPt, Cr - Gwidth, bAngTemp, eAngTemp)
            TARCGs(1) = ArcObj(EenterPt, Cr + Gwidth, bAngTemp, eAngTemp)
            AddUnion(gfno + 1, GirderObjRec, CadObj, Tarc, TARCGs, GirderObj1Pat, GirderObj2Pen)
            AddArcFont(gfno + 2, GirderObjRec, CadObj, EenterPt, Cr, bAngTemp, eAngTemp, Gwidth, GirderObj1Pat + 1)
        Next
    End Sub
    ''' <summary>
    ''' Passes a covered wall piece with its two end points to the line or arc helper; returns
    ''' without any change when slab bfno/bfid cannot be read.
    ''' </summary>
    Private Sub WallAdjustHeight(ByVal wfno As Integer, ByVal wfid As Integer, ByVal wObj As CadLib.GraphicsBlock, ByVal bfno As Integer, ByVal bfid As Integer)
        Dim TipboardObj As CadLib.GraphicsBlock = CadObj.GetObjValue(bfno, bfid)
        If TipboardObj Is Nothing Then
            Exit Sub
        End If
        Dim cPs(1) As PointDouble
        wObj.GetBegEndPoint(cPs(0), cPs(1))
        Dim b As String = ""
        Dim e As String = ""
        Dim IsProper As String = ""
        If TypeOf (wObj) Is PolyLineBlock Then
            LineWallAdjust(cPs, wfno, wfid, bfno, bfid)
        Else
            ArcWallAdjust(cPs, wfno, wfid, bfno, bfid)
        End If
    End Sub
    ''' <summary>
    ''' Redraws a curved wall piece. At each cut point that is not one of the whole wall's ends it
    ''' first adds a short divider with type 0 and caption "Q0" on all four layers, then tests the
    ''' piece's midpoint against the slab. A midpoint that passes takes slab heights; otherwise the
    ''' wall's own height data is copied according to IsQLType.
    ''' </summary>
    Private Sub ArcWallAdjust(ByVal cPs() As PointDouble, ByVal wfno As Integer, ByVal wfid As Integer, ByVal bfno As Integer, ByVal bfid As Integer)
        Dim wallobj1 As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno, wfid)
        Dim wallPen0 As Integer = wallobj1.PenCode  '墙轮廓线
        Dim wallobj2 As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno + 3, wfid)
        Dim wallpenCode As Integer = wallobj2.PenCode   '墙线
        Dim wallobjRec As New GraphyRec
        CadObj.GetRecByfid(wfno, wfid, wallobjRec)
        wallobjRec.caption = Func.DBOperationClass.GetNameByType(wallobjRec.type)
        ' Wply is half the wall thickness, rounded by CInt; the inner and outer arcs sit at Cr
        ' minus and plus Wply, and the text is given the full thickness Wply * 2.
        Dim Wply As Integer = CInt(Func.DBOperationClass.GetWallPlyByType(wallobjRec.type) / 2)
        Dim tempbpt As New PointDouble
        Dim tempept As New PointDouble
        Dim tempFloorHeight As Double = 0
        Dim tempKListHeight As Double = 0
        If Not GetTipBaordParam(bfno, bfid, tempbpt, tempept, tempFloorHeight, tempKListHeight) Then
            Exit Sub
        End If
        Dim tipboardObj As CadLib.GraphicsBlock = CadObj.GetObjValue(bfno, bfid)
        Dim centerAng As Double = 0
        Dim Cr As Double
        Dim bAng1 As Double
        Dim eAng1 As Double
        Dim EenterPt As PointDouble = GetOriginPtByMbr(wallobj1.DblMbr)
        Cr = GetRadiusByMbr(wallobj1.DblMbr)
        bAng1 = 360 - CType(wallobj1, ArcBlock).EndAng
        eAng1 = 360 - CType(wallobj1, ArcBlock).StartAng
        Dim bPt As PointDouble = ComponentMath.GetExtendPt(EenterPt, bAng1, Cr)
        Dim ePt As PointDouble = ComponentMath.GetExtendPt(EenterPt, eAng1, Cr)
        Dim tempbang As Double = 0
        Dim tempeang As Double = 0
        For i As Integer = 1 To cPs.Length - 1
            ' Cut points at the wall's ends get no divider; every other cut point gets one of
            ' length Wply at the angle GetLineAngle gives from that point to the centre.
            If IsSamePoint(cPs(i), bPt) OrElse IsSamePoint(cPs(i), ePt) Then
            Else
                centerAng = GetLineAngle(cPs(i), EenterPt)
                Dim tempptPt As New PointDouble
                tempptPt = GetExtendPt(cPs(i), centerAng, Wply)
                Dim tempRec As New GraphyRec
                tempRec.type = 0
                tempRec.fid = ProjFid.NextVal()
                tempRec.caption = "Q0"
                AddLine(wfno, tempRec, cPs(i), tempptPt, 19)
                AddLine(wfno + 1, tempRec, cPs(i), tempptPt, 19)
                AddLine(wfno + 2, tempRec, cPs(i), tempptPt, 19)
                AddLineFont(wfno + 3, tempRec, CadObj, cPs(i), tempptPt, 0, 19)
            End If
            Dim tempang1 As Double = GetLineAngle(cPs(i - 1), EenterPt)
            Dim tempang2 As Double = GetLineAngle(cPs(i), EenterPt)
            ' tempang3 is the plain average of the two end angles, which lands on the far side of
            ' the circle when the piece crosses 0 degrees. The two tests below detect that the
            ' order along the arc disagrees with the order of the raw angles and then add 180.
            ' Example: ends at 350 and 10 average to 180, corrected to 360, the same direction as
            ' 0.
            Dim tempang3 As Double = (tempang2 + tempang1) / 2
            Dim tempsw1 As Double = GetTowLinesAngle(bPt, cPs(i - 1), EenterPt)
            Dim tempsw2 As Double = GetTowLinesAngle(bPt, cPs(i), EenterPt)
            If IsSamePoint(bPt, cPs(i - 1)) Then tempsw1 = 0
            If IsSamePoint(bPt, cPs(i)) Then tempsw2 = 0
            If tempsw1 < tempsw2 AndAlso tempang1 > tempang2 Then tempang3 = tempang3 + 180
            If tempsw2 < tempsw1 AndAlso tempang2 > tempang1 Then tempang3 = tempang3 + 180
            Dim tempCpt As PointDouble = ComponentMath.GetExtendPt(EenterPt, tempang3, Cr)

            ' The midpoint must pass either test against the slab for the slab heights to apply;
            ' otherwise the piece keeps the wall's own height data in the Else branch.
            If LayerObjectClass.IsVisible(tipboardObj, tempCpt) Or OverlayClass.IsOnObjPath(tipboardObj, tempCpt) Then
                Dim b As String = ""
                Dim e As String = ""
                b = GetCPTHeightByTipboard(cPs(i - 1), tempbpt, tempept, tempFloorHeight, tempKListHeight)
                e = GetCPTHeightByTipboard(cPs(i), tempbpt, tempept, tempFloorHeight, tempKListHeight)

                Dim ang1 As Double = 0
                Dim ang2 As Double = 0
                ang1 = GetTowLinesAngle(bPt, cPs(i - 1), EenterPt)
                ang2 = GetTowLinesAngle(bPt, cPs(i), EenterPt)
                If IsSamePoint(bPt, cPs(i - 1)) Then
                    ang1 = 0
                End If
                If IsSamePoint(bPt, cPs(i)) Then
                    ang2 = 0
                End If
                If ang1 < ang2 Then
                    bAng1 = GetLineAngle(cPs(i - 1), EenterPt)
                    eAng1 = GetLineAngle(cPs(i), EenterPt)
                Else
                    bAng1 = GetLineAngle(cPs(i), EenterPt)
                    eAng1 = GetLineAngle(cPs(i - 1), EenterPt)
                End If
                If bAng1 > eAng1 Then
                    eAng1 = eAng1 + 360
                End If

                Dim btheight As String = ""
                Dim etheight As String = ""
                Dim temproid As Integer = 0
                ' Only the last two outputs are used: the existing bottom and support heights pass
                ' onto the new record unchanged, without the type-parameter fallback that the
                ' girder helpers apply.
                LayParamClass.GetLayParam(CadObj, wfno, wfid, Nothing, btheight, etheight)

                temproid = Func.LayParamClass.EditLayParam(CadObj, wfno, wfid, b, cPs(i - 1), e, cPs(i), btheight, etheight, 0)
                wallobjRec.status = temproid
                wallobjRec.fid = ProjFid.NextVal()
                AddArc(wfno, wallobjRec, CadObj, EenterPt, Cr, bAng1, eAng1, wallPen0)
                AddArc(wfno + 1, wallobjRec, CadObj, EenterPt, Cr - Wply, bAng1, eAng1, wallPen0)
                AddArc(wfno + 2, wallobjRec, CadObj, EenterPt, Cr + Wply, bAng1, eAng1, wallPen0)
                AddArcFont(wfno + 3, wallobjRec, CadObj, EenterPt, Cr, bAng1, eAng1, Wply * 2, wallPen0 + 1)
            Else
                ' Not on the slab: the record is rebuilt from the wall's stored data as in
                ' WallAdjust, and a failed read skips only this piece through Continue For. ProId
                ' 0 draws the text with wallPen0, 1 and 2 with wallPen0 + 1, and any other value
                ' keeps the pen of layer wfno+3.
                Dim tempid As Integer = 0
                Dim ProId As Integer = IsQLType(wfno, wfid)
                If ProId = 0 Then
                    tempid = Func.LayParamClass.ApendLayParam()
                    wallpenCode = wallPen0
                ElseIf ProId = 1 Then
                    Dim xtp1 As String = ""
                    Dim ytp1 As String = ""
                    Dim btp1 As String = ""
                    If Not Func.LayParamClass.GetLayParam(CadObj, wfno, wfid, xtp1, ytp1, btp1) Then
                        Continue For
                    End If
                    tempid = Func.LayParamClass.EditLayParam(CadObj, wfno, wfid, xtp1, cPs(i - 1), xtp1, cPs(i), ytp1, btp1, 0)
                    wallpenCode = wallPen0 + 1
                ElseIf ProId = 2 Then
                    Dim xtp1 As String = ""
                    Dim ytp1 As String = ""
                    Dim btp1 As String = ""
                    Dim etp1 As String = ""
                    If Not Func.LayParamClass.GetLayParam(CadObj, wfno, wfid, cPs(i - 1), xtp1, cPs(i), ytp1, btp1, etp1) Then
                        Continue For
                    End If
                    tempid = Func.LayParamClass.EditLayParam(CadObj, wfno, wfid, xtp1, cPs(i - 1), ytp1, cPs(i), btp1, etp1, 0)
                    wallpenCode = wallPen0 + 1
                End If
                wallobjRec.status = tempid
                wallobjRec.fid = ProjFid.NextVal()
                tempbAng = 0
                tempeAng = 0
                tempbAng = GetTowLinesAngle(bPt, cPs(i - 1), EenterPt)
                tempeAng = GetTowLinesAngle(bPt, cPs(i), EenterPt)
                If IsSamePoint(bPt, cPs(i - 1)) Then
                    tempbAng = 0
                End If
                If IsSamePoint(bPt, cPs(i)) Then
                    tempeAng = 0
                End If
                If tempbAng < tempeAng Then
                    bAng1 = GetLineAngle(cPs(i - 1), EenterPt)
                    eAng1 = GetLineAngle(cPs(i), EenterPt)
                Else
                    bAng1 = GetLineAngle(cPs(i), EenterPt)
                    eAng1 = GetLineAngle(cPs(i - 1), EenterPt)
                End If
                If bAng1 > eAng1 Then
                    eAng1 = eAng1 + 360
                End If
                AddArc(wfno, wallobjRec, CadObj, EenterPt, Cr, bAng1, eAng1, wallPen0)
                AddArc(wfno + 1, wallobjRec, CadObj, EenterPt, Cr - Wply, bAng1, eAng1, wallPen0)
                AddArc(wfno + 2, wallobjRec, CadObj, EenterPt, Cr + Wply, bAng1, eAng1, wallPen0)
                AddArcFont(wfno + 3, wallobjRec, CadObj, EenterPt, Cr, bAng1, eAng1, Wply * 2, wallpenCode)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Redraws a wall piece that lies on no slab with the wall's own height data, chosen by
    ''' IsQLType as in GirderAdjust. The text pen follows the same rule: wallPen0 for 0, wallPen0 +
    ''' 1 for 1 and 2, and the pen of layer wfno+2 for any other result.
    ''' </summary>
    Private Sub WallAdjust(ByVal wfno As Integer, ByVal wfid As Integer, ByVal obj As CadLib.GraphicsBlock)
        Dim wallobj2 As CadLib.GraphicsBlock
        Dim wallobj3 As CadLib.GraphicsBlock
        Dim subObjRec As New CadLib.GraphyRec
        Dim subObj As GraphicsBlock = CadObj.GetObjValue(wfno, wfid, subObjRec)
        If subObj Is Nothing Then
            Exit Sub
        End If
        Dim wallPen0 As Integer = subObj.PenCode '墙外皮
        wallobj2 = CadObj.GetObjValue(wfno + 1, wfid)
        If wallobj2 Is Nothing Then
            Exit Sub
        End If
        Dim PatternCode As Integer = wallobj2.PatternCode   '内填充辅助线
        wallobj3 = CadObj.GetObjValue(wfno + 2, wfid)
        If wallobj3 Is Nothing Then
            Exit Sub
        End If
        Dim wallpenCode As Integer = wallobj3.PenCode
        Dim SfidRepid As Integer = 0
        Dim IsQL As Integer = IsQLType(wfno, wfid)  '构件形式
        ' Half the thickness, rounded by CInt; the arc branch places the edge arcs at cr minus and
        ' plus this value, and both branches give the text Halfply * 2.
        Dim Halfply As Integer = CInt(Func.DBOperationClass.GetWallPlyByType(subObjRec.type) / 2)
        If TypeOf (obj) Is PolyLineBlock Then
            Dim bPt As New PointDouble
            Dim ePt As New PointDouble
            obj.GetBegEndPoint(bPt, ePt)
            Dim b As String = ""
            Dim e As String = ""
            Dim IsProper As String = ""
            If IsQL = 0 Then
                SfidRepid = Func.LayParamClass.ApendLayParam()
                wallpenCode = wallPen0
            ElseIf IsQL = 1 Then
                If Not Func.LayParamClass.GetLayParam(CadObj, wfno, wfid, b, e, IsProper) Then
                    Exit Sub
                End If
                SfidRepid = Func.LayParamClass.ApendLayParam(b, e, IsProper)
                wallpenCode = wallPen0 + 1
            ElseIf IsQL = 2 Then
                Dim xtpt As String = ""
                Dim ytpt As String = ""
                Dim btpt As String = ""
                Dim etpt As String = ""
                If Not Func.LayParamClass.GetLayParam(CadObj, wfno, wfid, bPt, btpt, ePt, etpt, xtpt, ytpt) Then
                    Exit Sub
                End If
                SfidRepid = Func.LayParamClass.ApendLayParam(btpt, bPt, etpt, ePt, xtpt, ytpt, 0)
                wallpenCode = wallPen0 + 1
            End If
            subObjRec.status = SfidRepid
            subObjRec.fid = ProjFid.NextVal()
            Dim LPS() As PointDouble = Nothing
            Dim RPS() As PointDouble = Nothing
            Dim MidPS() As PointDouble = Nothing
            ' GetLinePs fills its outputs in the order centre, inner, outer, so LPS receives the
            ' centre points, MidPS the inner ones and RPS the outer ones; the three AddLine calls
            ' therefore put the centre, inner and outer lines on wfno, wfno+1 and wfno+2.
            GetLinePs(wfno, wfid, bPt, ePt, LPS, MidPS, RPS)
            AddLine(wfno, subObjRec, LPS(0), LPS(1), wallPen0)
            AddLine(wfno + 1, subObjRec, MidPS(0), MidPS(1), wallPen0)
            AddLine(wfno + 2, subObjRec, RPS(0), RPS(1), wallPen0)
            AddLineFont(wfno + 3, subObjRec, CadObj, LPS(0), LPS(1), Halfply * 2, wallpenCode)
        Else
            Dim bPt As New PointDouble
            Dim ePt As New PointDouble
            obj.GetBegEndPoint(bPt, ePt)
            Dim b As String = ""
            Dim e As String = ""
            Dim IsProper As String = ""
            If IsQL = 0 Then
                SfidRepid = Func.LayParamClass.ApendLayParam()
                wallpenCode = wallPen0
            ElseIf IsQL = 1 Then
                If Not Func.LayParamClass.GetLayParam(CadObj, wfno, wfid, b, e, IsProper) Then
                    Exit Sub
                End If
                SfidRepid = Func.LayParamClass.ApendLayParam(b, e, IsProper)
                wallpenCode = wallPen0 + 1
            ElseIf IsQL = 2 Then
                Dim xtpt As String = ""
                Dim ytpt As String = ""
                Dim btpt As String = ""
                Dim etpt As String = ""
                If Not Func.LayParamClass.GetLayParam(CadObj, wfno, wfid, bPt, btpt, ePt, etpt, xtpt, ytpt) Then
                    Exit Sub
                End If
                SfidRepid = Func.LayParamClass.ApendLayParam(btpt, bPt, etpt, ePt, xtpt, ytpt, 0)
                wallpenCode = wallPen0 + 1
            End If

            subObjRec.status = SfidRepid
            subObjRec.fid = ProjFid.NextVal()
            Dim bAng As Double = 0
            Dim oriPt As PointDouble = GetOriginPtByMbr(subObj.DblMbr)
            Dim cr As Double
            Dim ba1 As Double
            Dim ea1 As Double
            Dim cp1, cp2 As PointDouble
            cr = GetRadiusByMbr(subObj.DblMbr)
            ba1 = 360 - CType(subObj, ArcBlock).EndAng
            ea1 = 360 - CType(subObj, ArcBlock).StartAng
            cp1 = GetExtendPt(oriPt, ba1, cr)
            cp2 = GetExtendPt(oriPt, ea1, cr)
            Dim ang1 As Double = 0
            Dim ang2 As Double = 0
            Dim ba As Double = 0
            Dim ea As Double = 0
            ang1 = GetTowLinesAngle(cp1, bPt, oriPt)
            ang2 = GetTowLinesAngle(cp1, ePt, oriPt)
            If IsSamePoint(cp1, bPt) Then
                ang1 = 0
            End If
            If IsSamePoint(cp1, ePt) Then
                ang2 = 0
            End If
            If ang1 < ang2 Then
                ba = GetLineAngle(bPt, oriPt)
                ea = GetLineAngle(ePt, oriPt)
            Else
                ba = GetLineAngle(ePt, oriPt)
                ea = GetLineAngle(bPt, oriPt)
            End If
            If ba > ea Then
                ea = ea + 360
            End If
            subObjRec.caption = Func.DBOperationClass.GetNameByType(subObjRec.type)
            AddArc(wfno, subObjRec, CadObj, oriPt, cr, ba, ea, wallPen0)
            AddArc(wfno + 1, subObjRec, CadObj, oriPt, cr - Halfply, ba, ea, wallPen0)
            AddArc(wfno + 2, subObjRec, CadObj, oriPt, cr + Halfply, ba, ea, wallPen0)
            AddArcFont(wfno + 3, subObjRec, CadObj, oriPt, cr, ba, ea, Halfply * 2, wallpenCode)
        End If
    End Sub
    ''' <summary>
    ''' Redraws a straight wall piece with the slab heights at its two ends, without testing whether
    ''' the piece lies on the slab. At cut points that are not the wall's ends it adds dividers with
    ''' type 0, caption "Q0" and the pen of the named layer.
    ''' </summary>
    Private Sub LineWallAdjust(ByVal cPs() As PointDouble, ByVal wfno As Integer, ByVal wfid As Integer, ByVal bfno As Integer, ByVal bfid As Integer)
        Dim wallobj1 As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno, wfid)
        If wallobj1 Is Nothing Then
            Exit Sub
        End If
        Dim wallPen0 As Integer = wallobj1.PenCode  '墙轮廓线
        Dim wallobj2 As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno + 3, wfid)
        If wallobj2 Is Nothing Then
            Exit Sub
        End If
        Dim wallPen1 As Integer = wallobj2.PenCode   '墙线
        Dim bPt As New PointDouble
        Dim ePt As New PointDouble
        wallobj1.GetBegEndPoint(bPt, ePt)
        Dim wallobjRec As New GraphyRec
        CadObj.GetRecByfid(wfno, wfid, wallobjRec)
        wallobjRec.caption = Func.DBOperationClass.GetNameByType(wallobjRec.type)
        Dim Wply As Integer = CInt(Func.DBOperationClass.GetWallPlyByType(wallobjRec.type) / 2)
        Dim tempbpt As New PointDouble
        Dim tempept As New PointDouble
        Dim tempFloorHeight As Double = 0
        Dim tempKListHeight As Double = 0
        If Not GetTipBaordParam(bfno, bfid, tempbpt, tempept, tempFloorHeight, tempKListHeight) Then
            Exit Sub
        End If
        Dim tipboardObj As CadLib.GraphicsBlock = CadObj.GetObjValue(bfno, bfid)
        Dim HomePenCode As Integer = Func.DBOperationClass.GetLayPenCode("0墙")
        ' centerAng is the direction of the piece plus 90, so each divider runs square to the wall
        ' from its cut point, Wply long.
        Dim centerAng As Double = GetLineAngle(cPs(0), cPs(cPs.Length - 1)) + 90
        Dim lastPt As New PointDouble
        For i As Integer = 1 To cPs.Length - 1
            If IsSamePoint(cPs(i), bPt) OrElse IsSamePoint(cPs(i), ePt) Then

            Else
                lastPt = GetExtendPt(cPs(i), centerAng, Wply)
                Dim tempRec As New GraphyRec
                tempRec.type = 0
                tempRec.fid = ProjFid.NextVal()
                tempRec.caption = "Q0"
                AddLine(wfno, tempRec, cPs(i), lastPt, HomePenCode)
                AddLine(wfno + 1, tempRec, cPs(i), lastPt, HomePenCode)
                AddLine(wfno + 2, tempRec, cPs(i), lastPt, HomePenCode)
                AddLineFont(wfno + 3, tempRec, CadObj, cPs(i), lastPt, 0, HomePenCode)
            End If
            Dim Rpt1 As PointDouble = cPs(i - 1)    'home line
            Dim Rpt2 As PointDouble = cPs(i)

            Dim b As String = ""
            Dim e As String = ""
            b = GetCPTHeightByTipboard(cPs(i - 1), tempbpt, tempept, tempFloorHeight, tempKListHeight)
            e = GetCPTHeightByTipboard(cPs(i), tempbpt, tempept, tempFloorHeight, tempKListHeight)
            Dim btheight As String = ""
            Dim etheight As String = ""
            Dim temproid As Integer = 0
            LayParamClass.GetLayParam(CadObj, wfno, wfid, Nothing, btheight, etheight)
            temproid = Func.LayParamClass.EditLayParam(CadObj, wfno, wfid, b, cPs(i - 1), e, cPs(i), btheight, etheight, 0)
            wallobjRec.status = temproid
            wallobjRec.fid = ProjFid.NextVal()
            Dim CpsL() As PointDouble = Nothing
            Dim CpsR() As PointDouble = Nothing
            Dim CPsMid() As PointDouble = Nothing
            ' As in WallAdjust, CpsL receives the centre points and CPsMid the inner ones from
            ' GetLinePs, so layer wfno gets the centre line and the text follows it.
            GetLinePs(wfno, wfid, cPs(i - 1), cPs(i), CpsL, CPsMid, CpsR)
            AddLine(wfno, wallobjRec, CpsL(0), CpsL(1), wallPen0)
            AddLine(wfno + 1, wallobjRec, CPsMid(0), CPsMid(1), wallPen0)
            AddLine(wfno + 2, wallobjRec, CpsR(0), CpsR(1), wallPen0)
            AddLineFont(wfno + 3, wallobjRec, CadObj, CpsL(0), CpsL(1), Wply * 2, wallPen0 + 1)
        Next
    End Sub
    ''' <summary>
    ''' Builds centre, inner and outer end points for the piece cpt1 to cpt2 of the straight wall
    ''' wfno/wfid, reusing the wall's stored edge points wherever the piece shares an end with the
    ''' wall so that the pieces join exactly. There are three cases: the piece touches the wall's
    ''' start pt1, touches its end pt2, or lies inside; in the last case both edges are offset
    ''' sideways by half the thickness. When a layer object cannot be read, its points keep their
    ''' default values.
    ''' </summary>
    Private Sub GetLinePs(ByVal wfno As Integer, ByVal wfid As Integer, ByVal cpt1 As PointDouble, ByVal cpt2 As PointDouble, ByRef MidPs() As PointDouble, ByRef intPs() As PointDouble, ByRef outPs() As PointDouble)
        Dim Wobj1 As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno, wfid)  '中心线
        Dim Wobj2 As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno + 1, wfid)    '墙内皮
        Dim Wobj3 As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno + 2, wfid)    '墙外皮
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        Dim pt3 As New PointDouble
        Dim pt4 As New PointDouble
        Dim pt5 As New PointDouble
        Dim pt6 As New PointDouble
        If Wobj1 IsNot Nothing Then
            Wobj1.GetBegEndPoint(pt1, pt2)
        End If
        If Wobj2 IsNot Nothing Then
            Wobj2.GetBegEndPoint(pt3, pt4)
        End If
        If Wobj3 IsNot Nothing Then
            Wobj3.GetBegEndPoint(pt5, pt6)
        End If
        ReDim MidPs(1)
        ReDim intPs(1)
        ReDim outPs(1)
        ' wply is half the thickness from GetWallPlyByFid, kept as Double and rounded by CInt only
        ' in the interior case. Example: a thickness of 240 gives 120 to each side.
        Dim wply As Double = GetWallPlyByFid(wfno, wfid) / 2
        ' MidPs always starts at the wall end the piece touches, so a piece found through cpt2
        ' runs from that end back to cpt1.
        If IsSamePoint(cpt1, pt1) Or IsSamePoint(cpt2, pt1) Then
            If IsSamePoint(cpt1, pt1) Then
                MidPs(0) = pt1
                MidPs(1) = cpt2
                intPs(0) = pt3
                outPs(0) = pt5
            Else
                MidPs(0) = pt1
                MidPs(1) = cpt1
                intPs(0) = pt3
                outPs(0) = pt5
            End If
            ' When the piece spans the whole wall its far end is pt2 and the stored edge ends pt4
            ' and pt6 are reused; otherwise the far end is offset by wply square to the wall, and
            ' the side test against the inner edge start pt3 decides which offset is the inner
            ' one.
            If IsSamePoint(MidPs(1), pt2) Then
                intPs(1) = pt4
                outPs(1) = pt6
            Else
                Dim centerAng As Double = GetLineAngle(pt1, pt2) + 90
                Dim IntPt As PointDouble = ComponentMath.GetExtendPt(MidPs(1), centerAng, wply)
                Dim Halfps(1) As PointDouble
                Halfps(0) = pt3
                Halfps(1) = IntPt
                If IsSameSideToLine(pt1, pt2, Halfps) Then
                    intPs(1) = IntPt
                    outPs(1) = ComponentMath.GetExtendPt(MidPs(1), centerAng, wply * -1)
                Else
                    intPs(1) = ComponentMath.GetExtendPt(MidPs(1), centerAng, wply * -1)
                    outPs(1) = IntPt
                End If
            End If
        ElseIf IsSamePoint(cpt1, pt2) Or IsSamePoint(cpt2, pt2) Then
            Dim cpt As New PointDouble
            If IsSamePoint(cpt1, pt2) Then
                MidPs(0) = pt2
                MidPs(1) = cpt2
                intPs(0) = pt4
                outPs(0) = pt6
            Else
                MidPs(0) = pt2
                MidPs(1) = cpt1
                intPs(0) = pt4
                outPs(0) = pt6
            End If
            ' At the pt2 end the inner edge end pt4 is the side reference for the offset at the
            ' far end of the piece.
            Dim centerAng As Double = GetLineAngle(pt1, pt2) + 90
            Dim IntPt As PointDouble = ComponentMath.GetExtendPt(MidPs(1), centerAng, wply)
            Dim Halfps(1) As PointDouble
            Halfps(0) = pt4
            Halfps(1) = IntPt
            If IsSameSideToLine(pt1, pt2, Halfps) Then
                intPs(1) = IntPt
                outPs(1) = ComponentMath.GetExtendPt(MidPs(1), centerAng, wply * -1)
            Else
                intPs(1) = ComponentMath.GetExtendPt(MidPs(1), centerAng, wply * -1)
                outPs(1) = IntPt
            End If
        Else
            MidPs(0) = cpt1
            MidPs(1) = cpt2
            Dim c1 As New PointDouble
            Dim c2 As New PointDouble
            c1 = cpt1
            c2 = cpt2
            ' The positive shift becomes the inner edge and the negative one the outer edge;
            ' unlike the two end cases there is no side test against the wall's stored edges.
            MoveByCross(c1, c2, CInt(wply))
            intPs(0) = c1
            intPs(1) = c2
            c1 = cpt1
            c2 = cpt2
            MoveByCross(c1, c2, -CInt(wply))
            outPs(0) = c1
            outPs(1) = c2
        End If
    End Sub
    ''' <summary>
    ''' Sets a column's height from one slab. It returns False, changing nothing, when either object
    ''' or the column's pole parameters cannot be read, when the column's insertion point itmpt is
    ''' not inside the slab, or when the slab's parameters cannot be read. On success both up
    ''' heights become the slab height at itmpt, the down and support heights are kept, the record
    ''' is rewritten through EditCptParam and EditGraphy, and layer pfno+1 is recoloured.
    ''' </summary>
    Private Function PoleAdjustHeight(ByVal pfno As Integer, ByVal pfid As Integer, ByVal bfno As Integer, ByVal bfid As Integer) As Boolean
        Dim PoleObj As CadLib.GraphicsBlock
        Dim boardObj As CadLib.GraphicsBlock
        Dim reccpt As New GraphyRec
        PoleObj = CadObj.GetObjValue(pfno, pfid, reccpt)
        If PoleObj Is Nothing Then
            Return False
        End If
        Dim boardrec As New GraphyRec
        boardObj = CadObj.GetObjValue(bfno, bfid, boardrec)
        If boardObj Is Nothing Then
            Return False
        End If
        Dim cptidrepid As Integer = 0
        Dim itmidrepid1 As Integer = 0
        Dim itmidrepid2 As Integer = 0
        Dim itmidrepid3 As Integer = 0
        Dim isHaveProp As Integer = 0
        Dim length As Double = 0
        Dim itmpt As New CadLib.PointDouble
        Func.LayParamClass.Getlay_cpt_itemIds(reccpt.status, cptidrepid, itmidrepid1, itmidrepid2, itmidrepid3)
        Dim CPtopstr As String = ""
        Dim CPbottomstr As String = ""
        Dim CPtype As Integer = 0
        Func.LayParamClass.Getlay_cpt_property(cptidrepid, Nothing, Nothing, Nothing, Nothing, CPtopstr, CPbottomstr, CPtype)
        Dim angle As Double = 0
        ' GetLay_pole_param supplies the insertion point itmpt, which both the containment test
        ' and the height lookup use; length and angle are read alongside it.
        If Not Func.LayParamClass.GetLay_pole_param(itmidrepid1, itmpt.X, itmpt.Y, length, angle) Then
            Return False
        End If
        isHaveProp = itmidrepid1
        ' A False here lets RightClick go on to the next overlapping slab for the same column.
        If Not Func.LayerObjectClass.IsVisible(boardObj, itmpt) Then
            Return False
        End If
        Dim Bpt As New PointDouble
        Dim Ept As New PointDouble
        Dim topheight As Double = 0
        Dim bottomHeight As Double = 0
        If Not GetTipBaordParam(bfno, bfid, Bpt, Ept, topheight, bottomHeight) Then
            Return False
        End If
        Dim height As Double = Func.ComponentMath.GetCPTHeightByTipboard(itmpt, Bpt, Ept, topheight, bottomHeight)
        ' For CPtype 1, empty down or support heights are filled from the type's instance
        ' parameters before the record is rebuilt, so they are not written as empty strings.
        If CPtopstr = "" AndAlso CPtype = 1 Then
            CPtopstr = Func.DBOperationClass.GetInsProperPapram(reccpt.type, "楼层 底标高(mm)")
        End If
        If CPbottomstr = "" AndAlso CPtype = 1 Then
            CPbottomstr = Func.DBOperationClass.GetInsProperPapram(reccpt.type, "支撑点底标高(mm)")
        End If
        ' The same CStr of the slab height goes into both up-height slots, and the new item id
        ' replaces the column's status before EditGraphy stores the record.
        reccpt.status = EditCptParam(reccpt.status, 0, CStr(height), CStr(height), CPtopstr, CPbottomstr)
        EditGraphy(PoleObj, pfno, pfid, reccpt)
        SetComColor(pfno + 1, pfid)
        Return True
    End Function
    ''' <summary>
    ''' Same steps and return rules as PoleAdjustHeight for the wall-column family, differing only
    ''' in recolouring layer pfno+2.
    ''' </summary>
    Private Function QPoleAdjustHeight(ByVal pfno As Integer, ByVal pfid As Integer, ByVal bfno As Integer, ByVal bfid As Integer) As Boolean
        Dim PoleObj As CadLib.GraphicsBlock
        Dim boardObj As CadLib.GraphicsBlock
        Dim reccpt As New GraphyRec
        PoleObj = CadObj.GetObjValue(pfno, pfid, reccpt)
        If PoleObj Is Nothing Then
            Return False
        End If
        Dim boardrec As New GraphyRec
        boardObj = CadObj.GetObjValue(bfno, bfid, boardrec)
        If boardObj Is Nothing Then
            Return False
        End If
        Dim cptidrepid As Integer = 0
        Dim itmidrepid1 As Integer = 0
        Dim itmidrepid2 As Integer = 0
        Dim itmidrepid3 As Integer = 0
        Dim isHaveProp As Integer = 0
        Dim length As Double = 0
        Dim itmpt As New CadLib.PointDouble
        Func.LayParamClass.Getlay_cpt_itemIds(reccpt.status, cptidrepid, itmidrepid1, itmidrepid2, itmidrepid3)
        Dim CPtopstr As String = ""
        Dim CPbottomstr As String = ""
        Dim CPtype As Integer = 0
        Func.LayParamClass.Getlay_cpt_property(cptidrepid, Nothing, Nothing, Nothing, Nothing, CPtopstr, CPbottomstr, CPtype)
        Dim angle As Double = 0
        If Not Func.LayParamClass.GetLay_pole_param(itmidrepid1, itmpt.X, itmpt.Y, length, angle) Then
            Return False
        End If
        isHaveProp = itmidrepid1
        If Not Func.LayerObjectClass.IsVisible(boardObj, itmpt) Then
            Return False
        End If
        Dim Bpt As New PointDouble
        Dim Ept As New PointDouble
        Dim topheight As Double = 0
        Dim bottomHeight As Double = 0
        If Not GetTipBaordParam(bfno, bfid, Bpt, Ept, topheight, bottomHeight) Then
            Return False
        End If
        Dim height As Double = Func.ComponentMath.GetCPTHeightByTipboard(itmpt, Bpt, Ept, topheight, bottomHeight)
        If CPtopstr = "" AndAlso CPtype = 1 Then
            CPtopstr = Func.DBOperationClass.GetInsProperPapram(reccpt.type, "楼层 底标高(mm)")
        End If
        If CPbottomstr = "" AndAlso CPtype = 1 Then
            CPbottomstr = Func.DBOperationClass.GetInsProperPapram(reccpt.type, "支撑点底标高(mm)")
        End If
        reccpt.status = EditCptParam(reccpt.status, 0, CStr(height), CStr(height), CPtopstr, CPbottomstr)
        EditGraphy(PoleObj, pfno, pfid, reccpt)
        SetComColor(pfno + 2, pfid)
        Return True
    End Function
    ''' <summary>
    ''' Creates a new component record instead of changing the existing one: it takes the next item
    ''' and property ids, copies cptCtrlPid, cptDirectPid and cptKListHpid from oldstatus into the
    ''' new item, and writes a property row with Isproepr, the two up heights, the down and support
    ''' heights and four zeros. The returned item id becomes the component's status; oldstatus is
    ''' only read.
    ''' </summary>
    Private Function EditCptParam(ByVal oldstatus As Integer, ByVal Isproepr As Integer, _
                                ByVal upheight1 As String, ByVal upheight2 As String, _
                                ByVal downheight As String, ByVal zcdHeight As String) As Integer
        Dim NewCptSfidRepid As Integer = Func.LayParamClass.GetLay_cpt_itemNextId()
        Dim temp_lay_cpt_propertyid As Integer
        Dim cptCtrlPid As Integer = 0
        Dim cptDirectPid As Integer = 0
        Dim cptKListHpid As Integer = 0
        Dim oldStatusTemp As Integer = oldstatus
        Dim cptPparam As Integer = 0
        Func.LayParamClass.Getlay_cpt_itemIds(oldStatusTemp, cptPparam, cptCtrlPid, cptDirectPid, cptKListHpid)
        temp_lay_cpt_propertyid = Func.LayParamClass.GetLay_cpt_propertyNextId()
        Func.LayParamClass.Insertlay_cpt_item(NewCptSfidRepid, temp_lay_cpt_propertyid, cptCtrlPid, cptDirectPid, cptKListHpid)
        Func.LayParamClass.Insertlay_cpt_property(temp_lay_cpt_propertyid, Isproepr, upheight1, upheight2, downheight, zcdHeight, 0, 0, 0, 0)
        Return NewCptSfidRepid
    End Function
    ''' <summary>
    ''' Moves an odd pen code to the next even one and leaves even codes alone, so running the tool
    ''' again on the same component does not shift the colour further. Example: 7 becomes 8, and 8
    ''' stays 8.
    ''' </summary>
    Private Sub SetComColor(ByVal fno As Integer, ByVal fid As Integer)
        Dim subObj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If subObj Is Nothing Then
            Exit Sub
        End If
        If subObj.PenCode Mod 2 = 0 Then
            Exit Sub
        End If
        CadObj.SetGraphyColor(fno, fid, subObj.PenCode + 1)
    End Sub
End Class
