' Lets the user pick one object with pen code 5 on the RealQFGLCNO layer and type two lengths that
' extend it past each end of its parent object. The object is then rewritten as a centre line, a
' closed outline one wall thickness wide, and a label. LeftClick locks the pick and reads the
' parent's two end points into IntGZpt. The first TextEnter stores CTLay1 and moves the temporary
' marker to the second end. The second TextEnter stores CTLay2, builds the geometry through
' SetCTPS or SetArcCTPS, and writes it through EditCTLay or EditArcCTLay. CTGZFlag and LeftMouse
' carry this progress between events, and KeyPress, RightClick with nothing locked, or a finished
' input all return to the pick step.
Imports System.Data.SqlClient
Imports Func.PaperClass
Imports Func.DBOperationClass
Imports CPTCalc.JFormula
Imports Func.LayParamClass
Imports CadLib.MathClass
Imports CadLib.CadOperation
Imports Func.ComponentMath
Imports Func.LayerVisibleClass
Imports Func.UpDownHeightClass
Imports CadLib.Common
Imports Func.CrossDraw

Public Class GirderLayClass
    Inherits QFGGirderClass

    ''' <summary>
    ''' False until the first length has been accepted; TextEnter uses it to tell the first value
    ''' from the second.
    ''' </summary>
    Dim CTGZFlag As Boolean = False
    ''' <summary>
    ''' True while one object is locked; LeftClick ignores further picks until the second length is
    ''' entered or the state is reset.
    ''' </summary>
    Dim LeftMouse As Boolean = False

    ''' <summary>
    ''' Closed outline for a straight object: four corners, with the first corner repeated at index
    ''' 4.
    ''' </summary>
    Dim CTPs(4) As PointDouble
    ''' <summary>
    ''' Only indexes 0 to 3 are filled: 0 and 1 lie on the inner radius, 2 and 3 on the outer
    ''' radius.
    ''' </summary>
    Dim ArcCTPs(4) As PointDouble
    Dim GLps(1) As PointDouble
    Dim ArcGLps(1) As PointDouble
    ''' <summary>
    ''' Lengths typed by the user; CTLay1 applies at the IntGZpt(0) end and CTLay2 at the IntGZpt(1)
    ''' end.
    ''' </summary>
    Dim CTLay1 As Integer = 0
    Dim CTLay2 As Integer = 0

    ''' <summary>
    ''' Layer number and id of the locked object, kept from LeftClick until the second length
    ''' arrives.
    ''' </summary>
    Dim LockFno As Integer
    Dim LockFid As Integer
    Dim LockWallPly As Integer

    Dim CTWidth As Integer

    ''' <summary>
    ''' The parent object's two end points, filled by GetGZIntPt; the marker is drawn at index 0
    ''' first and at index 1 after the first length.
    ''' </summary>
    Dim IntGZpt(1) As PointDouble

    ''' <summary>
    ''' Any key abandons the current input and removes the temporary marker.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
        DeleteTempDrawing()
    End Sub

    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()
    End Sub

    ''' <summary>
    ''' Makes the TCNO and TFCNO layers visible, then limits picking to the three girder layers;
    ''' CNOArry is re-dimensioned between the two uses, so its first contents are discarded.
    ''' </summary>
    Private Sub SetInitState()
        ReDim CNOArry(1)
        CNOArry(0) = GetRealCNO(TCNO)
        CNOArry(1) = GetRealCNO(TFCNO)
        SetLayerVisible(CadObj, CNOArry, True)
        ReDim CNOArry(2)
        CNOArry(0) = RealQFGLCNO
        CNOArry(1) = RealQFGLCNO1
        CNOArry(2) = RealQFGLFCNO
        CadObj.SetTool(ToolInfo.TInputPolyLine, CNOArry, True)
        CadObj.SetTipInfo(TipType.TOperation_B, "请选择过梁", "")
        CadObj.SetCursor(CursorType.CInsert)
        CadObj.ResetTracePS()
        CadObj.Repaint(Canvas.ReImage)
        CadObj.ClearSelected()
    End Sub

    ''' <summary>
    ''' Value1 is converted to Integer on assignment. Text that is not a number is ignored and the
    ''' prompt keeps waiting, and a fractional value is rounded.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If IsNumeric(Value1) = False Then Exit Sub
        ' First value: store it and move the marker to the other end, showing where the second
        ' length will apply.
        If CTGZFlag = False Then
            CTLay1 = Value1
            CTGZFlag = True
            DeleteTempDrawing()
            TempDrawing(IntGZpt(1))
        Else
            ' Second value: rebuild the locked object and return to the pick step. The geometry
            ' helpers read IntGZpt, so LeftClick must have run first.
            CTLay2 = Value1
            DeleteTempDrawing()
            Dim CurObj As GraphicsBlock = CadObj.GetObjValue(LockFno, LockFid)
            If CurObj Is Nothing = False Then
                ' A PolyLineBlock is handled as straight; any other block goes to the arc path,
                ' which casts to ArcBlock.
                If TypeOf (CurObj) Is PolyLineBlock Then
                    If SetCTPS(LockFno, LockFid) = True Then
                        ' NewStep and the edits are reached only when the geometry was computed;
                        ' on failure nothing is edited.
                        CadObj.NewStep()
                        EditCTLay(LockFno, LockFid)
                    End If

                Else
                    If SetArcCTPS(LockFno, LockFid) = True Then
                        CadObj.NewStep()
                        EditArcCTLay(LockFno, LockFid)
                    End If
                End If
                CadObj.ClearSelected()
                CadObj.SetTipInfo(TipType.TOperation_B, "请选择过梁", "")
                CadObj.SetTool(ToolInfo.TInputPolyLine, Nothing, True)
                CadObj.SetCursor(CursorType.CInsert)
                ' Both flags are cleared so the next left click starts a new pick.
                CTGZFlag = False
                LeftMouse = False
            End If
        End If
        CadObj.ResetTracePS()
        CadObj.Repaint(Canvas.ReImage)
    End Sub

    ''' <summary>
    ''' With nothing locked, a right click leaves the input like a key press; during length entry it
    ''' only refreshes, keeping the locked object and any first length.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If LeftMouse = False Then
            KeyPress(0)
            Exit Sub
        Else
            CadObj.ResetTracePS()
            CadObj.Repaint(Canvas.ReImage)
        End If
    End Sub

    ''' <summary>
    ''' A pick is accepted only when exactly one filtered object on RealQFGLCNO has pen code 5; zero
    ''' or several such objects leave the state unchanged.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If LeftMouse = True Then Exit Sub
        CadObj.GetSelectedObj()
        Dim FilterSelectFid() As Integer = Nothing
        FilterFid(CadObj.SelectFid, FilterSelectFid)
        If FilterSelectFid Is Nothing = True Then Exit Sub
        If FilterSelectFid.Length = 0 Then Exit Sub
        Dim RetFid() As Integer = Nothing
        For i As Integer = 0 To FilterSelectFid.Length - 1
            Dim CurObj As GraphicsBlock = CadObj.GetObjValue(RealQFGLCNO, FilterSelectFid(i))
            If CurObj Is Nothing Then Continue For
            If CurObj.PenCode = 5 Then
                If RetFid Is Nothing = True Then
                    ReDim RetFid(0)
                    RetFid(0) = FilterSelectFid(i)
                Else
                    ' Grows the array by one and fills the new last slot, e.g. length 1 becomes 2
                    ' and index 1 takes the id.
                    ReDim Preserve RetFid(RetFid.Length)
                    RetFid(RetFid.Length - 1) = FilterSelectFid(i)
                End If
            End If
        Next

        If RetFid Is Nothing = False AndAlso RetFid.Length = 1 Then
            LeftMouse = True
            LockFno = RealQFGLCNO
            LockFid = RetFid(0)
            GetGZIntPt(RetFid(0))
            TempDrawing(IntGZpt(0))
            Dim CurRec As New GraphyRec

            If CadObj.GetRecByfid(RealQFGLCNO, RetFid(0), CurRec) = False Then Exit Sub
            ' The prompt is pre-filled from a parameter of the record's type, looked up through
            ' GetInsProperPapram.
            CadObj.SetTipInfo(TipType.TOperation_T, "请输入长度", GetInsProperPapram(CurRec.type, "单边搁置长度"))
            CadObj.SetTool(ToolInfo.TInputPolyLine, Nothing, True)
            CadObj.ResetTracePS()
            CadObj.Repaint(Canvas.ReImage)
        End If

    End Sub

    Public Overrides Sub Leave()
        ClearState()
        CadObj.Repaint(Canvas.ReImage)
    End Sub

    ''' <summary>
    ''' For a straight object, takes the parent's first two vertices. For an arc, takes the parent
    ''' arc's two end points after turning its angles into 360 − EndAng and 360 − StartAng, with
    ''' start and end swapped, as SetArcCTPS and the wall files also do. The type test is on the
    ''' picked object but the cast is on the parent, so both are expected to be of the same kind.
    ''' </summary>
    Private Function GetGZIntPt(ByVal fid As Integer) As Boolean
        Dim CurObj As GraphicsBlock = CadObj.GetObjValue(RealQFGLCNO, fid)
        If CurObj Is Nothing = True Then Return False
        Dim pFid As Integer
        Dim pNo As Integer
        If GetDoorPfid(RealQFGLCNO, fid, pNo, pFid) = False Then Return False
        Dim pObj As GraphicsBlock = CadObj.GetObjValue(pNo, pFid)

        If TypeOf (CurObj) Is PolyLineBlock Then
            IntGZpt(0) = CType(pObj, PolyLineBlock).ps(0)
            IntGZpt(1) = CType(pObj, PolyLineBlock).ps(1)
        Else
            GetArcTowPs(GetOriginPtByMbr(CType(pObj, ArcBlock).DblMbr), GetRadiusByMbr(CType(pObj, ArcBlock).DblMbr), 360 - CType(pObj, ArcBlock).EndAng, 360 - CType(pObj, ArcBlock).StartAng, IntGZpt)
        End If

    End Function

    ''' <summary>
    ''' Builds GLps and CTPs for a straight object. Returns False when the object's or its parent's
    ''' type has no map info, when the parent or its wall cannot be found, or when the thickness
    ''' lookup returns -1.
    ''' </summary>
    Public Function SetCTPS(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim CurRec As New GraphyRec
        Dim ArrayId() As Integer = Nothing
        If CadObj.GetRecByfid(fno, fid, CurRec) = False Then Return False
        Dim tParentGid As Integer = GetPubId(CurRec.type)
        Dim mapInfo() As Integer = Nothing
        Call GetMapInfoById(tParentGid, mapInfo)
        If mapInfo Is Nothing = True OrElse mapInfo.Length = 0 Then Return False
        Dim CurObj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If CurObj Is Nothing Then Return False
        Dim pFid As Integer
        Dim pNo As Integer
        If GetDoorPfid(fno, fid, pNo, pFid) = False Then Return False

        Dim mapInfoP() As Integer = Nothing
        If CadObj.GetRecByfid(pNo, pFid, CurRec) = False Then Return False
        Dim tParentGidP As Integer = GetPubId(CurRec.type)
        Call GetMapInfoById(tParentGidP, mapInfoP)
        If mapInfoP Is Nothing = True OrElse mapInfoP.Length = 0 Then Return False

        Dim WallPly As Integer
        Dim WallFno As Integer
        If GetWallfid(pNo, pFid, WallFno, WallPly) = False Then Return False
        Dim HalfWallPly As Integer
        Dim TmpLen As Integer = GetWallPlyByFid(WallFno, WallPly)
        If TmpLen = -1 Then Return False
        ' Assigning to Integer rounds half to even: a thickness of 240 gives 120, and 245 gives
        ' 122.5, which rounds to 122.
        HalfWallPly = TmpLen / 2

        ' GLps1 is derived from the pair ending at IntGZpt(0) with CTLay1, and GLps2 from the pair
        ' ending at IntGZpt(1) with CTLay2, matching the order in which the marker showed the two
        ' ends.
        Dim GLps1 As PointDouble = GetExtendPt(IntGZpt(1), IntGZpt(0), CTLay1)
        Dim GLps2 As PointDouble = GetExtendPt(IntGZpt(0), IntGZpt(1), CTLay2)

        GLps(0) = GLps1
        GLps(1) = GLps2

        Dim tmpPs1(1) As PointDouble
        Dim tmpPs2(1) As PointDouble
        tmpPs1(0) = GLps1
        tmpPs1(1) = GLps2
        tmpPs2(0) = GLps1
        tmpPs2(1) = GLps2

        ' The two copies of the centre line are shifted across it in opposite directions by half
        ' the thickness, e.g. +120 and −120 for a 240 wall, giving the two long sides.
        CadLib.MathClass.MoveByCross(tmpPs1(0), tmpPs1(1), HalfWallPly)
        CadLib.MathClass.MoveByCross(tmpPs2(0), tmpPs2(1), -HalfWallPly)

        ' Corners run along one side and back along the other, so the polygon does not cross
        ' itself; index 4 repeats index 0 to close it.
        CTPs(0) = tmpPs1(0)
        CTPs(1) = tmpPs1(1)
        CTPs(2) = tmpPs2(1)
        CTPs(3) = tmpPs2(0)
        CTPs(4) = tmpPs1(0)

        Return True
    End Function

    ''' <summary>
    ''' Arc version: uses the parent arc's centre and radius, and turns each typed length into an
    ''' angle on that radius through GetArcAngleByLength.
    ''' </summary>
    Public Function SetArcCTPS(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim CurRec As New GraphyRec
        Dim ArrayId() As Integer = Nothing
        If CadObj.GetRecByfid(fno, fid, CurRec) = False Then Return False
        Dim tParentGid As Integer = GetPubId(CurRec.type)
        Dim mapInfo() As Integer = Nothing
        Call GetMapInfoById(tParentGid, mapInfo)
        If mapInfo Is Nothing = True OrElse mapInfo.Length = 0 Then Return False
        Dim pFid As Integer
        Dim pNo As Integer
        If GetDoorPfid(fno, fid, pNo, pFid) = False Then Return False

        Dim CurObj As GraphicsBlock = CadObj.GetObjValue(pNo, pFid)
        Dim ArcOriginPT As PointDouble = ComponentMath.GetOriginPtByMbr(CType(CurObj, ArcBlock).DblMbr)
        Dim ArcRadiu As Double = ComponentMath.GetRadiusByMbr(CType(CurObj, ArcBlock).DblMbr)

        Dim startang1 As Double = GetArcAngleByLength(ArcRadiu, CTLay1)
        Dim endang2 As Double = GetArcAngleByLength(ArcRadiu, CTLay2)

        ' The start angle moves back by CTLay1's angle and the end angle forward by CTLay2's
        ' angle; CurRaidu holds that end angle.
        Dim CurAng As Double = 360 - CType(CurObj, ArcBlock).EndAng - startang1
        Dim CurRaidu As Double = 360 - CType(CurObj, ArcBlock).StartAng + endang2


        Dim WallPly As Integer
        Dim WallFno As Integer
        If GetWallfid(pNo, pFid, WallFno, WallPly) = False Then Return False
        Dim HalfArcWallPly As Integer
        Dim TmpLen As Integer = GetWallPlyByFid(WallFno, WallPly)
        If TmpLen = -1 Then Return False
        HalfArcWallPly = TmpLen / 2

        ' tmpPs1 is reused for three calls, and each result is copied out before the next call
        ' overwrites it.
        Dim tmpPs1(1) As PointDouble

        GetArcTowPs(ArcOriginPT, ArcRadiu, CurAng, CurRaidu, tmpPs1)
        ArcGLps(0) = tmpPs1(0)
        ArcGLps(1) = tmpPs1(1)

        ' Inner and outer arcs lie half a thickness from the parent radius, e.g. a radius of 5000
        ' with a 240 wall gives 4880 and 5120.
        GetArcTowPs(ArcOriginPT, ArcRadiu - HalfArcWallPly, CurAng, CurRaidu, tmpPs1)
        ArcCTPs(0) = tmpPs1(0)
        ArcCTPs(1) = tmpPs1(1)

        GetArcTowPs(ArcOriginPT, ArcRadiu + HalfArcWallPly, CurAng, CurRaidu, tmpPs1)
        ArcCTPs(2) = tmpPs1(0)
        ArcCTPs(3) = tmpPs1(1)

        Return True
    End Function

    ''' <summary>
    ''' Writes the straight result for one fid onto three consecutive layers: the centre line on
    ''' fno, the outline on fno + 1 and the label on fno + 2. These are the same three layers the
    ''' wall files' Delete removes. Status comes from EditLayParam and the caption from the
    ''' RealQFGLFCNO record with the same fid.
    ''' </summary>
    Private Sub EditCTLay(ByVal fno As Integer, ByVal fid As Integer)
        Dim Status As Integer

        Status = EditLayParam(CadObj, fno, fid)

        Dim curRec As New GraphyRec
        CadObj.GetRecByfid(RealQFGLCNO, fid, curRec)

        Dim TmpRec As New GraphyRec
        CadObj.GetRecByfid(RealQFGLFCNO, fid, TmpRec)

        curRec.fid = fid
        curRec.type = curRec.type
        curRec.status = Status
        curRec.caption = TmpRec.caption
        EditLine(fno, curRec, CadObj, GLps(0), GLps(1))
        EditLines(fno + 1, curRec, CadObj, CTPs)

        ' Labels the long side whose first corner has the larger Y: CTPs(0)–CTPs(1), or otherwise
        ' CTPs(2)–CTPs(3). The point with the smaller X is passed first, e.g. CTPs(3) at X 0 goes
        ' before CTPs(2) at X 1000.
        If CTPs(0).Y > CTPs(3).Y Then
            If CTPs(0).X < CTPs(1).X Then
                EditFont(fno + 2, curRec.fid, curRec.type, CadObj, CTPs(0), CTPs(1), GetNameByType(curRec.type))
            Else
                EditFont(fno + 2, curRec.fid, curRec.type, CadObj, CTPs(1), CTPs(0), GetNameByType(curRec.type))
            End If
        Else
            If CTPs(2).X < CTPs(3).X Then
                EditFont(fno + 2, curRec.fid, curRec.type, CadObj, CTPs(2), CTPs(3), GetNameByType(curRec.type))
            Else
                EditFont(fno + 2, curRec.fid, curRec.type, CadObj, CTPs(3), CTPs(2), GetNameByType(curRec.type))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the arc result from ArcCTPs. SAng is the direction of ArcCTPs(0) from the centre
    ''' and RunAng the angle swept to ArcCTPs(1), so every arc written here spans SAng to SAng +
    ''' RunAng.
    ''' </summary>
    Private Sub EditArcCTLay(ByVal fno As Integer, ByVal fid As Integer)
        Dim Status As Integer
        Dim curRec As New GraphyRec
        Status = EditLayParam(CadObj, fno, fid)

        CadObj.GetRecByfid(RealQFGLCNO, fid, curRec)

        Dim TmpRec As New GraphyRec
        CadObj.GetRecByfid(RealQFGLFCNO, fid, TmpRec)

        curRec.fid = fid
        curRec.type = curRec.type
        curRec.caption = TmpRec.caption
        curRec.status = Status


        Dim CurObj As GraphicsBlock = CadObj.GetObjValue(RealQFGLCNO, fid)
        If CurObj Is Nothing = True Then Exit Sub
        Dim ArcOriginPT As PointDouble = ComponentMath.GetOriginPtByMbr(CType(CurObj, ArcBlock).DblMbr)
        Dim ArcRadiu As Double = ComponentMath.GetRadiusByMbr(CType(CurObj, ArcBlock).DblMbr)
        Dim RunAng As Double = ComponentMath.GetTowLinesAngle(ArcCTPs(0), ArcCTPs(1), ArcOriginPT)
        Dim SAng As Double = ComponentMath.GetLineAngle(ArcCTPs(0), ArcOriginPT)
        Dim Len As Double = 0
        ' Len is the inner radius here, since ArcCTPs(0) lies on the inner arc.
        Len = ComponentMath.CalcDistance(ArcOriginPT, ArcCTPs(0))

        EditArc(fno, curRec, CadObj, ArcOriginPT, Len, SAng, SAng + RunAng)

        ' Outline on fno + 1: the inner arc (radius to ArcCTPs(1)), the outer arc (radius to
        ' ArcCTPs(3)) and two radial lines joining each inner end to the outer end computed from
        ' the same angle.
        Dim arcs(1) As ArcBlock
        Len = ComponentMath.CalcDistance(ArcOriginPT, ArcCTPs(1))
        arcs(0) = ArcObj(ArcOriginPT, Len, SAng, SAng + RunAng)
        Len = ComponentMath.CalcDistance(ArcOriginPT, ArcCTPs(3))
        arcs(1) = ArcObj(ArcOriginPT, Len, SAng, SAng + RunAng)

        Dim lines(1) As PolyLineBlock
        lines(0) = LineObj(ArcCTPs(0), ArcCTPs(2))
        lines(1) = LineObj(ArcCTPs(1), ArcCTPs(3))

        EditUnion(fno + 1, curRec, CadObj, lines, arcs)
        ' fno is edited again, now with the picked arc's own radius, after the inner-radius call
        ' above.
        EditArc(fno, curRec, CadObj, ArcOriginPT, ArcRadiu, SAng, SAng + RunAng)
        Len = ComponentMath.CalcDistance(ArcOriginPT, ArcCTPs(0))
        EditArcFont(fno + 2, curRec, CadObj, ArcOriginPT, ArcRadiu, SAng, SAng + RunAng)
    End Sub

End Class
