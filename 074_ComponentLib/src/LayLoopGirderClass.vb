' Lays girders along walls picked from four wall layers. LeftClick adds picks to the selection,
' and RightClick turns each selected wall into a girder whose width comes from the property grid,
' then returns to picking. Straight walls go through GetGirderPs and ApendQFGGirder, while arc
' walls pass their centre, radius and converted angles to ApendArcQFGGirder. Init refuses to start
' without a current component row.
Imports System.Data.SqlClient
Imports Func.PaperClass
Imports Func.DBOperationClass
Imports CPTCalc.JFormula
Imports CadLib.MathClass
Imports CadLib.CadOperation
Imports Func.ComponentMath
Imports Func.LayerVisibleClass
Imports Func.UpDownHeightClass
Imports CadLib.Common
Imports Func.CrossDraw
Imports Func.GraphySizeClass

Public Class LayLoopGirderClass
    Inherits QFGGirderClass
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub Init()
        ' Without a current row the tool shows a message and resets at once.
        If IsCurRow() = False Then MsgBox("请先添加构件！") : KeyPress(0) : Exit Sub
        InitLayer("圈,反,过梁")
        ReDim CNOArry(2)
        CNOArry(0) = RealQFGLCNO
        CNOArry(1) = RealQFGLCNO1
        CNOArry(2) = RealQFGLFCNO
        SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(Canvas.ReImage)
        SetInitState()
    End Sub

    ''' <summary>
    ''' The top height comes from ComboDBG when it holds a number; otherwise it comes from the
    ''' type's parameter, where "取层高" is replaced by the floor height. The bottom is the top minus
    ''' the second map size, e.g. 3000 − 400 = 2600, and CInt needs the top to be numeric by then.
    ''' Both heights are compared through IsCross with the existing girder heights from
    ''' GetGirderUDHeight.
    ''' </summary>
    Private Function IsCrossHeight(ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer) As Boolean
        Dim UpHeight As String = ""
        Dim DownHeight As String = ""
        If IsNumeric(GirderAttribute.ComboDBG.Text) = False Then
            UpHeight = GetInsProperPapram(type, "楼层 顶标高(mm)")
            If UpHeight = "取层高" Then
                UpHeight = GetFloorHeight(Getlayerfrom(CadObj.CurPaper))
            End If
        Else
            UpHeight = GirderAttribute.ComboDBG.Text
        End If
        Dim MapInfo() As Integer = Nothing
        GetMapInfoSize(type, MapInfo)
        DownHeight = CInt(UpHeight) - MapInfo(1)

        Dim Uph As Integer = 0
        Dim Downh As Integer = 0
        UpDownHeightClass.GetGirderUDHeight(CadObj, fno, fid, GetFloorHeight(Getlayerfrom(CadObj.CurPaper)), Uph, Downh)

        Dim CCUpHeight As Integer = Uph
        Dim CCDownHeight As Integer = Downh

        Dim CurUpHeight As Integer = UpHeight
        Dim CurDownHeight As Integer = DownHeight
        Dim tmpWallNO As Integer = 0

        Return IsCross(CCUpHeight, CCDownHeight, CurUpHeight, CurDownHeight, tmpWallNO)
    End Function


    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' An empty selection ends the tool like a key press.
        If CadObj.SelectFid Is Nothing = True OrElse CadObj.SelectFid.Length = 0 Then KeyPress(0) : Exit Sub
        Dim RetFid() As Integer = Nothing
        FilterFid(CadObj.SelectFid, RetFid)
        ' NewStep runs once before the loop, so all girders added in this pass share it.
        CadObj.NewStep()
        For i As Integer = 0 To RetFid.Length - 1
            ' The repeat check and the lookup both use the QCNO layer; a fid that is not a repeat
            ' and has no object there is passed over without a message.
            If IsQFGRepeat(GetRealCNO(WallClass.QCNO), RetFid(i), GetCurType) = True Then
                MsgBox("圈梁重复")
            Else
                Dim CurObj As GraphicsBlock = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), RetFid(i))
                If CurObj Is Nothing Then
                Else
                    If TypeOf (CurObj) Is PolyLineBlock Then
                        Dim RetObj As New PolyLineBlock
                        CadObj.GetObjValue(RetObj, GetRealCNO(WallClass.QCNO), RetFid(i))
                        Dim LefPs() As PointDouble = Nothing
                        Dim RigPS() As PointDouble = Nothing
                        ' Width comes from cell 4 of the current grid row and from the wall; half
                        ' of it is offset to each side, e.g. 240 gives 120.
                        Dim FLwidth As Integer = GetFLWidth(GetPubId(GetCurType), g_ProperParam.gridComponent.CurrentRow.Cells(4).Value, GetRealCNO(WallClass.QCNO), RetFid(i))
                        GetGirderPs(RetObj.ps(0), RetObj.ps(1), FLwidth / 2, LefPs, RigPS)
                        ApendQFGGirder(LefPs, RigPS, GetCurType)
                    Else
                        Dim RetObj As New ArcBlock
                        CadObj.GetObjValue(RetObj, GetRealCNO(WallClass.QCNO), RetFid(i))
                        Dim FLwidth As Integer = GetFLWidth(GetPubId(GetCurType), g_ProperParam.gridComponent.CurrentRow.Cells(4).Value, GetRealCNO(WallClass.QCNO), RetFid(i))
                        ' Arc angles become 360 − EndAng and 360 − StartAng, with start and end
                        ' swapped, as in GirderLayClass.
                        ApendArcQFGGirder(GetOriginPtByMbr(RetObj.DblMbr), GetRadiusByMbr(RetObj.DblMbr), 360 - RetObj.EndAng, 360 - RetObj.StartAng, FLwidth / 2, GetCurType)
                    End If
                End If
            End If
        Next

        ' Clears the selection and restores the wall-picking tool for the next batch.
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
    ''' Removes the fid from fno and the next two layers, matching the three layers GirderLayClass
    ''' writes for one object.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        Return True
    End Function

    ''' <summary>
    ''' Shifts both points across the line according to ComboLeftWidth. "居中" leaves them unchanged,
    ''' and the other two fixed entries shift by minus or plus half of the first map size. A number
    ''' n shifts by n minus half, e.g. 50 with 240 gives −70, and non-numeric text is reset to "0",
    ''' giving minus half. The half rounds to even, so 245 gives 122.
    ''' </summary>
    Private Sub GetPsByMLR(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble)
        If GetCurType() = -1 Then Exit Sub
        Dim mapInfo() As Integer = Nothing
        Call GetMapInfoById(GetCurType, mapInfo)
        If mapInfo Is Nothing = True Then Exit Sub
        Dim HalfWall As Integer = mapInfo(0)

        HalfWall = HalfWall / 2
        If GirderAttribute.ComboLeftWidth.Text = "居中" Then
            Exit Sub
        ElseIf GirderAttribute.ComboLeftWidth.Text = "靠左" Then
            Func.ComponentMath.MoveByCross(pt1, pt2, -HalfWall)
        ElseIf GirderAttribute.ComboLeftWidth.Text = "靠右" Then
            Func.ComponentMath.MoveByCross(pt1, pt2, HalfWall)
        Else
            If IsNumeric(GirderAttribute.ComboLeftWidth.Text) = False Then
                GirderAttribute.ComboLeftWidth.Text = "0"
            End If
            MsgBox(GirderAttribute.ComboLeftWidth.Text)
            CadLib.MathClass.MoveByCross(pt1, pt2, CInt(GirderAttribute.ComboLeftWidth.Text) - HalfWall)
        End If
    End Sub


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
