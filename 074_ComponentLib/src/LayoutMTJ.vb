' Two interactive editing tools built on LayMTJClass, each driven by the host's mouse, key and
' text-entry callbacks through CadObj. MTJTipClass works in stages: the user selects components,
' right-clicks, then picks three support points, each followed by a typed height. The heights and
' points are turned into a tilt angle, which is written as a parameter record on each selected
' component. OffMTJClass has the user pick one edge of a component outline, enter an offset
' distance (typed or from two clicks), then click a side. It rebuilds the outline with that edge
' moved, stores a copied parameter record and moves the label. Both classes keep per-command state
' in fields that SetInitState clears after each completed edit.
Imports CadLib
Imports Func
Public Class MTJTipClass
    Inherits LayMTJClass
    ''' <summary>
    ''' Becomes True on the right-click that ends selection; after that, left clicks pick support
    ''' points instead of selecting components.
    ''' </summary>
    Dim RightFlag As Boolean = False
    ''' <summary>
    ''' True once a height has been typed for the latest point, allowing the next point to be
    ''' picked. Clicks made while it is False are ignored.
    ''' </summary>
    Dim LeftFlag As Boolean = False
    ''' <summary>
    ''' Support points in the order picked. GetTipMTJAngle later reorders them and overwrites entry
    ''' 1.
    ''' </summary>
    Dim SupportPs As PointDouble() = Nothing
    ''' <summary>
    ''' Heights matching SupportPs by index. TextEnter never lets this array grow longer than
    ''' SupportPs.
    ''' </summary>
    Dim SupportPtHeight() As Integer = Nothing
    Public Sub New()
    End Sub
    ''' <summary>
    ''' InitLayer runs before SetInitState, and the height-type dialog stays open until Leave closes
    ''' it.
    ''' </summary>
    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()
        Call HeightTypeDlg.Show()
    End Sub
    Private Sub SetInitState()
        '' 设置工具和数组

        ReDim CNOArry(1)
        ' Both component types can be selected, but EditMTJ writes only under RealMTCNO.
        CNOArry(0) = RealMTCNO
        CNOArry(1) = RealMTFCNO
        CadObj.SetTool(ToolInfo.ByLayerToolWithText, CNOArry, True)

        '' 设置提示名称
        CadObj.SetTipInfo(TipType.BarTip, "请选择满堂基", "")
        CadObj.SetStatusTip("请选择满堂基")

        '' 设置 鼠标状态
        CadObj.SetCursor(CursorType.Edit)

        '' 复位
        CadObj.ResetTracePS()
        ' Clearing both flags and both arrays starts a new selection-then-three-points pass.
        RightFlag = False
        LeftFlag = False
        SupportPs = Nothing
        SupportPtHeight = Nothing
        CadObj.ClearSelected(True)
    End Sub

    ''' <summary>
    ''' 回车执行
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' The first height creates the array and later heights append to it. Non-numeric text,
        ' and a height with no support point waiting for it, are ignored.
        If Not IsNumeric(Value1) Then Exit Sub
        If SupportPs Is Nothing Then Exit Sub
        ' A height must follow a picked point, so a second height for the same point is dropped.
        If SupportPtHeight IsNot Nothing AndAlso SupportPtHeight.Length >= SupportPs.Length Then Exit Sub
        If SupportPtHeight Is Nothing Then
            ReDim SupportPtHeight(0)
            Dim height As Integer = 0
            ' When IsxdHeight is False, the input is read as an absolute elevation, and the floor
            ' elevation is subtracted after both are scaled by 1000. For example, 3.5 on a floor
            ' at 3.0 gives 3500 - 3000 = 500. Otherwise the text is taken as the relative height
            ' directly.
            If HeightTypeDlg.IsxdHeight = False Then
                Dim tipFloorHeight As Double = PaperClass.GetfloorLDMBG(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper))
                height = Value1 * 1000 - tipFloorHeight * 1000
            Else
                height = Value1
            End If
            ' Assigning into an Integer rounds any fractional result.
            SupportPtHeight(0) = height
            ' Setting LeftFlag lets LeftClick accept the second point.
            LeftFlag = True
            CadObj.SetTool(ToolInfo.Line, Nothing, True)
            CadObj.SetTipInfo(TipType.BarTip, "请选择要设置标高的第二个支撑点：", "")
        Else
            CadObj.NewStep()
            Dim height As Integer = 0
            If HeightTypeDlg.IsxdHeight = False Then
                Dim tipFloorHeight As Double = PaperClass.GetfloorLDMBG(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper))
                height = Value1 * 1000 - tipFloorHeight * 1000
            Else
                height = Value1
            End If
            ' Each later height grows the array by one and stores the value in the new last slot.
            ReDim Preserve SupportPtHeight(SupportPtHeight.Length)
            SupportPtHeight(SupportPtHeight.Length - 1) = height
            CadObj.SetTipInfo(TipType.BarTip, "请选择要设置标高的第三个支撑点：", "")
            LeftFlag = True
            ' Only the third height triggers the calculation. Earlier heights just prompt for the
            ' next point.
            If SupportPtHeight.Length > 2 Then
                DeleteTempDrawing()
                CadObj.NewStep()
                ' A result of -1 means the points are all level or collinear. Nothing is edited,
                ' and the tool restarts.
                Dim mtjAngle As Double = GetTipMTJAngle()
                If mtjAngle = -1 Then
                    CadObj.Repaint(1)
                    SetInitState()
                    Return
                End If
                ' A tilt of 0.1 degrees or less is treated as flat, and the components are left
                ' unchanged.
                If Math.Abs(mtjAngle - 0) > 0.1 Then
                    For i As Integer = 0 To CadObj.SelectFid.Length - 1
                        EditMTJ(CadObj.SelectFid(i), SupportPs(0), SupportPs(1), SupportPs(2), mtjAngle)
                    Next
                End If
                CadObj.Repaint(1)
                SetInitState()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Once RightFlag is set, later right-clicks do nothing. Without a selection, the click resets
    ''' the tool the same way as a key press.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If RightFlag = False Then
            '' 如果没有选中构件，则返回
            If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length = 0 Then
                KeyPress(0)
                Return
            End If
            '' 设置状态
            CadObj.SetTipInfo(TipType.BarTip, "请选择要设置标高的第一个支撑点：", "")
            CadObj.SetTool(ToolInfo.Line, Nothing, True)
            RightFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Each point comes from the first traced point, and the trace is reset afterwards so the next
    ''' click starts a fresh trace.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If RightFlag = False Then
            CadObj.GetSelectedObj()
        Else
            ' The first point needs no height before it. Every later point requires LeftFlag,
            ' which TextEnter sets.
            If SupportPs Is Nothing Then
                ReDim SupportPs(0)
                SupportPs(0) = CadObj.TraceReal(0)
                TempDrawing(SupportPs(0))
                CadObj.Repaint(1)
                CadObj.ResetTracePS()
                CadObj.SetTipInfo(TipType.Text, "请输入标高", "")
            ElseIf LeftFlag = True Then
                ' Points 2 and 3 clear LeftFlag so a height must be typed before the next click. A
                ' fourth click while three points exist matches no branch and is ignored.
                If SupportPs.Length = 1 Then
                    ReDim Preserve SupportPs(1)
                    SupportPs(1) = CadObj.TraceReal(0)
                    LeftFlag = False
                    TempDrawing(SupportPs(1))
                    CadObj.Repaint(1)
                    CadObj.ResetTracePS()
                    CadObj.SetTipInfo(TipType.Text, "请输入标高", "")
                ElseIf SupportPs.Length = 2 Then
                    ReDim Preserve SupportPs(2)
                    SupportPs(2) = CadObj.TraceReal(0)
                    LeftFlag = False
                    TempDrawing(SupportPs(2))
                    CadObj.SetTipInfo(TipType.Text, "请输入标高", "")
                    CadObj.Repaint(1)
                    CadObj.ResetTracePS()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Any key press, and a right-click with nothing selected, both go to ResetState.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    ''' <summary>
    ''' Closes the dialog opened in Init, removes the temporary point markers, clears state and
    ''' redraws.
    ''' </summary>
    Public Overrides Sub Leave()
        HeightTypeDlg.Close()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Returns the tilt in degrees, or -1 on failure. The function also reorders both support
    ''' arrays and replaces SupportPs(1) with the second point of a reference line that EditMTJ
    ''' passes on.
    ''' </summary>
    Private Function GetTipMTJAngle() As Double
        ' After sorting, index 0 is the lowest point and index 2 the highest, with each point kept
        ' paired with its height.
        sort(SupportPtHeight, SupportPs)
        ' If the lowest and highest heights are equal, all three are equal, so there is no slope.
        If SupportPtHeight(0) = SupportPtHeight(2) Then Return -1
        Dim a, b As Double
        Dim pt As PointDouble
        '' 求边长
        Dim a1 As Integer = SupportPtHeight(1) - SupportPtHeight(0)
        Dim a2 As Integer = SupportPtHeight(2) - SupportPtHeight(1)
        ''  长度1
        If a2 = 0 Then
            Dim sdf As Double
            ' The point from NormalLineInterSect becomes SupportPs(1), but only after sdf has been
            ' checked for zero.
            Dim s As PointDouble = ComponentMath.NormalLineInterSect(SupportPs(0), SupportPs(1), SupportPs(2))
            sdf = ComponentMath.GetPtToLine(SupportPs(1), SupportPs(2), SupportPs(0))
            If sdf = 0 Then
                MsgBox("支撑点不能再一条直线上！")
                Return -1
            End If
            SupportPs(1) = s
            ' Tilt is the arctangent of rise over run, converted to degrees. For example, a1 = 500
            ' and sdf = 1000 give atan(0.5), about 26.57 degrees.
            Return Math.Atan(a1 / sdf) * 180 / Math.PI
        End If
        ' The distance between points 1 and 2 is scaled by a1/a2. For example, a distance of 2000
        ' with a1 = 300 and a2 = 600 gives 1000. GetExtendPt then uses this length, rounded by
        ' CInt, to place a new point 1 from points 2 and 1.
        b = ComponentMath.CalcDistance(SupportPs(1), SupportPs(2))
        b = a1 / a2 * b
        '真实长度
        SupportPs(1) = ComponentMath.GetExtendPt(SupportPs(2), SupportPs(1), CInt(b))
        '' 求出两边夹角
        a = ComponentMath.GetTowLinesAngle(SupportPs(2), SupportPs(0), SupportPs(1))
        ' An angle within 0.1 of 0 or 180 degrees means the points are collinear, so no tilt is
        ' returned.
        If Math.Abs(a - 180) < 0.1 Or Math.Abs(a - 0) < 0.1 Then
            MsgBox("支撑点不能再一条直线上！")
            Return -1
        End If
        ' Folding angles above 180 degrees keeps the sine in the next step non-negative.
        If a > 180 Then a = 360 - a
        '' 求高度
        b = ComponentMath.CalcDistance(SupportPs(2), SupportPs(1))
        b = Math.Sin(a / 180 * Math.PI) * b
        ' Point 1 is replaced by a point 1000 units from point 0, at 90 degrees to the direction
        ' EnsurEddyAngle returns for the three points.
        pt = ComponentMath.GetExtendPt(SupportPs(0), ComponentMath.EnsurEddyAngle(SupportPs(0), SupportPs(1), SupportPs(2)) + 90, 1000)
        SupportPs(1) = pt
        ' For example, a total rise of 900 over a run of 1800 gives atan(0.5), about 26.57
        ' degrees.
        Return Math.Atan((a1 + a2) / b) * 180 / Math.PI
    End Function
    ''' <summary>
    ''' An exchange sort into ascending height order. Each swap moves the point with its height, so
    ''' the two arrays stay index-aligned.
    ''' </summary>
    Private Sub sort(ByRef ps() As Integer, ByRef pt() As PointDouble)
        ' These starting values are only scratch, because each swap overwrites them before use.
        Dim a As Integer = ps(0)
        Dim ptd As PointDouble = pt(0)
        For i As Integer = 0 To ps.Length - 2
            For j As Integer = i + 1 To ps.Length - 1
                If ps(i) > ps(j) Then
                    a = ps(j)
                    ptd = pt(j)
                    ps(j) = ps(i)
                    pt(j) = pt(i)
                    ps(i) = a
                    pt(i) = ptd
                End If
            Next
        Next
    End Sub

    Private Sub EditMTJ(ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt3 As PointDouble, ByVal angle As Double)
        ' Index 0 holds the lowest height, because GetTipMTJAngle has already sorted the array.
        Dim height As Integer = SupportPtHeight(0)
        ' The new parameter id is stored in the record's status field, which links the component
        ' to its tilt parameters.
        Dim cpt_id As Integer = LayParamClass.ApendTipBoardPapram(CadObj, RealMTCNO, fid, pt1, pt2, angle, height)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(RealMTCNO, fid, rec)
        rec.status = cpt_id
        Dim tbPolyLine As GraphicsBlock = CadObj.GetObjValue(RealMTCNO, fid)
        ' The component's current geometry is saved back unchanged, so only the record, and the
        ' color set next, differ.
        CadObj.EditObject(RealMTCNO, fid, tbPolyLine, rec)
        CadObj.SetGraphyColor(RealMTCNO, fid, 2)
    End Sub

End Class

''' <summary>
''' 自定义偏移类
''' </summary>
Public Class OffMTJClass
    Inherits LayMTJClass
    ''' <summary>
    ''' Offset distance, set either by typed text or by the distance between two clicks in step 1.
    ''' </summary>
    Dim OffLength As Double
    ''' <summary>
    ''' Picked edge pieces, index-aligned with selectfids, which holds the id of the component each
    ''' piece came from.
    ''' </summary>
    Dim SelectObjs() As GraphicsBlock = Nothing
    Dim selectfids() As Integer = Nothing
    ''' <summary>
    ''' 0 = pick an edge, 1 = enter the distance, 2 = click the side. stepCounts counts clicks
    ''' within step 1.
    ''' </summary>
    Dim Stepcount As Integer = 0
    Dim stepCounts As Integer = 0
    Public Sub New()
        OffLength = 0
    End Sub
    Public Overrides Sub Init()
        SetInitState()
    End Sub
    ''' <summary>
    ''' 回车执行
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' A typed distance only counts in step 1; text that is not a number is ignored.
        If Stepcount = 1 Then
            If Not IsNumeric(Value1) Then Exit Sub
            Stepcount = 2
            ' Typing the distance skips the two-click measurement. stepCounts is left as it was
            ' and is cleared later by SetInitState.
            OffLength = Value1
            CadObj.SetTipInfo(TipType.BarTip, "请选择方向", "")
            CadObj.SetTool(ToolInfo.Line, Nothing, True)
            CadObj.Repaint(1)
        End If
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    ''' <summary>
    ''' A right-click always cancels through ResetState, whatever the step.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Stepcount = 0 Then
            CadObj.GetSelectedObj()
            ' Only the first selected id is used, and the click point tells GetPartObj which part
            ' of that component was meant.
            If CadObj.SelectFid Is Nothing = False Then
                If CadObj.SelectFid.Length = 0 Then Return
                GetSelectObj(RealMTCNO, CadObj.SelectFid(0), CadObj.TraceReal(0))
                CadObj.ResetTracePS()
                CadObj.ClearSelected(True)
                CadObj.Repaint(1)
                ' If no part was found, the tool stays in step 0 so the user can pick again.
                If SelectObjs Is Nothing Then Return
                CadObj.SetTipInfo(TipType.Text, "请选择偏移的距离", "0")
                CadObj.SetTool(ToolInfo.LinePanel, Nothing, True)
                Stepcount = 1
            End If
        ElseIf Stepcount = 1 Then
            ' The first click in step 1 only moves the prompt on. The second click measures
            ' between the first two traced points.
            If stepCounts = 0 Then
                CadObj.SetTipInfo(TipType.BarTip, "下一点", "")
                stepCounts = 1
            Else
                Stepcount = 2
                OffLength = ComponentMath.CalcDistance(CadObj.TraceReal(0), CadObj.TraceReal(1))
                CadObj.SetTipInfo(TipType.BarTip, "请选择方向", "")
                CadObj.SetTool(ToolInfo.Line, Nothing, True)
            End If
        ElseIf Stepcount = 2 Then
            ' The side click is passed to GetBoardObj to decide which side of the edge the offset
            ' goes.
            CadObj.NewStep()
            For i As Integer = 0 To SelectObjs.Length - 1
                Dim upObject As UnionBlock = Nothing
                ' A False result stops the loop at once and skips the reset below. A Nothing
                ' result only skips that component.
                If GetBoardObj(RealMTCNO, selectfids(i), SelectObjs(i), CadObj.TraceReal(0), upObject) = False Then Return
                If upObject Is Nothing Then Continue For
                EditBoard(upObject, RealMTCNO, selectfids(i))
            Next
            SetInitState()
            CadObj.Repaint(1)
        End If
    End Sub
    ''' <summary>
    ''' Adds the part of component fid nearest pt to the two parallel arrays, growing both by one.
    ''' Nothing is added if the component or part is missing.
    ''' </summary>
    Private Sub GetSelectObj(ByVal fno As Integer, ByVal fid As Integer, ByVal pt As PointDouble)
        Dim selectObj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If selectObj Is Nothing Then Return
        Dim upObject As GraphicsBlock = Nothing
        GetPartObj(fno, fid, pt, upObject)
        If upObject Is Nothing = False Then
            If SelectObjs Is Nothing Then
                ReDim selectfids(0)
                ReDim SelectObjs(0)
            Else
                ReDim Preserve SelectObjs(SelectObjs.Length)
                ReDim Preserve selectfids(selectfids.Length)
            End If
            SelectObjs(SelectObjs.Length - 1) = upObject
            selectfids(selectfids.Length - 1) = fid
        End If
    End Sub

    ''' <summary>
    ''' Builds the outline with the selected edge moved OffLength to the click side. Members of a
    ''' union outline are copied except the moved edge. Neighbouring polylines are either trimmed
    ''' at, or joined to, the offset line. Returns True for a union or polyline source; a polyline
    ''' source yields reObj = Nothing.
    ''' </summary>
    Private Function GetBoardObj(ByVal fno As Integer, ByVal fid As Integer, ByVal selectObj As GraphicsBlock, ByVal pt As PointDouble, ByRef reObj As UnionBlock) As Boolean
        reObj = Nothing
        If selectObj Is Nothing Then Return False
        Dim startPs As PointDouble
        Dim endPs As PointDouble
        selectObj.GetBegEndPoint(startPs, endPs)
        ' Both endpoints move in the same direction. That direction is perpendicular to what
        ' EnsurEddyAngle returns for the edge and the click point, so the side follows the click.
        Dim angle As Double = ComponentMath.EnsurEddyAngle(startPs, endPs, pt) + 90
        Dim offStartPs, offEndPs As New PointDouble
        offStartPs = ComponentMath.GetExtendPt(startPs, angle, OffLength)
        offEndPs = ComponentMath.GetExtendPt(endPs, angle, OffLength)
        ' The offset line is used only to find where neighbouring members cross it.
        Dim lineobj As GraphicsBlock = LayerObjectClass.ConstructGraphy(offStartPs, offEndPs)
        Dim SourceObj As GraphicsBlock
        Dim InterceptPts() As PointDouble = Nothing
        SourceObj = CadObj.GetObjValue(fno, fid)
        If SourceObj Is Nothing Then Return False
        '如果是联合体
        If TypeOf (SourceObj) Is UnionBlock Then
            Dim SoureObjUnion As UnionBlock = SourceObj
            Dim GpSetObj As GraphicsBlock
            Dim GpStart As PointDouble
            Dim GpEnd As PointDouble
            '遍历每个对象，获取交点
            For j As Integer = 1 To SoureObjUnion.data.Count
                GpSetObj = SoureObjUnion.data(j)
                GpSetObj.GetBegEndPoint(GpStart, GpEnd)
                ' The member matching the selected edge in the same direction is left out, because
                ' its offset copy is built from the intercepts.
                If ComponentMath.IsSamePoint(GpStart, startPs) AndAlso ComponentMath.IsSamePoint(GpEnd, endPs) Then Continue For
                ' The branches below handle members that start at either edge endpoint. Members
                ' that touch the edge but are not PolyLineBlock are not added at all.
                If ComponentMath.IsSamePoint(startPs, GpStart) Or ComponentMath.IsSamePoint(endPs, GpStart) Then
                    If TypeOf (SoureObjUnion.data(j)) Is PolyLineBlock Then
                        ' A member crossing the offset line is trimmed there. A member that misses
                        ' the line is kept whole and joined to the offset point by a connector.
                        Dim st As PointDouble = LayerObjectClass.GetTowGraphyPt(lineobj, GpSetObj)
                        If ComponentMath.IsPtDblNothing(st) Then

                            ' Keeps the neighbour, adds a connector from the shared start point to
                            ' its offset point, and records that offset point as an intercept.
                            If ComponentMath.IsSamePoint(startPs, GpStart) Then
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(GpSetObj)
                                    GpSetObj = LayerObjectClass.ConstructGraphy(startPs, offStartPs)
                                    reObj.data.Add(GpSetObj)
                                Else
                                    reObj.data.Add(GpSetObj)
                                    GpSetObj = LayerObjectClass.ConstructGraphy(startPs, offStartPs)
                                    reObj.data.Add(GpSetObj)
                                End If
                                ' Intercepts are collected in pairs. The second one closes the new
                                ' offset edge by joining it to the first.
                                If InterceptPts Is Nothing Then
                                    ReDim InterceptPts(0)
                                    InterceptPts(0) = offStartPs
                                Else
                                    ReDim Preserve InterceptPts(1)
                                    InterceptPts(1) = offStartPs
                                    ' The segment between the two intercepts is the moved edge
                                    ' itself.
                                    GpSetObj = LayerObjectClass.ConstructGraphy(InterceptPts(0), InterceptPts(1))
                                    If reObj Is Nothing Then
                                        reObj = New UnionBlock
                                        reObj.data.Add(GpSetObj)
                                    Else
                                        reObj.data.Add(GpSetObj)
                                    End If
                                End If

                            Else
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(GpSetObj)
                                    GpSetObj = LayerObjectClass.ConstructGraphy(endPs, offEndPs)
                                    reObj.data.Add(GpSetObj)
                                Else
                                    reObj.data.Add(GpSetObj)
                                    GpSetObj = LayerObjectClass.ConstructGraphy(endPs, offEndPs)
                                    reObj.data.Add(GpSetObj)
                                End If
                                If InterceptPts Is Nothing Then
                                    ReDim InterceptPts(0)
                                    InterceptPts(0) = offEndPs
                                Else
                                    ReDim Preserve InterceptPts(1)
                                    InterceptPts(1) = offEndPs
                                    GpSetObj = LayerObjectClass.ConstructGraphy(InterceptPts(0), InterceptPts(1))
                                    If reObj Is Nothing Then
                                        reObj = New UnionBlock
                                        reObj.data.Add(GpSetObj)
                                    Else
                                        reObj.data.Add(GpSetObj)
                                    End If
                                End If
                            End If
                        Else
                            '相交
                            If InterceptPts Is Nothing Then
                                ' For example, an edge (0,0)-(1000,0) offset by 200 upward, with a
                                ' neighbour (0,0)-(0,500), would give an intercept at (0,200) if
                                ' GetTowGraphyPt returns that crossing.
                                ReDim InterceptPts(0)
                                InterceptPts(0) = st
                            Else
                                ReDim Preserve InterceptPts(1)
                                InterceptPts(1) = st
                                GpSetObj = LayerObjectClass.ConstructGraphy(InterceptPts(0), InterceptPts(1))
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(GpSetObj)
                                Else
                                    reObj.data.Add(GpSetObj)
                                End If
                            End If
                            ' When the crossing is the member's far end, no trimmed piece is
                            ' needed.
                            If ComponentMath.IsSamePoint(GpEnd, st) = True Then Continue For
                            '单边
                            GpSetObj = LayerObjectClass.ConstructGraphy(GpEnd, st)
                            If reObj Is Nothing Then
                                reObj = New UnionBlock
                                reObj.data.Add(GpSetObj)
                            Else
                                reObj.data.Add(GpSetObj)
                            End If
                        End If
                    End If
                ElseIf ComponentMath.IsSamePoint(startPs, GpEnd) Or ComponentMath.IsSamePoint(endPs, GpEnd) Then
                    If TypeOf (SoureObjUnion.data(j)) Is PolyLineBlock Then
                        Dim st As PointDouble = LayerObjectClass.GetTowGraphyPt(lineobj, GpSetObj)
                        If ComponentMath.IsPtDblNothing(st) Then
                            If ComponentMath.IsSamePoint(startPs, GpEnd) Then
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(GpSetObj)
                                    GpSetObj = LayerObjectClass.ConstructGraphy(startPs, offStartPs)
                                    reObj.data.Add(GpSetObj)
                                Else
                                    reObj.data.Add(GpSetObj)
                                    GpSetObj = LayerObjectClass.ConstructGraphy(startPs, offStartPs)
                                    reObj.data.Add(GpSetObj)
                                End If
                                If InterceptPts Is Nothing Then
                                    ReDim InterceptPts(0)
                                    InterceptPts(0) = offStartPs
                                Else
                                    ReDim Preserve InterceptPts(1)
                                    InterceptPts(1) = offStartPs
                                    GpSetObj = LayerObjectClass.ConstructGraphy(InterceptPts(0), InterceptPts(1))
                                    If reObj Is Nothing Then
                                        reObj = New UnionBlock
                                        reObj.data.Add(GpSetObj)
                                    Else
                                        reObj.data.Add(GpSetObj)
                                    End If
                                End If
                            Else
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(GpSetObj)
                                    GpSetObj = LayerObjectClass.ConstructGraphy(endPs, offEndPs)
                                    reObj.data.Add(GpSetObj)
                                Else
                                    reObj.data.Add(GpSetObj)
                                    GpSetObj = LayerObjectClass.ConstructGraphy(endPs, offEndPs)
                                    reObj.data.Add(GpSetObj)
                                End If
                                If InterceptPts Is Nothing Then
                                    ReDim InterceptPts(0)
                                    InterceptPts(0) = offEndPs
                                Else
                                    ReDim Preserve InterceptPts(1)
                                    InterceptPts(1) = offEndPs
                                    GpSetObj = LayerObjectClass.ConstructGraphy(InterceptPts(0), InterceptPts(1))
                                    If reObj Is Nothing Then
                                        reObj = New UnionBlock
                                        reObj.data.Add(GpSetObj)
                                    Else
                                        reObj.data.Add(GpSetObj)
                                    End If
                                End If
                            End If
                        Else
                            '判断一个顶点
                            If InterceptPts Is Nothing Then
                                ReDim InterceptPts(0)
                                InterceptPts(0) = st
                            Else
                                ReDim Preserve InterceptPts(1)
                                InterceptPts(1) = st
                                GpSetObj = LayerObjectClass.ConstructGraphy(InterceptPts(0), InterceptPts(1))
                                If reObj Is Nothing Then
                                    reObj = New UnionBlock
                                    reObj.data.Add(GpSetObj)
                                Else
                                    reObj.data.Add(GpSetObj)
                                End If
                            End If
                            '判断是否是单边
                            If ComponentMath.IsSamePoint(GpStart, st) = True Then Continue For
                            GpSetObj = LayerObjectClass.ConstructGraphy(GpStart, st)
                            If reObj Is Nothing Then
                                reObj = New UnionBlock
                                reObj.data.Add(GpSetObj)
                            Else
                                reObj.data.Add(GpSetObj)
                            End If
                        End If
                    End If
                Else
                    ' Members that do not touch the selected edge are copied unchanged.
                    If reObj Is Nothing Then
                        reObj = New UnionBlock
                        reObj.data.Add(GpSetObj)
                    Else

                        reObj.data.Add(GpSetObj)
                    End If
                End If
            Next
        ElseIf TypeOf (SourceObj) Is PolyLineBlock Then
        Else
            ' Only union and polyline sources are accepted.
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' The order matters: a new parameter id goes into the record first, then the geometry is
    ''' replaced, then the label is moved to a point derived from the new outline's vertices.
    ''' </summary>
    Private Sub EditBoard(ByVal boardobj As GraphicsBlock, ByVal fno As Integer, ByVal fid As Integer)
        '获取笼板面板参数
        Dim cpt_id As Integer = EditBoardParam(fno, fid)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        rec.status = cpt_id
        EditGraphy(boardobj, fno, fid, rec)
        Dim PolyLineBlocks() As PointDouble = Nothing
        LayerObjectClass.UnionTransPs(boardobj, PolyLineBlocks)
        Dim lblpt As PointDouble = GetLabLoction(PolyLineBlocks)
        '编辑文字

        EditFont(fno + 1, rec, CadObj, lblpt, lblpt, MTJFontSize)
    End Sub
    ''' <summary>
    ''' Returns the id of a new parameter item copied from the component's current one, or 0 if the
    ''' current item cannot be read. A 0 is then written to the record's status.
    ''' </summary>
    Private Function EditBoardParam(ByVal fno As Integer, ByVal fid As Integer) As Integer
        '编辑参数
        Dim New_cpt_item_id As Integer
        Dim cpt_id As Integer
        Dim txt As Integer
        Dim point_count As Integer
        Dim rec As New GraphyRec

        CadObj.GetRecByfid(fno, fid, rec)
        Dim gs_status As Integer = rec.status
        Dim n As Integer = 0
        If LayParamClass.Getlay_cpt_itemIds(gs_status, cpt_id, n, txt, point_count) = False Then
            EditBoardParam = 0
            Exit Function
        End If
        '新建参数
        New_cpt_item_id = LayParamClass.GetLay_cpt_itemNextId
        ' Copies cpt_id, txt and point_count, but passes a literal 0 in the third position instead
        ' of the n read above.
        LayParamClass.Insertlay_cpt_item(New_cpt_item_id, cpt_id, 0, txt, point_count)
        EditBoardParam = New_cpt_item_id
    End Function

    ''' <summary>
    ''' Only RealMTCNO can be selected. All step counters and selection arrays are cleared so the
    ''' next edge pick starts fresh.
    ''' </summary>
    Private Sub SetInitState()
        '' 设置工具和数组
        ReDim CNOArry(0)
        CNOArry(0) = RealMTCNO

        '' 设置提示名称
        CadObj.SetTipInfo(TipType.BarTip, "请选择满堂基边线构件", "")
        CadObj.SetStatusTip("请选择满堂基边线构件")
        CadObj.SetTool(ToolInfo.ByLayerToolWithText, CNOArry, True)
        CadObj.SetCursor(CursorType.Edit)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        Stepcount = 0
        stepCounts = 0
        SelectObjs = Nothing
        selectfids = Nothing
    End Sub
End Class
