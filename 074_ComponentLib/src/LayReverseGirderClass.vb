' Lays girders along walls picked on four wall layers. Picks accumulate through LeftClick, and
' RightClick lays one girder per selected wall, straight or arc, using the width from the current
' grid row, then returns to picking. Init needs a current component row.
Imports Func.DBOperationClass
Imports CadLib
Imports Func.LayerVisibleClass
Imports CadLib.MathClass
Imports Func.ComponentMath
Imports Func.GraphySizeClass

Public Class LayReverseGirderClass
    Inherits QFGGirderClass

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub Init()
        If IsCurRow() = False Then MsgBox("请先增加构件") : KeyPress(0) : Exit Sub
        InitLayer("圈,反,过梁")
        ReDim CNOArry(2)
        CNOArry(0) = RealQFGLCNO
        CNOArry(1) = RealQFGLCNO1
        CNOArry(2) = RealQFGLFCNO
        SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(Canvas.ReImage)
        SetInitState()
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' No selection: ends the tool like a key press.
        If CadObj.SelectFid Is Nothing = True OrElse CadObj.SelectFid.Length = 0 Then KeyPress(0) : Exit Sub
        Dim RetFid() As Integer = Nothing
        FilterFid(CadObj.SelectFid, RetFid)
        ' NewStep runs once for the whole batch.
        CadObj.NewStep()
        For i As Integer = 0 To RetFid.Length - 1

            Dim CurObj As GraphicsBlock = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), RetFid(i))
            ' Fids with no object on the QCNO layer are skipped before the repeat check, so no
            ' message is shown for them.
            If CurObj Is Nothing = True Then Continue For

            If IsQFGRepeat(GetRealCNO(WallClass.QCNO), RetFid(i), GetCurType) = True Then
                MsgBox("反梁重复")
            Else
                Dim CurObj1 As GraphicsBlock = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), RetFid(i))
                If CurObj1 Is Nothing Then
                Else
                    If TypeOf (CurObj1) Is PolyLineBlock Then
                        Dim RetObj As New PolyLineBlock
                        CadObj.GetObjValue(RetObj, GetRealCNO(WallClass.QCNO), RetFid(i))
                        Dim FLwidth As Integer = GetFLWidth(GetPubId(GetCurType), g_ProperParam.gridComponent.CurrentRow.Cells(4).Value, GetRealCNO(WallClass.QCNO), RetFid(i))

                        Dim LefPs() As PointDouble = Nothing
                        Dim RigPS() As PointDouble = Nothing
                        ' Half the width is offset to each side of the wall line to build both
                        ' edge point arrays.
                        GetGirderPs(RetObj.ps(0), RetObj.ps(1), FLwidth / 2, LefPs, RigPS)
                        ApendQFGGirder(LefPs, RigPS, GetCurType)
                    Else
                        Dim RetObj As New ArcBlock
                        CadObj.GetObjValue(RetObj, GetRealCNO(WallClass.QCNO), RetFid(i))
                        Dim FLwidth As Integer = GetFLWidth(GetPubId(GetCurType), g_ProperParam.gridComponent.CurrentRow.Cells(4).Value, GetRealCNO(WallClass.QCNO), RetFid(i))
                        ' Arc angles are converted to 360 − EndAng and 360 − StartAng, with start
                        ' and end swapped.
                        ApendArcQFGGirder(GetOriginPtByMbr(RetObj.DblMbr), GetRadiusByMbr(RetObj.DblMbr), 360 - RetObj.EndAng, 360 - RetObj.StartAng, FLwidth / 2, GetCurType)
                    End If
                End If
            End If

        Next

        SetInitState()
    End Sub


    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        Dim Arry(3) As Integer
        Arry(0) = GetRealCNO(WallClass.QCNO)
        Arry(1) = GetRealCNO(WallClass.QCNO1)
        Arry(2) = GetRealCNO(WallClass.QCNO2)
        Arry(3) = GetRealCNO(WallClass.QFCNO)
        AddSelectObj(Arry, CadObj.SelectFid)
    End Sub

    Public Overrides Sub Leave()
        ClearState()
        CadObj.Repaint(Canvas.ReImage)
    End Sub

    ''' <summary>
    ''' Deletes the fid from fno, fno + 1 and fno + 2, the three consecutive layers used for one
    ''' girder.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        Return True
    End Function


    ''' <summary>
    ''' Shows the wall prompt, limits picking to the four wall layers and clears the selection, so
    ''' each batch starts empty.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(TipType.TOperation_B, "请选择墙体", "")
        ReDim CNOArry(3)
        CNOArry(0) = GetRealCNO(WallClass.QCNO)
        CNOArry(1) = GetRealCNO(WallClass.QCNO1)
        CNOArry(2) = GetRealCNO(WallClass.QCNO2)
        CNOArry(3) = GetRealCNO(WallClass.QFCNO)
        CadObj.SetTool(ToolInfo.TInputPolyLine, CNOArry, True)
        CadObj.SetCursor(CursorType.CInsert)
        CadObj.ResetTracePS()
        CadObj.Repaint(Canvas.ReImage)
        CadObj.ClearSelected()
    End Sub

End Class
