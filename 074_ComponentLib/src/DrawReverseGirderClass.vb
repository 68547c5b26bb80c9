' Lets the user draw a chain of straight and arc pieces and turns them all into girders in one go.
' A left click or Enter stores the last two trace points as a straight piece in lineObjs. Pressing
' A sets state to 1, where one click stores two points in ps and the next click fits a three-point
' arc into ArcObjs. MouseMove repaints all pending pieces plus a rubber line or arc. RightClick
' builds every piece at half its computed width, and SetInitState then clears all buffers.
Imports CadLib
Imports CadLib.CadOperFunc
Imports CadLib.PointDouble
Imports CadLib.GraphyRec
Imports Func.ComponentMath
Imports Func.BaseDataStruct
Imports Func.DBOperationClass
Imports Func.GraphySizeClass
Public Class DrawReverseGirderClass

    Inherits QFGGirderClass
    Private lineObjs() As LineShape = Nothing
    Private ArcObjs() As ArcShape = Nothing
    ''' <summary>
    ''' 0 records straight pieces; 1 is arc mode, which lasts until the arc's third point is
    ''' clicked.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' Holds the arc's points between the two arc-mode clicks; Nothing means no arc is started.
    ''' </summary>
    Private ps() As PointDouble = Nothing
    Private MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' True between the first and second arc-mode clicks, which switches MouseMove to the arc
    ''' preview.
    ''' </summary>
    Private MouseMoveArc As Boolean = False
    Private Msg As String = ""

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Keys.A is 65 and adding 32 gives the lowercase code 97; any other key, including the 27
        ' sent by RightClick, discards everything.
        If key = Keys.A Or key = Keys.A + 32 Then
            state = 1
        Else
            ResetState()
        End If

    End Sub

    ''' <summary>
    ''' Keeps only the grid rows whose fifth cell converts to 53.
    ''' </summary>
    Private Sub LoadIns_cpt_item()

        If IsCurRow() = False Then
            Exit Sub
        End If

        Dim grdRowArr() As DataGridViewRow = Nothing
        For i As Integer = 0 To PubModule.g_ProperParam.gridComponent.Rows.Count - 1
            If CType(PubModule.g_ProperParam.gridComponent.Rows(i).Cells(4).Value, Integer) = 53 Then
                If grdRowArr Is Nothing Then
                    ReDim grdRowArr(0)
                Else
                    ReDim Preserve grdRowArr(grdRowArr.Length)
                End If
                grdRowArr(grdRowArr.Length - 1) = PubModule.g_ProperParam.gridComponent.Rows(i)
            End If
        Next
        ' The matching rows are collected before the clear and then added back in their original
        ' order.
        PubModule.g_ProperParam.gridComponent.Rows.Clear()   '大组内所有构件
        If grdRowArr Is Nothing Then
            Exit Sub
        End If
        For i As Integer = 0 To grdRowArr.Length - 1
            PubModule.g_ProperParam.gridComponent.Rows.Add(grdRowArr(i))
        Next
    End Sub
    Public Overrides Sub Init()
        ' Drawing cannot start without a current component row.
        If IsCurRow() = False Then
            MsgBox("请先增加构件")
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("圈,反,过梁")
        InitLayer("临时图层")
        SetInitState()
    End Sub
    ''' <summary>
    ''' Enter records a straight piece exactly as a state-0 left click does; with a single trace
    ''' point there is no piece yet.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If CadObj.TraceReal.Length = 1 Then
            Exit Sub
        End If
        If lineObjs Is Nothing Then
            ReDim lineObjs(0)
        Else
            ReDim Preserve lineObjs(lineObjs.Length)
        End If
        lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
        lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)

        CadObj.SetTipInfo(TipType.坐标输入, "", "")
        CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")

    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' With fewer than two trace points nothing can be committed, so the tool resets.
        If CadObj.TraceReal.Length < 2 Then
            KeyPress(27)
            Exit Sub
        End If
        Dim objType As Integer
        Dim CurType As Integer = Func.DBOperationClass.GetPubId(GetCurType)
        objType = GetGraphytype(CurType)
        CadObj.NewStep()
        If Not lineObjs Is Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                Dim CurWidth As Integer

                CurWidth = GetDrawFlWidth(lineObjs(i).Pt1, lineObjs(i).pt2, CurType, objType)
                Dim dpos() As PointDouble, spos() As PointDouble
                dpos = Nothing
                spos = Nothing
                ' Half width is rounded by CInt, so a width of 245 becomes 122.
                GetGirderPs(lineObjs(i).Pt1, lineObjs(i).pt2, CInt(CurWidth / 2), dpos, spos)
                ApendQFGGirder(dpos, spos, GetCurType)
            Next
        End If
        If Not ArcObjs Is Nothing Then
            Dim ArcWidth As Integer
            For i As Integer = 0 To ArcObjs.Length - 1
                ArcWidth = GetDrawFlWidth(ArcObjs(i).OriginPt, ArcObjs(i).Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CurType, objType)
                ApendArcQFGGirder(ArcObjs(i).OriginPt, ArcObjs(i).Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CInt(ArcWidth / 2), GetCurType)
            Next

        End If
        ' Resets only after every piece is appended, so the next click starts a new chain.
        SetInitState()
        CadObj.Repaint(1)

    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Enables the MouseMove preview from the first click.
        MouseMoveFlag = True
        If state = 0 Then
            CadObj.SetTipInfo(TipType.坐标输入, "", "")
            CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
            If CadObj.TraceReal.Length = 1 Then
                Exit Sub
            End If
            If lineObjs Is Nothing Then
                ReDim lineObjs(0)
            Else
                ReDim Preserve lineObjs(lineObjs.Length)
            End If
            lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
            lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
        Else
            If CadObj.TraceReal.Length = 1 Then
                Exit Sub
            End If
            CadObj.SetTipInfo(TipType.坐标输入, "", "")
            ' The first arc click takes the two latest trace points as the arc's first two points.
            If ps Is Nothing Then
                ReDim ps(1)
                ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                MouseMoveArc = True
            Else
                ReDim Preserve ps(2)
                ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                ' state returns to 0 before the fit, so a failed fit drops the arc and continues
                ' in straight mode.
                state = 0
                MouseMoveArc = False
                Dim origin As PointDouble
                Dim radius As Double = 0.0#, startangle As Double = 0.0#, endangle As Double = 0.0#
                If ThreeEnsureCircle(ps(0), ps(1), ps(2), origin, radius, startangle, endangle) = False Then
                    ps = Nothing
                    Exit Sub
                End If
                If ArcObjs Is Nothing = True Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1).OriginPt = origin
                ArcObjs(ArcObjs.Length - 1).Radius = radius
                ArcObjs(ArcObjs.Length - 1).StartAngle = startangle
                ArcObjs(ArcObjs.Length - 1).EndAngle = endangle
                ps = Nothing
            End If
        End If
    End Sub

    Public Overrides Sub Leave()
        My.Forms.GirderAttribute.Close()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If MouseMoveFlag = False Then
            Exit Sub
        End If
        If Not lineObjs Is Nothing Then
            Dim i As Integer
            For i = 0 To lineObjs.Length - 1
                Dim newPt1, newPt2 As PointDouble
                newPt1 = CadObj.RealToSrc(lineObjs(i).Pt1)
                newPt2 = CadObj.RealToSrc(lineObjs(i).pt2)
                DrawLine(newPt1, newPt2, CadObj, False)
            Next
        End If
        If Not ArcObjs Is Nothing Then
            Dim i As Integer
            For i = 0 To ArcObjs.Length - 1
                Dim origin, ne As PointDouble
                Dim orginReal As PointDouble
                origin = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                ' The screen radius is found by mapping a point on the arc to the screen and
                ' measuring it from the mapped centre, so the zoom scale applies.
                orginReal = GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                ne = CadObj.RealToSrc(orginReal)
                Dim r As Double = CalcDistance(ne, origin)
                Dim nStartAngle, nEndAngle As Double
                nStartAngle = 0.0#
                nEndAngle = 0.0#

                DrawArc(origin, r, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CadObj, False)
            Next
        End If
        '画拉线

        If state = 1 And MouseMoveArc = True Then   '上个状态：1(说明操作上个对象，是圆弧) 
            Dim origin As PointDouble
            Dim radius As Double = 0.0#, startangle As Double = 0.0#, endangle As Double = 0.0#
            If ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), origin, radius, startangle, endangle) = False Then
                Exit Sub
            End If
            ' A point one radius left of the centre, mapped to the screen, gives the preview
            ' radius in screen units.
            Dim originjust As New PointDouble
            originjust.X = origin.X - radius
            originjust.Y = origin.Y
            origin = CadObj.RealToSrc(origin)
            originjust = CadObj.RealToSrc(originjust)
            radius = CalcDistance(originjust, origin)
            DrawArc(origin, radius, startangle, endangle, CadObj, False)
        Else
            ' Otherwise a rubber line runs from the last trace point to the cursor.
            Dim pt1, pt2 As PointDouble
            pt1 = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            pt2 = New PointDouble(p.X, p.Y)

            DrawLine(pt1, pt2, CadObj, False)
        End If
    End Sub

    ''' <summary>
    ''' Used by Init and after each commit to empty the pending pieces and return to free drawing
    ''' with a pen cursor.
    ''' </summary>
    Private Sub SetInitState()
        lineObjs = Nothing
        ArcObjs = Nothing
        ps = Nothing
        MouseMoveFlag = False
        MouseMoveArc = False
        Msg = ""
        state = 0
        CadObj.SetTool(ToolInfo.自由权, Nothing, True)
        CadObj.SetTipInfo(TipType.提示, "", "")
        CadObj.SetCursor(CursorType.Pen)
        CadObj.ResetTracePS()
        DeleteTempDrawing()
        CadObj.SetStatusTip("")
    End Sub
End Class
