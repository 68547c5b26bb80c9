' Places roof decoration areas on the decoration layer in one of three ways, chosen by the shared
' style value once the creation dialog is confirmed. Style 1 picks a closed wall region by a click
' inside a room. Style 2 lets the user draw an area through a DrawAreaModleClass helper, which
' receives the mouse, key and text events. Style 3 turns selected boards into areas. Each area
' gets a record on RealZSCNO, a label on RealZSFCNO, and one extra record per edge whose status
' holds the area's fid; WMQJClass later finds those edges through that link. Init must run first,
' because it gathers the wall closure data and creates the drawing helper that later events use.
Imports CadLib
Imports Func

Public Class WMDecoClass
    Inherits DecorateClass
    ''' <summary>
    ''' Shared, so the mode is read by every event handler. A value outside 1 to 3 matches none of
    ''' the mode branches, and Init then only prepares layers.
    ''' </summary>
    Public Shared style As Integer = 0

    ''' <summary>
    ''' Only created when style is 2 and otherwise left Nothing, which KeyPress checks for.
    ''' </summary>
    Private DrawAreaObj As DrawAreaModleClass
    ''' <summary>
    ''' Without a current row, or if the dialog is not confirmed, the command is abandoned through
    ''' KeyPress(0) before any mode state is built.
    ''' </summary>
    Public Overrides Sub Init()
        If IsCurRow() = False Then
            MsgBox("请先添加构件")
            KeyPress(0)
            Return
        End If
        If CreateWMDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            KeyPress(0)
            Return
        End If

        ' The layer and the codes 13 and 14 passed to SetVisible are set up before the mode
        ' branch, so every mode starts from the same view.
        InitLayer("装饰")
        Dim visibles(1) As Integer
        visibles(0) = 13
        visibles(1) = 14
        SetVisible(visibles)
        CadObj.Repaint(1)
        If style = 1 Then
            SetCreateInitState()
            ' The wall closure data gathered into clo here is what WMDeco later searches for the
            ' room around the clicked point.
            DeleteTempDrawing()
            GetWallCloseData(clo) '获取墙封闭数据
            CadObj.Repaint(1)
        ElseIf style = 2 Then
            DrawAreaObj = New DrawAreaModleClass
            DrawAreaObj.subInit(CadObj, False)
            CadObj.Repaint(1)
        ElseIf style = 3 Then
            SetBoardVisible()
            CadObj.Repaint(1)
            ' Board layers are shown and repainted before the board selection tool is set.
            SetCreateByBoardInitState()

        End If

    End Sub
    ''' <summary>
    ''' In style 1 a right click ends the command, in style 2 it finishes the drawn area, and in
    ''' style 3 it turns the selected boards into areas.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then
            KeyPress(0)
        ElseIf style = 2 Then
            ' A False result from the helper means no area is ready, so its parameters are cleared
            ' and KeyPress(27) ends the command.
            If Not DrawAreaObj.subRightClick(X, Y, ret) Then
                DrawAreaObj.ClearParam()
                KeyPress(27)
                Return
            End If
            '封闭区域数组 (即外圈的点集合)
            Dim cloPs As Collection()
            cloPs = Nothing

            ' CreateArea fills cloPs with one point collection per closed region; if it stays
            ' Nothing, no NewStep is taken and nothing is drawn.
            DrawAreaObj.CreateArea(cloPs)

            If Not cloPs Is Nothing Then
                CadObj.NewStep()
                For i = 0 To cloPs.Length - 1
                    DrawWMDeco(cloPs(i))
                Next
            End If

            ' Clearing and reinitializing the helper lets the user draw another area without
            ' restarting the command.
            DrawAreaObj.ClearParam()
            DrawAreaObj.InitParam()

            CadObj.Repaint(1)
        ElseIf style = 3 Then
            Dim fids() As Integer
            fids = Nothing
            ' Selected fids are filtered first, and an empty result ends the command through
            ' KeyPress(27).
            FilterFid(CadObj.SelectFid, fids)
            If fids Is Nothing Then
                KeyPress(27)
                Return
            End If
            ' Every selected fid is read from the one layer derived from the first selected fno
            ' and the board layer number.
            Dim fno As Integer = LayerObjectClass.Swalefno(CadObj.SelectFno(0), BoardClass.PBCNO)
            For i = 0 To fids.Length - 1
                Dim _GraphyRec As New GraphyRec
                Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fids(i), _GraphyRec)

                Dim PatternCode As Integer = DBOperationClass.GetLayPenCode(GetCurType())

                ' A board whose area coincides with an existing area of the same pen code stops
                ' the loop. Boards earlier in this selection have already been added and stay, and
                ' the board selection state is restored.
                If IsAreaCoincide(obj, PatternCode) Then
                    MsgBox("屋面重复不能布置")
                    SetBoardVisible()
                    SetCreateByBoardInitState()
                    Return
                End If

                Dim pt1 As New PointDouble
                Dim pt2 As New PointDouble
                Dim angle As Double = 0, height As Double = 0
                Dim temp As Integer, itemIndex As Integer, tipIndex As Integer, homeIndex As Integer

                ' tipIndex from the board's status decides the branch: the first branch gives the
                ' new area empty tip parameters, the second copies the board's tip points, angle
                ' and height.
                LayParamClass.Getlay_cpt_itemIds(_GraphyRec.status, temp, itemIndex, tipIndex, homeIndex)

                If tipIndex = 0 Then '没有装饰条
                    Dim _WMrecord As New GraphyRec

                    '家信息
                    Dim WMFid As Integer = ProjFid.NextVal

                    _WMrecord.fid = WMFid
                    ' Nothing points with zero angle and height create empty tip parameter rows
                    ' for the area, and the returned item index becomes its status.
                    Dim WMStatus As Integer = ApendTipHomePapram(RealZSCNO, WMFid, Nothing, Nothing, 0, 0)
                    _WMrecord.status = WMStatus
                    _WMrecord.type = GetCurType()
                    _WMrecord.caption = DBOperationClass.GetNameByType(_WMrecord.type)
                    ' The pattern code is zeroed before the board geometry is added, so the area
                    ' is stored with code 0 rather than the board's.
                    obj.PatternCode = 0
                    AddGraphy(obj, RealZSCNO, _WMrecord)
                    Dim temppt As PointDouble
                    ' The label point comes from the vertex list for a polyline and from the
                    ' union's parts otherwise.
                    If TypeOf obj Is PolyLineBlock Then
                        temppt = GetLabLoction(CType(obj, PolyLineBlock).ps)
                    Else
                        temppt = GetLabLoction(CType(obj, UnionBlock))
                    End If

                    AddFont(RealZSFCNO, _WMrecord, CadObj, temppt, temppt, 0)

                    ' The area and its label share the new fid and are both coloured 13, while the
                    ' edge records added next get colour 15.
                    CadObj.SetGraphyColor(RealZSFCNO, _WMrecord.fid, 13)
                    CadObj.SetGraphyColor(RealZSCNO, _WMrecord.fid, 13)
                    CreateWMQJ(obj, _WMrecord.fid, _WMrecord.type)
                Else
                    '有装饰条

                    If Not LayParamClass.GetLay_cpt_tipboard_param(tipIndex, pt1.X, pt1.Y, pt2.X, pt2.Y, angle, height) Then
                        SetCreateByBoardInitState()
                        CadObj.Repaint(1)
                        Return
                    End If

                    Dim _WMrecord As New GraphyRec

                    '家信息
                    Dim WMFid As Integer = ProjFid.NextVal

                    _WMrecord.fid = WMFid
                    Dim WMStatus As Integer = ApendTipHomePapram(RealZSCNO, WMFid, pt1, pt2, angle, height)
                    _WMrecord.status = WMStatus
                    _WMrecord.type = GetCurType()
                    _WMrecord.caption = DBOperationClass.GetNameByType(_WMrecord.type)
                    obj.PatternCode = 0
                    AddGraphy(obj, RealZSCNO, _WMrecord)
                    Dim temppt As PointDouble
                    If TypeOf obj Is PolyLineBlock Then
                        temppt = GetLabLoction(CType(obj, PolyLineBlock).ps)
                    Else
                        temppt = GetLabLoction(CType(obj, UnionBlock))
                    End If

                    AddFont(RealZSFCNO, _WMrecord, CadObj, temppt, temppt, 0)

                    CadObj.SetGraphyColor(RealZSFCNO, _WMrecord.fid, 13)
                    CadObj.SetGraphyColor(RealZSCNO, _WMrecord.fid, 13)
                    CreateWMQJ(obj, _WMrecord.fid, _WMrecord.type)
                End If
            Next
            ' After all boards are handled, the selection tool is re-armed for the next pick.
            SetCreateByBoardInitState()
            CadObj.Repaint(1)

        End If

    End Sub
    ''' <summary>
    ''' Reserves the next id in each of four parameter tables. It then inserts an item row linking
    ''' the property, tip parameter and home ids, with 0 in the third slot, plus a property row and
    ''' a tip board row holding pt1, pt2, the angle narrowed to Single, and height. The returned
    ''' item id is what callers store as the record status.
    ''' </summary>
    Private Function ApendTipHomePapram(ByVal fno As Integer, ByVal fid As Integer, _
                                        ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, _
                                        ByVal angle As Double, ByVal height As Double) As Integer
        '先创建装饰空数据
        Dim itemIndex As Integer = LayParamClass.GetLay_cpt_itemNextId()
        Dim tipPropertyIndex As Integer = LayParamClass.GetLay_cpt_propertyNextId()
        Dim tipParamIndex As Integer = LayParamClass.Getlay_tipBoard_paramNextId()
        Dim homeIndex As Integer = LayParamClass.GetLay_ParamNextId()
        LayParamClass.Insertlay_cpt_item(itemIndex, tipPropertyIndex, 0, tipParamIndex, homeIndex)
        LayParamClass.Insertlay_cpt_property(tipPropertyIndex, 1, Nothing, Nothing, Nothing, Nothing, 0, 0, 0, 0)
        LayParamClass.Insertlay_tipBoard_Param(tipParamIndex, pt1, pt2, CType(angle, Single), height)

        Return itemIndex
    End Function
    ''' <summary>
    ''' In style 1 the first traced point is taken as the point inside the room, and the trace is
    ''' reset so the next click starts fresh. Style 2 forwards the click to the helper, and style 3
    ''' only picks objects for the next right click.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then
            CadObj.NewStep()
            WMDeco(CadObj.TraceReal(0))
            CadObj.ResetTracePS()
            CadObj.Repaint(1)
        ElseIf style = 2 Then
            DrawAreaObj.subLeftClick(X, Y, ret)
        ElseIf style = 3 Then
            CadObj.GetSelectedObj()
        End If
    End Sub
    ''' <summary>
    ''' In style 2 the helper gets the key first, and the state is reset only when it returns False.
    ''' DrawAreaObj may still be Nothing when Init aborts through KeyPress(0) before creating it,
    ''' hence the check. Other styles restore the floor layer visibility and reset.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If style = 1 Then
            SetCurFloorLayerVisible()
            ResetState()
        ElseIf style = 2 Then
            If DrawAreaObj Is Nothing Then
                ResetState()
            Else
                If Not DrawAreaObj.subKeyPress(key) Then
                    ResetState()
                End If
            End If
        Else
            SetCurFloorLayerVisible()
            ResetState()
        End If
    End Sub
    ''' <summary>
    ''' Text input only matters while drawing an area.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If style = 2 Then
            DrawAreaObj.subTextEnter(Value1, Value2)
        End If
    End Sub
    ''' <summary>
    ''' Removes temporary drawings and clears state, whichever mode was active.
    ''' </summary>
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If style = 2 Then
            DrawAreaObj.subMouseMove(p)
        End If
    End Sub

    ''' <summary>
    ''' Finds the closed region around pt in the wall closure data on the layer GetRealCNO(TCNO)
    ''' returns. Nothing is created if no region is found or if IsIntRoom rejects the outline.
    ''' </summary>
    Private Sub WMDeco(ByVal pt As PointDouble)
        Dim cloPs As New Collection
        Dim OtherPs As New Collection

        Dim realTCno As Integer = GetRealCNO(TCNO)

        If Not GetMidDeco(clo, realTCno, pt, cloPs, OtherPs) Then
            Return
        End If
        If IsIntRoom(cloPs) Then
            CreateWMDeco(cloPs, GetCurType())
        End If
    End Sub

    ''' <summary>
    ''' Turns the region's pieces into one UnionBlock and rejects it if an area with the same pen
    ''' code already covers it on RealZSCNO. Otherwise it stores the union with a new layer
    ''' parameter status, the type's caption and pen code, adds a label at the computed point, and
    ''' records each union piece as an edge. Unlike the board path, the pen code is kept here and
    ''' also passed to the label.
    ''' </summary>
    Public Sub CreateWMDeco(ByVal cloObjs As Collection, ByVal type As Integer)
        Dim PatternCode As Integer = DBOperationClass.GetLayPenCode(type)
        Dim retObj As UnionBlock = Nothing
        LayerObjectClass.PsTransToUnion(CadObj, cloObjs, retObj)

        If IsSameArea(retObj, RealZSCNO, PatternCode) Then
            MsgBox("屋面重复不能布置")
            Return
        End If
        Dim status As Integer = LayParamClass.ApendLayParam()
        Dim record As New GraphyRec
        record.type = type
        record.fid = ProjFid.NextVal
        record.caption = DBOperationClass.GetNameByType(record.type)
        record.status = status
        retObj.PenCode = PatternCode
        AddGraphy(retObj, RealZSCNO, record)

        Dim temppt As PointDouble
        temppt = GetLabLoction(retObj)
        AddFont(RealZSFCNO, record, CadObj, temppt, temppt, PatternCode)
        CreateWMQJ(retObj.data, record.fid, record.type)
    End Sub
    ''' <summary>
    ''' Adds one record per piece of objs, indexed from 1 as Collection requires. Each piece gets a
    ''' new fid, an empty text of size 120 on the label layer with the same fid, and colour 15 on
    ''' both layers. The status parameter receives the owning area's fid, and WMQJClass.DrawWMQJ
    ''' matches on that link.
    ''' </summary>
    Private Sub CreateWMQJ(ByVal objs As Collection, ByVal status As Integer, ByVal type As Integer)
        If objs Is Nothing Then Return
        Dim _GraphyRec As New GraphyRec
        _GraphyRec.status = status
        _GraphyRec.type = type
        Dim _TextObjectBlock As New TextObjectBlock
        For i = 1 To objs.Count
            _GraphyRec.fid = ProjFid.NextVal
            CadObj.AppendObject(RealZSCNO, objs(i), _GraphyRec)
            _TextObjectBlock.TextStr = ""
            _TextObjectBlock.TextSize = 120
            CadObj.AppendObject(RealZSFCNO, _TextObjectBlock, _GraphyRec)
            CadObj.SetGraphyColor(RealZSCNO, _GraphyRec.fid, 15)
            CadObj.SetGraphyColor(RealZSFCNO, _GraphyRec.fid, 15)
        Next
    End Sub
    ''' <summary>
    ''' A polyline with n vertices yields n - 1 edge lines, one per neighbouring pair; with 5 points
    ''' in ps, the edges run from ps(0)-ps(1) up to ps(3)-ps(4). Any other block is cast to
    ''' UnionBlock, and each of its pieces becomes an edge, recorded as in the Collection overload.
    ''' </summary>
    Private Sub CreateWMQJ(ByVal obj As GraphicsBlock, ByVal status As Integer, ByVal type As Integer)
        If obj Is Nothing Then Return
        Dim _GraphyRec As New GraphyRec
        _GraphyRec.status = status
        _GraphyRec.type = type
        Dim _TextObjectBlock As New TextObjectBlock
        If TypeOf obj Is PolyLineBlock Then
            For i = 0 To CType(obj, PolyLineBlock).ps.Length - 2
                _GraphyRec.fid = ProjFid.NextVal
                AddLine(RealZSCNO, _GraphyRec, CType(obj, PolyLineBlock).ps(i), CType(obj, PolyLineBlock).ps(i + 1), 0)
                _TextObjectBlock.TextStr = ""
                _TextObjectBlock.TextSize = 120
                CadObj.AppendObject(RealZSFCNO, _TextObjectBlock, _GraphyRec)
                CadObj.SetGraphyColor(RealZSCNO, _GraphyRec.fid, 15)
                CadObj.SetGraphyColor(RealZSFCNO, _GraphyRec.fid, 15)
            Next
        Else
            For i = 1 To CType(obj, UnionBlock).data.Count
                _GraphyRec.fid = ProjFid.NextVal
                CadObj.AppendObject(RealZSCNO, CType(obj, UnionBlock).data(i), _GraphyRec)
                _TextObjectBlock.TextStr = ""
                _TextObjectBlock.TextSize = 120
                CadObj.AppendObject(RealZSFCNO, _TextObjectBlock, _GraphyRec)
                CadObj.SetGraphyColor(RealZSCNO, _GraphyRec.fid, 15)
                CadObj.SetGraphyColor(RealZSFCNO, _GraphyRec.fid, 15)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Follows the same steps as the board branches of RightClick, except that the status comes
    ''' from ApendLayParam instead of new tip parameter rows.
    ''' </summary>
    Private Sub WMDeco(ByVal obj As GraphicsBlock, ByVal type As Integer)

        Dim status As Integer = LayParamClass.ApendLayParam()
        Dim record As New GraphyRec
        record.type = type
        record.fid = ProjFid.NextVal
        record.caption = DBOperationClass.GetNameByType(record.type)
        record.status = status
        obj.PatternCode = 0
        AddGraphy(obj, RealZSCNO, record)
        Dim temppt As PointDouble
        If TypeOf obj Is PolyLineBlock Then
            temppt = GetLabLoction(CType(obj, PolyLineBlock).ps)
        Else
            temppt = GetLabLoction(CType(obj, UnionBlock))
        End If

        AddFont(RealZSFCNO, record, CadObj, temppt, temppt, 0)

        CadObj.SetGraphyColor(RealZSFCNO, record.fid, 13)
        CadObj.SetGraphyColor(RealZSCNO, record.fid, 13)
        CreateWMQJ(obj, record.fid, record.type)
    End Sub
    ''' <summary>
    ''' Reads the items from the second onward as UserPoint references and loads each referenced
    ''' object. Polylines go into one array and every other object, cast to ArcBlock, into the
    ''' other, and the label point is computed from both arrays.
    ''' </summary>
    Public Sub DrawWMDeco(ByVal BoardPS As Collection)
        '获取边缘点集合
        '获取边缘对象
        Dim LineObjs() As PolyLineBlock = Nothing
        Dim ArcObjs() As ArcBlock = Nothing
        Dim obj As GraphicsBlock = Nothing
        For i = 2 To BoardPS.Count
            obj = CadObj.GetObjValue(CType(BoardPS(i), UserPoint).fno, CType(BoardPS(i), UserPoint).fid)
            If TypeOf obj Is PolyLineBlock Then
                If LineObjs Is Nothing Then
                    ReDim LineObjs(0)
                    LineObjs(LineObjs.Length - 1) = CType(obj, PolyLineBlock)
                Else
                    ' Grows the array by one: an array of length 2 is redimensioned to upper bound
                    ' 2, giving length 3, and the new last slot takes the object.
                    ReDim Preserve LineObjs(LineObjs.Length)
                    LineObjs(LineObjs.Length - 1) = CType(obj, PolyLineBlock)
                End If
            Else
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1) = CType(obj, ArcBlock)
            End If
        Next

        Dim temppt As PointDouble
        temppt = GetLabLoction(LineObjs, ArcObjs)
        DrawWMDeco(LineObjs, ArcObjs, temppt, GetCurType)

    End Sub
    ''' <summary>
    ''' Stores the edges as one union area with the type's pen code and a new layer parameter
    ''' status, labels it, and then adds each edge as its own record through DrawWMQJ.
    ''' </summary>
    Private Sub DrawWMDeco(ByVal lineObjs() As PolyLineBlock, _
                          ByVal ArcObjs() As ArcBlock, _
                          ByVal temppt As PointDouble, _
                          ByVal type As Integer)

        Dim status As Integer = LayParamClass.ApendLayParam()
        Dim record As New GraphyRec
        record.fid = ProjFid.NextVal
        record.type = type
        record.status = status
        record.caption = DBOperationClass.GetNameByType(record.type)
        Dim PatternCode As Integer = DBOperationClass.GetLayPenCode(record.type)
        AddUnion(RealZSCNO, record, CadObj, lineObjs, ArcObjs, PatternCode, 0)
        temppt = GetLabLoction(lineObjs, ArcObjs)
        AddFont(RealZSFCNO, record, CadObj, temppt, temppt, PatternCode)
        DrawWMQJ(lineObjs, ArcObjs, record.fid, record.type)
    End Sub
    ''' <summary>
    ''' Lines are added before arcs, each with a new fid, an empty text of size 120 on the label
    ''' layer, and colour 15. Either array may be Nothing; the method returns early only when both
    ''' are.
    ''' </summary>
    Private Sub DrawWMQJ(ByVal LineObjs() As PolyLineBlock, _
                   ByVal ArcObjs() As ArcBlock, _
                   ByVal status As Integer, _
                   ByVal type As Integer)
        If LineObjs Is Nothing AndAlso ArcObjs Is Nothing Then Return
        Dim _GraphyRec As New GraphyRec
        _GraphyRec.status = status
        _GraphyRec.type = type
        Dim _TextObjectBlock As New TextObjectBlock
        If LineObjs IsNot Nothing Then
            For i = 0 To LineObjs.Length - 1
                _GraphyRec.fid = ProjFid.NextVal
                CadObj.AppendObject(RealZSCNO, LineObjs(i), _GraphyRec)
                _TextObjectBlock.TextStr = ""
                _TextObjectBlock.TextSize = 120
                CadObj.AppendObject(RealZSFCNO, _TextObjectBlock, _GraphyRec)
                CadObj.SetGraphyColor(RealZSCNO, _GraphyRec.fid, 15)
                CadObj.SetGraphyColor(RealZSFCNO, _GraphyRec.fid, 15)
            Next
        End If

        If ArcObjs IsNot Nothing Then
            For i = 0 To ArcObjs.Length - 1
                _GraphyRec.fid = ProjFid.NextVal
                CadObj.AppendObject(RealZSCNO, ArcObjs(i), _GraphyRec)
                _TextObjectBlock.TextStr = ""
                _TextObjectBlock.TextSize = 120
                CadObj.AppendObject(RealZSFCNO, _TextObjectBlock, _GraphyRec)
                CadObj.SetGraphyColor(RealZSCNO, _GraphyRec.fid, 15)
                CadObj.SetGraphyColor(RealZSFCNO, _GraphyRec.fid, 15)
            Next
        End If
    End Sub
    ''' <summary>
    ''' 求满足条件的对象dic
    ''' </summary>
    Private Sub FilterSelectfids(ByVal fnos() As Integer, ByVal fids() As Integer, ByRef Selectfids As Collection)
        ' The result is always a new Collection, empty when either array is Nothing. Each fno
        ' becomes a key, its decimal string, mapped to a collection holding every fid; a repeated
        ' fno would make Add raise an error, because keys must be unique.
        Selectfids = New Collection
        If fids Is Nothing Then
            Return
        End If
        If fnos Is Nothing Then
            Return
        End If

        For i = 0 To fnos.Length - 1
            Dim fidsCol As Collection
            fidsCol = New Collection
            Selectfids.Add(fidsCol, CStr(fnos(i)))
            For j = 0 To fids.Length - 1
                CType(Selectfids(CStr(fnos(i))), Collection).Add(fids(j))
            Next
        Next
    End Sub
    ''' <summary>
    ''' Sets up room-click mode: the space selection tool with a cross cursor and a cleared trace,
    ''' then SetfloorLayerUnVisible for the floors of the current paper, then the 13/14 visibility,
    ''' and the walls last.
    ''' </summary>
    Private Sub SetCreateInitState()
        CadObj.SetTipInfo(TipType.MESSAGE, "单击房间区域内一点", "") '设置提示信息
        CadObj.SetStatusTip("单击房间区域内一点")
        CadObj.SetTool(ToolInfo.SELECT_SPACE, Nothing, True)
        CadObj.SetCursor(CursorType.CROSS)
        CadObj.ResetTracePS()
        Dim floor() As Integer
        floor = Nothing
        PaperClass.CalPaperIds(g_db, _
                     PaperClass.Getlayerfrom(CadObj.CurPaper), floor)
        LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, floor)

        '前端隐藏墙和窗
        Dim CNO() As Integer
        ReDim CNO(1)
        CNO(0) = 13
        CNO(1) = 14
        SetVisible(CNO)

        '显示墙
        SetWallVisible()
    End Sub
   
    ''' <summary>
    ''' Limits selection to the board layer and its label layer on the paper that GetPaperId(2, ...)
    ''' returns for the current paper. It also sets the select cursor and prompt and clears the
    ''' selection, so boards picked before are not handled again by the next right click.
    ''' </summary>
    Private Sub SetCreateByBoardInitState()
        '清除选择对象
        Dim paperId As Integer = _
               PaperClass.GetPaperId(2, _
                       PaperClass.Getlayerfrom(CadObj.CurPaper))
        ReDim CNOArry(1)
        CNOArry(0) = CadObj.GetRealFno(paperId, BoardClass.PBCNO)
        CNOArry(1) = CadObj.GetRealFno(paperId, BoardClass.PBFCNO)

        CadObj.SetTool(ToolInfo.SELECT_OBJ, CNOArry, True)
        CadObj.SetTipInfo(TipType.SELECT, "请选择板", "")
        CadObj.SetCursor(CursorType.SELECT)
        CadObj.SetStatusTip("请选择板")
        CadObj.ClearSelected(True)
    End Sub

End Class
