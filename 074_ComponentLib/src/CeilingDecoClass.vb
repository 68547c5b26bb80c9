' Places ceilings in one of two modes, chosen by the shared style value once the dialog returns
' OK. In mode 1, Init loads wall closure data into clo, and each left click finds the room around
' the clicked point. That room's outline becomes a labelled ceiling unless an identical one
' already exists. In mode 2, the user selects slabs, and a right click turns each selected slab's
' shape into a labelled ceiling with a new parameter row. Init must run first, because it fills
' clo and sets the tool and layer state that the click handlers rely on.
Imports System.Math
Public Class CeilingDecoClass
    Inherits DecorateClass
    ''' <summary>
    ''' Shared by every instance. 1 selects room clicking and 2 selects slab picking; any other
    ''' value leaves Init with nothing set up after the dialog, and RightClick only resets.
    ''' </summary>
    Public Shared style As Integer = 0
    Public Overrides Sub Init()
        ' Without a current row, the tool shows a message and resets before any layer is
        ' initialised.
        If Not IsCurRow() Then
            MsgBox("请先添加构件")
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("装饰")

        ' style is read only after the dialog closes with OK; cancelling resets the tool.
        If CreateTPdlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Me.KeyPress(0)
            Exit Sub
        End If

        If style = 1 Then
            SetCreateInitState()
            DeleteTempDrawing()
            ' clo must be filled here, because Ceiling searches it on every later left click in
            ' mode 1.
            GetWallCloseData(clo)
            CadObj.Repaint(1)
        ElseIf style = 2 Then
            ' A two-entry pen code array is made visible so the slabs can be picked.
            Dim penCodes() As Integer
            ReDim penCodes(1)
            penCodes(0) = 13
            penCodes(1) = 14
            SetVisible(penCodes)

            SetBoardVisible()
            CadObj.Repaint(1)
            SetCreateByBoardInitState()
        End If
    End Sub

    ''' <summary>
    ''' Limits the arrow tool to the two board layers of the paper found by GetPaperId(2, ...), so
    ''' only slabs can be selected. CNOArry is overwritten with those two layer numbers.
    ''' </summary>
    Private Sub SetCreateByBoardInitState()
        Dim templayerid As Integer
        templayerid = Func.PaperClass.GetPaperId(2, Func.PaperClass.Getlayerfrom(CadObj.CurPaper))
        ReDim CNOArry(1)
        CNOArry(0) = CadObj.GetRealFno(templayerid, BoardClass.PBCNO)
        CNOArry(1) = CadObj.GetRealFno(templayerid, BoardClass.PBFCNO)
        CadObj.SetTool(CadLib.ToolInfo.Arrow, CNOArry, True)

        CadObj.SetTipInfo(CType(4, CadLib.TipType), "请选择板", "")
        CadObj.SetCursor(CadLib.CursorType.Arrow)

        CadObj.SetStatusTip("请选择板")
        ' Clears the selection so earlier picks do not carry into the next right click.
        CadObj.ClearSelected(True)
        CadObj.SetCursor(CadLib.CursorType.Arrow)
    End Sub
    ''' <summary>
    ''' Text input is ignored by this tool.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Only mode 2 does work on a right click; mode 1 just resets.
        If style <> 2 Then
            KeyPress(0)
            Exit Sub
        End If
        Dim fidsAry As Integer() = Nothing
        ' When FilterFid keeps nothing, fidsAry stays Nothing and the tool resets.
        FilterFid(CadObj.SelectFid, fidsAry)
        If fidsAry Is Nothing Then
            KeyPress(27)
            Exit Sub
        End If
        ' Only the first selection's layer is used, so every selected fid is read from that one
        ' layer.
        Dim fno As Integer = Func.LayerObjectClass.Swalefno(CadObj.SelectFno(0), BoardClass.PBCNO) '将选中构件的实际图层号根据板临时图层号找到对应楼层的真实临时图层号

        Dim rec As CadLib.GraphyRec
        Dim i As Integer
        Dim graphy As CadLib.GraphicsBlock
        Dim status As Integer
        Dim pt1, pt2 As CadLib.PointDouble
        Dim angle As Double, height As Double
        For i = 0 To fidsAry.Length - 1
            rec = New CadLib.GraphyRec
            graphy = CadObj.GetObjValue(fno, fidsAry(i), rec)
            Dim floorid As Integer
            floorid = 0
            Dim cpt_itemid As Integer = 0
            Dim property_id As Integer = 0
            Dim peoperty_ParamID As Integer = 0
            ' The record's status is split into ids; only the floor id is used, to choose how the
            ' parameter row is made.
            Func.LayParamClass.Getlay_cpt_itemIds(rec.status, cpt_itemid, property_id, floorid, peoperty_ParamID)
            status = 0
            ' A nonzero floor id means the slab's two points, angle and height are stored as
            ' tip-board parameters, and the returned id becomes the status. Otherwise a plain
            ' layout parameter row is appended.
            If floorid <> 0 Then
                pt1 = New CadLib.PointDouble
                pt2 = New CadLib.PointDouble
                angle = 0
                height = 0
                Func.LayParamClass.GetTipBaordParam(CadObj, fno, fidsAry(i), pt1, pt2, angle, height)
                status = ApendTipHomePapram(fno, fidsAry(i), pt1, pt2, angle, height)
            Else
                status = Func.LayParamClass.ApendLayParam()
            End If
            ' The slab's own shape is handed to TPDeco, which sets its pen and pattern before
            ' adding it as the ceiling.
            TPDeco(graphy, GetCurType, status)
        Next
        ' Re-arms slab selection once every selected slab is processed.
        SetCreateByBoardInitState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Adds the given shape as a ceiling under a new fid with the supplied status, then adds leader
    ''' lines and a caption. For a label point (1000, 2000), the lines are built at (1000, 1660) and
    ''' the text at (1400, 1410).
    ''' </summary>
    Private Sub TPDeco(ByVal obj As CadLib.GraphicsBlock, ByVal type As Integer, ByVal status As Integer)
        '画天棚
        Dim pencode, patterncode As Integer

        pencode = Func.DBOperationClass.GetLayPenCode(type)
        patterncode = status
        Dim rec As New CadLib.GraphyRec
        rec.type = type
        rec.fid = ProjFid.NextVal
        rec.caption = Func.DBOperationClass.GetNameByType(rec.type)
        rec.status = patterncode
        ' The pattern is cleared on the shape itself; the status value is kept on the record
        ' instead.
        obj.PatternCode = 0
        obj.PenCode = pencode
        AddGraphy(obj, RealZSCNO, rec)

        Dim ptFont As CadLib.PointDouble
        ' A polyline gives its point list; any other shape is treated as a union block.
        If TypeOf obj Is CadLib.PolyLineBlock Then
            ptFont = GetLabLoction(CType(obj, CadLib.PolyLineBlock).ps)
        Else
            ptFont = GetLabLoction(CType(obj, CadLib.UnionBlock))
        End If
        ptFont.Y = ptFont.Y - 340
        GetCeilingLablePs(ptFont)
        AddLines(RealZSLabCNO, rec, CadObj, CeilingLablePs, pencode, 0)
        ptFont.X = ptFont.X + 400
        ptFont.Y = ptFont.Y - 250
        AddFont(RealZSFCNO, rec, CadObj, ptFont, ptFont, pencode)
    End Sub
    ''' <summary>
    ''' Reserves four next ids and inserts linked item, property and tip-board rows; the angle is
    ''' narrowed to Single. It returns the id from GetLay_cpt_itemNextId, which callers store as the
    ''' ceiling's status.
    ''' </summary>
    Private Function ApendTipHomePapram(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal angle As Double, ByVal height As Double) As Integer
        Dim propertyID As Integer
        Dim param_id As Integer
        Dim tipboardparamid As Integer
        Dim id As Integer
        propertyID = Func.LayParamClass.GetLay_cpt_itemNextId()
        param_id = Func.LayParamClass.GetLay_cpt_propertyNextId()
        tipboardparamid = Func.LayParamClass.Getlay_tipBoard_paramNextId()
        id = Func.LayParamClass.GetLay_ParamNextId()
        Func.LayParamClass.Insertlay_cpt_item(propertyID, param_id, 0, tipboardparamid, id)
        Func.LayParamClass.Insertlay_cpt_property(param_id, 1)
        Func.LayParamClass.Insertlay_tipBoard_Param(tipboardparamid, pt1, pt2, CSng(angle), height)
        Return propertyID
    End Function
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then
            ' A new step is opened before the ceiling is built from the first traced point. The
            ' trace is then reset and the point tool re-armed for the next room.
            CadObj.NewStep()
            Ceiling(CadObj.TraceReal(0))
            CadObj.ResetTracePS()
            CadObj.Repaint(1)
            SetCreateInitState()
        ElseIf style = 2 Then
            ' In mode 2 a left click only builds the selection; the conversion happens on the
            ' right click.
            CadObj.GetSelectedObj()
        End If
    End Sub
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ' Leaving removes temporary drawing and tool state so nothing stays on the canvas.
        ClearState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' The key value is ignored; every key press just resets the state.
        ResetState()
    End Sub
    Private Sub Ceiling(ByVal pt As CadLib.PointDouble)
        'GetWallCloseData 已经获取了所有布置好的墙的面域。获取到了围成的房间的面域。并保存在CloseClass对象close中
        '以下先得到鼠标点击的一点包含在那个房间之中，并获取房间面域，再创建天棚
        Dim colroom As Collection = Nothing, colhole As Collection = Nothing

        Dim ZSCNO As Integer
        ' The real layer number for TCNO is passed to GetMidDeco; if no room contains the point,
        ' nothing is drawn.
        ZSCNO = Me.GetRealCNO(BaseComponet.TCNO)

        If GetMidDeco(clo, ZSCNO, pt, colroom, colhole) = False Then  '获取鼠标点击处所围房间的面域
            Exit Sub
        End If

        If IsIntRoom(colroom) = True Then        '根据鼠标点击处房间的面积是否大于设定值，来判断是否生成天棚
            CreateCeiling(colroom, GetCurType)
        End If
    End Sub

    ''' <summary>
    ''' Converts the room outline to a union block and refuses it if the same area with the same pen
    ''' is already on RealZSCNO. It then adds a record, leader lines and a caption. For a label
    ''' point (1000, 2000), the lines sit at (1000, 1450) and the text at (1400, 1200).
    ''' </summary>
    Private Sub CreateCeiling(ByVal cloObjs As Collection, ByVal type As Integer)
        '点击生成所选房间(鼠标点击的点所在的房间)的天棚面域
        '使用房间面域计算生成天棚面域的绘制信息保存在unionblock中，使用此信息再绘制出天棚面域。
        Dim patterncode As Integer
        Dim pt As CadLib.PointDouble
        Dim unionblock As CadLib.UnionBlock
        Dim pencode As Integer
        pencode = Func.DBOperationClass.GetLayPenCode(type)
        unionblock = Nothing

        Func.LayerObjectClass.PsTransToUnion(CadObj, cloObjs, unionblock)
        ' The duplicate test runs before ApendLayParam, so a rejected ceiling leaves no parameter
        ' row behind.
        If IsSameArea(unionblock, RealZSCNO, pencode) Then
            MsgBox("天棚重复不能布置")
            Exit Sub
        End If

        patterncode = Func.LayParamClass.ApendLayParam()
        Dim rec As New CadLib.GraphyRec
        rec.type = type
        rec.fid = ProjFid.NextVal
        rec.caption = Func.DBOperationClass.GetNameByType(rec.type)
        rec.status = patterncode
        unionblock.PenCode = pencode
        AddGraphy(unionblock, RealZSCNO, rec)

        pt = GetLabLoction(unionblock)
        pt.Y = pt.Y - 550

        GetCeilingLablePs(pt)
        AddLines(RealZSLabCNO, rec, CadObj, CeilingLablePs, pencode, 0)
        pt.X = pt.X + 400
        pt.Y = pt.Y - 250
        AddFont(RealZSFCNO, rec, CadObj, pt, pt, pencode)
    End Sub

    ''' <summary>
    ''' Called by Init and after each mode 1 click. It sets the point tool, clears the trace, hides
    ''' the layers of the papers CalPaperIds returns, and shows two pen codes plus the walls.
    ''' </summary>
    Private Sub SetCreateInitState()
        CadObj.SetTipInfo(CadLib.TipType.ShowHelp, "单击房间区域内一点", "")
        CadObj.SetStatusTip("单击房间区域内一点")
        CadObj.SetTool(CadLib.ToolInfo.Point, Nothing, True) '设置canvas 当前工具
        CadObj.SetCursor(CadLib.CursorType.Point)
        CadObj.ResetTracePS()

        Dim paperids() As Integer = Nothing
        Func.PaperClass.CalPaperIds(g_db, Func.PaperClass.Getlayerfrom(CadObj.CurPaper), paperids)
        Func.LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, paperids)
        PenCodes = New Integer(1) {}
        PenCodes(0) = 7
        PenCodes(1) = 8

        SetVisible(PenCodes)
        SetWallVisible()

    End Sub


End Class
