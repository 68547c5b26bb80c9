' Draws ceiling or floor decoration areas. A DrawAreaModleClass helper takes the user's clicks,
' keys and mouse moves, and on right-click yields boundary collections that become decoration
' records with labels. Init must run first, because it creates the helper that the click and text
' handlers call without a null check; KeyPress and MouseMove cope with the helper being absent.
' Each boundary is split into polyline and arc blocks and stored as one union. After every
' right-click the helper and the visible layers are reset, so the next area can be drawn at once.
Imports Func
Imports CadLib

''' <summary>
''' 天棚
''' </summary>
Public Class DrawDecoClass
    Inherits DecorateClass

    Dim DrawAreaObj As DrawAreaModleClass

    Public Overrides Sub Init()
        ' Without a current component row the command is cancelled; if no helper exists yet,
        ' KeyPress simply resets the state.
        If Not IsCurRow() Then
            MsgBox("请先增加构件")
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("装饰")
        DrawAreaObj = New DrawAreaModleClass
        DrawAreaObj.subInit(CadObj)
        SetInitState()
        CadObj.Repaint()
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        DrawAreaObj.subTextEnter(Value1, Value2)
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' A False result from the helper ends the command: its parameters are cleared and key code
        ' 27 (Escape) goes to KeyPress, which resets the state unless the helper consumes that
        ' key.
        If Not DrawAreaObj.subRightClick(X, Y, ret) Then
            DrawAreaObj.ClearParam()
            KeyPress(27)
            Exit Sub
        End If
        Dim temparea() As Collection = Nothing
        DrawAreaObj.CreateArea(temparea)
        If Not temparea Is Nothing Then
            ' NewStep is called once before the loop, so all areas made by one right-click share a
            ' single step.
            Call CadObj.NewStep()
            For i As Integer = 0 To temparea.Length - 1
                DrawDeco(temparea(i))
            Next
        End If
        DrawAreaObj.ClearParam()
        ' Clearing and re-initialising the helper lets the user start the next area without
        ' re-entering the command.
        DrawAreaObj.InitParam()
        SetInitState()
        CadObj.Repaint()
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        DrawAreaObj.subLeftClick(X, Y, ret)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        If DrawAreaObj Is Nothing Then
            ResetState()
        Else
            ' The helper gets first chance at each key; when it reports the key as unhandled, the
            ' command state is reset.
            If Not DrawAreaObj.subKeyPress(key) Then
                ResetState()
            End If
        End If
    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not DrawAreaObj Is Nothing Then
            DrawAreaObj.subMouseMove(p)
        End If
    End Sub

    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint()
    End Sub

    ''' <summary>
    ''' 天棚
    ''' </summary>
    Public Sub DrawDeco(ByVal BoardPS As Collection)
        Dim ArcObjs() As CadLib.ArcBlock = Nothing
        Dim pt As CadLib.PointDouble
        Dim bd As CadLib.GraphicsBlock = Nothing
        Dim LableLn() As CadLib.PolyLineBlock = Nothing
        Dim i As Integer
        ' Collections are 1-based and the first item is skipped, so only items 2 through Count are
        ' treated as UserPoint references (fno, fid) to existing drawing objects.
        For i = 2 To BoardPS.Count
            bd = CadObj.GetObjValue(CType(BoardPS(i), UserPoint).fno, CType(BoardPS(i), UserPoint).fid)
            If TypeOf bd Is CadLib.PolyLineBlock Then
                If LableLn Is Nothing Then
                    ReDim LableLn(0)
                    LableLn(LableLn.Length - 1) = CType(bd, CadLib.PolyLineBlock)
                Else
                    ReDim Preserve LableLn(LableLn.Length)
                    LableLn(LableLn.Length - 1) = CType(bd, CadLib.PolyLineBlock)
                End If

            Else
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1) = CType(bd, CadLib.ArcBlock)

            End If
        Next

        pt = GetLabLoction(LableLn, ArcObjs)

        ApendDeco(LableLn, ArcObjs, pt, GetCurType)

    End Sub

    Private Sub ApendDeco(ByVal lineObjs() As CadLib.PolyLineBlock, _
                    ByVal ArcObjs() As CadLib.ArcBlock, _
                    ByVal temppt As CadLib.PointDouble, _
                    ByVal type As Integer)

        Dim Name As String
        Dim id As Integer
        ' Each decoration gets a new layer parameter id, kept in status, and the next project FID.
        id = LayParamClass.ApendLayParam
        Dim rec As New CadLib.GraphyRec
        rec.FID = ProjFid.NextVal
        rec.type = type
        rec.status = id
        rec.caption = Func.DBOperationClass.GetNameByType(rec.type)
        Dim PenCode As Integer
        PenCode = GetLayPenCode(rec.type)
        AddUnion(RealZSCNO, rec, CadObj, lineObjs, ArcObjs, PenCode)

        Name = Func.DBOperationClass.GetClassName(type)
        ' Only 天棚 and 楼地面 get label lines and text; other class names get the area alone. Example:
        ' a label location of (1000, 2000) gives 天棚 label lines at (1000, 1660) and text at (1400,
        ' 1510), while 楼地面 uses (1000, 1810) and text at (1400, 1660).
        If Name = "天棚" Then
            Dim pt As CadLib.PointDouble = GetLabLoction(lineObjs, ArcObjs)
            pt.Y = pt.Y - 340
            GetCeilingLablePs(pt)
            AddLines(RealZSLabCNO, rec, CadObj, CeilingLablePs, PenCode)
            pt.X = pt.X + 400
            pt.Y = pt.Y - 150
            AddFont(RealZSFCNO, rec, CadObj, pt, pt, PenCode)
        ElseIf Name = "楼地面" Then
            Dim pt As CadLib.PointDouble = GetLabLoction(lineObjs, ArcObjs)
            pt.Y = pt.Y - 190
            GetFloorGroundLablePs(pt)
            AddLines(RealZSLabCNO, rec, CadObj, FloorGroundLablePs, PenCode)
            pt.X = pt.X + 400
            pt.Y = pt.Y - 150
            AddFont(RealZSFCNO, rec, CadObj, pt, pt, PenCode)
        End If
    End Sub

    Private Sub SetInitState()

        Dim PaperIds() As Integer = Nothing
        ' Floor layers of the papers found for the current paper's layer are hidden, then pen
        ' codes 7, 8, 3 and 4, the walls and the boards are made visible.
        CalPaperIds(PubModule.g_db, Getlayerfrom(CadObj.CurPaper), PaperIds)
        SetfloorLayerUnVisible(PubModule.g_db, CadObj, PaperIds)
        ReDim PenCodes(3)
        PenCodes(0) = 7
        PenCodes(1) = 8
        PenCodes(2) = 3
        PenCodes(3) = 4
        Call SetVisible(PenCodes)
        Call SetWallVisible()
        Call SetBoardVisible()

    End Sub

End Class
