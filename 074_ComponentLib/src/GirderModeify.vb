' Two girder editing tools that run on the CAD control's mouse, key and text events.
' SetTipGirderClass locks one picked girder and asks for a height at its start point, then at its
' end point. It writes both heights and the two points into the status of the girder's records on
' its layer and on the three layer numbers after it. UnionGirderClass takes two picked girders of
' the same type whose straight lines meet end to end in a line. It draws one girder spanning their
' far ends on the four girder layers and deletes both originals. In both tools, right click or any
' key other than Enter goes through KeyPress to the inherited ResetState.
Imports CadLib
Imports Func

Public Class SetTipGirderClass
    Inherits GirderClass
    ''' <summary>
    ''' False until the start height has been taken; while it is True, the next entry is treated as
    ''' the end height.
    ''' </summary>
    Private CTGZFlag As Boolean = False
    ''' <summary>
    ''' True while a girder is locked, so further left clicks are ignored until SetInitState clears
    ''' it.
    ''' </summary>
    Private LeftMouse As Boolean = False
    ''' <summary>
    ''' Start (CTLay1) and end (CTLay2) heights as they will be stored, in millimetres.
    ''' </summary>
    Private CTLay1 As Integer = 0
    Private CTLay2 As Integer = 0
    ''' <summary>
    ''' Layer number and id of the locked girder; LockFno = 0 means no girder is locked, which
    ''' KeyPress checks before acting.
    ''' </summary>
    Private LockFno As Integer
    Private LockFid As Integer
    ''' <summary>
    ''' Start point (index 0) and end point (index 1) of the locked girder, filled in LeftClick; the
    ''' temporary marker is drawn at index 0 first and at index 1 after the first height.
    ''' </summary>
    Private IntGZpt(1) As PointDouble

    ''' <summary>
    ''' Shows the dialog whose IsxdHeight flag decides whether entries are relative millimetres or
    ''' absolute metres; each height step reads that flag at the moment of entry.
    ''' </summary>
    Public Overrides Sub Init()
        InitLayer("临时图层")
        HeightTypeDlg.Show()
        SetInitState()
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' Text that is not a number is dropped without changing state, so the prompt stays on the
        ' same end.
        If Not IsNumeric(Value1) Then Exit Sub
        If CTGZFlag = False Then
            Dim Height1 As Double
            Dim Height2 As Integer = 0
            ' An absolute entry is in metres. The value GetfloorLDMBG returns for the current
            ' paper's layer is subtracted and the result stored in millimetres. Example: entering
            ' 3.0 with 2.9 returned gives CInt(3000 - 2900) = 100. Text that is not a number is
            ' ignored above.
            If HeightTypeDlg.IsxdHeight = False Then
                Height1 = PaperClass.GetfloorLDMBG(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper))
                Height2 = CInt(CDbl(Value1) * 1000 - Height1 * 1000)
            Else
                ' Relative mode takes the text as millimetres; CInt rounds, so 2999.6 becomes
                ' 3000.
                Height2 = CInt(Value1)
            End If
            CTLay1 = Height2
            CTGZFlag = True
            ' The first height is done: the marker moves from the start point to the end point,
            ' and CTGZFlag routes the next entry to the Else branch.
            DeleteTempDrawing()
            Call TempDrawing(IntGZpt(1))
        Else
            Dim Height1 As Double
            Dim Height2 As Integer = 0
            If HeightTypeDlg.IsxdHeight = False Then
                Height1 = PaperClass.GetfloorLDMBG(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper))
                Height2 = CInt(CDbl(Value1) * 1000 - Height1 * 1000)
            Else
                Height2 = CInt(Value1)
            End If
            CTLay2 = Height2
            DeleteTempDrawing()

            ' With both heights known, the girder's record is read back. Its status is rebuilt
            ' from the two heights and points plus the Param1 and Param2 values already stored for
            ' it, then written to each of the four layers.
            Dim Grec As New GraphyRec
            CadObj.GetRecByfid(LockFno, LockFid, Grec)
            Dim Param1 As String = ""
            Dim Param2 As String = ""
            Dim Param0 As String = Nothing
            LayParamClass.GetLayParam(CadObj, LockFno, LockFid, Param0, Param1, Param2)
            Grec.status = LayParamClass.ApendLayParam(CStr(CTLay1), IntGZpt(0), CStr(CTLay2), IntGZpt(1), Param1, Param2, 0)
            Dim GrphyStg As GraphicsBlock = CadObj.GetObjValue(LockFno, LockFid)
            Call EditGraphy(GrphyStg, LockFno, Grec.fid, Grec)
            GrphyStg = CadObj.GetObjValue(LockFno + 1, LockFid)
            Call EditGraphy(GrphyStg, LockFno + 1, Grec.fid, Grec)
            GrphyStg = CadObj.GetObjValue(LockFno + 2, LockFid)
            Call EditGraphy(GrphyStg, LockFno + 2, Grec.fid, Grec)
            ' On the LockFno + 2 layer an odd pen code is raised to the next even one: 5 becomes
            ' 6, and 6 stays 6.
            Dim pencode As Integer = GrphyStg.PenCode
            If GrphyStg.PenCode Mod 2 = 1 Then pencode = GrphyStg.PenCode + 1
            CadObj.SetGraphyColor(LockFno + 2, Grec.fid, pencode)

            ' The LockFno + 3 record keeps its own caption, read into crec, instead of the caption
            ' from the LockFno record.
            Dim crec As New GraphyRec
            GrphyStg = CadObj.GetObjValue(LockFno + 3, LockFid, crec)
            Grec.caption = crec.caption
            Call EditGraphy(GrphyStg, LockFno + 3, Grec.fid, Grec)
            ' Resetting unlocks the girder, so the next left click can pick another.
            SetInitState()
        End If
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub RightClick(X As Integer, Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Only one girder is handled at a time; clicks while heights are pending do nothing.
        If LeftMouse = True Then Exit Sub
        Call CadObj.GetSelectedObj()
        Dim selectfids() As Integer = Nothing
        Call FilterFid(CadObj.SelectFid, selectfids)
        ' When the filtered selection is empty, nothing is locked and the prompt stays on girder
        ' selection.
        If selectfids Is Nothing Then Exit Sub
        If selectfids.Length = 0 Then Exit Sub
        ' Only the first filtered id is used, and the lock is always on RealLCNO.
        LockFno = RealLCNO
        LockFid = selectfids(0)
        Dim GrphyStg As GraphicsBlock = CadObj.GetObjValue(LockFno, LockFid)
        If GrphyStg Is Nothing Then Exit Sub
        GrphyStg.GetBegEndPoint(IntGZpt(0), IntGZpt(1))
        LeftMouse = True
        Call TempDrawing(IntGZpt(0))
        If HeightTypeDlg.IsxdHeight = True Then
            ' The default shown matches the mode, 3000 mm for relative or 3.0 m for absolute, and
            ' Enter in KeyPress applies that same value.
            CadObj.SetTipInfo(TipType.Input, "请输入高度", "3000")
        Else
            CadObj.SetTipInfo(TipType.Input, "请输入高度", "3.0")
        End If
        CadObj.SetTool(ToolInfo.Select, Nothing, True)
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Fills IntGZpt from the block with id fid on RealLCNO. A polyline gives its first two
    ''' vertices. Any other block is cast to ArcBlock, its centre and radius are taken from its
    ''' bounding rectangle, and its end points come from the angles 360 - EndAng and 360 - StartAng.
    ''' A block of any other type throws InvalidCastException.
    ''' </summary>
    Private Function GetGZIntPt(ByVal fid As Integer) As Boolean
        Dim grphystg As GraphicsBlock = CadObj.GetObjValue(RealLCNO, fid)
        If grphystg Is Nothing Then Return False
        If TypeOf (grphystg) Is PolyLineBlock Then
            IntGZpt(0) = DirectCast(grphystg, PolyLineBlock).ps(0)
            IntGZpt(1) = DirectCast(grphystg, PolyLineBlock).ps(1)
        Else
            Dim cpt As PointDouble = ComponentMath.GetOriginPtByMbr(grphystg.DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(grphystg.DblMbr)
            Dim arc As ArcBlock = DirectCast(grphystg, ArcBlock)
            Call ComponentMath.GetArcTowPs(cpt, radius, 360 - arc.EndAng, 360 - arc.StartAng, IntGZpt)
        End If

    End Function

    ''' <summary>
    ''' Closes both dialogs and removes the marker before ClearState, so nothing temporary remains
    ''' after switching tools.
    ''' </summary>
    Public Overrides Sub Leave()
        HeightTypeDlg.Close()
        GirderAttribute.Close()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        If key = VK_RETURN Then
            ' Enter with no girder locked is ignored.
            If LockFno = 0 Then Exit Sub
            If CTGZFlag = False Then
                Dim Height1 As Double
                Dim Height2 As Integer = 0
                If HeightTypeDlg.IsxdHeight = False Then
                    Height1 = PaperClass.GetfloorLDMBG(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper))
                    ' Enter stands for the default 3.0 m: with 2.9 returned for the layer,
                    ' CInt(3000 - 2900) = 100, the same as typing 3.0 in TextEnter.
                    Height2 = CInt(3000 - Height1 * 1000)
                Else
                    Height2 = 3000
                End If
                CTLay1 = Height2
                CTGZFlag = True
                DeleteTempDrawing()
                Call TempDrawing(IntGZpt(1))
            Else
                Dim Height1 As Double
                Dim Height2 As Integer = 0
                If HeightTypeDlg.IsxdHeight = False Then
                    Height1 = PaperClass.GetfloorLDMBG(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper))
                    Height2 = CInt(3000 - Height1 * 1000)
                Else
                    Height2 = 3000
                End If
                CTLay2 = Height2
                DeleteTempDrawing()

                Dim Grec As New GraphyRec
                CadObj.GetRecByfid(LockFno, LockFid, Grec)
                Dim Param1 As String = ""
                Dim Param2 As String = ""
                Dim Param0 As String = Nothing
                LayParamClass.GetLayParam(CadObj, LockFno, LockFid, Param0, Param1, Param2)
                Grec.status = LayParamClass.ApendLayParam(CStr(CTLay1), IntGZpt(0), CStr(CTLay2), IntGZpt(1), Param1, Param2, 0)
                Dim GrphyStg As GraphicsBlock = CadObj.GetObjValue(LockFno, LockFid)
                Call EditGraphy(GrphyStg, LockFno, Grec.fid, Grec)
                GrphyStg = CadObj.GetObjValue(LockFno + 1, LockFid)
                Call EditGraphy(GrphyStg, LockFno + 1, Grec.fid, Grec)
                GrphyStg = CadObj.GetObjValue(LockFno + 2, LockFid)
                Call EditGraphy(GrphyStg, LockFno + 2, Grec.fid, Grec)
                Dim pencode As Integer = GrphyStg.PenCode
                If GrphyStg.PenCode Mod 2 = 1 Then pencode = GrphyStg.PenCode + 1
                CadObj.SetGraphyColor(LockFno + 2, Grec.fid, pencode)

                Dim crec As New GraphyRec
                GrphyStg = CadObj.GetObjValue(LockFno + 3, LockFid, crec)
                Grec.caption = crec.caption
                Call EditGraphy(GrphyStg, LockFno + 3, Grec.fid, Grec)
                SetInitState()
            End If
            CadObj.ResetTracePS()
            CadObj.Repaint(1)
        Else
            ' Any other key, including the 0 sent by RightClick, goes to the inherited ResetState.
            ResetState()
        End If
    End Sub

    ''' <summary>
    ''' Clears every height and lock field and limits selection to RealLCNO, RealLCNO1 and
    ''' RealLFCNO, so picks land on girder geometry before FilterFid narrows them.
    ''' </summary>
    Private Sub SetInitState()
        CTGZFlag = False
        LeftMouse = False
        CTLay1 = 0
        CTLay2 = 0
        LockFno = 0
        LockFid = 0
        CadObj.SetTipInfo(TipType.Str, "请选择梁", "")
        ReDim CNOArry(2)
        CNOArry(0) = RealLCNO
        CNOArry(1) = RealLCNO1
        CNOArry(2) = RealLFCNO
        CadObj.SetTool(ToolInfo.Select, CNOArry, True)
        CadObj.SetCursor(CursorType.Selected)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        CadObj.Repaint(1)
    End Sub

End Class


Public Class UnionGirderClass
    Inherits GirderClass
    ''' <summary>
    ''' Ids of the two picked girders on RealLCNO: Nothing until the first pick, then one element,
    ''' then two.
    ''' </summary>
    Private Selectfids() As Integer = Nothing

    Public Overrides Sub Init()
        SetInitState()
    End Sub

    ''' <summary>
    ''' Text input is not used by this tool.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
    End Sub

    Public Overrides Sub RightClick(X As Integer, Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' With nothing selected yet, the first filtered girder is stored. Since only one girder is
        ' picked at that point, the length check below leaves the method, so the first click just
        ' records the girder and changes the prompt.
        If CadObj.SelectFid Is Nothing = True OrElse CadObj.SelectFid.Length = 0 Then
            Call CadObj.GetSelectedObj()
            Dim pickedFids() As Integer = Nothing
            Call FilterFid(CadObj.SelectFid, pickedFids)
            If pickedFids Is Nothing OrElse pickedFids.Length = 0 Then Exit Sub
            ReDim Me.Selectfids(0)
            Me.Selectfids(0) = pickedFids(0)
            CadObj.SetTipInfo(TipType.Str, "请选择另一个梁", "")
        End If
        If Selectfids Is Nothing Then Exit Sub
        If Selectfids.Length = 1 Then
            Call CadObj.GetSelectedObj()
            Dim pickedFids() As Integer = Nothing
            Call FilterFid(CadObj.SelectFid, pickedFids)
            ' The second girder is read as index 1 of the refreshed filtered selection; with fewer
            ' than two filtered ids, the tool waits for another click.
            If pickedFids Is Nothing OrElse pickedFids.Length < 2 Then Exit Sub
            ReDim Preserve Me.Selectfids(1)
            Me.Selectfids(1) = pickedFids(1)
        End If
        UnionGirder(Me.Selectfids)
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Merges only when every check passes: same type, both polylines, meeting at a shared end, in
    ''' line, and pstystem = 1 on both. A type mismatch shows a message and resets; the other
    ''' failures leave without a message.
    ''' </summary>
    Private Sub UnionGirder(ByVal fids() As Integer)
        Dim grphystg As GraphicsBlock
        Dim grphystg2 As GraphicsBlock
        Dim Grec As New GraphyRec
        grphystg = CadObj.GetObjValue(RealLCNO, fids(0), Grec)
        Dim Grec2 = New GraphyRec
        grphystg2 = CadObj.GetObjValue(RealLCNO, fids(1), Grec2)

        If Grec.type <> Grec2.type Then
            MsgBox("梁类型不同")
            SetInitState()
            Exit Sub
        End If
        Dim OrgPt1 As PointDouble = New PointDouble
        Dim OrgPt2 As PointDouble = New PointDouble
        If TypeOf (grphystg) Is PolyLineBlock AndAlso TypeOf (grphystg2) Is PolyLineBlock Then
            Dim Line1pt1 As New PointDouble
            Dim Line1pt2 As New PointDouble
            Call grphystg.GetBegEndPoint(Line1pt1, Line1pt2)
            Dim Line2pt1 As New PointDouble
            Dim Line2pt2 As New PointDouble
            Call grphystg2.GetBegEndPoint(Line2pt1, Line2pt2)
            Dim Line1ang As Double = 0, Line2ang As Double = 0
            Dim IntersecPt As PointDouble = ComponentMath.GetTowLineIntersecPt(Line1pt1, Line1pt2, Line2pt1, Line2pt2)
            ' The intersection must coincide with an end point of each line, so the girders touch
            ' end to end rather than cross.
            If (ComponentMath.IsSamePoint(IntersecPt, Line1pt1) Or ComponentMath.IsSamePoint(IntersecPt, Line1pt2) = True) AndAlso _
                (ComponentMath.IsSamePoint(IntersecPt, Line2pt1) Or ComponentMath.IsSamePoint(IntersecPt, Line2pt2) = True) Then
                ' For each girder the end away from the joint becomes OrgPt, and the angle runs
                ' from that far end toward the joint.
                If ComponentMath.IsSamePoint(IntersecPt, Line1pt1) = True Then
                    Line1ang = ComponentMath.GetLineAngle(Line1pt2, IntersecPt)
                    OrgPt1 = Line1pt2
                Else
                    Line1ang = ComponentMath.GetLineAngle(Line1pt1, IntersecPt)
                    OrgPt1 = Line1pt1
                End If
                If ComponentMath.IsSamePoint(IntersecPt, Line2pt1) = True Then
                    Line2ang = ComponentMath.GetLineAngle(Line2pt2, IntersecPt)
                    OrgPt2 = Line2pt2
                Else
                    Line2ang = ComponentMath.GetLineAngle(Line2pt1, IntersecPt)
                    OrgPt2 = Line2pt1
                End If
                ' Collinear girders point toward the joint from opposite sides, so their angles
                ' differ by about 180. For example, 10 and 190.5 give |180.5 - 180| = 0.5, which
                ' passes the one-degree tolerance.
                If Math.Abs(Math.Abs(Line1ang - Line2ang) - 180) < 1 Or Math.Abs(Math.Abs(Line1ang - Line2ang) - 180) > 359 Then

                    Dim pstystem As Integer = 0
                    Dim side1 As String = Nothing
                    Dim side2 As String = Nothing
                    Dim bedgeh As String = Nothing
                    Dim eedgeh As String = Nothing
                    LayParamClass.GetPorperParam(CadObj, RealLCNO, fids(0), pstystem, side1, side2, bedgeh, eedgeh)
                    Dim pstystem2 As Integer = 0
                    Dim side12 As String = Nothing
                    Dim side22 As String = Nothing
                    Dim bedgeh2 As String = Nothing
                    Dim eedgeh2 As String = Nothing
                    LayParamClass.GetPorperParam(CadObj, RealLCNO, fids(1), pstystem2, side12, side22, bedgeh2, eedgeh2)
                    ' Both girders must report pstystem = 1 from GetPorperParam before anything is
                    ' changed.
                    If pstystem = 1 AndAlso pstystem2 = 1 Then

                        Call CadObj.NewStep()
                        ' Half the girder width for the type, rounded by CInt, is the offset for
                        ' the two side lines built between the far ends.
                        Dim width As Integer = CInt(GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(Grec.type)) / 2)
                        Dim Side1ps() As PointDouble = Nothing, Side2ps() As PointDouble = Nothing
                        GraphySizeClass.GetGirderPs(OrgPt1, OrgPt2, width, Side1ps, Side2ps)

                        ' The merged girder gets a fresh id and a status from ApendLayParam called
                        ' with no heights, so the original girders' status values are not carried
                        ' over.
                        Grec.fid = ProjFid.NextVal()
                        Grec.status = LayParamClass.ApendLayParam()
                        Dim pencode As Integer = DBOperationClass.GetLayPenCode(Grec.type)
                        Dim penCode2 As Integer = 0
                        ' Side1ps goes to RealLCNO with a second pen code of 0; Side2ps goes to
                        ' RealLCNO1 with the type's pen code for both.
                        AddLines(RealLCNO, Grec, CadObj, Side1ps, pencode, penCode2)
                        AddLines(RealLCNO1, Grec, CadObj, Side2ps, pencode, pencode)
                        AddLineFont(RealLFCNO, Grec, CadObj, OrgPt1, OrgPt2, width, pencode)

                        Grec.caption = DBOperationClass.GetdescriptByType(Grec.type)
                        ' The caption line on RealMSCNO is drawn with the width reduced by
                        ' FontSize.
                        AddLineFont(RealMSCNO, Grec, CadObj, OrgPt1, OrgPt2, width - GirderClass.FontSize, pencode)
                        ' The originals are removed from all four layers only after the new girder
                        ' has been added.
                        CadObj.DeleteObject(RealLCNO, fids(0))
                        CadObj.DeleteObject(RealLCNO1, fids(0))
                        CadObj.DeleteObject(RealLFCNO, fids(0))
                        CadObj.DeleteObject(RealMSCNO, fids(0))

                        CadObj.DeleteObject(RealLCNO, fids(1))
                        CadObj.DeleteObject(RealLCNO1, fids(1))
                        CadObj.DeleteObject(RealLFCNO, fids(1))
                        CadObj.DeleteObject(RealMSCNO, fids(1))
                        SetInitState()
                    End If
                End If
            End If
        End If

    End Sub

    Public Overrides Sub Leave()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    ''' <summary>
    ''' Clears both picks and allows selection on all four girder layers, including RealMSCNO.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(TipType.Str, "请选择要连通梁", "")
        Selectfids = Nothing
        ReDim CNOArry(3)
        CNOArry(0) = RealLCNO
        CNOArry(1) = RealLCNO1
        CNOArry(2) = RealLFCNO
        CNOArry(3) = RealMSCNO
        CadObj.SetTool(ToolInfo.Select, CNOArry, True)
        CadObj.SetCursor(CursorType.Selected)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        CadObj.Repaint(1)
    End Sub

End Class
