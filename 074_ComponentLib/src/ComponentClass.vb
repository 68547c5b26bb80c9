' Provides the component tools for a CAD drawing panel. NoneComponetClass is the idle mode. It
' installs a context menu whose items each switch ReckonObj to another ComponentType mode, and it
' maps Space and Esc to mode changes. It also lets a selected text block be dragged: LeftClick
' records the selection's fno group and count, and MouseUp leaves the idle state when either
' changes. UnionJKKWClass merges pits gathered by LeftClick. On RightClick it checks that their
' types match, draws their outlines on the temporary layer and builds new pits from the closed
' areas found there. It then deletes the originals.
Imports CadLib
Imports Func

Public Class NoneComponetClass
    Inherits BaseComponet
    ''' <summary>
    ''' Shared by every instance. Space (key 32) re-enters this mode, and it stays None unless code
    ''' outside this class assigns it.
    ''' </summary>
    Public Shared PreComponent As ComponentType = ComponentType.None '返回上一个命令
    ''' <summary>
    ''' True while a picked text block is being dragged. LeftClick ignores clicks while it is set.
    ''' It is cleared by SetInitState, by any key other than Space or Esc, and by a MouseUp whose
    ''' selection no longer matches.
    ''' </summary>
    Private flag As Boolean = False 'false选择多构件起点
    ''' <summary>
    ''' Holds CInt(SelectFno(0) / 10000), which uses banker's rounding. For example, 30512 gives 3,
    ''' but 35000 gives 4 because 3.5 rounds to the even number.
    ''' </summary>
    Private LastSelectFno As Integer = 0 'flag=false时，首选构件fno
    Private LastSelectNum As Integer = 0 'flag=false时，首选构件选择的数量
    ''' <summary>
    ''' The handlers are bound by item index, so the AddHandler indices must follow the order of the
    ''' Add calls. Inserting a menu item shifts every later index.
    ''' </summary>
    Public Overrides Sub Init()
        Dim menu As New ContextMenuStrip
        menu.Items.Add("多构件修改")
        menu.Items.Add("多构件删除")
        menu.Items.Add("单构件删除")
        menu.Items.Add("构件高度调整")
        menu.Items.Add("构件随板调标高")
        menu.Items.Add("构件伸缩")
        menu.Items.Add("移动")
        menu.Items.Add("单构件查量")
        menu.Items.Add("柱墙梁对齐")
        menu.Items.Add("删除多余墙体闭合线")
        menu.Items.Add("冻结CAD图层")
        menu.Items.Add("查看属性信息")
        AddHandler menu.Items(0).Click, AddressOf CMM
        AddHandler menu.Items(1).Click, AddressOf SC
        AddHandler menu.Items(2).Click, AddressOf DSC
        AddHandler menu.Items(3).Click, AddressOf GDTZ
        AddHandler menu.Items(4).Click, AddressOf TBG
        AddHandler menu.Items(5).Click, AddressOf SS
        AddHandler menu.Items(6).Click, AddressOf YD
        AddHandler menu.Items(7).Click, AddressOf CL
        AddHandler menu.Items(8).Click, AddressOf DQ
        AddHandler menu.Items(9).Click, AddressOf BHX
        AddHandler menu.Items(10).Click, AddressOf DJCADLay
        AddHandler menu.Items(11).Click, AddressOf CKGJSX
        ' Assigning the menu replaces any context menu the panel already had.
        CadObj.PanelDraw.ContextMenuStrip = menu

    End Sub

    ''' <summary>
    ''' Does nothing, so ret is left as the caller passed it.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
    End Sub
    ''' <summary>
    ''' Each menu handler only calls SetComponentMode with one ComponentType value.
    ''' </summary>
    Private Sub SC()
        ReckonObj.SetComponentMode(ComponentType.delete) '多构件删除 
    End Sub
    Private Sub DSC()
        ReckonObj.SetComponentMode(ComponentType.SingleDel) '单构件删除 
    End Sub

    Private Sub CMM()
        ReckonObj.SetComponentMode(ComponentType.ChangeName)
    End Sub
    Private Sub GDTZ()
        ReckonObj.SetComponentMode(ComponentType.ComHeight) '构件标高调整
    End Sub
    Private Sub TBG()
        ReckonObj.SetComponentMode(ComponentType.ComReBoard)
    End Sub
    Private Sub SS()
        ReckonObj.SetComponentMode(ComponentType.ComSizeChangeClass) '多构件伸缩
    End Sub
    Private Sub YD()
        ReckonObj.SetComponentMode(ComponentType.MoveCPT) '移动
    End Sub
    Private Sub CL()
        ReckonObj.SetComponentMode(ComponentType.SCPTCal) '构件查量
    End Sub
    Private Sub DQ()
        ReckonObj.SetComponentMode(ComponentType.ComDQ) '构件对齐
    End Sub
    Private Sub BHX()
        ReckonObj.SetComponentMode(ComponentType.WallCloseLine)
    End Sub
    Private Sub DJCADLay()
        ReckonObj.SetComponentMode(ComponentType.DJCADLay)
    End Sub
    Private Sub CKGJSX()
        ReckonObj.SetComponentMode(ComponentType.CKGJSX)
    End Sub
    ''' <summary>
    ''' Space (32) returns to PreComponent and Esc (27) switches to the CAD 2D state. Any other key
    ''' cancels the drag state through flag and ResetState.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If key = 32 Then
            Me.ReckonObj.SetComponentMode(PreComponent) '返回上一个命令
        ElseIf key = 27 Then
            Me.ReckonObj.SetComponentMode(ComponentType.EscToCAD2D) 'Esc 转换为CAD二维状态
        Else '关闭左键点击状态
            flag = False
            ResetState()
        End If
    End Sub
    ''' <summary>
    ''' Fills 17 entries of CNOArry with real component codes for the current layer. Paper kind 1
    ''' supplies index 0, kind 3 supplies indices 1 to 14, and kind 2 supplies indices 15 and 16. It
    ''' also clears the drag tracking.
    ''' </summary>
    Private Sub SetInitState()
        ReDim CNOArry(16)
        Dim templayer As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim paperid As Integer = PaperClass.GetPaperId(1, templayer)
        CNOArry(0) = GetRealCNO(paperid, PoleClass.ZFCNO)
        paperid = PaperClass.GetPaperId(3, templayer)
        CNOArry(1) = GetRealCNO(paperid, DJCTClass.CTFCNO)   '独基垫层
        CNOArry(2) = GetRealCNO(paperid, DoorClass.MFCNO)
        CNOArry(3) = GetRealCNO(paperid, QFGGirderClass.QFGLFCNO)
        CNOArry(4) = GetRealCNO(paperid, JZMJClass.JZMJFCNO)
        CNOArry(5) = GetRealCNO(paperid, PZCDClass.PZCDFCNO)
        CNOArry(6) = GetRealCNO(paperid, WQJSJClass.JSJFCNO)
        CNOArry(7) = GetRealCNO(paperid, DecorateClass.ZSFCNO)
        CNOArry(8) = GetRealCNO(paperid, DJCTClass.CTFCNO)
        CNOArry(9) = GetRealCNO(paperid, LayMTJClass.MTFCNO)
        CNOArry(10) = GetRealCNO(paperid, DrawJCLClass.JCLFCNO)
        CNOArry(11) = GetRealCNO(paperid, LayJSJClass.JSJFCNO)
        CNOArry(12) = GetRealCNO(paperid, dbhjdClass.HJDFCNO)
        CNOArry(13) = GetRealCNO(paperid, LBQHJDClass.HJDFCNO)
        CNOArry(14) = GetRealCNO(paperid, KTBClass.KTBFCNO)
        paperid = PaperClass.GetPaperId(2, templayer)
        CNOArry(15) = GetRealCNO(paperid, GirderClass.LFCNO)
        CNOArry(16) = GetRealCNO(paperid, BoardClass.PBFCNO)
        flag = False
        LastSelectFno = 0
        LastSelectNum = 0
    End Sub
    ''' <summary>
    ''' Handles only the first click of a drag. The first selected object must be a TextObjectBlock,
    ''' otherwise the selection is cleared. The selection may hold several objects, and their count
    ''' is recorded.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Me.flag = True Then Return  ' 第一个多构件已选择完成
        ' Resetting first means each new pick starts from empty tracking values.
        SetInitState() '复位状态
        CadObj.GetSelectedObj() '获取选中的构件
        ' With nothing selected, the state stays reset and dragging stays disabled.
        If CadObj.SelectFno Is Nothing Then Exit Sub
        Dim gentity As GraphicsBlock '获取选中的构件
        gentity = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(0))

        If gentity Is Nothing Then Return '判断选中的对象是否为空
        '判断选中的构件是否的文字构件
        If Not TypeOf gentity Is TextObjectBlock Then
            CadObj.ClearSelected(True)
            Return
        End If

        Dim tempLayFrom As Integer
        CadObj.MoveEnable = True '使构件可以移动
        CadObj.SetTipInfo(TipType.TextTip, "请拖动到目标位置", "")

        tempLayFrom = CInt(CadObj.SelectFno(0) / 10000)
        LastSelectFno = tempLayFrom
        LastSelectNum = CadObj.SelectFno.Length
        flag = True
    End Sub
    ''' <summary>
    ''' Runs only after LeftClick has started a drag. It re-reads the selection. If the selection is
    ''' empty, or its first fno group differs, or its count differs, moving is turned off and the
    ''' mode returns to None. Otherwise flag stays True and moving stays enabled.
    ''' </summary>
    Public Overrides Sub MouseUp(p As System.Drawing.Point)
        If Me.flag = False Then Return

        CadObj.GetSelectedObj()  '获取选中构件
        ' For an Integer, Nothing is 0, so this tests LastSelectFno <> 0. A first fno below 5000
        ' gives group 0 and takes the Else branch, which disables moving but leaves flag set.
        If Not LastSelectFno = Nothing Then
            If CadObj.SelectFno Is Nothing OrElse CInt(CadObj.SelectFno(0) / 10000) <> LastSelectFno OrElse CadObj.SelectFno.Length <> LastSelectNum Then  '条件不满足关闭移动
                CadObj.MoveEnable = False
                ' Assigning Nothing sets both Integer fields to 0.
                LastSelectFno = Nothing
                LastSelectNum = Nothing
                ReckonObj.SetComponentMode(ComponentType.None) '进入无选择状态
                CadObj.ClearSelected(True)
                CadObj.Repaint(1)
                SetInitState()
                flag = False
            End If
        Else
            CadObj.MoveEnable = False
            Return
        End If
    End Sub
    Public Overrides Sub MouseMove(p As System.Drawing.Point)

    End Sub
    Public Overrides Sub Leave()
    End Sub
End Class
Public Class LineClass
    Inherits BaseComponet
    Public Shared CNO As Integer = 903
End Class
Public Class AreaClass
    Inherits BaseComponet
    Public Shared CNO As Integer = 905
    Public Shared FCNO As Integer = 906
    ''' <summary>
    ''' Field initializers run before the empty constructor body, so RealCNO and RealFCNO are
    ''' resolved once per instance.
    ''' </summary>
    Dim RealCNO As Integer = GetRealCNO(CNO)
    Dim RealFCNO As Integer = GetRealCNO(FCNO)
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Two points, with indices 0 and 1.
    ''' </summary>
    Dim LinePs(1) As System.Drawing.Point
End Class

Public Class PointClass
    Inherits BaseComponet


    Public Sub New()

    End Sub

End Class

Public Class UnionJKKWClass
    Inherits JKKWClass


    ''' <summary>
    ''' The temporary layer must exist before SetInitState, because RightClick later draws outlines
    ''' on it under TCNO.
    ''' </summary>
    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()
        Return
    End Sub
    ''' <summary>
    ''' Limits selection to the two pit codes, makes those codes visible, and clears the selection
    ''' and temporary drawing. RightClick calls this after every merge or rejection so the tool
    ''' starts again.
    ''' </summary>
    Private Sub SetInitState()
        ReDim CNOArry(1)
        CNOArry(0) = GetRealCNO(JKKWClass.JKKWCNO)
        CNOArry(1) = GetRealCNO(JKKWClass.JKKWFCNO)
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.SetTipInfo(TipType.SelectTip, "请选择基坑", "")
        CadObj.SetTool(ToolInfo.TempSelect, CNOArry, True)
        CadObj.SetCursor(CadLib.CursorType.Select)
        CadObj.ClearSelected(True)
        DeleteTempDrawing()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' As written, it sets both outputs to zero for any arguments, so the height comparison in
    ''' RightClick compares zeros.
    ''' </summary>
    Public Sub GetJKKWUDheight(ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, ByRef upheight As Integer, ByRef downHeight As Integer)
        upheight = 0
        downHeight = 0
        Return
    End Sub
    ''' <summary>
    ''' With no selection, or when FilterFid yields nothing, KeyPress(0) resets the state. With only
    ''' one filtered pit, it returns and keeps the selection. Otherwise ARR2(0) is the reference
    ''' that every other pit's G.type must equal.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If CadObj.SelectFid Is Nothing Then
            KeyPress(0)
            Exit Sub
        End If
        Dim ARR2() As Integer = Nothing
        FilterFid(CadObj.SelectFid, ARR2)
        If ARR2 Is Nothing Then
            KeyPress(0)
            Exit Sub
        End If
        If ARR2.Length < 2 Then Exit Sub
        Dim i As Integer
        Dim G As GraphyRec = New GraphyRec
        Dim Jkkwtype As Integer = 0

        CadObj.GetRecByfid(GetRealCNO(JKKWClass.JKKWCNO), ARR2(0), G)
        Jkkwtype = G.type
        Dim floorheight As Integer = PaperClass.GetFloorHeight(PaperClass.Getlayerfrom(CadObj.CurPaper))
        Dim upheight As Integer = 0
        Dim downheight As Integer = 0
        Call GetJKKWUDheight(GetRealCNO(JKKWClass.JKKWCNO), ARR2(0), floorheight, upheight, downheight)
        ' Starts at 1 because index 0 is the reference.
        For i = 1 To ARR2.Length - 1
            CadObj.GetRecByfid(GetRealCNO(JKKWClass.JKKWCNO), ARR2(i), G)
            If G.type <> Jkkwtype Then
                MsgBox("基坑类型不同不能合并！")
                SetInitState()
                Return
            End If
            Dim upheight1 As Integer = 0
            Dim downheight1 As Integer = 0
            Call GetJKKWUDheight(GetRealCNO(JKKWClass.JKKWCNO), ARR2(i), floorheight, upheight1, downheight1)
            If upheight1 <> upheight OrElse downheight1 <> downheight Then
                MsgBox("基坑标高不同不能合并！")
                SetInitState()
                Return
            End If
        Next
        Dim Setp As Integer
        Dim code As Integer = 0
        Dim GB As GirderBreakClass = New GirderBreakClass


        GB.CadObj = CadObj
        ' The outlines go to the temporary layer, which CreateDrawJKKW later scans for closed
        ' areas.
        GB.fno = GetRealCNO(TCNO)
        For Each codesel In ARR2
            code = codesel
            Dim GT As GraphicsBlock = CadObj.GetObjValue(GetRealCNO(JKKWClass.JKKWCNO), code)
            If GT Is Nothing Then
                Continue For
            End If
            If TypeOf (GT) Is PolyLineBlock Then
                Dim obj1 As PolyLineBlock = GT
                ' Draws a segment between each pair of consecutive points, so n points give n - 1
                ' segments.
                For Setp = 0 To obj1.ps.Length - 2
                    GB.DrawLine(obj1.ps(Setp), obj1.ps(Setp + 1), 0)
                Next
            ElseIf TypeOf (GT) Is UnionBlock Then
                Dim obj1 As UnionBlock = GT
                ' Collection indexes start at 1, hence 1 To Count.
                For Setp = 1 To obj1.data.Count
                    Dim lineobj As GraphicsBlock = obj1.data.Item(Setp)
                    If TypeOf (lineobj) Is PolyLineBlock Then
                        ' Only the first two points of each polyline member are drawn.
                        GB.DrawLine(DirectCast(lineobj, PolyLineBlock).ps(0), DirectCast(lineobj, PolyLineBlock).ps(1), 0)
                    Else
                        ' Angles are mirrored and swapped. For example, an arc from 30 to 90 is
                        ' drawn from 270 to 330.
                        GB.DrawArc(ComponentMath.GetOriginPtByMbr(lineobj.DblMbr), ComponentMath.GetRadiusByMbr(lineobj.DblMbr), 360 - DirectCast(lineobj, ArcBlock).EndAng, 360 - DirectCast(lineobj, ArcBlock).StartAng, 0)
                    End If
                Next
            End If

        Next
        CadObj.NewStep()
        ' ARR2(0) is passed on to ApendJKKW as the fno/fid pair of the first selected pit.
        CreateDrawJKKW(Jkkwtype, GetRealCNO(JKKWClass.JKKWCNO), ARR2(0))

        ' Originals are deleted only after CreateDrawJKKW returns, so ARR2(0) still exists while
        ' it runs.
        For Each codesel In ARR2
            Call Delete(GetRealCNO(JKKWClass.JKKWCNO), codesel)
        Next
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        ' Adds the current pick to the accumulated selection that RightClick filters.
        AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
    End Sub
    ''' <summary>
    ''' Clears the temporary outlines and state so nothing is left on the temporary layer.
    ''' </summary>
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub MouseMove(p As System.Drawing.Point)
        Return
    End Sub
    ''' <summary>
    ''' Collects every object on the temporary layer, computes closure parameters from their fids,
    ''' and then asks GetMaxCloseArea for boundary collections. Each collection becomes one pit
    ''' through UnionJKKW.
    ''' </summary>
    Private Sub CreateDrawJKKW(type As Integer, selectfno As Integer, selectfid As Integer)
        Dim fno As Integer = GetRealCNO(BaseComponet.TCNO)
        Dim closeobj As CloseClass = New CloseClass
        Dim Closead() As Collection = Nothing
        Dim arr() As Integer = Nothing
        CadObj.GetAllObjs(fno, arr)
        closeobj.CalParamByfids(CadObj, fno, arr)
        Call closeobj.GetMaxCloseArea(CadObj, Closead, Nothing)
        If Closead Is Nothing OrElse Closead.Length = 0 Then CadObj.ClearSelected(True) : Exit Sub
        For i = 0 To Closead.Length - 1
            UnionJKKW(Closead(i), type, selectfno, selectfid)
        Next
        closeobj = Nothing
    End Sub
    '拼接基坑围
    Private Sub UnionJKKW(ByVal BoardPS As Collection, ByVal type As Integer, ByVal fno As Integer, ByVal fid As Integer)
        Dim Arcarr() As ArcBlock = Nothing
        Dim lobj As GraphicsBlock = Nothing
        Dim BoardLineArr() As PolyLineBlock = Nothing
        Dim setp As Integer
        For setp = 2 To BoardPS.Count
            lobj = CadObj.GetObjValue(CType(BoardPS.Item(setp), UserPoint).fno, CType(BoardPS.Item(setp), UserPoint).fid)
            If TypeOf (lobj) Is PolyLineBlock Then
                If BoardLineArr Is Nothing Then
                    ReDim BoardLineArr(0)
                    BoardLineArr(BoardLineArr.Length - 1) = lobj
                Else
                    ' Grows the array by one. For example, length 2 gives upper bound 2, which
                    ' means length 3.
                    ReDim Preserve BoardLineArr(BoardLineArr.Length)
                    BoardLineArr(BoardLineArr.Length - 1) = lobj
                End If
            Else
                If Arcarr Is Nothing Then
                    ReDim Arcarr(0) '创建弧线数组
                Else
                    ReDim Preserve Arcarr(Arcarr.Length) '创建弧线数组
                End If
                ' Any object that is not a PolyLineBlock lands here, so it must convert to
                ' ArcBlock, or this assignment throws.
                Arcarr(Arcarr.Length - 1) = lobj
            End If
        Next
        Dim labloc As PointDouble = GetLabLoction(BoardLineArr, Arcarr)
        ApendJKKW(BoardLineArr, Arcarr, labloc, type, fno, fid)
    End Sub
    ''' <summary>
    ''' Any key resets the merge tool.
    ''' </summary>
    Public Overrides Sub KeyPress(key As Integer)
        ResetState()
    End Sub
End Class
