' Implements an interactive wall-drawing tool on top of WallClass. Each left click or text entry
' appends the current wall type and the latest CAD trace point to the parallel arrays Curtypes and
' TracePs. Mouse moves rebuild a closed outline preview, and a right click turns the collected
' polyline into separate walls. GetLinePtByMLR serves both preview and commit: it shifts the
' clicked centre points by the alignment chosen in AssistanForm.ComboParam and returns one
' start/end pair per segment. MouseMove flattens those pairs with TranListToPs and passes them to
' SetPs, which fills SrcPs for DrawSrc. SetInitState clears all collected state and runs after
' each commit.
Imports CadLib
Imports Func
Public Class DrawWallClass
    Inherits WallClass

    '所画墙体的类型集合
    Dim Curtypes() As Integer = Nothing
    ''' <summary>
    ''' Clicked centre-line points. This array is kept the same length as Curtypes, so index k pairs
    ''' a point with the type that was active when it was recorded.
    ''' </summary>
    Dim TracePs() As PointDouble = Nothing
    ''' <summary>
    ''' Closed preview outline built by SetPs. For n polyline points it holds 2n+1 entries: one side
    ''' at 0..n-1, the other side from 2n-1 down to n, and a copy of entry 0 at 2n.
    ''' </summary>
    Dim SrcPs() As PointDouble = Nothing
    Dim Widths() As Double = Nothing
    ''' <summary>
    ''' Pen for the preview outline; Init replaces it from the class combo text.
    ''' </summary>
    Dim srcPen As Drawing.Pen = Drawing.Pens.White


    Sub New()

    End Sub
    Public Overrides Sub Init()
        ' Without a current component row there is nothing to draw, so KeyPress(0) resets the tool
        ' before leaving.
        If IsCurRow() = False Then
            MsgBox("请先增墙构件")
            KeyPress(0)
            Exit Sub
        End If
        Call InitLayer("墙,栏板(杆)")

        AssistanForm.Show()
        AssistanForm.Refresh()

        ' Makes the four wall layer numbers visible before drawing starts.
        ReDim CNOArry(3)
        CNOArry(0) = RealQCNO
        CNOArry(1) = RealQCNO1
        CNOArry(2) = RealQCNO2
        CNOArry(3) = RealQFCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)

        srcPen = GetSrcPenColor(g_ProperParam.ComboClass.Text)
        Call SetInitState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' Does the same append as LeftClick, but only once the trace holds more than one point.
        ' Both arrays grow together, which keeps their indices aligned.
        If CadObj.TraceReal.Length > 1 Then
            If Curtypes Is Nothing Then
                ReDim Curtypes(0)
                ReDim TracePs(0)
            Else
                ReDim Preserve TracePs(TracePs.Length)
                ReDim Preserve Curtypes(Curtypes.Length)
            End If
            Curtypes(Curtypes.Length - 1) = GetCurType()
            TracePs(TracePs.Length - 1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
        End If
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Fewer than two trace points means no segment exists, so the right click only resets.
        If CadObj.TraceReal.Length < 2 Then
            Me.KeyPress(0)
            Exit Sub
        End If

        Dim rePs As ArrayList = Nothing
        ' rePs stays Nothing when TracePs has fewer than two points, which also ends in a reset.
        Call Me.GetLinePtByMLR(Curtypes, TracePs, rePs)
        If rePs Is Nothing Then
            Me.KeyPress(0)
            Exit Sub
        End If

        CadObj.NewStep()

        Dim Ps1, Ps2 As PointDouble
        Ps1 = New PointDouble
        Ps2 = New PointDouble
        For I As Integer = 0 To rePs.Count - 1 Step 2
            Ps1 = rePs(I)
            Ps2 = rePs(I + 1)

            ' Zero-length pairs are skipped rather than drawn.
            If ComponentMath.IsSamePoint(Ps1, Ps2) Then Continue For

            Call DrawNewWall(Ps1, Ps2, Curtypes((I / 2) + 1))
        Next

        CadObj.Repaint(1)

        ' Clears the collected points so the next clicks start a new polyline.
        SetInitState()

    End Sub
    ''' <summary>
    ''' Converts centre points ps into aligned segment endpoints in rePs. The list holds the first
    ''' start point, then two points per interior vertex (end of the incoming segment, start of the
    ''' outgoing one), then the last end point, for 2*(ps.Length-1) entries. types needs at least
    ''' ps.Length-1 entries, because segment k reads types(k). With fewer than two points, rePs is
    ''' left unchanged.
    ''' </summary>
    Public Sub GetLinePtByMLR(ByVal types() As Integer, ByVal ps() As PointDouble, ByRef rePs As ArrayList)
        If ps Is Nothing Then Exit Sub
        If ps.Length = 0 Or ps.Length = 1 Then Exit Sub

        rePs = New ArrayList

        ' An empty selection falls through to Case Else, which writes "0" and so offsets by the
        ' full half thickness on the +90 side.
        If AssistanForm.ComboParam.Text = "" Then AssistanForm.Show()
        Select Case AssistanForm.ComboParam.Text
            ' Centre alignment: the pairs are just the raw consecutive points.
            Case "居中"
                For I As Integer = 0 To ps.Length - 2
                    rePs.Add(ps(I))
                    rePs.Add(ps(I + 1))
                Next
            Case "靠右"
                ' The offset is half the wall thickness. CInt rounds halves to even, so a
                ' thickness of 245 gives 122, not 123.
                Dim Pw1 As Integer = CInt(DBOperationClass.GetWallPlyByType(types(0)) / 2)
                Dim Pw2 As Integer = 0
                Dim Angle1 As Double = ComponentMath.GetLineAngle(ps(0), ps(1)) + 90
                rePs.Add(ComponentMath.GetExtendPt(ps(0), Angle1, Pw1))

                Dim Cpt As PointDouble
                For I As Integer = 1 To ps.Length - 2
                    Pw1 = CInt(DBOperationClass.GetWallPlyByType(types(I - 1)) / 2)
                    Pw2 = CInt(DBOperationClass.GetWallPlyByType(types(I)) / 2)
                    Cpt = New PointDouble
                    ' Finds the corner where the two shifted neighbouring segments meet. The same
                    ' Cpt is added twice, so one segment ends there and the next starts there.
                    Call ComponentMath.GetLineLineIntOutPt(ps(I - 1), Pw1, ps(I + 1), Pw2, ps(I), Cpt)
                    ' If no intersection comes back, the vertex is shifted perpendicular to the
                    ' incoming segment by each side's offset, leaving two separate points.
                    If ComponentMath.IsPtDblNothing(Cpt) = True Then
                        Angle1 = ComponentMath.GetLineAngle(ps((I - 1)), ps(I)) + 90
                        rePs.Add(ComponentMath.GetExtendPt(ps(I), Angle1, Pw1))
                        rePs.Add(ComponentMath.GetExtendPt(ps(I), Angle1, Pw2))
                    Else
                        rePs.Add(Cpt)
                        rePs.Add(Cpt)
                    End If
                Next

                ' The last end point uses the thickness of the last segment's type,
                ' types(ps.Length - 2).
                Pw2 = CInt(DBOperationClass.GetWallPlyByType(types(ps.Length - 2)) / 2)
                Angle1 = ComponentMath.GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) + 90
                rePs.Add(ComponentMath.GetExtendPt(ps(ps.Length - 1), Angle1, Pw2))
            Case "靠左"
                Dim Pw1 As Integer = CInt(DBOperationClass.GetWallPlyByType(types(0)) / 2)
                Dim Pw2 As Integer = 0
                ' Left alignment mirrors 靠右, using -90 and swapping the two neighbour arguments in
                ' the corner call.
                Dim Angle1 As Double = ComponentMath.GetLineAngle(ps(0), ps(1)) - 90
                rePs.Add(ComponentMath.GetExtendPt(ps(0), Angle1, Pw1))

                Dim Cpt As PointDouble
                For I As Integer = 1 To ps.Length - 2
                    Pw1 = CInt(DBOperationClass.GetWallPlyByType(types(I - 1)) / 2)
                    Pw2 = CInt(DBOperationClass.GetWallPlyByType(types(I)) / 2)
                    Cpt = New PointDouble
                    Call ComponentMath.GetLineLineIntOutPt(ps(I + 1), Pw2, ps(I - 1), Pw1, ps(I), Cpt)
                    If ComponentMath.IsPtDblNothing(Cpt) = True Then
                        Angle1 = ComponentMath.GetLineAngle(ps((I - 1)), ps(I)) - 90
                        rePs.Add(ComponentMath.GetExtendPt(ps(I), Angle1, Pw1))
                        rePs.Add(ComponentMath.GetExtendPt(ps(I), Angle1, Pw2))
                    Else
                        rePs.Add(Cpt)
                        rePs.Add(Cpt)
                    End If
                Next

                Pw2 = CInt(DBOperationClass.GetWallPlyByType(types(ps.Length - 2)) / 2)
                Angle1 = ComponentMath.GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) - 90
                rePs.Add(ComponentMath.GetExtendPt(ps(ps.Length - 1), Angle1, Pw2))
            Case Else
                ' A non-numeric entry is replaced by 0. The entry is then subtracted from each
                ' half thickness: thickness 240 with entry 20 gives CInt(120) - 20 = 100.
                If IsNumeric(AssistanForm.ComboParam.Text) = False Then AssistanForm.ComboParam.Text = "0"
                Dim Pw1 As Integer = CInt(DBOperationClass.GetWallPlyByType(types(0)) / 2) - CInt(AssistanForm.ComboParam.Text)
                Dim Pw2 As Integer = 0
                Dim Angle1 As Double = ComponentMath.GetLineAngle(ps(0), ps(1)) + 90
                rePs.Add(ComponentMath.GetExtendPt(ps(0), Angle1, Pw1))

                Dim ptF1, ptF2, srcPt1, srcPt2, Cpt As PointDouble
                ptF1 = New PointDouble
                ptF2 = New PointDouble
                srcPt1 = New PointDouble
                srcPt2 = New PointDouble

                For I As Integer = 1 To ps.Length - 2

                    ptF1 = ps(I - 1)
                    ptF2 = ps(I)
                    srcPt1 = ps(I)
                    srcPt2 = ps(I + 1)


                    Pw1 = CInt(DBOperationClass.GetWallPlyByType(types(I - 1)) / 2) - CInt(AssistanForm.ComboParam.Text)
                    Pw2 = CInt(DBOperationClass.GetWallPlyByType(types(I)) / 2) - CInt(AssistanForm.ComboParam.Text)

                    ' Both adjacent segments are shifted by their own offsets and intersected as
                    ' full lines with GetTowLineIntersecPt.
                    Angle1 = ComponentMath.GetLineAngle(ptF1, ptF2) + 90
                    ptF1 = ComponentMath.GetExtendPt(ptF1, Angle1, Pw1)
                    ptF2 = ComponentMath.GetExtendPt(ptF2, Angle1, Pw1)


                    Angle1 = ComponentMath.GetLineAngle(srcPt1, srcPt2) + 90
                    srcPt1 = ComponentMath.GetExtendPt(srcPt1, Angle1, Pw2)
                    srcPt2 = ComponentMath.GetExtendPt(srcPt2, Angle1, Pw2)

                    Cpt = New PointDouble
                    Cpt = ComponentMath.GetTowLineIntersecPt(ptF1, ptF2, srcPt1, srcPt2)
                    If ComponentMath.IsPtDblNothing(Cpt) = True Then
                        Angle1 = ComponentMath.GetLineAngle(ps((I - 1)), ps(I)) + 90
                        rePs.Add(ComponentMath.GetExtendPt(ps(I), Angle1, Pw1))
                        rePs.Add(ComponentMath.GetExtendPt(ps(I), Angle1, Pw2))
                    Else
                        rePs.Add(Cpt)
                        rePs.Add(Cpt)
                    End If

                Next

                Pw2 = CInt(DBOperationClass.GetWallPlyByType(types(ps.Length - 2)) / 2) - CInt(AssistanForm.ComboParam.Text)
                Angle1 = ComponentMath.GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) + 90
                rePs.Add(ComponentMath.GetExtendPt(ps(ps.Length - 1), Angle1, Pw2))

        End Select

    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Tip state 2: at least one point has been placed.
        Call SettipMsg("绘制墙体", 2, CType(3, TipType), CType(3, ToolInfo), CType(1, CursorType), Nothing)

        ' Grows both arrays by one in lockstep; the new slot takes the current type and the latest
        ' trace point.
        If Curtypes Is Nothing Then
            ReDim Curtypes(0)
            ReDim TracePs(0)
        Else
            ReDim Preserve TracePs(TracePs.Length)
            ReDim Preserve Curtypes(Curtypes.Length)
        End If
        Curtypes(Curtypes.Length - 1) = GetCurType()

        TracePs(TracePs.Length - 1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)

    End Sub
    Public Overrides Sub Leave()
        AssistanForm.Close()

        Call ClearState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Space (32) is ignored. Every other key resets, including the 0 passed internally by Init
        ' and RightClick.
        If key <> 32 Then
            Call ResetState()
        End If
    End Sub
    Private Sub SetInitState()
        Call SettipMsg("绘制墙体", 1, CType(4, TipType), CType(3, ToolInfo), CType(1, CursorType), Nothing)
        ' Clears the CAD trace together with TracePs, so TraceReal starts over in step.
        CadObj.ResetTracePS()

        Curtypes = Nothing
        TracePs = Nothing
        SrcPs = Nothing
    End Sub
    ''' <summary>
    ''' Flattens the pair list into a polyline: entry 0, then the second point of every pair. Pairs
    ''' [a0,b0,a1,b1] become [a0,b0,b1]. This relies on an even count, which GetLinePtByMLR always
    ''' produces.
    ''' </summary>
    Private Sub TranListToPs(ByVal rePs As ArrayList, ByRef ps() As PointDouble)
        ps = Nothing
        If rePs Is Nothing Then Exit Sub
        If rePs.Count = 0 Then Exit Sub

        ReDim ps(0)
        ps(0) = rePs(0)

        For I As Integer = 0 To rePs.Count - 1 Step 2
            ReDim Preserve ps(ps.Length)
            ps(ps.Length - 1) = rePs(I + 1)
        Next

    End Sub
    Public Overrides Sub MouseMove(ByVal p As Drawing.Point)
        ' No preview is drawn until the first click has recorded a point.
        If TracePs Is Nothing Then Exit Sub

        ' Copies the clicked points and appends the live cursor trace point as a final vertex.
        ' Curtypes then has exactly one entry per segment, as GetLinePtByMLR requires.
        Dim MovePs(TracePs.Length) As PointDouble
        For I As Integer = 0 To TracePs.Length - 1
            MovePs(I) = TracePs(I)
        Next
        MovePs(MovePs.Length - 1) = CadObj.TraceReal((CadObj.TraceReal.Length - 1))

        Dim ListReturn As ArrayList = Nothing
        Call GetLinePtByMLR(Curtypes, MovePs, ListReturn)

        Dim ReturnPS() As PointDouble = Nothing
        Call TranListToPs(ListReturn, ReturnPS)

        Dim RetSetPs As Boolean = SetPs(ReturnPS)

        ' SetPs never assigns True to its result, so control reaches DrawSrc whenever SrcPs
        ' exists.
        If RetSetPs = True Then Exit Sub

        ' SetPs leaves SrcPs untouched for fewer than two points, so the previous outline is drawn
        ' again.
        If SrcPs Is Nothing Then Exit Sub

        Call DrawSrc(SrcPs, srcPen)

    End Sub

    ''' <summary>
    ''' Builds the closed outline SrcPs around Ps, using half the current type's thickness for every
    ''' segment. With n = Ps.Length, vertex k's two offset points go to SrcPs(k) and SrcPs(2n-1-k).
    ''' </summary>
    Private Function SetPs(ByVal Ps() As PointDouble) As Boolean

        If Ps Is Nothing Then Return False
        If Ps.Length < 2 Then Return False

        ReDim SrcPs(Ps.Length * 2)

        Dim Ret As Boolean
        Dim Pw As Integer = 0
        Dim SrcLine(1) As PointDouble

        ' Single segment: n = 2 gives 5 entries, ordered start+, end+, end-, start-, then start+
        ' again to close the outline.
        If Ps.Length = 2 Then

            Pw = DBOperationClass.GetWallPlyByType(GetCurType())
            Pw = CInt(Pw / 2)

            SrcLine(0) = Ps(0)
            SrcLine(1) = Ps(1)

            ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), Pw)
            SrcPs(0) = SrcLine(0)
            SrcPs(1) = SrcLine(1)

            SrcLine(0) = Ps(0)
            SrcLine(1) = Ps(1)
            ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), -Pw)
            SrcPs(SrcPs.Length - 2) = SrcLine(0)
            SrcPs(SrcPs.Length - 3) = SrcLine(1)

            SrcPs(SrcPs.Length - 1) = SrcPs(0)

        Else
            Pw = DBOperationClass.GetWallPlyByType(GetCurType())
            Pw = CInt(Pw / 2)

            SrcLine(0) = Ps(0)
            SrcLine(1) = Ps(1)
            ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), Pw)
            SrcPs(0) = SrcLine(0)

            SrcLine(0) = Ps(0)
            SrcLine(1) = Ps(1)
            ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), -Pw)
            SrcPs(SrcPs.Length - 2) = SrcLine(0)
            SrcPs(SrcPs.Length - 1) = SrcPs(0)

            ' Handles interior vertex I+1. The offset is taken on the reversed segment, so the +Pw
            ' point may land on either side. Comparing the angle from SrcPs(I) to the candidate
            ' with the segment's angle (tolerance 0.1) decides whether it goes to the SrcPs(I)
            ' side or the opposite slot.
            For I As Integer = 0 To Ps.Length - 3

                ' A repeated point gives no outgoing direction, so only the incoming segment is
                ' offset.
                If ComponentMath.IsSamePoint(Ps(I + 1), Ps(I + 2)) = True Then

                    SrcLine(0) = Ps(I + 1)
                    SrcLine(1) = Ps(I)
                    ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), Pw)
                    If Math.Abs(ComponentMath.GetLineAngle(SrcPs(I), SrcLine(0)) - ComponentMath.GetLineAngle(Ps(I), Ps(I + 1))) < 0.1 Then
                        SrcPs(I + 1) = SrcLine(0)

                        SrcLine(0) = Ps(I + 1)
                        SrcLine(1) = Ps(I)
                        ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), -Pw)
                        SrcPs(SrcPs.Length - I - 3) = SrcLine(0)
                    Else
                        SrcPs(SrcPs.Length - I - 3) = SrcLine(0)

                        SrcLine(0) = Ps(I + 1)
                        SrcLine(1) = Ps(I)
                        ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), -Pw)
                        SrcPs(I + 1) = SrcLine(0)
                    End If


                Else

                    ' When segment I→I+1 and the line from I+2 back to I+1 share an angle, no
                    ' corner is computed and the incoming segment's offsets are used.
                    If Math.Abs(ComponentMath.GetLineAngle(Ps(I), Ps(I + 1)) - ComponentMath.GetLineAngle(Ps(I + 2), Ps(I + 1))) < 0.1 Then

                        SrcLine(0) = Ps(I + 1)
                        SrcLine(1) = Ps(I)
                        ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), Pw)

                        If Math.Abs(ComponentMath.GetLineAngle(SrcPs(I), SrcLine(0)) - ComponentMath.GetLineAngle(Ps(I), Ps(I + 1))) < 0.1 Then
                            SrcPs(I + 1) = SrcLine(0)

                            SrcLine(0) = Ps(I + 1)
                            SrcLine(1) = Ps(I)
                            ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), -Pw)
                            SrcPs(SrcPs.Length - I - 3) = SrcLine(0)
                        Else
                            SrcPs(SrcPs.Length - I - 3) = SrcLine(0)

                            SrcLine(0) = Ps(I + 1)
                            SrcLine(1) = Ps(I)
                            ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), -Pw)
                            SrcPs(I + 1) = SrcLine(0)
                        End If


                    Else

                        ' Otherwise SrcLineAdjust returns both corner points, and the same side
                        ' test assigns them.
                        SrcLineAdjust(Ps(I), Ps(I + 2), Ps(I + 1), Pw, SrcLine)
                        If Math.Abs(ComponentMath.GetLineAngle(SrcPs(I), SrcLine(0)) - ComponentMath.GetLineAngle(Ps(I), Ps(I + 1))) < 0.1 Then
                            SrcPs(I + 1) = SrcLine(0)
                            SrcPs(SrcPs.Length - I - 3) = SrcLine(1)
                        Else
                            SrcPs(I + 1) = SrcLine(1)
                            SrcPs(SrcPs.Length - I - 3) = SrcLine(0)
                        End If

                    End If
                End If

            Next

            SrcLine(0) = Ps(Ps.Length - 1)
            SrcLine(1) = Ps(Ps.Length - 2)

            ' A repeated last point copies neighbouring entries inward, so the outline closes on
            ' the previous vertex's offsets.
            If ComponentMath.IsSamePoint(SrcLine(0), SrcLine(1)) Then
                ' (SrcPs.Length - 1) / 2 equals n, so these slots are n-1 and n, the last vertex
                ' on each side; for example, n = 4 gives slots 3 and 4.
                SrcPs((SrcPs.Length - 1) / 2 - 1) = SrcPs((SrcPs.Length - 1) / 2 - 2)
                SrcPs((SrcPs.Length - 1) / 2) = SrcPs((SrcPs.Length - 1) / 2 + 1)
                Ret = False
            Else

                ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), Pw)
                SrcPs((SrcPs.Length - 1) / 2 - 1) = SrcLine(0)

                If Math.Abs(ComponentMath.GetLineAngle(SrcPs((SrcPs.Length - 1) / 2 - 2), SrcLine(0)) - ComponentMath.GetLineAngle(Ps(Ps.Length - 2), Ps(Ps.Length - 1))) < 0.1 Then
                    SrcPs((SrcPs.Length - 1) / 2 - 1) = SrcLine(0)

                    SrcLine(0) = Ps(Ps.Length - 1)
                    SrcLine(1) = Ps(Ps.Length - 2)
                    ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), -Pw)

                    SrcPs((SrcPs.Length - 1) / 2) = SrcLine(0)
                Else
                    SrcLine(0) = Ps(Ps.Length - 1)
                    SrcLine(1) = Ps(Ps.Length - 2)
                    ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), -Pw)
                    SrcPs((SrcPs.Length - 1) / 2 - 1) = SrcLine(0)

                    SrcLine(0) = Ps(Ps.Length - 1)
                    SrcLine(1) = Ps(Ps.Length - 2)
                    ComponentMath.MoveByCross(SrcLine(0), SrcLine(1), Pw)
                    SrcPs((SrcPs.Length - 1) / 2) = SrcLine(0)

                End If


            End If

        End If

        Return Ret

    End Function
    ''' <summary>
    ''' Returns in Ps the two offset corners at Cpt between pt1→Cpt and Cpt→pt2. If the two
    ''' directions differ by under 0.01, the ends of the shifted pt1→Cpt segment are used. Otherwise
    ''' GetLineLineIntOutPt is called with the neighbours in both orders, as in 靠右 and 靠左, giving
    ''' one corner per side.
    ''' </summary>
    Private Sub SrcLineAdjust(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Cpt As PointDouble, ByVal width As Integer, ByRef Ps() As PointDouble)

        Dim Lnps2(1), Lnps1(1) As PointDouble

        Lnps1(0) = pt1
        Lnps1(1) = Cpt
        MathClass.MoveByCross(Lnps1(0), Lnps1(1), width)


        Lnps2(0) = pt1
        Lnps2(1) = Cpt
        MathClass.MoveByCross(Lnps2(0), Lnps2(1), -width)

        ReDim Ps(1)

        If Math.Abs(ComponentMath.GetLineAngle(pt1, Cpt) - ComponentMath.GetLineAngle(Cpt, pt2)) < 0.01 Then
            Ps(0) = Lnps1(1)
            Ps(1) = Lnps2(1)
        Else
            ComponentMath.GetLineLineIntOutPt(pt1, width, pt2, width, Cpt, Ps(0))
            ComponentMath.GetLineLineIntOutPt(pt2, width, pt1, width, Cpt, Ps(1))
        End If

    End Sub
End Class
