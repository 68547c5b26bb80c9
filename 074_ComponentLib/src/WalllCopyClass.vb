''' <summary>
''' Copies selected walls at an offset in a chosen direction. A left click selects walls on the four
''' layers in CNOArry; the offset is then typed in through TextEnter or measured by two further
''' clicks, and the next click gives the direction point. That click filters the selection with
''' FilterFid and calls CopyWall on RealQCNO for each fid with OffLength and the clicked point.
''' SetInitState then clears DirecFlag and stepcount so the sequence starts over, and a right click
''' or any key resets the command.
''' </summary>
Public Class WalllCopyClass
    Inherits WallClass
    Dim OffLength As Double = 0
    Dim DirecFlag As Boolean = False
    Dim stepcount As Integer = 0
    Dim plPs As New ArrayList
    Private Sub Draw()

        ' Clears a temporary layer and redraws onto it every wall and every column object through
        ' GirderBreakClass, passing plPs to DrawPL for later use by GetPLCount.
        Dim fno As Integer = GetRealCNO(1, 99)
        Dim girderLib As New Func.GirderBreakClass
        CadObj.DelLayer(fno, True)
        girderLib.fno = fno
        girderLib.CadObj = CadObj
        girderLib.UpdataPrj_Layer_set()
        girderLib.InitLayer(CadObj, "临时图层", ProjectPath)
        Dim qfno As Integer = GetRealCNO(WallClass.QCNO)
        Dim fids As Integer()
        fids = Nothing
        CadObj.GetAllObjs(qfno, fids)
        Dim cirdex As Integer
        Dim obj As CadLib.GraphicsBlock
        For cirdex = 0 To fids.Length - 1
            obj = CadObj.GetObjValue(qfno, fids(cirdex))
            girderLib.DrawObj(obj, 0)
        Next

        fno = GetRealCNO(2, PoleClass.ZCNO)
        fids = Nothing
        CadObj.GetAllObjs(fno, fids)
        For cirdex = 0 To fids.Length - 1
            obj = CadObj.GetObjValue(fno, fids(cirdex))
            girderLib.DrawPL(obj, 0, plPs)
        Next
        CadObj.SetTool(CadLib.ToolInfo.SelectObj)
    End Sub
    Private Sub GetPLCount(ByVal fno As Integer, ByVal pt As CadLib.PointDouble)
        Dim closelib As New Func.CloseClass
        closelib.CalParam(CadObj, fno)
        Dim objColl As New Collection
        closelib.GetPLCount(pt, fno, plPs, objColl)
    End Sub
    Public Overrides Sub Init()
        ReDim CNOArry(3)
        CNOArry(0) = RealQCNO
        CNOArry(1) = RealQCNO1
        CNOArry(2) = RealQCNO2
        CNOArry(3) = RealQFCNO
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        SetInitState()
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' Non-numeric input is ignored; a number sets the offset directly and skips the two-click
        ' measurement.
        If Not IsNumeric(Value1) Then
            Exit Sub
        End If
        DirecFlag = True
        OffLength = CDbl(Value1)
        Dim str As String = "确定方向"
        CadObj.SetStatusTip(str)
        CadObj.SetTipInfo(CadLib.TipType.LeftInfo, str)
        CadObj.SetCursor(CadLib.CursorType.SelectObj)
        CadObj.SetTool(CadLib.ToolInfo.DrawPoint)
    End Sub


    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' While nothing is selected, a click selects walls; once walls are selected, clicks
        ' measure the offset or give the direction.
        If CadObj.SelectFid Is Nothing Then
            CadObj.GetSelectedObj()
            If CadObj.SelectFno Is Nothing Then
                Exit Sub
            Else
                If CadObj.SelectFid Is Nothing Then
                    Exit Sub
                End If
                AddSelectObj(CadObj.SelectFno, CadObj.SelectFid)
                Dim str As String = "输入偏移值或者选择偏移点"
                CadObj.SetStatusTip(str)
                CadObj.SetTipInfo(CadLib.TipType.LeftInfo, str)
                CadObj.SetCursor(CadLib.CursorType.SelectObj)
                CadObj.SetTool(CadLib.ToolInfo.DrawLineAng)

            End If
        Else
            If Not DirecFlag Then
                ' The first click only starts the measurement; the second takes the distance
                ' between the two traced points as the offset, so points (0,0) and (30,40) give
                ' 50.
                If stepcount = 0 Then
                    CadObj.SetTipInfo(CadLib.TipType.LeftInfo, "下一点")
                    stepcount = 1
                Else
                    DirecFlag = True
                    OffLength = Func.ComponentMath.CalcDistance(CadObj.TraceReal(0), CadObj.TraceReal(1))
                    CadObj.ResetTracePS()
                    Dim str As String = "确定方向"
                    CadObj.SetStatusTip(str)
                    CadObj.SetTipInfo(CadLib.TipType.LeftInfo, str)
                    CadObj.SetCursor(CadLib.CursorType.SelectObj)
                    CadObj.SetTool(CadLib.ToolInfo.DrawPoint)
                End If

                Exit Sub
            End If
            Dim fids As Integer()
            fids = Nothing
            FilterFid(CadObj.SelectFid, fids)
            If fids Is Nothing Then Exit Sub
            If fids.Length = 0 Then
                Exit Sub
            Else
                CadObj.NewStep()
                For cirdex = 0 To fids.Length - 1
                    Dim relayer As New CadLib.GraphyRec
                    ' Each wall's type is read from RealQCNO and passed to CopyWall with the
                    ' direction point from the last click.
                    CadObj.GetRecByfid(RealQCNO, fids(cirdex), relayer)
                    CopyWall(RealQCNO, fids(cirdex), OffLength, CadObj.TraceReal(0), relayer.type)
                Next
                SetInitState()
            End If
        End If

    End Sub

    Private Sub SetInitState()
        ReDim CNOArry(3)
        CNOArry(0) = RealQCNO
        CNOArry(1) = RealQCNO1
        CNOArry(2) = RealQCNO2
        CNOArry(3) = RealQFCNO
        CadObj.SetTool(CadLib.ToolInfo.SelectObj, CNOArry)
        Dim str As String = "选择墙体"
        CadObj.SetStatusTip(str)
        CadObj.SetTipInfo(CadLib.TipType.LeftInfo, str)
        CadObj.SetCursor(CadLib.CursorType.DrawLine)
        CadObj.ResetTracePS()
        CadObj.ClearSelected()
        DirecFlag = False
        stepcount = 0
    End Sub
End Class
