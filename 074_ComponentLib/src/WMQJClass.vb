' Lets the user raise edges of an existing roof area to a height, in steps driven by flags. First
' a roof area is selected, and a right click copies its edge records to the temporary layers, each
' copy's type holding the original edge's fid. Edges are then picked with a left click, and a
' right click asks for a height. The entered value is written as the caption and label of both the
' copy and the original edge, and KeyPress ends the command from any step.
Imports CadLib
Imports Func

Public Class WMQJClass
    Inherits DecorateClass
    ''' <summary>
    ''' The steps run from selecting a roof (IsSelectFlag), to picking edges (IsSelectFlag1, with
    ''' IsRightFlag set once something is clicked), to text input (IsTextFlag); SetInitState returns
    ''' all flags to the first step.
    ''' </summary>
    Private IsSelectFlag As Boolean = True '是否选择对象
    Private IsRightFlag As Boolean = False '是否输入
    Private IsSelectFlag1 As Boolean = False '是否选择对象高度标注
    Private IsTextFlag As Boolean = False '是否可以输入文字

    Public Overrides Sub Init()

        InitLayer("临时图层")
        SetInitState()

        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Ignored unless a height is expected, and with nothing selected it only repaints and keeps
    ''' waiting. A non-numeric entry such as "abc" becomes an empty caption, while "300" is stored
    ''' as typed.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If IsTextFlag Then
            If CadObj.SelectFid IsNot Nothing Then
                CadObj.NewStep()
                If IsNumeric(Value1) Then
                Else
                    Value1 = ""
                End If
                Dim fids() As Integer
                fids = Nothing
                FilterFid(CadObj.SelectFid, fids)
                EditWMQJ(GetRealCNO(TCNO), fids, Value1)
                ' IsSelectFlag1 stays set, so after the edit the user can pick further edges for
                ' another height.
                IsTextFlag = False
                CadObj.ClearSelected(True)
                CadObj.Repaint(1)
                CadObj.SetTipInfo(TipType.MESSAGE, "请选择要卷起的边", "")
            Else
                CadObj.Repaint(1)
                Return
            End If
        End If
    End Sub
    ''' <summary>
    ''' In the roof step a click only selects. In the edge step it also sets IsRightFlag, so the
    ''' following right click moves to height input.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If IsSelectFlag Then
            CadObj.GetSelectedObj()
        ElseIf IsSelectFlag1 Then
            CadObj.GetSelectedObj()
            IsRightFlag = True
        End If
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If IsSelectFlag Then
            If CadObj.SelectFid IsNot Nothing Then
                Dim fids() As Integer
                fids = Nothing
                ' The edge records of each selected roof area are copied to the temporary layer,
                ' and a False result just moves on to the next area.
                FilterFid(CadObj.SelectFid, fids)

                For i = 0 To fids.Length - 1
                    If DrawWMQJ(RealZSCNO, fids(i)) = False Then
                        Continue For
                    End If
                Next

                ' The copies become visible and the roof layers are turned off, then selection is
                ' limited to the temporary layer, so only copies can be picked as edges.
                SetLSTCVisible()
                CadObj.Repaint(1)
                '选择要卷起的边
                ReDim CNOArry(0)
                CNOArry(0) = GetRealCNO(TCNO)
                CadObj.SetTool(ToolInfo.SELECT_OBJ, CNOArry, True)
                CadObj.SetCursor(CursorType.SELECT)
                CadObj.SetTipInfo(TipType.MESSAGE, "请选择要卷起的边", "")
                CadObj.ClearSelected(True)
                IsSelectFlag1 = True
                IsSelectFlag = False
            Else
                ' With nothing selected, the roof step starts over.
                SetInitState()
                Return
            End If
        ElseIf IsRightFlag Then
            ' With no edge selected, this right click does nothing and the step stays armed.
            If CadObj.SelectFid IsNot Nothing Then
                IsTextFlag = True
                IsRightFlag = False
                CadObj.SetTipInfo(TipType.INPUT, "请输入要卷起高度：", "")
                Return
            End If
        Else
            ' Any other step, including the height prompt and the edge step before a left click,
            ' ends the command.
            KeyPress(0)
            CadObj.Repaint(1)
            Return
        End If
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
        SetCurFloorLayerVisible() '显示当前楼层
        DeleteTempDrawing()
    End Sub
    ''' <summary>
    ''' Selection is limited to the roof area, its label and its lab layers. The codes passed to
    ''' SetVisible are the roof type's pen code and the next one, so a pen code of 40 gives 40 and
    ''' 41.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(TipType.MESSAGE, "请选择屋面", "")
        CadObj.SetStatusTip("请选择屋面")
        ReDim CNOArry(2)
        CNOArry(0) = RealZSCNO
        CNOArry(1) = RealZSFCNO
        CNOArry(2) = RealZSLabCNO
        CadObj.SetTool(ToolInfo.SELECT_OBJ, CNOArry, True)
        CadObj.SetCursor(CursorType.SELECT)
        Dim floor() As Integer
        floor = Nothing
        PaperClass.CalPaperIds(g_db, _
                     PaperClass.Getlayerfrom(CadObj.CurPaper), floor)
        LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, floor)
        CadObj.ClearSelected(True)
        Dim visibles() As Integer
        ReDim visibles(1)
        visibles(0) = DBOperationClass.GetLayPenCode("屋面")
        visibles(1) = DBOperationClass.GetLayPenCode("屋面") + 1

        SetVisible(visibles)
        IsRightFlag = False
        IsSelectFlag = True
        IsSelectFlag1 = False
        IsTextFlag = False
        DeleteTempDrawing()
    End Sub
    ''' <summary>
    ''' Gathers objects on fno inside the MBR of the selected area and keeps those whose status
    ''' equals the area's fid, which are the edge records that WMDecoClass creates. Each match is
    ''' copied to the temporary layer with a new fid and with its type set to the edge's fid, plus
    ''' an empty text of size 120 on the temporary label layer. The result is True if at least one
    ''' edge was copied, and False if the area or every nearby object is missing.
    ''' </summary>
    Private Function DrawWMQJ(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        '获取点击点的对象  属于那个封闭区域 
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If obj Is Nothing Then
            Return False
        Else

            Dim mbr As New MBRVar
            LayerObjectClass.GetMbrValue(obj, mbr)

            Dim retfids() As Integer
            retfids = Nothing
            LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, fno, retfids)
            If retfids Is Nothing Then Return False

            Dim _GraphyRec As New GraphyRec
            Dim bFlag As Boolean = False
            Dim _TextObjectBlock As New TextObjectBlock
            For i = 0 To retfids.Length - 1
                'get obj
                Dim obj1 As GraphicsBlock = CadObj.GetObjValue(fno, retfids(i), _GraphyRec)
                If _GraphyRec.status = fid Then
                    Dim QJGraphy As New GraphyRec
                    QJGraphy.type = _GraphyRec.fid
                    QJGraphy.fid = ProjFid.NextVal
                    CadObj.AppendObject(GetRealCNO(TCNO), obj1, QJGraphy)

                    _TextObjectBlock.TextStr = ""
                    _TextObjectBlock.TextSize = 120
                    CadObj.AppendObject(GetRealCNO(TFCNO), _TextObjectBlock, QJGraphy)
                    bFlag = True
                End If
            Next
            Return bFlag
        End If


    End Function
    ''' <summary>
    ''' For each picked copy, sets its caption, then follows its type back to the original edge on
    ''' RealZSCNO and sets that caption too. Labels are redrawn along the first two vertices of a
    ''' polyline, or around the arc's centre and radius taken from its MBR, with angles mirrored as
    ''' 360 - EndAng to 360 - StartAng, so an arc from 30 to 90 gives 270 to 330. Other shapes keep
    ''' their labels, and missing copies are skipped.
    ''' </summary>
    Private Sub EditWMQJ(ByVal fno As Integer, ByVal fids() As Integer, ByVal value As String)
        For i = 0 To fids.Length - 1
            Dim _GraphyRec As New GraphyRec '数据
            Dim obj As GraphicsBlock = _
                        CadObj.GetObjValue(fno, fids(i), _GraphyRec)
            If obj Is Nothing Then
                Continue For
            End If
            _GraphyRec.caption = value '标识
            Dim _GraphyRec1 As New GraphyRec '数据
            Dim obj1 As GraphicsBlock = _
                        CadObj.GetObjValue(RealZSCNO, _GraphyRec.type, _GraphyRec1)
            _GraphyRec1.caption = value

            '编辑高度
            If TypeOf obj1 Is PolyLineBlock Then
                EditFont(fno - 1, _GraphyRec, CadObj, CType(obj1, PolyLineBlock).ps(0), CType(obj1, PolyLineBlock).ps(1))
                EditFont(RealZSFCNO, _GraphyRec1, CadObj, CType(obj1, PolyLineBlock).ps(0), CType(obj1, PolyLineBlock).ps(1))
            ElseIf TypeOf obj1 Is ArcBlock Then
                EditArcFont(fno - 1, _GraphyRec, CadObj, ComponentMath.GetOriginPtByMbr(obj1.DblMbr), _
                            ComponentMath.GetRadiusByMbr(obj1.DblMbr), 360 - CType(obj1, ArcBlock).EndAng, 360 - CType(obj1, ArcBlock).StartAng)
                EditArcFont(RealZSFCNO, _GraphyRec1, CadObj, ComponentMath.GetOriginPtByMbr(obj1.DblMbr), _
                            ComponentMath.GetRadiusByMbr(obj1.DblMbr), 360 - CType(obj1, ArcBlock).EndAng, 360 - CType(obj1, ArcBlock).StartAng)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Sets codes 15 and 16 visible on the roof area and label layers, shows both temporary layers,
    ''' and then turns the roof area, label and lab layers off as a whole.
    ''' </summary>
    Private Sub SetLSTCVisible()
        Dim vcnos() As Integer
        ReDim vcnos(1)
        vcnos(0) = 15
        vcnos(1) = 16
        LayerVisibleClass.SetLayerVisible(CadObj, RealZSCNO, vcnos, True)
        LayerVisibleClass.SetLayerVisible(CadObj, RealZSFCNO, vcnos, True)

        ReDim CNOArry(1)
        CNOArry(0) = GetRealCNO(TCNO)
        CNOArry(1) = GetRealCNO(TFCNO)
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)

        ReDim CNOArry(2)
        CNOArry(0) = RealZSCNO
        CNOArry(1) = RealZSFCNO
        CNOArry(2) = RealZSLabCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, False)

    End Sub

End Class
