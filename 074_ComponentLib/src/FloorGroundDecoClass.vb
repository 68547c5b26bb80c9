' Places a floor decoration with a single click inside a room. Init loads wall closure data into
' clo. Each left click takes the first traced real point, finds the enclosing polygons around it
' and, if they form an interior room, stores them as one union with label lines and text. An area
' that matches one already on the same component number with the same pen code is refused with a
' message. Right-click and any key only reset the command state.
Imports CadLib
Imports Func
Imports ComponentLib.PubModule

''' <summary>
''' 楼地面
''' </summary>
Public Class FloorGroundDecoClass
    Inherits DecorateClass
    Dim LabLoction As CadLib.PointDouble

    Public Overrides Sub KeyPress(ByVal key As Integer)
        Call ResetState()
    End Sub

    Public Overrides Sub Init()
        ' Without a current component row the command stops before any layer or state setup.
        If Not IsCurRow() Then
            MsgBox("请先增构件")
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("装饰")
        SetInitState()
        DeleteTempDrawing()
        ' clo must be filled here before any click, because FloorGround searches it for the room
        ' around the clicked point.
        Call GetWallCloseData(clo)
        CadObj.Repaint()
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' NewStep runs even when the click then finds no valid room.
        CadObj.NewStep()
        FloorGround(CadObj.TraceReal(0))
        CadObj.Repaint()
        SetInitState()
    End Sub

    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint()
    End Sub

    Private Sub FloorGround(ByVal Pt As CadLib.PointDouble)

        Dim fPolys As New Collection
        Dim MidDecoData As New Collection
        Dim FloorGroundCNO As Integer
        FloorGroundCNO = GetRealCNO(BaseComponet.TCNO)
        ' Both checks must pass; a point outside any closed wall region, or a region that
        ' IsIntRoom rejects, leaves the drawing unchanged.
        If Not GetMidDeco(clo, FloorGroundCNO, Pt, fPolys, MidDecoData) Then Exit Sub
        If Not IsIntRoom(fPolys) Then Exit Sub
        Call CreateFloorGround(fPolys, GetCurType)
    End Sub

    Private Sub CreateFloorGround(ByVal cloObjs As Collection, _
                                  ByVal type As Integer)

        Dim Id As Integer
        Dim LabLoc As CadLib.PointDouble
        Dim Union As UnionBlock
        Dim PenCode As Integer
        PenCode = GetLayPenCode(type)
        Union = Nothing
        PsTransToUnion(CadObj, cloObjs, Union)
        ' The new union is compared with areas on RealZSCNO that use the same pen code, so one
        ' room cannot get two floor areas with that pen.
        If IsSameArea(Union, RealZSCNO, PenCode) Then
            MsgBox("楼地面重复不能布置") : Exit Sub
        End If

        Id = LayParamClass.ApendLayParam
        Dim rec As New GraphyRec
        rec.type = type
        rec.FID = ProjFid.NextVal
        rec.caption = GetNameByType(rec.type)
        rec.status = Id

        ' The type's pen code is set on the union before AddGraphy stores it.
        Union.PenCode = PenCode
        AddGraphy(Union, RealZSCNO, rec)

        LabLoc = GetLabLoction(Union)
        LabLoc.Y = LabLoc.Y - 190
        GetFloorGroundLablePs(LabLoc)
        AddLines(RealZSLabCNO, rec, CadObj, FloorGroundLablePs, PenCode)
        LabLoc.X = LabLoc.X + 400
        LabLoc.Y = LabLoc.Y - 150
        AddFont(RealZSFCNO, rec, CadObj, LabLoc, LabLoc, PenCode)
    End Sub


    Private Sub SetInitState()
        CadObj.SetTipInfo(TipType.MoveTip, "单击房间区域内一点", "")
        CadObj.SetStatusTip("单击房间区域内一点")
        CadObj.SetTool(ToolInfo.PointTool)
        CadObj.SetCursor(CursorType.SelectCursor)
        ' Trace points are cleared whenever the state is set, which happens in Init and after
        ' every left click.
        CadObj.ResetTracePS()
        Dim PaperIds() As Integer = Nothing
        CalPaperIds(PubModule.g_db, Getlayerfrom(CadObj.CurPaper), PaperIds)
        SetfloorLayerUnVisible(PubModule.g_db, CadObj, PaperIds)
        ' Only pen codes 3 and 4 and the walls are shown here; boards are not made visible.
        ReDim PenCodes(1)
        PenCodes(0) = 3
        PenCodes(1) = 4
        Call SetVisible(PenCodes)
        Call SetWallVisible()
    End Sub

End Class
