' Moves every axis-grid object that shares the type of the first picked object, over three left
' clicks. The first click reads the current selection and the type of its first record. It then
' gathers the ids of matching objects per layer number into a keyed collection and adds them to
' the selection. The second click only changes the prompt, and the third reads two traced points
' and moves each gathered object by their distance and angle before Init resets the state.
Imports CadLib

Public Class AxesMove
    Inherits AxesClass

    Private bPt As New CadLib.PointDouble
    Private gPt As New CadLib.PointDouble
    ''' <summary>
    ''' 0 waits for a selection, 1 for the base point and 2 for the target; any other value just
    ''' calls Init again.
    ''' </summary>
    Private stepCount As Integer = 0
    ''' <summary>
    ''' Keyed by layer number as a string, and each item is a Collection of object ids; it is filled
    ''' at step 0 and read at step 2.
    ''' </summary>
    Private fnofid As Collection = Nothing
    Public Overrides Sub Init()
        SetMoveAxesLay(True)
        CadObj.SetTool(ToolInfo.toolDefault, Nothing, True)
        CadObj.SetTipInfo(TipType.ptSelect, "请选择要移动的轴网", "")
        CadObj.SetCursor(CursorType.Default)
        stepCount = 0
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If stepCount = 0 Then
            CadObj.GetSelectedObj()
            If CadObj.SelectFno Is Nothing = False Then
                ' An empty selection leaves stepCount at 0, so the next click tries the selection
                ' again.
                If CadObj.SelectFno.Length = 0 Then Exit Sub
                CadObj.SetTipInfo(TipType.ptSelect, "请选择基点", "")
                CadObj.SetStatusTip("请选择基点")
                CadObj.SetTool(ToolInfo.toolMovePoint, Nothing, True)
                Dim rec As New CadLib.GraphyRec
                CadObj.GetRecByfid(CadObj.SelectFno(0), CadObj.SelectFid(0), rec)
                fnofid = New Collection
                GetAxesFidByType(CadObj.CurPaper, rec.type, fnofid)
                For i As Integer = 1 To 10
                    Dim RealCNo As Integer = GetRealCNO(CadObj.CurPaper, i)
                    ' Layers without a key are skipped, because Collection.Item on a missing key
                    ' throws.
                    If fnofid.Contains(CStr(RealCNo)) = False Then Continue For
                    For Each fid As Integer In CType(fnofid.Item(CStr(RealCNo)), Collection)
                        CadObj.AppendSelected(RealCNo, fid, False)
                    Next
                Next
                stepCount = 1
                CadObj.Repaint(1)
            End If
        ElseIf stepCount = 1 Then
            CadObj.SetTipInfo(TipType.ptBasePoint, "请选择目标点", "")
            stepCount = 2
        ElseIf stepCount = 2 Then
            bPt = CadObj.TraceReal(0)
            gPt = CadObj.TraceReal(1)
            ' Distance and angle together form the displacement that GetMoveObj applies to each
            ' gathered object.
            Dim dist As Double = Func.ComponentMath.CalcDistance(bPt, gPt)
            Dim angle As Double = Func.ComponentMath.GetLineAngle(gPt, bPt)
            Dim curBlock As CadLib.GraphicsBlock = Nothing
            CadObj.NewStep()
            For i As Integer = 1 To 10
                Dim RealCNo As Integer = GetRealCNO(CadObj.CurPaper, i)
                If fnofid.Contains(CStr(RealCNo)) = False Then Continue For
                Dim fid As Collection = CType(fnofid.Item(CStr(RealCNo)), Collection)
                If fid Is Nothing Then Continue For
                ' VB Collection indices start at 1, hence the range 1 to Count.
                For j As Integer = 1 To fid.Count
                    Dim rec As New CadLib.GraphyRec
                    Dim blk As CadLib.GraphicsBlock = CadObj.GetObjValue(RealCNo, CInt(fid.Item(j)), rec)
                    Dim bufferBlock As CadLib.GraphicsBlock = Nothing
                    Call Func.LayerObjectClass.GetMoveObj(blk, dist, angle, bufferBlock)
                    CadObj.EditObject(RealCNo, CInt(fid.Item(j)), bufferBlock, rec)
                Next
            Next
            CadObj.Repaint(1)
            ' Init sets stepCount back to 0 and keeps move-axes layer mode on, so another grid can
            ' be moved straight away.
            Init()
        Else
            Init()
            Exit Sub
        End If
    End Sub

    Public Overrides Sub MouseUp(ByVal p As System.Drawing.Point)

    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        SetMoveAxesLay(False)
        ' Right click also ends here, leaving component mode after the layer mode is switched off.
        ReckonObj.SetComponentMode(ComponentType.None)
    End Sub

    Private Sub GetAxesFidByType(ByVal AxesPaper As Integer, ByVal type As Integer, ByRef fnofids As Collection)
        Dim fids() As Integer = Nothing
        For i As Integer = 1 To 10
            Dim RealCNo As Integer = GetRealCNO(AxesPaper, i)
            ' Cleared on each pass, so a layer with no matches doesn't reuse the previous layer's
            ' ids.
            fids = Nothing
            GetFidsByType(RealCNo, CadObj, type, fids)
            ' Only layers where GetFidsByType returned an array get an entry.
            If fids Is Nothing = False Then
                Dim fid As New Collection
                For j As Integer = 0 To fids.Length - 1
                    fid.Add(fids(j))
                Next
                fnofids.Add(fid, CStr(RealCNo))
            End If
        Next
    End Sub

End Class
