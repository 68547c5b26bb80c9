' Creates room decoration regions in one of two modes picked by the shared style value. Style 1
' takes a click inside a room and builds the room from the enclosing walls. Any other value
' box-selects walls and builds a room, with its holes, for each enclosed area found. Init checks
' the current row, prepares the decoration layer and the dialog, then enters the chosen mode;
' LeftClick creates rooms and re-enters the same mode so the user can keep going. Right click, any
' key, a failed check or a cancelled dialog all end in KeyPress, which deletes temporary drawing
' and restores the current floor's layers.
Option Strict Off
Option Explicit On

Imports System.Math
Imports CadLib
Imports CPT3D
Imports Func

Public Class RoomDecoClass
    Inherits DecorateClass

    ''' <summary>
    ''' Shared by all instances and read after the dialog closes; LeftClick treats 1 as point
    ''' picking and every other value as wall box selection.
    ''' </summary>
    Public Shared style As Integer = 0

    Public Overrides Sub Init()

        If IsCurRow() = False Then
            MsgBox("请先添加构件")
            KeyPress(0)
            Exit Sub
        End If

        InitLayer("装饰")

        If CreateDecoDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then
            KeyPress(0)
            Exit Sub
        End If

        Select Case style
            Case 1

                DeleteTempDrawing()
                SetRoomInitState()
                ' Wall closing data is gathered into clo here, once per Init, and RoomDeco
                ' searches it on each click.
                GetWallCloseData(clo)

            Case 2
                SetAreaInitState()
                CadObj.Repaint(1)

        End Select

    End Sub

    Private Sub SetRoomInitState()
        CadObj.SetTipInfo(TipType.eInputData, "单击房间区域内一点", "")
        CadObj.SetStatusTip("单击房间区域内一点")
        CadObj.SetTool(ToolInfo.eGetGraphyData, Nothing, True)
        CadObj.SetCursor(CursorType.eGenPt)
        CadObj.ResetTracePS()

        Dim PaperIds() As Integer = Nothing
        PaperClass.CalPaperIds(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper), PaperIds)
        LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, PaperIds)

        '添加可见图层
        ReDim PenCodes(1)
        PenCodes(0) = 1
        PenCodes(1) = 2
        SetVisible(PenCodes)

        '设置墙体可见
        SetWallVisible()
    End Sub

    Private Sub SetAreaInitState()
        CadObj.SetStatusTip("框选墙体")
        ' Limits the box selection to the four wall class numbers, each mapped to its real number.
        Dim DefCNO(3) As Integer
        DefCNO(0) = GetRealCNO(WallClass.QCNO)
        DefCNO(1) = GetRealCNO(WallClass.QCNO1)
        DefCNO(2) = GetRealCNO(WallClass.QCNO2)
        DefCNO(3) = GetRealCNO(WallClass.QFCNO)
        CadObj.SetTool(ToolInfo.eGraphySelect, DefCNO, True)
        CadObj.SetCursor(CursorType.eSelect)
        CadObj.ResetTracePS()


        Dim PaperIds() As Integer = Nothing
        PaperClass.CalPaperIds(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper), PaperIds)
        LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, PaperIds)

        ReDim CNOArry(2)
        CNOArry(0) = RealZSCNO
        CNOArry(1) = RealZSFCNO
        CNOArry(2) = RealZSLabCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)

        SetWallVisible()
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then
            CadObj.NewStep()
            RoomDeco(CadObj.TraceReal(0))
            SetRoomInitState()
            CadObj.Repaint(1)
        Else
            CadObj.GetSelectedObj()
            Dim fids() As Integer = Nothing
            FilterFid(CadObj.SelectFid, fids)
            Dim Func As New CloseClass
            Func.CalParamByfids(CadObj, GetRealCNO(WallClass.QCNO), fids)
            Dim Closes() As Collection = Nothing
            Dim Holes() As Collection = Nothing
            Func.GetAreaClose(CadObj, Closes, Holes)
            ' When nothing is enclosed, this returns before NewStep and leaves the selection mode
            ' active.
            If Closes Is Nothing Then Exit Sub
            CadObj.NewStep()
            Dim j As Integer
            Dim Hole As Collection
            ' Closes and Holes are parallel arrays; Hole is reset on each pass so one area's
            ' transformed hole is never passed on to the next area.
            For j = 0 To Closes.Length - 1
                Hole = Nothing
                Func.TransformIntOutClose(CadObj, Closes(j), Holes(j), Hole, True)
                CreateRoom(Closes(j), Holes(j), Hole, GetCurType, True)
            Next
            SetAreaInitState()
            CadObj.Repaint(1)
        End If
    End Sub

    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        SetCurFloorLayerVisible()
        CadObj.Repaint(1)
    End Sub


    Public Overrides Sub KeyPress(ByVal key As Integer)
        DeleteTempDrawing()
        ResetState()
        SetCurFloorLayerVisible()
        CadObj.Repaint(1)
    End Sub

    Private Sub RoomDeco(ByVal Pt As PointDouble)
        Dim ClosePs As Collection = Nothing
        Dim Hole As Collection = Nothing
        Dim cno As Integer = GetRealCNO(TCNO)
        ' If no closed outline of class TCNO surrounds the point, or IsIntRoom rejects it, no room
        ' is made.
        If GetMidDeco(clo, cno, Pt, ClosePs, Hole) = False Then Exit Sub
        If IsIntRoom(ClosePs) = True Then CreateRoom(ClosePs, Hole, GetCurType)
    End Sub

End Class
