' Implements an interactive beam-drawing tool on the CAD canvas. Left clicks and typed input
' append each picked point and the active component type to the shared TracePs and Curtypes
' arrays. MouseMove previews the outline up to the cursor through GetLinePtByMLR, TranListToPs,
' SetPs and DrawSrc. A right click commits every segment in turn. Each segment is first trimmed
' against crossing components (LengthShortLine1), then existing beams are cut back
' (LengthShortLine2), then parallel overlaps are resolved (YCLParallel, Paralllel), and only then
' is the beam drawn. SetInitState clears the arrays so the next click starts a new run.
Imports System.Math
Imports CADLib
Imports System.Drawing.Drawing2D
Imports Func

''' <summary>
''' Each beam occupies four consecutive layers under one fid: fno holds the centre line, fno+1 the
''' outline polygon, and fno+2 and fno+3 the two text labels, which is why deletes and edits always
''' touch fno through fno+3.
''' </summary>
Public Class DrawGirderClass
    Inherits GirderClass
    ''' <summary>
    ''' Closed outline polygon built by SetPs for the rubber-band preview; it holds 2n+1 points for
    ''' n centre-line vertices.
    ''' </summary>
    Private SrcPs() As PointDouble = Nothing
    ''' <summary>
    ''' Component type captured at each click, kept index-parallel with TracePs so that both arrays
    ''' always have the same length.
    ''' </summary>
    Private Curtypes() As Integer = Nothing
    ''' <summary>
    ''' Real-coordinate points picked so far; Nothing means no point has been picked yet in the
    ''' current run.
    ''' </summary>
    Private TracePs() As PointDouble = Nothing
    '记录轨迹点
    Private srcPen As Pen = Pens.White
    '记录原线条颜色
    Public Overrides Sub Init()
        ' Without a current component row there is no type to draw, so the tool resets and stops
        ' before touching any layer.
        If Not IsCurRow() Then
            MsgBox("请先增加构件")
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("梁")
        '初始化梁的图层
        ReDim CNOArry(2)
        ' The three beam layers are made visible together so that existing beams can be seen and
        ' snapped to while drawing.
        CNOArry(0) = RealLCNO
        CNOArry(1) = RealLCNO1
        CNOArry(2) = RealLFCNO
        SetLayerVisible(CadObj, CNOArry, True)
        ' The preview pen colour is taken from the class selected in the property panel when the
        ' tool starts.
        srcPen = GetSrcPenColor(g_ProperParam.ComboClass.Text)
        Call CadObj.Repaint(1)
        GirderAttribute.Show()
        ' SetInitState must run last so that the point-to-point tool and the empty trace arrays
        ' are in place before the first click.
        Call SetInitState()
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' Only records a point once the trace holds more than one point; the appended point is the
        ' latest trace point, tagged with the current type, exactly as LeftClick does.
        If CadObj.TraceReal.Length > 1 Then
            '弹起时，将轨迹点加入到数组中
            If Curtypes Is Nothing Then
                ReDim Preserve Curtypes(0)
                ReDim Preserve TracePs(0)
            Else
                ReDim Preserve TracePs(TracePs.Length)
                ReDim Preserve Curtypes(Curtypes.Length)
            End If
            Curtypes(Curtypes.Length - 1) = GetCurType()
            TracePs(TracePs.Length - 1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
        End If
    End Sub
    ''' <summary>
    ''' Commits the picked polyline: each offset segment is trimmed, existing beams are cut or
    ''' merged, and then the new beam is drawn, all inside one undo step.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' At least two trace points are needed to form a segment; otherwise the right click only
        ' resets the tool.
        If CadObj.TraceReal.Length >= 2 Then
            '计算梁的中心准备
            Dim rePs As ArrayList = Nothing
            ' rePs comes back as consecutive start/end pairs, one pair per segment, already
            ' shifted by the alignment chosen in the dialog.
            Call GetLinePtByMLR(Curtypes, TracePs, rePs)
            If rePs Is Nothing Then KeyPress(0) : Exit Sub
            ' NewStep opens one undo step, so every trim, delete and draw made for all the
            ' segments below is grouped together.
            CadObj.NewStep()
            Dim pt1 As PointDouble = Nothing
            Dim pt2 As PointDouble = Nothing
            ' Walks the pairs two at a time; pair k = i/2 uses Curtypes(k + 1), the type recorded
            ' at that segment's end click. For example i = 2 reads Curtypes(2).
            For i As Integer = 0 To rePs.Count - 1 Step 2
                pt1 = CType(rePs(i), CADLib.PointDouble)
                pt2 = CType(rePs(i + 1), CADLib.PointDouble)
                ' Segments with an empty endpoint or zero length are skipped, because no width
                ' band or intersection can be formed from them.
                If IsPtDblNothing(pt1) Or IsPtDblNothing(pt2) Then
                    Continue For
                End If
                If IsSamePoint(pt1, pt2) Then
                    Continue For
                End If
                ' The order matters: the new segment is first shortened to the centre line of a
                ' crossing component, and only the shortened segment is used to cut existing beams
                ' and test for parallel overlap.
                Call LengthShortLine1(pt1, pt2, RealLCNO)
                Call LengthShortLine2(pt1, pt2, RealLCNO, GetCurType)
                ' Existing beams that lie parallel on the same line are deleted, shortened or
                ' split before the new beam is added, so no two beams overlap.
                Call YCLParallel(pt1, pt2, RealLCNO, Curtypes(CInt(i / 2) + 1))
                Call DrawGirder(pt1, pt2, Curtypes(CInt(i / 2) + 1))
            Next i
            CadObj.Repaint(1)
            ' Clears the trace arrays so the next click begins a new polyline.
            Call SetInitState()
        Else
            KeyPress(0)
        End If
    End Sub
    ''' <summary>
    ''' Each click appends the newest trace point and the type active at that moment; the tip is
    ''' switched to point display.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Call CadObj.SetTipInfo(TipType.ShowPoint, "", "")
        '弹起时，将轨迹点加入到数组中
        If Curtypes Is Nothing Then
            ReDim Preserve Curtypes(0)
            ReDim Preserve TracePs(0)
        Else
            ReDim Preserve TracePs(TracePs.Length)
            ReDim Preserve Curtypes(Curtypes.Length)
        End If
        Curtypes(Curtypes.Length - 1) = GetCurType()
        TracePs(TracePs.Length - 1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
    End Sub
    ''' <summary>
    ''' Any key press simply resets the tool state through the base class.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        Call ResetState()
    End Sub
    ''' <summary>
    ''' Leaving the tool closes the property dialog and removes the temporary single-component
    ''' preview before the state is cleared and the canvas repainted.
    ''' </summary>
    Public Overrides Sub Leave()
        '退出绘制梁
        '退出绘制时，将对话框关闭
        GirderAttribute.Close()
        DeleteTempDrawing()  '删除临时显示的单一构件
        Call ClearState()
        '将之前的一些状态设为初始状态
        Call CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Builds a preview that treats the current cursor trace point as a provisional last vertex,
    ''' without changing TracePs.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        Dim _TracePs() As PointDouble = Nothing
        ' Nothing is previewed until at least one point has been picked.
        If TracePs Is Nothing Then Exit Sub
        ' The copy is one element longer than TracePs, leaving the last slot for the cursor point.
        ReDim _TracePs(TracePs.Length)
        For i As Integer = 0 To TracePs.Length - 1
            _TracePs(i) = TracePs(i)
        Next
        ' Curtypes is not extended for this slot, so the provisional segment is offset using the
        ' types recorded for the picked points.
        _TracePs(_TracePs.Length - 1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
        '计算梁的中心准备
        Dim rePs As ArrayList = Nothing
        Call GetLinePtByMLR(Curtypes, _TracePs, rePs)
        Dim Ps() As PointDouble = Nothing
        ' Collapses the segment pairs into a vertex list: the first start point plus each segment
        ' end.
        Call TranListToPs(rePs, Ps)
        ' When fewer than two vertices remain, SetPs returns False and the previous preview is
        ' left in place.
        Dim bret As Boolean = SetPs(Ps)
        If Not bret Then Exit Sub
        If SrcPs Is Nothing Then Exit Sub
        Call DrawSrc(SrcPs, srcPen)
    End Sub
    ''' <summary>
    ''' Shortens the new segment (pt1, pt2, passed ByRef) so that an end lying inside a crossing
    ''' component's width band is moved onto that component's centre line. Only the first end that
    ''' is moved is changed, and the sub then returns.
    ''' </summary>
    Public Sub LengthShortLine1(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByVal fno As Integer)
        '1.寻找附近构件（与当前要绘制梁相交交叉的部件）
        '2.判断是否相交
        '3.减小为一条线
        Dim Mbr As New MBRVar
        ' The segment's bounding box is used as the search window for nearby components.
        Call GetMbrValue(pt1, pt2, Mbr)
        Dim fids() As Integer = Nothing
        ' Candidate fids are looked up on layer fno+1, while their geometry and record are read
        ' from layer fno under the same fid.
        Call GetObjfidsBymbr(CadObj, Mbr, fno + 1, fids)
        If fids Is Nothing Then Exit Sub
        Dim tempGraphy As GraphicsBlock = Nothing
        Dim GirderWidth As Integer = 0
        Dim rec1 As New GraphyRec
        For i As Integer = 0 To fids.Length - 1
            tempGraphy = CadObj.GetObjValue(fno, fids(i), rec1)
            ' The band half-width comes from the width of the existing component's own type, not
            ' from the new beam's width.
            GirderWidth = GetGirderWidth(DBOperationClass.GetPubId(rec1.Type))
            ' Components whose height range does not overlap the new beam's height range are not
            ' treated as crossing, even when they overlap in plan.
            If Not IsCrossHeight(fno, fids(i), GetCurType) Then
                Continue For
            End If

            If tempGraphy Is Nothing Then Continue For
            If Not TypeOf tempGraphy Is PolyLineBlock Then
                Exit For
            End If
            ' Only the first two polyline points are used, so the component is treated as a
            ' straight centre line.
            Dim p1 As PointDouble = CType(tempGraphy, PolyLineBlock).ps(0)
            Dim p2 As PointDouble = CType(tempGraphy, PolyLineBlock).ps(1)
            '将相交到的构件的中心线位移到两边，然后用此位移后的线进行判定（pt1是否与linept1和linept2构成的线包围，pt2是否与linept1和linept2构成的线包围）
            Dim p11 As PointDouble = p1
            Dim p22 As PointDouble = p2
            Dim linept11 As PointDouble = p1
            Dim linept22 As PointDouble = p2
            ' The centre line is shifted to both sides by half the width plus 1, giving a band
            ' 2·(w/2+1) wide. For example w = 300 gives an offset of 151 on each side and a band
            ' 302 wide.
            MoveByCross(p11, p22, CInt(GirderWidth / 2) + 1)
            MoveByCross(linept11, linept22, -CInt(GirderWidth / 2) - 1)
            ' The closed path runs p11, linept11, linept22, p22 and back to p11; the points are
            ' converted to integer Points for GraphicsPath.IsVisible.
            Dim Ppath As New GraphicsPath()
            Dim TPs(4) As PointDouble
            TPs(0) = p11
            TPs(1) = linept11
            TPs(2) = linept22
            TPs(3) = p22
            TPs(4) = p11
            Dim pps() As Point = Nothing
            PsDblToPs(TPs, pps)
            Ppath.AddLines(pps)
            ' A parallel component has no single intersection point, so it is left to YCLParallel.
            If ComponentMath.IsParallel(pt1, pt2, p1, p2) Then Continue For '平行就跳过
            ' When both ends lie inside the band, the whole new segment sits within the crossing
            ' component and is left unchanged.
            If Ppath.IsVisible(PointDblToPoint(pt1)) AndAlso Ppath.IsVisible(PointDblToPoint(pt2)) Then
                Exit Sub
            End If
            ' Only pt1 inside: pt1 is moved to the intersection of the two centre-line extensions.
            ' If there is no intersection, the next component is tried.
            If Ppath.IsVisible(PointDblToPoint(pt1)) Then
                Dim pt11 As PointDouble = GetTowLineIntersecPt(pt1, pt2, p1, p2)
                If IsPtDblNothing(pt11) Then Continue For
                pt1 = pt11
                Exit Sub
            ElseIf Ppath.IsVisible(PointDblToPoint(pt2)) Then
                Dim pt22 As PointDouble = GetTowLineIntersecPt(pt1, pt2, p1, p2)
                If IsPtDblNothing(pt22) Then Continue For
                pt2 = pt22
                Exit Sub
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Cuts back existing beams on layer fno that reach into the new beam's width band. Such a beam
    ''' is deleted when it would shrink to nothing; otherwise it is redrawn from its outside end up
    ''' to the new centre line.
    ''' </summary>
    Public Sub LengthShortLine2(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByVal fno As Integer, ByVal type As Integer)
        '1.将最新的线按照宽度偏移
        '2.根据线找到附近的多边形
        '3.判断是否相交
        '4.多边形打断(打断完了 如果是本身的部件 跳到下一根线)
        Dim tempGraphy As GraphicsBlock = Nothing
        ' The band width is taken from the new beam's own type, passed in as type.
        Dim newGirderwidth As Integer = GetGirderWidth(DBOperationClass.GetPubId(type))
        Dim pt111 As PointDouble = pt1
        Dim pt222 As PointDouble = pt2
        Dim linept1 As PointDouble = pt1
        Dim linept2 As PointDouble = pt2
        ' The new centre line is shifted ±(w/2 + 1) to build a closed band around the new beam, as
        ' in LengthShortLine1.
        MoveByCross(pt111, pt222, CInt(newGirderwidth / 2) + 1)
        MoveByCross(linept1, linept2, -CInt(newGirderwidth / 2) - 1)
        Dim Ppath As New GraphicsPath()
        Dim TPs(4) As PointDouble
        TPs(0) = pt111
        TPs(1) = linept1
        TPs(2) = linept2
        TPs(3) = pt222
        TPs(4) = pt111
        Dim pps() As Point = Nothing
        PsDblToPs(TPs, pps)
        Ppath.AddLines(pps)
        '计算mbr
        Dim Mbr As New MBRVar
        ' The search box is the bounding box of the band polygon, not just of the centre line, so
        ' beams touching only the band edge are still found.
        Call GetMbrValue(TPs, Mbr)
        Dim fids() As Integer = Nothing
        Call GetObjfidsBymbr(CadObj, Mbr, fno, fids)
        If fids Is Nothing Then Exit Sub
        Dim Rec As New GraphyRec
        For i As Integer = 0 To fids.Length - 1
            tempGraphy = CadObj.GetObjValue(fno, fids(i), Rec)
            If tempGraphy Is Nothing Then Continue For
            If Not IsCrossHeight(fno, fids(i), GetCurType) Then
                Continue For
            End If

            If Not TypeOf tempGraphy Is PolyLineBlock Then
                Exit For
            End If
            Dim p1 As PointDouble = CType(tempGraphy, PolyLineBlock).ps(0)
            Dim p2 As PointDouble = CType(tempGraphy, PolyLineBlock).ps(1)
            ' When both ends of the existing beam lie inside the band, the whole beam is covered
            ' and the scan stops without changes.
            If Ppath.IsVisible(PointDblToPoint(p1)) AndAlso Ppath.IsVisible(PointDblToPoint(p2)) Then
                Exit Sub
            End If
            ' Only the existing beam's p1 lies inside: pt11 is where the new centre line meets it,
            ' and the part from p2 to pt11 is kept.
            If Ppath.IsVisible(PointDblToPoint(p1)) Then
                Dim pt11 As PointDouble = GetTowLineIntersecPt(pt1, pt2, p1, p2)
                If IsPtDblNothing(pt11) Then Continue For
                ' If the intersection coincides with the far end p2, the kept part would have zero
                ' length, so the beam is deleted instead (subject to a second height check against
                ' type).
                If IsSamePoint(p2, pt11) Then
                    If IsCrossHeight(fno, fids(i), type) Then
                        Delete(fno, fids(i))
                    End If
                Else
                    Dim TmpPs2() As PointDouble = Nothing
                    Dim TmpPs1() As PointDouble = Nothing
                    Dim oldwidth1 As Integer = GetGirderWidth(DBOperationClass.GetPubId(Rec.Type))
                    ' The kept part is rebuilt with half of the existing beam's own width, so the
                    ' beam keeps its section while getting a new end.
                    GetGirderPs(p2, pt11, CInt(oldwidth1 / 2), TmpPs2, TmpPs1)
                    EditGirder(TmpPs2, TmpPs1, fno, fids(i), Rec.Type)
                End If
            ElseIf Ppath.IsVisible(PointDblToPoint(p2)) Then
                Dim pt22 As PointDouble = GetTowLineIntersecPt(pt1, pt2, p1, p2)
                If IsPtDblNothing(pt22) Then Continue For
                If IsSamePoint(p1, pt22) Then
                    If IsCrossHeight(fno, fids(i), type) Then
                        Call Delete(fno, fids(i))
                    End If
                Else
                    Dim TmpPs2() As PointDouble = Nothing
                    Dim TmpPs1() As PointDouble = Nothing
                    Dim oldwidth As Integer = GetGirderWidth(DBOperationClass.GetPubId(Rec.Type))
                    GetGirderPs(p1, pt22, CInt(oldwidth / 2), TmpPs2, TmpPs1)
                    EditGirder(TmpPs2, TmpPs1, fno, fids(i), Rec.Type)
                End If
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Returns the status value for a beam cut down to pt1..pt2, with new rows inserted in the
    ''' component parameter tables. A flat beam (equal start and end heights) or one flagged nCur =
    ''' 1 reuses its existing property row; a sloped beam gets heights linearly interpolated at the
    ''' two new ends.
    ''' </summary>
    Private Function EditGirderParam(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As Integer
        '按两点进行截取
        Dim idx1 As Integer
        Dim idx2 As Integer
        Dim idx3 As Integer
        Dim rec1 As New GraphyRec
        ' Reads the beam's current record, so this must run before its layers are rewritten or
        ' deleted.
        CadObj.GetRecByfid(fno, fid, rec1)
        Dim cptId As Integer = 0
        '获取获取构建参数ID
        Call Getlay_cpt_itemIds(rec1.Status, cptId, idx1, idx2, idx3)
        Dim pttmp1 As PointDouble
        Dim pttmp2 As PointDouble
        Dim HStr As String = ""
        Dim EStr As String = ""
        Dim insertpthstr As String = ""

        Dim nCur As Integer = 0
        '构件参数属性缺省
        Call Getlay_cpt_property(cptId, pttmp1, HStr, pttmp2, EStr, Nothing, insertpthstr, nCur)
        ' No interpolation is needed, so a new item row pointing at the unchanged property cptId
        ' is returned.
        If nCur = 1 Or HStr = EStr Then
            idx2 = GetLay_cpt_itemNextId()
            Call Insertlay_cpt_item(idx2, cptId, 0, 0, idx3)
            Return idx2
        End If
        '实际高程(海拔)
        Dim Hhei1 As Double = 0
        Dim Hhei11 As Double = 0
        '设计标高
        '按长度比例计算
        If IsSamePoint(pt1, pttmp1) Then
            Hhei1 = CDbl(HStr)
        ElseIf IsSamePoint(pt1, pttmp2) Then
            Hhei1 = CDbl(EStr)
        Else
            Dim TotalLen As Double = CalcDistance(pttmp1, pttmp2)
            ' Example: HStr = 3000, EStr = 2000, total length 10000, and pt1 4000 from pttmp2
            ' gives 4000·1000/10000 + 2000 = 2400. CInt throws when the stored height text is not
            ' numeric.
            If CInt(HStr) > CInt(EStr) Then
                Dim Len1 As Double = CalcDistance(pttmp2, pt1)
                Hhei1 = Len1 * (CInt(HStr) - CInt(EStr)) / TotalLen + CInt(EStr)
            Else
                Dim Len1 As Double = CalcDistance(pttmp1, pt1)
                Hhei1 = Len1 * (CInt(EStr) - CInt(HStr)) / TotalLen + CInt(HStr)
            End If
        End If


        ' The same interpolation is repeated for pt2 to get the height at the other new end.
        If IsSamePoint(pt2, pttmp1) Then
            Hhei11 = CDbl(HStr)
        ElseIf IsSamePoint(pt2, pttmp2) Then
            Hhei11 = CDbl(EStr)
        Else
            Dim TotalLen As Double = CalcDistance(pttmp1, pttmp2)
            If CInt(HStr) > CInt(EStr) Then
                Dim Len1 As Double = CalcDistance(pttmp2, pt2)
                Hhei11 = Len1 * (CInt(HStr) - CInt(EStr)) / TotalLen + CInt(EStr)
            Else
                Dim Len1 As Double = CalcDistance(pttmp1, pt2)
                Hhei11 = Len1 * (CInt(EStr) - CInt(HStr)) / TotalLen + CInt(HStr)
            End If
        End If

        ' New ids are taken for both the item row and the property row, so the original beam's
        ' rows are not overwritten.
        idx1 = GetLay_cpt_itemNextId()
        'cptProperty值为0
        idx2 = GetLay_cpt_propertyNextId()
        ' Heights are stored as rounded integer strings, together with the new end coordinates and
        ' the original insertion-point text.
        Call Insertlay_cpt_property(idx2, 0, CStr(CInt(Hhei1)), CStr(CInt(Hhei11)), "", insertpthstr, pt1.X, pt1.Y, pt2.X, pt2.Y)
        '插入构件参数项
        Call Insertlay_cpt_item(idx1, idx2, 0, 0, idx3)
        Return idx1
    End Function
    ''' <summary>
    ''' Rewrites all four layers of an existing beam fid in place. ps1 is the new centre line (two
    ''' points) and ps2 is its outline from GetGirderPs.
    ''' </summary>
    Private Sub EditGirder(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        ' The cut parameters are computed from the old record before EditLine overwrites it.
        Dim Lstatus As Integer = EditGirderParam(fno, fid, ps1(0), ps1(1))
        Dim newgirder As New GraphyRec
        newgirder.Fid = fid
        newgirder.Type = type
        newgirder.status = Lstatus
        newgirder.caption = DBOperationClass.GetNameByType(type)
        Call EditLine(fno, newgirder, CadObj, ps1(0), ps1(1))

        Call EditLines(fno + 1, newgirder, CadObj, ps2)

        ' The label offset is the length of the outline edge ps2(1)–ps2(2). The description label
        ' on fno+3 sits one FontSize less than the name label on fno+2.
        Call EditLineFont(fno + 2, newgirder, CadObj, ps1(0), ps1(1), CInt(CalcDistance(ps2(1), ps2(2))))
        newgirder.caption = DBOperationClass.GetdescriptByType(type)
        Call EditLineFont(fno + 3, newgirder, CadObj, ps1(0), ps1(1), CInt(CalcDistance(ps2(1), ps2(2))) - GirderClass.FontSize)

    End Sub
    Private Sub Paralllel(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble, ByVal fno As Integer, ByVal fid As Integer)
        '1.有共点（用共点将短线条断成长短两段，断的时候看断的长短是否平行，平行则接着断，不平行则终止）
        '2.无共点（ 1.将线条1的2个轨迹点，分别向线条2内做垂线，垂足(在2条线内)则分为两段（长短),
        '           2.长的一段平行再断，平行则接着断，不平行则终止。
        '           3.当两个垂线之中有一条垂足不成立(不在线内),则取另一条线重复1的操作，角度不变时继续，角度改变时终止）
        Dim sigdeg1 As Double
        Dim sigdeg2 As Double
        '如果有公点
        If IsSamePoint(line1pt1, line2pt1) Then
            sigdeg1 = GetLineAngle(line1pt2, line1pt1)
            sigdeg2 = GetLineAngle(line2pt2, line2pt1)
            If Math.Abs(sigdeg1 - sigdeg2) < 0.1 Then
                ' When the new line is at least as long, it covers the existing beam completely,
                ' so all four of its layers are deleted.
                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    Call CadObj.DeleteObject(fno, fid)
                    Call CadObj.DeleteObject(fno + 1, fid)
                    Call CadObj.DeleteObject(fno + 2, fid)
                    Call CadObj.DeleteObject(fno + 3, fid)
                Else
                    Dim stdPs() As PointDouble = Nothing
                    Dim Ps() As PointDouble = Nothing
                    Dim newgirder As New GraphyRec
                    CadObj.GetRecByfid(fno, fid, newgirder)
                    Dim Gwidth As Integer
                    Ps = Nothing
                    stdPs = Nothing
                    Gwidth = GetGirderWidth(DBOperationClass.GetPubId(newgirder.Type), DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(newgirder.Type)))
                    ' Otherwise the existing beam is shortened to the uncovered part between the
                    ' two far ends, line1pt2 and line2pt2, keeping its own width.
                    Call GetGirderPs(line1pt2, line2pt2, CInt(Gwidth / 2), Ps, stdPs)
                    Call EditGirder(Ps, stdPs, fno, fid, newgirder.Type)
                End If
                Exit Sub
            End If
        ElseIf IsSamePoint(line1pt1, line2pt2) Then
            sigdeg1 = GetLineAngle(line1pt2, line1pt1)
            sigdeg2 = GetLineAngle(line2pt1, line2pt2)
            If Math.Abs(sigdeg1 - sigdeg2) < 0.1 Then
                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    Call CadObj.DeleteObject(fno, fid)
                    Call CadObj.DeleteObject(fno + 1, fid)
                    Call CadObj.DeleteObject(fno + 2, fid)
                    Call CadObj.DeleteObject(fno + 3, fid)
                Else
                    Dim stdPs() As PointDouble = Nothing
                    Dim Ps() As PointDouble = Nothing
                    Dim newgirder As New GraphyRec
                    CadObj.GetRecByfid(fno, fid, newgirder)
                    Dim Gwidth As Integer
                    stdPs = Nothing
                    Ps = Nothing
                    Gwidth = GetGirderWidth(DBOperationClass.GetPubId(newgirder.Type), DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(newgirder.Type)))
                    Call GetGirderPs(line2pt1, line1pt2, CInt(Gwidth / 2), stdPs, Ps)
                    Call EditGirder(stdPs, Ps, fno, fid, newgirder.Type)
                End If
                Exit Sub
            End If
        ElseIf IsSamePoint(line1pt2, line2pt1) Then
            sigdeg1 = GetLineAngle(line1pt1, line1pt2)
            sigdeg2 = GetLineAngle(line2pt2, line2pt1)
            If Math.Abs(sigdeg1 - sigdeg2) < 0.1 Then
                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    Call CadObj.DeleteObject(fno, fid)
                    Call CadObj.DeleteObject(fno + 1, fid)
                    Call CadObj.DeleteObject(fno + 2, fid)
                    Call CadObj.DeleteObject(fno + 3, fid)
                Else
                    Dim stdPs() As PointDouble = Nothing
                    Dim Ps() As PointDouble = Nothing
                    Dim newgirder As New GraphyRec
                    CadObj.GetRecByfid(fno, fid, newgirder)
                    Dim Gwidth As Integer
                    stdPs = Nothing
                    Ps = Nothing
                    Gwidth = GetGirderWidth(DBOperationClass.GetPubId(newgirder.Type), DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(newgirder.Type)))
                    Call GetGirderPs(line2pt2, line1pt1, CInt(Gwidth / 2), stdPs, Ps)
                    Call EditGirder(stdPs, Ps, fno, fid, newgirder.Type)
                End If
                Exit Sub
            End If


        ElseIf IsSamePoint(line1pt2, line2pt2) Then
            sigdeg1 = GetLineAngle(line1pt1, line1pt2)
            sigdeg2 = GetLineAngle(line2pt1, line2pt2)
            If Math.Abs(sigdeg1 - sigdeg2) < 0.1 Then
                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    Call CadObj.DeleteObject(fno, fid)
                    Call CadObj.DeleteObject(fno + 1, fid)
                    Call CadObj.DeleteObject(fno + 2, fid)
                    Call CadObj.DeleteObject(fno + 3, fid)
                Else
                    Dim stdPs() As PointDouble = Nothing
                    Dim Ps() As PointDouble = Nothing
                    Dim newgirder As New GraphyRec
                    CadObj.GetRecByfid(fno, fid, newgirder)
                    Dim Gwidth As Integer
                    stdPs = Nothing
                    Ps = Nothing
                    Gwidth = GetGirderWidth(DBOperationClass.GetPubId(newgirder.Type), DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(newgirder.Type)))
                    Call GetGirderPs(line2pt1, line1pt1, CInt(Gwidth / 2), stdPs, Ps)
                    Call EditGirder(stdPs, Ps, fno, fid, newgirder.Type)
                End If
                Exit Sub
            End If


        Else
            '无公点
            '1.将线条1的2个轨迹点，分别向线条2内做垂线，垂足(在2条线内)则分为两段（长短),
            Dim newgirder As New GraphyRec
            Dim nCur As Integer
            Dim cptId As Integer
            Dim idx3 As Integer
            CadObj.GetRecByfid(fno, fid, newgirder)
            nCur = 0
            cptId = 0
            idx3 = 0
            Dim idx1 As Integer = 0
            Dim idx2 As Integer = 0
            '获取获取构建参数ID
            Call Getlay_cpt_itemIds(newgirder.status, cptId, idx1, idx2, idx3)
            '构件参数属性缺省
            Call Getlay_cpt_property(cptId, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, nCur)

            ' Nothing is done unless IsLineCantionLine holds for the two lines.
            If IsLineCantionLine(line1pt1, line1pt2, line2pt1, line2pt2, False) Then
                Dim footPt As PointDouble
                Dim ps1 As PointDouble
                Dim ps2 As PointDouble
                ' ps1 and ps2 are the feet of perpendiculars from the new segment's two ends onto
                ' the existing line.
                ps1 = NormalLineInterSect(line1pt1, line2pt1, line2pt2)
                ps2 = NormalLineInterSect(line1pt2, line2pt1, line2pt2)
                '要是2个垂足都成立
                If IsBreakLine(line2pt1, line2pt2, ps1) AndAlso IsBreakLine(line2pt1, line2pt2, ps2) Then
                    Dim TmpPs1() As PointDouble
                    Dim TmpPs2() As PointDouble
                    TmpPs1 = Nothing
                    TmpPs2 = Nothing
                    '2个垂足看看哪个更靠近当前构件的起点(取靠近的点到行、起点连线画梁，再取另一个点到行、起点连线画梁)
                    If CalcDistance(ps1, line2pt1) < CalcDistance(ps2, line2pt1) Then
                        Dim OGrileth As Integer = GetGirderWidth(DBOperationClass.GetPubId(newgirder.Type), DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(newgirder.Type)))
                        Call GetGirderPs(line2pt1, ps1, CInt(OGrileth / 2), TmpPs1, TmpPs2)

                        ' Both pieces take their parameters from the original fid, which is why
                        ' the original is deleted only after both are added.
                        Dim status1 As Integer = EditGirderParam(fno, fid, TmpPs1(0), TmpPs1(1))
                        newgirder.status = status1
                        newgirder.Fid = ProjFid.NextVal
                        Dim PenCode1 As Integer = DBOperationClass.GetLayPenCode(newgirder.Type)
                        Dim PenCode2 As Integer = 0
                        ' With nCur = 0 the name label uses the next pen code after the layer pen;
                        ' otherwise it uses the layer pen itself.
                        If nCur <> 0 Then
                            PenCode2 = PenCode1
                        Else
                            PenCode2 = PenCode1 + 1
                        End If
                        Call AddLine(fno, newgirder, TmpPs1(0), TmpPs1(1), PenCode1)
                        Call AddLines(fno + 1, newgirder, CadObj, TmpPs2, PenCode1, PenCode1)

                        Call AddLineFont(fno + 2, newgirder, CadObj, TmpPs1(0), TmpPs1(1), OGrileth, PenCode2)
                        newgirder.caption = DBOperationClass.GetdescriptByType(newgirder.Type)
                        Call AddLineFont(fno + 3, newgirder, CadObj, TmpPs1(0), TmpPs1(1), OGrileth + GirderClass.FontSize, PenCode1)


                        Call GetGirderPs(line2pt2, ps2, CInt(OGrileth / 2), TmpPs1, TmpPs2)

                        Dim status222 As Integer = EditGirderParam(RealLCNO, fid, TmpPs1(0), TmpPs1(1))
                        newgirder.status = status222
                        newgirder.Fid = ProjFid.NextVal
                        newgirder.caption = DBOperationClass.GetNameByType(newgirder.Type)
                        Call AddLine(fno, newgirder, TmpPs1(0), TmpPs1(1), PenCode1)
                        Call AddLines(fno + 1, newgirder, CadObj, TmpPs2, PenCode1, PenCode1)

                        Call AddLineFont(fno + 2, newgirder, CadObj, TmpPs1(0), TmpPs1(1), OGrileth, PenCode2)
                        newgirder.caption = DBOperationClass.GetdescriptByType(newgirder.Type)
                        Call AddLineFont(fno + 3, newgirder, CadObj, TmpPs1(0), TmpPs1(1), OGrileth + GirderClass.FontSize, PenCode1)

                        ' The original beam is removed from all four layers after both
                        ' replacements exist.
                        Call CadObj.DeleteObject(fno, fid)
                        Call CadObj.DeleteObject(fno + 1, fid)
                        Call CadObj.DeleteObject(fno + 2, fid)
                        Call CadObj.DeleteObject(fno + 3, fid)
                        Exit Sub
                    Else
                        Dim OGrileth As Integer = GetGirderWidth(DBOperationClass.GetPubId(newgirder.Type), DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(newgirder.Type)))
                        Call GetGirderPs(line2pt1, ps2, CInt(OGrileth / 2), TmpPs1, TmpPs2)

                        Dim status1 As Integer = EditGirderParam(fno, fid, TmpPs1(0), TmpPs1(1))
                        newgirder.status = status1
                        newgirder.Fid = ProjFid.NextVal
                        Dim PenCode1 As Integer = DBOperationClass.GetLayPenCode(newgirder.Type)
                        Dim PenCode2 As Integer = 0
                        If nCur <> 0 Then
                            PenCode2 = PenCode1
                        Else
                            PenCode2 = PenCode1 + 1
                        End If
                        newgirder.caption = DBOperationClass.GetNameByType(newgirder.Type)
                        Call AddLine(fno, newgirder, TmpPs1(0), TmpPs1(1), PenCode1)
                        Call AddLines(fno + 1, newgirder, CadObj, TmpPs2, PenCode1, PenCode1)

                        Call AddLineFont(fno + 2, newgirder, CadObj, TmpPs1(0), TmpPs1(1), OGrileth, PenCode2)
                        newgirder.caption = DBOperationClass.GetdescriptByType(newgirder.Type)
                        Call AddLineFont(fno + 3, newgirder, CadObj, TmpPs1(0), TmpPs1(1), OGrileth + GirderClass.FontSize, PenCode1)

                        Call GetGirderPs(line2pt2, ps1, CInt(OGrileth / 2), TmpPs1, TmpPs2)

                        Dim status222 As Integer = EditGirderParam(fno, fid, TmpPs1(0), TmpPs1(1))
                        newgirder.status = status222
                        newgirder.Fid = ProjFid.NextVal
                        newgirder.caption = DBOperationClass.GetNameByType(newgirder.Type)
                        Call AddLine(fno, newgirder, TmpPs1(0), TmpPs1(1), PenCode1)
                        Call AddLines(fno + 1, newgirder, CadObj, TmpPs2, PenCode1, PenCode1)

                        Call AddLineFont(fno + 2, newgirder, CadObj, TmpPs1(0), TmpPs1(1), OGrileth, PenCode2)
                        newgirder.caption = DBOperationClass.GetdescriptByType(newgirder.Type)
                        Call AddLineFont(fno + 3, newgirder, CadObj, TmpPs1(0), TmpPs1(1), OGrileth + GirderClass.FontSize, PenCode1)

                        Call CadObj.DeleteObject(fno, fid)
                        Call CadObj.DeleteObject(fno + 1, fid)
                        Call CadObj.DeleteObject(fno + 2, fid)
                        Call CadObj.DeleteObject(fno + 3, fid)

                        Exit Sub
                    End If

                ElseIf IsBreakLine(line2pt1, line2pt2, ps1) Then
                    footPt = ps1
                ElseIf IsBreakLine(line2pt1, line2pt2, ps2) Then
                    footPt = ps2
                Else
                    ps1 = NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                    If Not IsBreakLine(line1pt1, line1pt2, ps1) Then
                        Exit Sub
                    Else
                        Call CadObj.DeleteObject(fno, fid)
                        Call CadObj.DeleteObject(fno + 1, fid)
                        Call CadObj.DeleteObject(fno + 2, fid)
                        Call CadObj.DeleteObject(fno + 3, fid)
                        Exit Sub
                    End If
                End If


                Dim endPt1 As PointDouble '用于保存断开不相连的点 时，靠近或远离交点的点 存放在endPt1，对面的存放到endPt2
                Dim endPt2 As PointDouble
                ' If line2pt1 projects within the new segment, that end is covered, so line2pt2 is
                ' the end that is kept.
                ps1 = NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                If IsBreakLine(line1pt1, line1pt2, ps1) Then
                    endPt1 = line2pt1
                    endPt2 = line2pt2
                Else
                    endPt1 = line2pt2
                    endPt2 = line2pt1
                End If

                Dim newGirderParam As New GraphyRec
                CadObj.GetRecByfid(fno, fid, newGirderParam)
                Dim EndTmpPs1() As PointDouble = Nothing
                Dim EndTmpPs2() As PointDouble = Nothing
                Dim OGirderWidth As Integer = GetGirderWidth(DBOperationClass.GetPubId(newGirderParam.Type), DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(newGirderParam.Type)))
                ' The existing beam is redrawn from its uncovered end to the foot, with its own
                ' width.
                Call GetGirderPs(endPt2, footPt, CInt(OGirderWidth / 2), EndTmpPs1, EndTmpPs2)
                Call EditGirder(EndTmpPs1, EndTmpPs2, fno, fid, newGirderParam.Type)

                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds existing beams whose bounding boxes meet the new segment's box, and passes those that
    ''' are parallel and height-overlapping to Paralllel.
    ''' </summary>
    Protected Sub YCLParallel(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal fno As Integer, ByVal type As Integer)
        '1.找附近部件（要按图层找）
        '2.判断是否有平行
        '3.有平行分两种种情况 （1.有共点（用共点将短线条断成长短两段，断的时候看断的长短是否平行，平行则接着断，不平行则终止）
        '                      2.无共点（ 1.将线条1的2个轨迹点，分别向线条2内做垂线，垂足(在2条线内)则分为两段（长短),
        '                                 2.长的一段平行再断，平行则接着断，不平行则终止。
        '                                 3.当两个垂线之中有一条垂足不成立(不在线内),则取另一条线重复1的操作，角度不变时继续，角度改变时终止）
        Dim RecNo() As Integer = Nothing
        Dim mbr As New MBRVar
        Call GetMbrValue(pt1, pt2, mbr)
        ' The candidate record numbers come from layer fno, while geometry and height checks use
        ' RealLCNO under the same ids.
        Call CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, RecNo, True)
        If RecNo Is Nothing Then Exit Sub
        If RecNo.Length = 0 Then Exit Sub
        For i As Integer = 0 To RecNo.Length - 1
            Dim tmpGraphy As GraphicsBlock = Nothing
            tmpGraphy = CadObj.GetObjValue(RealLCNO, RecNo(i))
            If tmpGraphy Is Nothing Then
                Continue For
            End If
            If TypeOf tmpGraphy Is PolyLineBlock Then
                Dim p1 As PointDouble
                Dim p2 As PointDouble
                p1 = CType(tmpGraphy, PolyLineBlock).ps(0)
                p2 = CType(tmpGraphy, PolyLineBlock).ps(1)
                ' Both IsCrossHeight overloads must agree: the first compares the new beam's range
                ' with the stored beam heights, and the second with the beam's property heights
                ' and section depth.
                If ComponentMath.IsParallel(pt1, pt2, p1, p2) And IsCrossHeight(RealLCNO, RecNo(i), type) Then '前提 是平行
                    If Not IsCrossHeight(p1, p2, RecNo(i), type) Then Continue For
                    Call Paralllel(pt1, pt2, p1, p2, fno, RecNo(i))
                End If
            End If
        Next i
    End Sub
    ''' <summary>
    ''' True when the new beam's height range overlaps that of the existing beam fid on layer fno.
    ''' The new beam's top is the dialog value when it is numeric, else the type default, where
    ''' "取层高" means the floor height; its bottom is the top minus HeiARray(1).
    ''' </summary>
    Private Function IsCrossHeight(ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer) As Boolean
        Dim sHei As String = ""
        Dim eHei As String = "" '定高相同时 只要判定起点高度就行
        If Not IsNumeric(GirderAttribute.ComboDBG.Text) Then
            sHei = GetInsProperPapram(type, "楼层 顶标高(mm)")
            If sHei = "取层高" Then
                sHei = GetFloorHeight(Getlayerfrom(CadObj.CurPaper))
            End If
        Else
            sHei = GirderAttribute.ComboDBG.Text
        End If


        Dim HeiARray() As Integer = Nothing
        Call GetMapInfoSize(type, HeiARray)
        ' When the size info does not hold exactly two values, no range can be built, and the
        ' beams are assumed to cross.
        If HeiARray Is Nothing OrElse HeiARray.Length <> 2 Then
            Return True
        End If
        ' Example: a top of 3000 with HeiARray(1) = 500 gives a bottom of 2500, so an existing
        ' beam spanning 2800 to 2200 overlaps it.
        eHei = CStr(CInt(sHei) - HeiARray(1))
        Dim Girder_TopHei As Integer = 0
        Dim Girder_BotHei As Integer = 0
        ' The existing beam's top and bottom are resolved relative to the current floor height.
        Call GetGirderUDHeight(CadObj, fno, fid, GetFloorHeight(Getlayerfrom(CadObj.CurPaper)), Girder_TopHei, Girder_BotHei)
        '构件顶高。底高
        Dim B_TopHei As Integer = Girder_TopHei
        Dim B_BotHei As Integer = Girder_BotHei
        Dim L_TopHei As Integer = CInt(sHei)
        Dim L_BotHei As Integer = CInt(eHei)
        Dim bol As Integer = 0
        IsCrossHeight = IsCross(B_TopHei, B_BotHei, L_TopHei, L_BotHei, bol)
    End Function
    ''' <summary>
    ''' Height-overlap test against the existing beam fid on RealLCNO that uses its stored property
    ''' heights and section depth. Sloped beams are excluded.
    ''' </summary>
    Private Function IsCrossHeight(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal fid As Integer, ByVal curtype As Integer) As Boolean
        Dim newGride As New GraphyRec
        CadObj.GetRecByfid(RealLCNO, fid, newGride)
        Dim sHei As String = ""
        Dim eHei As String = ""
        Dim sHei2 As String = ""
        Dim propId As Integer = 0
        Dim idx1 As Integer = 0
        Dim idx2 As Integer = 0
        Dim idx3 As Integer = 0
        Dim nCur As Integer = 0
        '获取获取构建参数ID
        Call Getlay_cpt_itemIds(newGride.status, propId, idx1, idx2, idx3)
        Call Getlay_cpt_property(propId, pt1, sHei, pt2, eHei, Nothing, Nothing, nCur)

        ' With nCur = 1 the stored heights are not used; the type's default top height (or the
        ' floor height) becomes both the start and the end height.
        If nCur = 1 Then
            sHei = GetInsProperPapram(newGride.Type, "楼层 顶标高(mm)")
            If sHei = "取层高" Then
                sHei = GetFloorHeight(Getlayerfrom(CadObj.CurPaper))
            End If
            eHei = sHei
        Else
            ' A stored "取层高" start height is replaced by the floor height for both ends.
            If sHei = "取层高" Then
                sHei = GetFloorHeight(Getlayerfrom(CadObj.CurPaper))
                eHei = sHei
            End If
        End If
        Dim Gthick As Integer = 0
        Dim InsertPos As Integer = GetGirderHeightBytype(newGride.Type)
        Dim InsertPos2 As Integer = GetGirderHeightBytype(curtype)
        Dim SHEIGHT As Integer = 0
        ' Only a flat existing beam can cross. When its start and end heights differ, the function
        ' returns False, so no trimming or merging happens.
        If sHei = eHei Then
            SHEIGHT = CInt(sHei) - InsertPos
        Else
            Return False
        End If

        ' The new beam's top uses the same source rule as the other overload. Its bottom is the
        ' top minus the section depth of curtype.
        If Not IsNumeric(GirderAttribute.ComboDBG.Text) Then
            sHei2 = GetInsProperPapram(curtype, "楼层 顶标高(mm)")
            If sHei2 = "取层高" Then
                sHei2 = GetFloorHeight(Getlayerfrom(CadObj.CurPaper))
            End If
        Else
            sHei2 = GirderAttribute.ComboDBG.Text
        End If
        Gthick = CInt(sHei2) - InsertPos2
        Dim sHei3 As Integer = CInt(sHei2)
        Dim eHei3 As Integer = Gthick
        Dim B_TopHei As Integer = sHei3
        Dim B_BotHei As Integer = eHei3
        Dim L_TopHei As Integer = CInt(sHei)
        Dim L_BotHei As Integer = SHEIGHT
        Dim bol As Integer = 0
        ' Here B_ holds the new beam's range and L_ the existing beam's, the reverse of the other
        ' overload.
        IsCrossHeight = IsCross(B_TopHei, B_BotHei, L_TopHei, L_BotHei, bol)
    End Function
    ''' <summary>
    ''' Turns GetLinePtByMLR's segment pairs into a vertex list: the first start point, then each
    ''' segment's end. Example: [A, B, B, C] becomes [A, B, C].
    ''' </summary>
    Private Sub TranListToPs(ByVal rePs As ArrayList, ByRef ps() As PointDouble)
        ps = Nothing
        If rePs Is Nothing Then Exit Sub
        If rePs.Count = 0 Then Exit Sub
        ReDim ps(0)
        ps(0) = CType(rePs(0), PointDouble)
        For i As Integer = 0 To rePs.Count - 1 Step 2
            ReDim Preserve ps(ps.Length)
            ps(ps.Length - 1) = CType(rePs(i + 1), PointDouble)
        Next i
    End Sub
    ''' <summary>
    ''' Offsets the picked centre points according to the alignment text in the dialog and returns
    ''' start/end pairs, two per segment. "居中" (centred) keeps the points; "靠右" and "靠左" shift each
    ''' segment by half its wall thickness at +90 or −90 degrees; a number shifts by half the
    ''' thickness minus that number.
    ''' </summary>
    Public Sub GetLinePtByMLR(ByVal types() As Integer, ByVal ps() As PointDouble, ByRef rePs As ArrayList)
        '判断是否是以左边为起点

        '根据ps的长度来判定返回点种类 长度>2：返回2个点
        '                            长度=2：返回单个点（相对于呗中心线的点） 
        If ps Is Nothing Then Exit Sub
        ' Fewer than two points cannot form a segment, so rePs stays Nothing, which RightClick
        ' treats as a reset.
        If ps.Length = 0 Or ps.Length = 1 Then Exit Sub

        rePs = New ArrayList
        ' An empty alignment field brings the dialog up so that a value can be chosen.
        If GirderAttribute.ComboLeftWidth.Text = "" Then
            GirderAttribute.Show()
        End If
        Select Case GirderAttribute.ComboLeftWidth.Text
            Case "居中"
                '将原来的ps点加入到rePs
                For i As Integer = 0 To ps.Length - 2
                    rePs.Add(ps(i))
                    rePs.Add(ps(i + 1))
                Next i
            Case "靠右"
                ' Segment k is offset by half the thickness of types(k). The first point uses
                ' segment 0's offset.
                Dim Lwdith As Integer = CInt(GetWallPlyByType(types(0)) / 2)
                Dim Rwidth As Integer = 0
                Dim dangle As Double = 0
                dangle = GetLineAngle(ps(0), ps(1)) + 90
                rePs.Add(GetExtendPt(ps(0), dangle, Lwdith))

                ' At each interior vertex, GetLineLineIntOutPt gives the shared corner of the two
                ' offset lines, which is added twice so the two adjoining segments meet.
                For i As Integer = 1 To ps.Length - 2
                    Lwdith = CInt(GetWallPlyByType(types(i - 1)) / 2)
                    Rwidth = CInt(GetWallPlyByType(types(i)) / 2)
                    Dim pt3a As PointDouble = Nothing
                    GetLineLineIntOutPt(ps(i - 1), Lwdith, ps(i + 1), Rwidth, ps(i), pt3a)
                    ' When no corner is found, the vertex gets two separate points, both offset
                    ' perpendicular to the incoming segment by the left and right widths.
                    If IsPtDblNothing(pt3a) Then
                        dangle = GetLineAngle(ps(i - 1), ps(i)) + 90
                        rePs.Add(GetExtendPt(ps(i), dangle, Lwdith))
                        rePs.Add(GetExtendPt(ps(i), dangle, Rwidth))
                    Else
                        rePs.Add(pt3a)
                        rePs.Add(pt3a)
                    End If
                Next i
                Rwidth = CInt(GetWallPlyByType(types(ps.Length - 2)) / 2)
                dangle = GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) + 90
                rePs.Add(GetExtendPt(ps(ps.Length - 1), dangle, Rwidth))
            ' Same construction mirrored to the other side: −90 degrees, with the outgoing and
            ' incoming arguments swapped in the corner call.
            Case "靠左"
                Dim Lwdith As Integer = CInt(GetWallPlyByType(types(0)) / 2)
                Dim Rwidth As Integer = 0
                Dim dangle As Double = 0
                dangle = GetLineAngle(ps(0), ps(1)) - 90
                rePs.Add(GetExtendPt(ps(0), dangle, Lwdith))

                For i As Integer = 1 To ps.Length - 2
                    Lwdith = CInt(GetWallPlyByType(types(i - 1)) / 2)
                    Rwidth = CInt(GetWallPlyByType(types(i)) / 2)
                    Dim pt3a As PointDouble = Nothing
                    GetLineLineIntOutPt(ps(i + 1), Rwidth, ps(i - 1), Lwdith, ps(i), pt3a)
                    If IsPtDblNothing(pt3a) Then
                        dangle = GetLineAngle(ps(i - 1), ps(i)) - 90
                        rePs.Add(GetExtendPt(ps(i), dangle, Lwdith))
                        rePs.Add(GetExtendPt(ps(i), dangle, Rwidth))
                    Else
                        rePs.Add(pt3a)
                        rePs.Add(pt3a)
                    End If
                Next i
                Rwidth = CInt(GetWallPlyByType(types(ps.Length - 2)) / 2)
                dangle = GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) - 90
                rePs.Add(GetExtendPt(ps(ps.Length - 1), dangle, Rwidth))
            ' Numeric mode: example thickness 300 with the field set to 50 gives an offset of 150
            ' − 50 = 100 at +90 degrees. Non-numeric text is reset to "0" first.
            Case Else  '按长度
                If Not IsNumeric(GirderAttribute.ComboLeftWidth.Text) Then
                    GirderAttribute.ComboLeftWidth.Text = "0"
                End If
                Dim Lwdith As Integer = CInt(GetWallPlyByType(types(0)) / 2) - CInt(GirderAttribute.ComboLeftWidth.Text)
                Dim Rwidth As Integer = 0
                Dim dangle As Double = 0
                dangle = GetLineAngle(ps(0), ps(1)) + 90
                rePs.Add(GetExtendPt(ps(0), dangle, Lwdith))
                Dim LeftPt1 As PointDouble = Nothing
                Dim LeftPt2 As PointDouble = Nothing
                Dim RightPt1 As PointDouble = Nothing
                Dim RightPt2 As PointDouble = Nothing
                Dim CrossPt As PointDouble = Nothing

                ' Each interior vertex intersects the offset copies of the incoming and outgoing
                ' segments, each offset by the width of its own type.
                For i As Integer = 1 To ps.Length - 2
                    '计算左线的偏移值 计算有线的偏移值 2个平行线的交点 加入

                    LeftPt1 = ps(i - 1)
                    LeftPt2 = ps(i)
                    RightPt1 = ps(i)
                    RightPt2 = ps(i + 1)

                    Lwdith = CInt(GetWallPlyByType(types(i - 1)) / 2) - CInt(GirderAttribute.ComboLeftWidth.Text)
                    Rwidth = CInt(GetWallPlyByType(types(i)) / 2) - CInt(GirderAttribute.ComboLeftWidth.Text)

                    dangle = GetLineAngle(LeftPt1, LeftPt2) + 90
                    LeftPt1 = GetExtendPt(LeftPt1, dangle, Lwdith)
                    LeftPt2 = GetExtendPt(LeftPt2, dangle, Lwdith)

                    dangle = GetLineAngle(RightPt1, RightPt2) + 90
                    RightPt1 = GetExtendPt(RightPt1, dangle, Rwidth)
                    RightPt2 = GetExtendPt(RightPt2, dangle, Rwidth)
                    CrossPt = Nothing
                    CrossPt = GetTowLineIntersecPt(LeftPt1, LeftPt2, RightPt1, RightPt2)
                    If IsPtDblNothing(CrossPt) Then
                        dangle = GetLineAngle(ps(i - 1), ps(i)) + 90
                        rePs.Add(GetExtendPt(ps(i), dangle, Lwdith))
                        rePs.Add(GetExtendPt(ps(i), dangle, Rwidth))
                    Else
                        rePs.Add(CrossPt)
                        rePs.Add(CrossPt)
                    End If
                Next i

                ' The last point is offset using the last segment's type and direction.
                Rwidth = CInt(GetWallPlyByType(types(ps.Length - 2)) / 2) - CInt(GirderAttribute.ComboLeftWidth.Text)
                dangle = GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) + 90
                rePs.Add(GetExtendPt(ps(ps.Length - 1), dangle, Rwidth))
        End Select
    End Sub

    ''' <summary>
    ''' Fills SrcPs with a closed outline of half the current type's width around the vertex list
    ''' Ps. Left-side points run forward from index 0, right-side points run backward from index
    ''' 2n−1, and the last index repeats SrcPs(0).
    ''' </summary>
    Private Function SetPs(ByVal Ps() As PointDouble) As Boolean
        If Ps Is Nothing OrElse Ps.Length < 2 Then Return False
        ' ReDim to Ps.Length·2 gives 2n+1 slots: for n = 3 these are indices 0 to 6, with 0–2 on
        ' the left, 3–5 on the right and 6 closing.
        ReDim SrcPs(Ps.Length * 2)
        Dim tmpLinePs(1) As PointDouble
        ' With one segment, the outline is a rectangle stored in the order left start, left end,
        ' right end, right start, and back to left start.
        If Ps.Length = 2 Then
            '无图形
            Dim width As Integer = 0
            width = GetGirderWidth(DBOperationClass.GetPubId(GetCurType)) '轨道墙练习时，用g_curtype，轨道底墙的练习时用轨道墙的类型。后续处理
            width = CInt(width / 2)  '半径
            tmpLinePs(0) = Ps(0)
            tmpLinePs(1) = Ps(1)
            '------------------------------------------------------------------------------------------------------------------------
            '将线条偏移到两边
            MoveByCross(tmpLinePs(0), tmpLinePs(1), width)
            SrcPs(0) = tmpLinePs(0)
            SrcPs(1) = tmpLinePs(1)
            tmpLinePs(0) = Ps(0)
            tmpLinePs(1) = Ps(1)
            MoveByCross(tmpLinePs(0), tmpLinePs(1), -width)
            SrcPs(SrcPs.Length - 2) = tmpLinePs(0)
            SrcPs(SrcPs.Length - 3) = tmpLinePs(1)
            SrcPs(SrcPs.Length - 1) = SrcPs(0)
        Else
            Dim width As Integer = 0
            width = GetGirderWidth(DBOperationClass.GetPubId(GetCurType)) '轨道墙练习时，用g_curtype，轨道底墙的练习时用轨道墙的类型。后续处理
            width = CInt(width / 2)  '半径
            tmpLinePs(0) = Ps(0)
            tmpLinePs(1) = Ps(1)
            MoveByCross(tmpLinePs(0), tmpLinePs(1), width)
            SrcPs(0) = tmpLinePs(0)
            tmpLinePs(0) = Ps(0)
            tmpLinePs(1) = Ps(1)
            MoveByCross(tmpLinePs(0), tmpLinePs(1), -width)
            SrcPs(SrcPs.Length - 2) = tmpLinePs(0)
            SrcPs(SrcPs.Length - 1) = SrcPs(0)
            ' Interior vertex i+1 sets SrcPs(i+1) on the left and SrcPs(2n−2−i) on the right.
            For i As Integer = 0 To Ps.Length - 3
                ' For a repeated vertex the incoming segment is reversed and offset. The angle
                ' test against the previous left point decides which offset belongs to the left
                ' side (tolerance 0.1).
                If IsSamePoint(Ps(i + 1), Ps(i + 2)) Then
                    tmpLinePs(0) = Ps(i + 1)
                    tmpLinePs(1) = Ps(i)
                    MoveByCross(tmpLinePs(0), tmpLinePs(1), width)

                    If Math.Abs(GetLineAngle(SrcPs(i), tmpLinePs(0)) - GetLineAngle(Ps(i), Ps(i + 1))) < 0.1 Then
                        SrcPs(i + 1) = tmpLinePs(0)
                        tmpLinePs(0) = Ps(i + 1)
                        tmpLinePs(1) = Ps(i)
                        MoveByCross(tmpLinePs(0), tmpLinePs(1), -width)
                        SrcPs(SrcPs.Length - i - 3) = tmpLinePs(0)
                    Else
                        SrcPs(SrcPs.Length - i - 3) = tmpLinePs(0)
                        tmpLinePs(0) = Ps(i + 1)
                        tmpLinePs(1) = Ps(i)
                        MoveByCross(tmpLinePs(0), tmpLinePs(1), -width)
                        SrcPs(i + 1) = tmpLinePs(0)
                    End If
                ElseIf Math.Abs(GetLineAngle(Ps(i), Ps(i + 1)) - GetLineAngle(Ps(i + 2), Ps(i + 1))) < 0.1 Then
                    tmpLinePs(0) = Ps(i + 1)
                    tmpLinePs(1) = Ps(i)
                    MoveByCross(tmpLinePs(0), tmpLinePs(1), width)
                    If Math.Abs(GetLineAngle(SrcPs(i), tmpLinePs(0)) - GetLineAngle(Ps(i), Ps(i + 1))) < 0.1 Then
                        SrcPs(i + 1) = tmpLinePs(0)
                        tmpLinePs(0) = Ps(i + 1)
                        tmpLinePs(1) = Ps(i)
                        MoveByCross(tmpLinePs(0), tmpLinePs(1), -width)
                        SrcPs(SrcPs.Length - i - 3) = tmpLinePs(0)
                    Else
                        SrcPs(SrcPs.Length - i - 3) = tmpLinePs(0)
                        tmpLinePs(0) = Ps(i + 1)
                        tmpLinePs(1) = Ps(i)
                        MoveByCross(tmpLinePs(0), tmpLinePs(1), -width)
                        SrcPs(i + 1) = tmpLinePs(0)
                    End If
                Else
                    ' For an ordinary corner, SrcLineAdjust returns the two mitred corner points.
                    ' The angle test then assigns them to the left and right sides.
                    SrcLineAdjust(Ps(i), Ps(i + 2), Ps(i + 1), width, tmpLinePs)
                    If Math.Abs(GetLineAngle(SrcPs(i), tmpLinePs(0)) - GetLineAngle(Ps(i), Ps(i + 1))) < 0.1 Then
                        SrcPs(i + 1) = tmpLinePs(0)
                        SrcPs(SrcPs.Length - i - 3) = tmpLinePs(1)
                    Else
                        SrcPs(i + 1) = tmpLinePs(1)
                        SrcPs(SrcPs.Length - i - 3) = tmpLinePs(0)
                    End If
                End If
            Next i
            ' The last vertex fills the two middle slots, n−1 and n. If the last two vertices
            ' coincide, the neighbouring outline points are copied instead.
            tmpLinePs(0) = Ps(Ps.Length - 1)
            tmpLinePs(1) = Ps(Ps.Length - 2)
            If IsSamePoint(tmpLinePs(0), tmpLinePs(1)) Then
                SrcPs(CInt((SrcPs.Length - 1) / 2) - 1) = SrcPs(CInt((SrcPs.Length - 1) / 2) - 2)
                SrcPs(CInt((SrcPs.Length - 1) / 2)) = SrcPs(CInt((SrcPs.Length - 1) / 2) + 1)
            Else
                ' The side is again chosen by comparing the direction from the previous left point
                ' with the last segment's direction; a mismatch swaps the two offsets.
                MoveByCross(tmpLinePs(0), tmpLinePs(1), width)
                SrcPs(CInt((SrcPs.Length - 1) / 2) - 1) = tmpLinePs(0)
                If Math.Abs(GetLineAngle(SrcPs(CInt((SrcPs.Length - 1) / 2) - 2), tmpLinePs(0)) - GetLineAngle(Ps(Ps.Length - 2), Ps(Ps.Length - 1))) < 0.1 Then
                    SrcPs(CInt((SrcPs.Length - 1) / 2) - 1) = tmpLinePs(0)
                    tmpLinePs(0) = Ps(Ps.Length - 1)
                    tmpLinePs(1) = Ps(Ps.Length - 2)
                    MoveByCross(tmpLinePs(0), tmpLinePs(1), -width)
                    SrcPs(CInt((SrcPs.Length - 1) / 2)) = tmpLinePs(0)
                Else
                    tmpLinePs(0) = Ps(Ps.Length - 1)
                    tmpLinePs(1) = Ps(Ps.Length - 2)
                    MoveByCross(tmpLinePs(0), tmpLinePs(1), -width)
                    SrcPs(CInt((SrcPs.Length - 1) / 2) - 1) = tmpLinePs(0)
                    tmpLinePs(0) = Ps(Ps.Length - 1)
                    tmpLinePs(1) = Ps(Ps.Length - 2)
                    MoveByCross(tmpLinePs(0), tmpLinePs(1), width)
                    SrcPs(CInt((SrcPs.Length - 1) / 2)) = tmpLinePs(0)

                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns the two outline corners at vertex Cpt between the segments pt1→Cpt and Cpt→pt2,
    ''' offset by ±width.
    ''' </summary>
    Private Sub SrcLineAdjust(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Cpt As PointDouble, ByVal width As Integer, ByRef Ps() As PointDouble)
        Dim leftPs() As PointDouble
        Dim reftPs(1) As PointDouble
        ReDim leftPs(1)
        leftPs(0) = pt1
        leftPs(1) = Cpt
        MathClass.MoveByCross(leftPs(0), leftPs(1), width)
        reftPs(0) = pt1
        reftPs(1) = Cpt
        MathClass.MoveByCross(reftPs(0), reftPs(1), -width)

        '判断中间线条的角度是否一致 
        ReDim Ps(1)
        ' When both segments run in the same direction (within 0.01), the plain offset ends at Cpt
        ' are the corners, because offset lines that are parallel have no intersection.
        If Math.Abs(GetLineAngle(pt1, Cpt) - GetLineAngle(Cpt, pt2)) < 0.01 Then
            Ps(0) = leftPs(1)
            Ps(1) = reftPs(1)
        Else
            ' Otherwise each corner is the intersection of the offset lines on one side, with the
            ' argument order swapped to get the opposite side.
            GetLineLineIntOutPt(pt1, width, pt2, width, Cpt, Ps(0))
            GetLineLineIntOutPt(pt2, width, pt1, width, Cpt, Ps(1))
        End If


    End Sub

    ''' <summary>
    ''' Returns the tool to its start state: point-to-point picking with length tips, the prompt
    ''' "请拾取点", a pen cursor, and an empty trace.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(TipType.ShowLen, "", "")
        CadObj.SetTool(ToolInfo.PointToPoint, Nothing, True)
        CadObj.SetStatusTip("请拾取点")
        CadObj.SetCursor(CursorType.Pen)
        ' The trace and both point arrays are cleared together, so TracePs and Curtypes stay the
        ' same length.
        CadObj.ResetTracePS()
        Curtypes = Nothing
        TracePs = Nothing
    End Sub
End Class
