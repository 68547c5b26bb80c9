' Joins two selected linear components that meet end to end into one new component. The selectable
' kinds are the girder, JCL, HJD, QFG and YX layer groups listed in SetInitState. SetInitState
' builds the selection filter and starts area selection. LeftClick gathers two fids into
' Selectfids over one or more clicks. It then picks the handler by the layer class of the first
' selected layer: UnionGirder rebuilds four layers and UnionGirder1 rebuilds three. Both handlers
' check, in order, equal type, polylines, a shared end point, opposite directions within 1 degree,
' and a property flag of 1 on both pieces. On success they draw the new piece, delete the
' originals and call SetInitState again.
Imports Func

Public Class LineCPTUnionClass
    Inherits BaseComponet

    ''' <summary>
    ''' Fids of the picked pair. It is Nothing before the first pick, has one entry after it and two
    ''' once the pair is complete. The constructor and SetInitState both reset it to Nothing.
    ''' </summary>
    Private Selectfids As Integer()

    Public Sub New()
        Selectfids = Nothing
    End Sub

    Public Overrides Sub Init()
        SetInitState()
    End Sub
   
    ''' <summary>
    ''' Builds the area-selection layer filter from two papers of the current layer, mapping each
    ''' layer number through GetRealCNO. Girder layers come from the Liang paper and every other
    ''' group from the kuang paper. The array has 28 slots, but indexes 4 to 7 and 12 to 15 are not
    ''' assigned and stay 0. It also clears Selectfids and the canvas selection, so callers use it
    ''' to start a fresh pair after a union or a rejected pair.
    ''' </summary>
    Private Sub SetInitState()
        Dim layfno As Integer = Func.PaperClass.Getlayerfrom(CadObj.CurPaper)

        Dim paperID As Integer
        paperID = Func.PaperClass.GetPaperId(Func.PaperClass.enum_propaper.Liang, layfno)
      
        Dim arry As Integer() = Nothing

        ReDim arry(27)
        arry(0) = GetRealCNO(paperID, GirderClass.LCNO)
        arry(1) = GetRealCNO(paperID, GirderClass.LCNO1)
        arry(2) = GetRealCNO(paperID, GirderClass.LFCNO)
        arry(3) = GetRealCNO(paperID, GirderClass.MSCNO)


        ' paperID is reused here, so every entry from index 8 on is read from the kuang paper.
        paperID = Func.PaperClass.GetPaperId(Func.PaperClass.enum_propaper.kuang, layfno)
       
        arry(8) = GetRealCNO(paperID, DrawJCLClass.JCLCNO)
        arry(9) = GetRealCNO(paperID, DrawJCLClass.JCLCNO1)
        arry(10) = GetRealCNO(paperID, DrawJCLClass.JCLFCNO)
        arry(11) = GetRealCNO(paperID, DrawJCLClass.JCLMSCNO)

        arry(16) = GetRealCNO(paperID, LBQHJDClass.HJDCNO)
        arry(17) = GetRealCNO(paperID, LBQHJDClass.HJDCNO1)
        arry(18) = GetRealCNO(paperID, LBQHJDClass.HJDFCNO)

        arry(19) = GetRealCNO(paperID, QFGGirderClass.QFGLCNO)
        arry(20) = GetRealCNO(paperID, QFGGirderClass.QFGLCNO1)
        arry(21) = GetRealCNO(paperID, QFGGirderClass.QFGLFCNO)

        arry(22) = GetRealCNO(paperID, dbhjdClass.HJDCNO)
        arry(23) = GetRealCNO(paperID, dbhjdClass.HJDCNO1)
        arry(24) = GetRealCNO(paperID, dbhjdClass.HJDFCNO)
        arry(25) = GetRealCNO(paperID, YXClass.YXCNO)
        arry(26) = GetRealCNO(paperID, YXClass.YXCNO1)
        arry(27) = GetRealCNO(paperID, YXClass.YXFCNO)


        CadObj.SetTipInfo(1, "请选择要连通构件", "")
        Selectfids = Nothing
        CadObj.SetTool(CadLib.ToolInfo.SELAreaObj, arry, True)
        CadObj.SetCursor(CadLib.CursorType.Slect)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub
    ''' <summary>
    ''' A right click ends the command state through KeyPress, which calls ResetState.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' First pick. Only when the canvas holds no selected fids is the selection read and
        ' filtered, and the first filtered fid becomes Selectfids(0). If filtering leaves nothing,
        ' the click is ignored.
        If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length = 0 Then
            CadObj.GetSelectedObj()
            Dim selectedfids1 As Integer() = Nothing
            FilterFid(CadObj.SelectFid, selectedfids1)
            If selectedfids1 Is Nothing Then
                Return
            End If
            ReDim Selectfids(0)
            Selectfids(0) = selectedfids1(0)
            CadObj.SetTipInfo(1, "请选择另一个同类构件", "")
        End If
        ' Control falls from the first pick into this block in the same click, so a selection that
        ' already holds two matching fids completes the pair at once. The second fid is taken from
        ' index 1 of the filtered selection, so that selection must hold both components. Fewer
        ' than two returns and keeps the single entry for the next click.
        If Not Selectfids Is Nothing Then

            If Selectfids.Length = 1 Then
                CadObj.GetSelectedObj()
                Dim selectedfids1 As Integer() = Nothing
                FilterFid(CadObj.SelectFid, selectedfids1)
                If selectedfids1 Is Nothing OrElse selectedfids1.Length < 2 Then
                    Return
                End If
                ReDim Preserve Selectfids(1)

                Selectfids(1) = selectedfids1(1)
            End If
        Else
            Return
        End If
        ' The union uses the layer group of the first selected layer. GetFNO and GetCPTClassByFno
        ' give the base layer number of its class, and Swalefno combines the selected layer with
        ' it to give the fno that the union methods offset from.
        Dim fno As Integer = CadObj.SelectFno(0)
        Dim curfno As Integer
        curfno = LayerObjectClass.GetFNO(fno)
        Dim qtype As BaseComponet = Nothing
        curfno = GetCPTClassByFno(curfno, qtype)
        fno = LayerObjectClass.Swalefno(fno, curfno)

        ' Only the girder and JCL classes use the four-layer path, with captions on fno+3; all
        ' other classes go through the three-layer UnionGirder1.
        If curfno = GirderClass.LCNO Or curfno = DrawJCLClass.JCLCNO Then
            UnionGirder(fno, Selectfids)
        Else
            UnionGirder1(fno, Selectfids)
        End If
        CadObj.Repaint(1)

    End Sub


    ''' <summary>
    ''' Merges the pair on layers fno to fno+3. The outer end of each piece, the end that is not the
    ''' shared point, becomes an end of the new center line. For example, if g1 runs from ps1 to ps2
    ''' and ps2 is the shared point, start_pt is ps1; end_pt comes from g2 the same way.
    ''' </summary>
    Private Sub UnionGirder(ByVal fno As Integer, ByVal selectfids As Integer())
        Dim srec1 As New CadLib.GraphyRec
        Dim g1 As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, selectfids(0), srec1)
        Dim srec2 As New CadLib.GraphyRec
        Dim g2 As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, selectfids(1), srec2)
        ' The types must match because the new piece takes its type, width and colour from srec1
        ' alone.
        If srec1.type <> srec2.type Then
            MsgBox("合并的线性类型不同", MsgBoxStyle.Information, "工程计量")
            SetInitState()
            Return
        End If
        Dim start_pt As New CadLib.PointDouble
        Dim end_pt As New CadLib.PointDouble
        If TypeOf g1 Is CadLib.PolyLineBlock AndAlso TypeOf g2 Is CadLib.PolyLineBlock Then

            Dim ps1 As CadLib.PointDouble = New CadLib.PointDouble
            Dim ps2 As CadLib.PointDouble = New CadLib.PointDouble
            Dim pt As CadLib.PointDouble = New CadLib.PointDouble
            g1.GetBegEndPoint(ps1, ps2)
            Dim pe1 As CadLib.PointDouble = New CadLib.PointDouble
            Dim pe2 As CadLib.PointDouble = New CadLib.PointDouble
            g2.GetBegEndPoint(pe1, pe2)
            Dim angle1 As Double = 0
            Dim angle2 As Double = 0
            ' pt is where the two lines cross. The pieces join only if pt coincides with one end
            ' of g1 and one end of g2; otherwise a message is shown and the tool resets.
            pt = Func.ComponentMath.GetTowLineIntersecPt(ps1, ps2, pe1, pe2)

            If (Func.ComponentMath.IsSamePoint(pt, ps1) Or Func.ComponentMath.IsSamePoint(pt, ps2)) AndAlso (Func.ComponentMath.IsSamePoint(pt, pe1) Or Func.ComponentMath.IsSamePoint(pt, pe2)) Then
                ' Each angle is taken from the outer end toward the shared point, so two pieces
                ' continuing in a straight line have directions 180 degrees apart.
                If Func.ComponentMath.IsSamePoint(pt, ps1) Then
                    angle1 = Func.ComponentMath.GetLineAngle(ps2, pt)
                    start_pt = ps2
                Else
                    angle1 = Func.ComponentMath.GetLineAngle(ps1, pt)
                    start_pt = ps1
                End If



                If Func.ComponentMath.IsSamePoint(pt, pe1) Then
                    angle2 = Func.ComponentMath.GetLineAngle(pe2, pt)
                    end_pt = pe2
                Else
                    angle2 = Func.ComponentMath.GetLineAngle(pe1, pt)
                    end_pt = pe1
                End If

            Else
                MsgBox("没有相同点")
                SetInitState()
                Return
            End If
            ' Collinear test: the directions must differ by 180 degrees within 1 degree. angle1 0
            ' with angle2 180 gives |180 - 180| = 0, which passes, and 0 with 179.5 gives 0.5,
            ' which also passes. Two pieces folding back on the same side, 0 and 0, give 180 and
            ' nothing is changed.
            If (Math.Abs(Math.Abs(angle1 - angle2) - 180) < 1) Or Math.Abs(Math.Abs(angle1 - angle2) - 180) > 359 Then
                Dim soleft As Integer = 0
                Dim LayerType As String = Nothing
                Dim l_jcl_type As String = Nothing
                Dim l_jcl_layer As String = Nothing
                Dim jcllab_info As String = Nothing
                ' GetPorperParam fills soleft for each piece, and both must be 1 for the union to
                ' go ahead.
                Func.LayParamClass.GetPorperParam(CadObj, fno, selectfids(0), soleft, LayerType, l_jcl_type, l_jcl_layer, jcllab_info)
                Dim soleft1 As Integer = 0
                Func.LayParamClass.GetPorperParam(CadObj, fno, selectfids(1), soleft1, Nothing, Nothing, Nothing, Nothing)
                If soleft = 1 And soleft1 = 1 Then

                    CadObj.NewStep()
                    ' GetGirderPs receives half the width and fills the two outline point arrays
                    ' pts_g and pts_g1. VB's / returns a Double, so a width of 25 passes 12.5, not
                    ' 12.
                    Dim width As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(srec1.type))
                    Dim pts_g As CadLib.PointDouble()
                    Dim pts_g1 As CadLib.PointDouble()
                    pts_g = Nothing
                    pts_g1 = Nothing
                    Func.GraphySizeClass.GetGirderPs(start_pt, end_pt, width / 2, pts_g, pts_g1)
                   
                    ' srec1 becomes the record of the new piece. It keeps the first piece's type
                    ' and gets a new fid from ProjFid and a status from ApendLayParam, so every
                    ' layer drawn below shares that fid.
                    srec1.fid = ProjFid.NextVal()
                    srec1.status = Func.LayParamClass.ApendLayParam()

                    Dim ClrCode As Integer = Func.DBOperationClass.GetLayPenCode(srec1.type)

                    
                    Dim soleft_max As Integer = 0
                    AddLines(fno, srec1, CadObj, pts_g, ClrCode, 0)
                    AddLines(fno + 1, srec1, CadObj, pts_g1, ClrCode, ClrCode)
                    ' The fno+2 text uses srec1's caption as read from the first piece. The
                    ' caption is then replaced by the type description for the fno+3 text, which
                    ' is placed at width minus GirderClass.FontSize.
                    AddLineFont(fno + 2, srec1, CadObj, start_pt, end_pt, width, ClrCode)

                    srec1.caption = Func.DBOperationClass.GetdescriptByType(srec1.type)
                    AddLineFont(fno + 3, srec1, CadObj, start_pt, end_pt, width - GirderClass.FontSize, ClrCode)

                    ' The originals are deleted only after the new piece is drawn, on the same
                    ' four layers for each old fid.
                    CadObj.DeleteObject(fno, selectfids(0))
                    CadObj.DeleteObject(fno + 1, selectfids(0))
                    CadObj.DeleteObject(fno + 2, selectfids(0))
                    CadObj.DeleteObject(fno + 3, selectfids(0))
                    CadObj.DeleteObject(fno, selectfids(1))
                    CadObj.DeleteObject(fno + 1, selectfids(1))
                    CadObj.DeleteObject(fno + 2, selectfids(1))
                    CadObj.DeleteObject(fno + 3, selectfids(1))
                   
                    SetInitState()
                Else
                    MsgBox("不平行")
                    Return
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the tool clears the base state and repaints.
    ''' </summary>
    Public Overrides Sub Leave()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub


    ''' <summary>
    ''' Three-layer variant for the other linear classes. It runs the same checks and picks the
    ''' outer ends the same way, but draws and deletes only fno to fno+2, and its fno+2 text keeps
    ''' the first piece's caption. A missing shared point resets the tool without a message.
    ''' </summary>
    Private Sub UnionGirder1(ByVal fno As Integer, ByVal selectfids As Integer())
        Dim srec1 As New CadLib.GraphyRec
        Dim g1 As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, selectfids(0), srec1)
        Dim srec2 As New CadLib.GraphyRec
        Dim g2 As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, selectfids(1), srec2)
        If srec1.type <> srec2.type Then
            MsgBox("合并的线性类型不同", MsgBoxStyle.Information, "工程计量")
            SetInitState()
            Return
        End If
        Dim start_pt As New CadLib.PointDouble
        Dim end_pt As New CadLib.PointDouble
        If TypeOf g1 Is CadLib.PolyLineBlock AndAlso TypeOf g2 Is CadLib.PolyLineBlock Then

            Dim ps1 As CadLib.PointDouble = New CadLib.PointDouble
            Dim ps2 As CadLib.PointDouble = New CadLib.PointDouble
            Dim pt As CadLib.PointDouble = New CadLib.PointDouble
            g1.GetBegEndPoint(ps1, ps2)
            Dim pe1 As CadLib.PointDouble = New CadLib.PointDouble
            Dim pe2 As CadLib.PointDouble = New CadLib.PointDouble
            g2.GetBegEndPoint(pe1, pe2)
            Dim angle1 As Double = 0
            Dim angle2 As Double = 0
            pt = Func.ComponentMath.GetTowLineIntersecPt(ps1, ps2, pe1, pe2)

            If Func.ComponentMath.IsSamePoint(pt, ps1) Or Func.ComponentMath.IsSamePoint(pt, ps2) Then
                If Func.ComponentMath.IsSamePoint(pt, pe1) Or Func.ComponentMath.IsSamePoint(pt, pe2) Then
                    If Func.ComponentMath.IsSamePoint(pt, ps1) Then
                        angle1 = Func.ComponentMath.GetLineAngle(ps2, pt)
                        start_pt = ps2
                    Else
                        angle1 = Func.ComponentMath.GetLineAngle(ps1, pt)
                        start_pt = ps1
                    End If



                    If Func.ComponentMath.IsSamePoint(pt, pe1) Then
                        angle2 = Func.ComponentMath.GetLineAngle(pe2, pt)
                        end_pt = pe2
                    Else
                        angle2 = Func.ComponentMath.GetLineAngle(pe1, pt)
                        end_pt = pe1
                    End If


                    If (Math.Abs(Math.Abs(angle1 - angle2) - 180) < 1) Or Math.Abs(Math.Abs(angle1 - angle2) - 180) > 359 Then
                        Dim soleft As Integer = 0
                        Dim LayerType As String = Nothing
                        Dim l_jcl_type As String = Nothing
                        Dim l_jcl_layer As String = Nothing
                        Dim jcllab_info As String = Nothing
                        Func.LayParamClass.GetPorperParam(CadObj, fno, selectfids(0), soleft, LayerType, l_jcl_type, l_jcl_layer, jcllab_info)
                        Dim soleft1 As Integer = 0
                        Func.LayParamClass.GetPorperParam(CadObj, fno, selectfids(1), soleft1, Nothing, Nothing, Nothing, Nothing)
                        If soleft = 1 And soleft1 = 1 Then

                            CadObj.NewStep()
                            Dim width As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(srec1.type))
                            Dim pts_g As CadLib.PointDouble()
                            Dim pts_g1 As CadLib.PointDouble()
                            pts_g = Nothing
                            pts_g1 = Nothing
                            Func.GraphySizeClass.GetGirderPs(start_pt, end_pt, width / 2, pts_g, pts_g1)

                            srec1.fid = ProjFid.NextVal()
                            srec1.status = Func.LayParamClass.ApendLayParam()


                            Dim ClrCode As Integer = Func.DBOperationClass.GetLayPenCode(srec1.type)

                            Dim soleft_max As Integer = 0
                            AddLines(fno, srec1, CadObj, pts_g, ClrCode, 0)
                            AddLines(fno + 1, srec1, CadObj, pts_g1, ClrCode, ClrCode)
                            AddLineFont(fno + 2, srec1, CadObj, start_pt, end_pt, width, ClrCode)

                            CadObj.DeleteObject(fno, selectfids(0))
                            CadObj.DeleteObject(fno + 1, selectfids(0))
                            CadObj.DeleteObject(fno + 2, selectfids(0))

                            CadObj.DeleteObject(fno, selectfids(1))
                            CadObj.DeleteObject(fno + 1, selectfids(1))
                            CadObj.DeleteObject(fno + 2, selectfids(1))

                            SetInitState()
                        End If
                    End If
                Else
                    SetInitState()
                End If
            Else
                SetInitState()
            End If
        End If
    End Sub
End Class
