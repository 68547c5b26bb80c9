' Re-derives the heights of picked scaffold girders and DJCT columns from the board objects they
' overlap, acting as a pick-and-confirm tool on a BaseComponet. SetInitState arms the tool with
' the accepted component types, LeftClick gathers the selection, and RightClick walks it,
' measuring boards on the layer resolved from LayMTJClass.MTCNO. Girders are rebuilt as new
' four-part objects (outline, pattern, name text and description text at fno to fno+3) by
' GirderAdjust, LineGirderAdjust or ArcGirderAdjust, and the shared CptRedrawn flag tells
' RightClick to delete the old parts. Columns instead get a fresh parameter record through
' DLCTAdjustHeight and EditCptParam. The height at a point comes from GetTipBaordParam fed into
' GetCPTHeightByTipboard.
Imports CadLib
Imports CadLib.CLCadTypes
Imports CADImport
Partial Public Class ComReMTJHeightClass
    Inherits BaseComponet

#Region "相关变量定义"
    ''' <summary>
    ''' 存放结构形位号
    ''' </summary>
    ''' <remarks></remarks>
    Private CptFnos() As Int32
    ''' <summary>
    ''' Paired with CptFnos; SetInitState sets both to Nothing each time the tool is re-armed.
    ''' </summary>
    Private CptFids() As Int32
    ''' <summary>
    ''' RightClick sets this to False before each girder. GirderAdjust, LineGirderAdjust and
    ''' ArcGirderAdjust raise it once they have added replacement parts. RightClick deletes the old
    ''' four parts only when it is True, so the original stays when every path exited before
    ''' drawing.
    ''' </summary>
    Private CptRedrawn As Boolean
#End Region

#Region "与具体构件相关的函数一"
    '初始化函数
    Public Overrides Sub Init()
        ' Arms the tool on start-up; the same reset runs again after each RightClick.
        SetInitState()
    End Sub
    '文本输入
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub

    '鼠标右键点击
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Filterfnofids narrows the CAD selection into parallel fno and fid arrays; cpfnos(m)
        ' pairs with cpfids(m) throughout the loop below.
        Dim cpfnos() As Int32 = Nothing
        Dim cpfids() As Int32 = Nothing
        Call Me.Filterfnofids(Me.CadObj.SelectFno, Me.CadObj.SelectFid, cpfnos, cpfids)
        ' An empty filtered selection is handled like Escape, which resets the tool through
        ' KeyPress and ResetState, without calling NewStep or opening the progress display.
        If cpfnos Is Nothing Then
            Call Me.KeyPress(Keys.Escape)
            Exit Sub
        End If
        ' Called once per confirmed batch, before any object is added or deleted.
        Call Me.CadObj.NewStep()

        '执行对象是构件，一定不是楼板洞口开关，不然,不然会修改到的      
        Dim m_Progress As Func.MarqueeProgressClass = New Func.MarqueeProgressClass
        ' The marquee progress is closed in the Finally block, so it ends even if an adjustment
        ' throws.
        m_Progress.StartProgress("正在随满堂基调整...")
        Try
            ' The board layer comes from the current paper: its layer-from value goes into
            ' GetPaperId with 3, and GetRealCNO maps the MTCNO board type onto that id. Every
            ' board query below uses this LayerId.
            Dim layfrom As Integer = Func.PaperClass.Getlayerfrom(Me.CadObj.CurPaper)
            Dim LayerId As Integer = Func.PaperClass.GetPaperId(3, layfrom)
            LayerId = Me.GetRealCNO(LayerId, LayMTJClass.MTCNO)
            For m As Integer = 0 To cpfids.Length - 1
                Dim LayerNo As Integer = Func.LayerObjectClass.GetPaperIdByFno(cpfnos(m))
                ' GetFNO reduces the stored fno to its component type so the branches below can
                ' compare it with the class constants.
                Dim fno As Integer = Func.LayerObjectClass.GetFNO(cpfnos(m))
                '满堂脚手架
                If fno = DrawJCLClass.JCLCNO Or fno = DrawJCLClass.JCLCNO1 Or fno = DrawJCLClass.JCLFCNO Or fno = DrawJCLClass.JCLMSCNO Then
                    ' Swalefno rebases any of the four scaffold variants onto JCLCNO, so CptFNO is
                    ' the first of the four consecutive part numbers (CptFNO to CptFNO+3) that are
                    ' read by the adjust routines and later deleted.
                    Dim CptFNO As Integer = Func.LayerObjectClass.Swalefno(cpfnos(m), DrawJCLClass.JCLCNO)
                    Dim RecCpt As CadLib.GraphyRec = New CadLib.GraphyRec
                    ' RecCpt receives the record of the main part; if the object is absent, this
                    ' item is skipped and its parts stay untouched.
                    Dim CptLineObj As CadLib.GraphicsBlock = CadObj.GetObjValue(CptFNO, cpfids(m), RecCpt)
                    If CptLineObj Is Nothing Then
                        Continue For
                    End If
                    ' The part is wrapped in a one-element array, so the inner loop runs once per
                    ' component.
                    Dim LineObjes(0) As CadLib.GraphicsBlock
                    LineObjes(0) = CptLineObj
                    ' Reset per component so the deletion below reflects only this component's
                    ' redraw.
                    CptRedrawn = False
                    If LineObjes Is Nothing Then
                        Continue For
                    End If
                    For l As Integer = 0 To LineObjes.Length - 1

                        Dim BoardObjs() As Integer = Nothing
                        ' Boards are first fetched by the girder's bounding rectangle and then
                        ' narrowed by true geometric overlap.
                        Dim mbr As MBRVar = New MBRVar
                        Func.LayerObjectClass.GetMbrValue(LineObjes(l), mbr)
                        CadObj.GetLayerObj(LayerId, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, BoardObjs, True)
                        ' With no board in the rectangle, GirderAdjust redraws the girder from its
                        ' own stored parameters instead of a board height.
                        If BoardObjs Is Nothing Then
                            GirderAdjust(CptFNO, cpfids(m), LineObjes(l))
                        Else
                            ' BoardObjs1 collects only the ids whose geometry overlaps the girder,
                            ' growing by one slot per hit through ReDim Preserve.
                            Dim BoardObjs1() As Integer = Nothing
                            For i As Integer = 0 To BoardObjs.Length - 1
                                Dim BoardObj As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(LayerId, BoardObjs(i))
                                If BoardObj Is Nothing Then
                                    Continue For
                                End If
                                If Func.OverlayClass.IsOverGraphy(BoardObj, LineObjes(l)) Then
                                    If BoardObjs1 Is Nothing Then
                                        ReDim BoardObjs1(0)
                                    Else
                                        ReDim Preserve BoardObjs1(BoardObjs1.Length)
                                    End If
                                    BoardObjs1(BoardObjs1.Length - 1) = BoardObjs(i)
                                End If
                            Next
                            ' Zero overlapping boards falls back to GirderAdjust, exactly one
                            ' board is used directly, and two or more are resolved to a single
                            ' board below.
                            If BoardObjs1 Is Nothing Then
                                GirderAdjust(CptFNO, cpfids(m), LineObjes(l))
                            ElseIf BoardObjs1.Length = 1 Then
                                GirderAdjustHeight(CptFNO, cpfids(m), LineObjes(l), LayerId, BoardObjs1(0))
                            Else
                                ' Among several boards, the one with the lowest up-height at the
                                ' girder's bounding-box centre wins. uphieht starts at
                                ' Integer.MaxValue, so the first board is always taken; for
                                ' example, heights 1200 then 900 pick the second board. A tie
                                ' keeps the earlier board because the test is strictly less-than.
                                Dim uphieht As Integer = Integer.MaxValue
                                Dim BoardId As Integer = 0
                                For i As Integer = 0 To BoardObjs1.Length - 1
                                    Dim pt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(LineObjes(l).DblMbr)
                                    ' CInt rounds the height to a whole number before comparing,
                                    ' so boards closer than the rounding step compare as equal.
                                    Dim out As Integer = CInt(Func.UpDownHeightClass.GetCPTMTJUpHeight(CadObj, LayerId, BoardObjs1(i), pt))
                                    If out < uphieht Then
                                        uphieht = out
                                        BoardId = BoardObjs1(i)
                                    End If
                                Next
                                GirderAdjustHeight(CptFNO, cpfids(m), LineObjes(l), LayerId, BoardId)
                            End If
                        End If
                    Next
                    ' The new parts were added under a new fid, so the four old parts at the
                    ' original fid are deleted afterwards. Deleting earlier would leave the adjust
                    ' routines nothing to read pens, patterns and records from.
                    If CptRedrawn Then
                        Call Me.CadObj.DeleteObject(CptFNO, cpfids(m))
                        Call Me.CadObj.DeleteObject(CptFNO + 1, cpfids(m))
                        Call Me.CadObj.DeleteObject(CptFNO + 2, cpfids(m))
                        Call Me.CadObj.DeleteObject(CptFNO + 3, cpfids(m))
                    End If
                ElseIf fno = DJCTClass.CTCNO Or fno = DJCTClass.CTFCNO Then
                    ' Column branch: the CT and CTF types are rebased onto CTCNO. Only the main
                    ' part's record is rewritten, and nothing is deleted.
                    Dim CptFNO As Integer = Func.LayerObjectClass.Swalefno(cpfnos(m), DJCTClass.CTCNO)
                    Dim RecCpt As CadLib.GraphyRec = New CadLib.GraphyRec
                    Dim CptLineObj As CadLib.GraphicsBlock = CadObj.GetObjValue(CptFNO, cpfids(m), RecCpt)
                    If CptLineObj Is Nothing Then
                        Continue For
                    End If
                    Dim mbr As MBRVar = New MBRVar
                    Func.LayerObjectClass.GetMbrValue(CptLineObj, mbr)
                    Dim BoardObjs() As Integer = Nothing
                    ' A column with no board in its bounding rectangle is left unchanged.
                    CadObj.GetLayerObj(LayerId, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, BoardObjs, True)
                    If BoardObjs Is Nothing Then
                        Continue For
                    End If
                    Dim index As Integer = 0

                    ' Boards are tried in query order. The loop stops at the first overlapping
                    ' board for which DLCTAdjustHeight succeeds, so later overlapping boards are
                    ' ignored.
                    For k As Integer = index To BoardObjs.Length - 1
                        Dim PtBoground As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(LayerId, BoardObjs(k))
                        '-------------板块和柱子相交
                        If Func.OverlayClass.IsOverGraphy(CptLineObj, PtBoground) Then
                            If Me.DLCTAdjustHeight(CptFNO, cpfids(m), LayerId, BoardObjs(k)) = True Then
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next
        Finally
            m_Progress.EndProgress()
        End Try
        ' Re-arming clears the selection and prompt, so the next pick starts a fresh batch.
        Call Me.SetInitState()
    End Sub

    ''' <summary>
    ''' 调整单元体的高度
    ''' </summary>
    ''' <param name="pfno">构件的形位号</param>
    ''' <param name="pfid">构件的形位号</param>
    ''' <param name="bfno">板块的形位号</param>
    ''' <param name="bfid">板块的形位号</param>
    ''' <returns>成功返回,失败没有线条返回</returns>
    ''' <remarks></remarks>
    Private Function DLCTAdjustHeight(ByVal pfno As Int32, ByVal pfid As Int32, ByVal bfno As Int32, ByVal bfid As Int32) As Boolean
        '---首先选择不同的单元体单元
        '---然后获取单元体的最低包络抬头信息,获取标高信息
        '----然后记录原始的单元体的的调整高度信息
        Dim Rec As CadLib.GraphyRec = New CadLib.GraphyRec
        ' Rewrites a column's height parameters from one board. It reads the column record and the
        ' board, expands Rec.status into item ids and properties, and takes the column's point PPT
        ' from its pole record. It then requires PPT to lie on the board and evaluates the board's
        ' tip line there. It returns False at the first missing piece, leaving the column
        ' untouched, and True after the new record is written.
        Dim PObj As CadLib.GraphicsBlock
        Dim LineObj As CadLib.GraphicsBlock
        PObj = CadObj.GetObjValue(pfno, pfid, Rec)
        If PObj Is Nothing Then Return False
        Dim LineRec As CadLib.GraphyRec = New GraphyRec
        '获取板块
        LineObj = CadObj.GetObjValue(bfno, bfid, LineRec)
        If LineObj Is Nothing Then Return False
        '******************************************************
        'No cpt
        Dim cpt_no As Integer = 0
        'spl_no
        Dim spl_no As Integer = 0
        'T字头
        Dim t_no As Integer = 0
        'Q柱
        Dim q_no As Integer = 0

        Dim ID As Integer = 0
        Dim PPT As PointDouble = Nothing
        '获取构件的属性
        Call Func.LayParamClass.Getlay_cpt_itemIds(Rec.status, cpt_no, spl_no, t_no, q_no)
        Dim Isproepr As Int32 = 0
        Dim propPt1 As PointDouble = Nothing
        Dim propPt2 As PointDouble = Nothing
        Dim upheight1 As String = Nothing
        Dim upheight2 As String = Nothing
        Dim downheight As String = ""
        Dim ZCDHeight As String = ""
        ' Only downheight and ZCDHeight are carried into the new record; both up-heights are
        ' replaced by the computed value.
        Call Func.LayParamClass.Getlay_cpt_property(cpt_no, propPt1, upheight1, propPt2, upheight2, downheight, ZCDHeight, Isproepr)
        Dim tbwidth As Double = 0
        Dim ltbwidth As Double = 0
        ' The pole parameters supply the column's insertion point; without them there is no point
        ' to measure.
        If Func.LayParamClass.GetLay_pole_param(spl_no, PPT.X, PPT.Y, ltbwidth, tbwidth) = False Then
            Return False
        End If
        '构件的ID
        ID = spl_no
        '检查点是否在板块里面
        If Func.LayerObjectClass.IsVisible(LineObj, PPT) = False Then Return False
        Dim TipPt1 As PointDouble = Nothing
        Dim TipPt2 As PointDouble = Nothing
        Dim fAngle As Double = 0
        Dim fHeight As Double = 0
        If GetTipBaordParam(bfno, bfid, TipPt1, TipPt2, fAngle, fHeight) = False Then Return False
        ' The same value is written as both up-heights, so the column gets a level top; for
        ' example, a tip height of 4100 at PPT becomes "4100" for upheight1 and upheight2.
        Dim cpt_Hieht As Double = Func.ComponentMath.GetCPTHeightByTipboard(PPT, TipPt1, TipPt2, fAngle, fHeight)
        ' EditCptParam inserts a new item and property and returns the new item id, which replaces
        ' Rec.status; the old rows are not edited.
        Rec.status = Me.EditCptParam(0, CStr(cpt_Hieht), CStr(cpt_Hieht), downheight, ZCDHeight, ID)
        Call EditGraphy(PObj, pfno, pfid, Rec)
        ' Recolours the second part at pfno+1 through SetComColor's odd-to-even pen rule.
        Call Me.SetComColor(pfno + 1, pfid)

        Return True
    End Function
    ''' <summary>
    ''' 修改柱子高度
    ''' </summary>
    ''' <param name="fno">要修改高度的柱子形位号开始(包括脚架柱等等)</param>
    ''' <param name="fid">要修改高度的柱子形位号ID</param>
    ''' <param name="bfno">板块形位号</param>
    ''' <param name="reobjs">打断形位号数组</param>
    ''' <remarks></remarks>
    Private Function BreakObjByboard(ByVal fno As Int32, ByVal fid As Int32, ByVal bfno As Int32, ByRef reobjs() As GraphicsBlock) As Boolean
        ' Splits a line or arc where boards on layer bfno cover it and returns the pieces in
        ' reobjs. It returns False, leaving reobjs Nothing, when the object is absent, no board
        ' lies in its bounding rectangle, or no overlap piece is found.
        reobjs = Nothing
        Dim Rec As CadLib.GraphyRec = New CadLib.GraphyRec
        Dim LineObj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, Rec)
        If LineObj Is Nothing Then Return False
        Dim mbr As MBRVar = New MBRVar
        Func.LayerObjectClass.GetMbrValue(LineObj, mbr)
        Dim BoardObjs() As Integer = Nothing
        CadObj.GetLayerObj(bfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, BoardObjs, True)
        If BoardObjs Is Nothing Then
            Return False
        End If
        Dim BoardObjs1() As GraphicsBlock = Nothing
        For i As Integer = 0 To BoardObjs.Length - 1
            Dim PBoadObj As GraphicsBlock = CadObj.GetObjValue(bfno, BoardObjs(i))

            Dim OverObjs() As CadLib.GraphicsBlock = Nothing
            Call Func.OverlayClass.GetOverObj1Graphy(CadObj, LineObj, PBoadObj, OverObjs)
            If OverObjs Is Nothing Then Continue For
            Dim index As Integer = 0
            ' Each overlap piece is merged into BoardObjs1 by containment. An existing piece
            ' contained in the new one is blanked to Nothing, while a new piece already contained
            ' in an existing one is dropped through Exit For.
            For j As Integer = 0 To OverObjs.Length - 1
                If BoardObjs1 Is Nothing Then
                    ReDim BoardObjs1(0)
                    BoardObjs1(BoardObjs1.Length - 1) = OverObjs(j)
                Else
                    index = 0
                    For index = 0 To BoardObjs1.Length - 1
                        If Func.LayerObjectClass.LineArecObjsContain(OverObjs(j), BoardObjs1(index)) Then
                            BoardObjs1(index) = Nothing
                        ElseIf Func.LayerObjectClass.LineArecObjsContain(BoardObjs1(index), OverObjs(j)) Then
                            Exit For
                        End If
                    Next
                    ' After a For loop runs to completion, VB leaves index equal to Length, so
                    ' only a piece not contained in any kept piece is appended. Exit For leaves
                    ' index inside the array and skips the append.
                    If index >= BoardObjs1.Length Then
                        ReDim Preserve BoardObjs1(BoardObjs1.Length)
                        BoardObjs1(BoardObjs1.Length - 1) = OverObjs(j)
                    End If
                End If
            Next
        Next
        If BoardObjs1 Is Nothing Then
            Return False
        End If
        ' The break list starts with the object's own endpoints and gains both endpoints of every
        ' kept piece; blanked slots are skipped.
        Dim PBreaks(1) As PointDouble
        Dim pt1 As PointDouble = Nothing
        Dim pt2 As PointDouble = Nothing
        Call LineObj.GetBegEndPoint(pt1, pt2)
        PBreaks(0) = pt1
        PBreaks(1) = pt2
        For n As Integer = 0 To BoardObjs1.Length - 1
            If BoardObjs1(n) Is Nothing Then Continue For
            BoardObjs1(n).GetBegEndPoint(pt1, pt2)
            ReDim Preserve PBreaks(PBreaks.Length + 1) '添加一个点和添加一个线条
            PBreaks(PBreaks.Length - 2) = pt1
            PBreaks(PBreaks.Length - 1) = pt2
        Next
        '主动排序
        Call Func.ComponentMath.OrderLineArc(PBreaks, LineObj)
        For i As Integer = 0 To PBreaks.Length - 2
            ' Coincident neighbours, such as one piece ending where another starts, would give a
            ' zero-length segment and are skipped.
            If Func.ComponentMath.IsSamePoint(PBreaks(i), PBreaks(i + 1)) Then Continue For
            If reobjs Is Nothing Then
                ReDim reobjs(0)
            Else
                ReDim Preserve reobjs(reobjs.Length)
            End If
            ' A polyline yields straight segments between the points. Any other shape is rebuilt
            ' as an arc on the original centre and radius, with start and end angles taken from
            ' the two points.
            If TypeOf (LineObj) Is PolyLineBlock Then
                reobjs(reobjs.Length - 1) = Func.LayerObjectClass.ConstructGraphy(PBreaks(i), PBreaks(i + 1))
            Else
                Dim CenterPT As PointDouble = Func.ComponentMath.GetOriginPtByMbr(LineObj.DblMbr)
                Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(LineObj.DblMbr)
                Dim StartAngle As Double = 0
                Dim EndAngle As Double = 0
                Call Func.LayerObjectClass.GetBegEndPtAngle(PBreaks(i), PBreaks(i + 1), LineObj, StartAngle, EndAngle)
                reobjs(reobjs.Length - 1) = Func.LayerObjectClass.ConstructGraphy(CenterPT, radius, StartAngle, EndAngle)
            End If
        Next

        Return True
    End Function
    '鼠标左键点击
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' If the click selected no fno or fid, nothing happens. The first pick, while SetToolClass
        ' holds no selection, registers the objects and records the first fno; each later pick
        ' goes through SetStartSelectCpt and repaints.
        CadObj.GetSelectedObj()
        If CadObj.SelectFno Is Nothing Then Exit Sub
        If CadObj.SelectFid Is Nothing Then Exit Sub
        If SetToolClass.SelectFnos Is Nothing Then
            Call Me.AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
            Call Me.SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos)
            Exit Sub
        Else
            Call Me.SetStartSelectCpt(CadObj.SelectFno, CadObj.SelectFid, SetToolClass.SelectFnos)
            CadObj.Repaint(1)
        End If

    End Sub

    ''键盘事件
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Any key, including the Escape sent by RightClick on an empty selection, resets through
        ' ResetState.
        Call Me.ResetState()
    End Sub

#End Region

#Region "内部实现私有函数"

    ''' <summary>
    ''' 设置初始态，获取并设置所关心的对象和提示和动态显示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInitState()
        '初始设置
        Dim fnoDIebian() As Integer = Nothing
        ' Arms the Dibian tool with the component types this command accepts on the current layer:
        ' four scaffold variants, four projection types, two stiffener types and two DJCT types,
        ' each mapped through GetRealCNO. It then sets the prompt and pick cursor, clears the CAD
        ' selection and the SetToolClass parameters, and drops CptFnos and CptFids so a new batch
        ' starts empty.
        Dim Layerid As Integer = Func.PaperClass.GetPaperId(3, Func.PaperClass.Getlayerfrom(Me.CadObj.CurPaper))
        '满堂脚手架
        ReDim fnoDIebian(12)
        fnoDIebian(0) = Me.GetRealCNO(Layerid, DrawJCLClass.JCLCNO)
        fnoDIebian(1) = Me.GetRealCNO(Layerid, DrawJCLClass.JCLCNO1)
        fnoDIebian(2) = Me.GetRealCNO(Layerid, DrawJCLClass.JCLFCNO)
        fnoDIebian(3) = Me.GetRealCNO(Layerid, DrawJCLClass.JCLMSCNO)
        '投影层
        fnoDIebian(4) = Me.GetRealCNO(Layerid, BaseClass.TJCNO)
        fnoDIebian(5) = Me.GetRealCNO(Layerid, BaseClass.TJCNO1)
        fnoDIebian(6) = Me.GetRealCNO(Layerid, BaseClass.TJCNO2)
        fnoDIebian(7) = Me.GetRealCNO(Layerid, BaseClass.TJFCNO)
        '加劲肋
        fnoDIebian(8) = Me.GetRealCNO(Layerid, LayJSJClass.JSJCNO)
        fnoDIebian(9) = Me.GetRealCNO(Layerid, LayJSJClass.JSJFCNO)

        'DJCT
        fnoDIebian(10) = Me.GetRealCNO(Layerid, DJCTClass.CTCNO)
        fnoDIebian(11) = Me.GetRealCNO(Layerid, DJCTClass.CTFCNO)
        Call CadObj.SetTool(ToolInfo.Dibian, fnoDIebian, True)
        Call CadObj.SetTipInfo(TipType.TypeLeftClick, "请选择随满堂基调整高度的构件", "")
        Call CadObj.SetCursor(CursorType.Pick)
        Call CadObj.ClearSelected(True)
        Call SetToolClass.InitParam()

        CptFids = Nothing
        CptFnos = Nothing

    End Sub
    ''' <summary>
    ''' 获取柱子的板块
    ''' </summary>
    ''' <param name="sfnos"></param>
    ''' <remarks></remarks>
    Private Sub SetCptBoard(ByVal sfnos() As Int32, ByRef bfnos() As Int32)
        ' Appends to bfnos every entry of sfnos whose value matches PBCNO or PBFCNO after Mod
        ' 100000. bfnos is extended, not cleared, so existing entries stay in front; a Nothing
        ' sfnos leaves bfnos as given.
        If sfnos Is Nothing Then Exit Sub
        For i As Integer = 0 To sfnos.Length - 1
            ' Mod 100000 keeps the last five decimal digits, so 700123 gives 123, and only those
            ' digits are compared.
            Dim type As Integer = sfnos(i) Mod 100000
            If type = BoardClass.PBCNO OrElse type = BoardClass.PBFCNO Then
                '不能加入不在开关上的板块
                If bfnos Is Nothing Then
                    ReDim bfnos(0)
                Else
                    ReDim Preserve bfnos(bfnos.Length)
                End If
                bfnos(bfnos.Length - 1) = sfnos(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sorts Angles ascending in place by swapping slot i with any later, smaller value. For
    ''' example, 90, 10, 45 becomes 10, 90, 45 after the first pass and 10, 45, 90 after the second.
    ''' Nothing or a one-element array is left as it is.
    ''' </summary>
    Private Sub OrderAngles(ByRef Angles() As Double)
        If Angles Is Nothing Then Exit Sub
        Dim minangle As Double = 0
        For i As Integer = 0 To Angles.Length - 2
            For j As Integer = i To Angles.Length - 1
                If Angles(i) > Angles(j) Then
                    minangle = Angles(i)
                    Angles(i) = Angles(j)
                    Angles(j) = minangle
                End If
            Next
        Next
    End Sub
    '获取线条与面的交点
    Private Sub GetCrossPs(ByVal obj As CadLib.GraphicsBlock, ByVal BoardObj As CadLib.GraphicsBlock, ByRef Cps() As PointDouble)
        ' Returns in Cps the object's endpoints plus its crossings with the board, ordered along
        ' the object. LineArea reports the crossing count and a 1-based collection of alternating
        ' X and Y values, so items m and m+1 form one point, and CInt rounds each coordinate to an
        ' integer. Crossings that coincide with an endpoint are dropped; with no crossings, Cps
        ' holds just the two endpoints.
        Cps = Nothing
        Dim Pt1 As PointDouble = New PointDouble
        Dim Pt2 As PointDouble = New PointDouble
        obj.GetBegEndPoint(Pt1, Pt2)
        ReDim Cps(1)
        Cps(0) = Pt1
        Cps(1) = Pt2

        Dim ColLineAreaDots As Collection = Nothing
        '是否有交点
        If Func.ComponentMath.LineArea(obj, BoardObj, ColLineAreaDots) <= 0 Then
            Exit Sub
        End If
        For m As Integer = 1 To ColLineAreaDots.Count Step 2
            Dim Cp As PointDouble = New PointDouble(CInt(ColLineAreaDots.Item(m)), CInt(ColLineAreaDots.Item(m + 1)))
            If Func.ComponentMath.IsSamePoint(Pt1, Cp) Or Func.ComponentMath.IsSamePoint(Pt2, Cp) Then
                Continue For
            End If
            ReDim Preserve Cps(Cps.Length)
            Cps(Cps.Length - 1) = Cp
        Next
        '******************************************
        If Cps Is Nothing Then Exit Sub
        If Cps.Length = 0 Then Exit Sub
        If TypeOf (obj) Is PolyLineBlock Then
            '排序取点
            If Math.Abs(Cps(0).X - Cps(1).X) < 1 Then
                Func.ComponentMath.MinPointToY(Cps)
            Else
                Func.ComponentMath.MinPointToX(Cps)
            End If

            '与弧形相交
        ElseIf TypeOf (obj) Is ArcBlock Then
            '获取圆心
            Dim OIgPT As PointDouble = Func.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim Radius As Double = Func.ComponentMath.GetRadiusByMbr(obj.DblMbr)
            '获取结束角度和开始角度
            Dim EndAngle As Double = 360 - CType(obj, ArcBlock).EndAng
            Dim StartAngle As Double = 360 - CType(obj, ArcBlock).StartAng
            Pt1 = Func.ComponentMath.GetExtendPt(OIgPT, EndAngle, Radius)
            Pt2 = Func.ComponentMath.GetExtendPt(OIgPT, StartAngle, Radius)
            Dim angle1 As Double = Func.ComponentMath.GetTowLinesAngle(Pt1, Pt2, OIgPT)
            Dim angles() As Double = Nothing
            For j As Integer = 0 To Cps.Length - 1
                Dim angle As Double = Func.ComponentMath.GetTowLinesAngle(Pt1, Cps(j), OIgPT)
                ' Angles are measured from Pt1 about the centre. A point is kept only within the
                ' arc's sweep angle1 plus 1; for example, a sweep of 90 keeps points up to 91.
                If angle1 + 1 > angle Then
                    If angles Is Nothing Then
                        ReDim angles(0)
                    Else
                        ReDim Preserve angles(angles.Length)
                    End If
                    angles(angles.Length - 1) = angle
                End If
            Next
            '对角度排序
            Call OrderAngles(angles)
            ' When any point survives, Cps is rebuilt from the sorted angles offset by EndAngle,
            ' placing the points on the circle in sweep order; if none survive, the unsorted list
            ' stays.
            If angles IsNot Nothing Then
                Cps = Nothing
                For i As Integer = 0 To angles.Length - 1
                    Dim Tangle As Double = angles(i) + EndAngle
                    If Cps Is Nothing Then
                        ReDim Cps(0)
                    Else
                        ReDim Preserve Cps(Cps.Length)
                    End If
                    Cps(Cps.Length - 1) = Func.ComponentMath.GetExtendPt(OIgPT, Tangle, Radius)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Classifies a girder's parameter record for GirderAdjust. It returns 3 when the item ids or
    ''' properties cannot be read, 0 when Isproepr is 1, 1 when IsPtDblNothing reports no first
    ''' point, and 2 otherwise.
    ''' </summary>
    Private Function IsQLType(ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim rec As GraphyRec = New GraphyRec
        Call Me.CadObj.GetRecByfid(fno, fid, rec)
        Dim cpt_no As Integer = 0
        Dim spl_no As Integer = 0
        Dim t_no As Integer = 0
        Dim q_no As Integer = 0
        If Func.LayParamClass.Getlay_cpt_itemIds(rec.status, cpt_no, spl_no, t_no, q_no) = False Then
            Return 3
        End If
        Dim Isproepr As Int32 = 0
        Dim cpt_Point As PointDouble = Nothing
        Dim Cpt_Point1 As PointDouble = Nothing
        Dim Star_UpHeight As String = Nothing
        Dim Star_UpHeight2 As String = Nothing
        Dim Star_DownHeight As String = Nothing
        Dim Star_ZCDHeight As String = Nothing
        If Func.LayParamClass.Getlay_cpt_property(cpt_no, cpt_Point, Star_UpHeight, Cpt_Point1, Star_UpHeight2, Star_DownHeight, Star_ZCDHeight, Isproepr) = False Then
            Return 3
        End If
        If Isproepr = 1 Then '自定义柱子
            Return 0
        Else
            If Func.ComponentMath.IsPtDblNothing(cpt_Point) = True Then  '5类型柱子
                Return 1
            Else '其他类型柱子
                Return 2
            End If
        End If
    End Function
    ''' <summary>
    ''' 获取抬头线的信息
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <param name="angle"></param>
    ''' <param name="height"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTipBaordParam(ByVal fno As Integer, ByVal fid As Integer, _
                                      ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, _
                                      ByRef angle As Double, ByRef height As Double) As Boolean
        ' Gets the tip line used to evaluate heights on board fno/fid. With no tip record (t_no
        ' 0), the angle is 0, pt1 and pt2 keep what the caller passed, and height is the board's
        ' up-height, or the floor height of the board's layer when that value is not numeric. With
        ' a tip record, pt1, pt2, angle and height come from it, and the floor elevation times
        ' 1000 is added. It returns False only when the item ids or the tip record cannot be read.
        Dim rec As GraphyRec = New GraphyRec
        Call CadObj.GetRecByfid(fno, fid, rec)
        Dim cpt_no As Integer = 0
        Dim board_no As Integer = 0
        Dim t_no As Integer = 0
        Dim q_no As Integer = 0

        If Func.LayParamClass.Getlay_cpt_itemIds(rec.status, cpt_no, board_no, t_no, q_no) = False Then
            Return False
        End If
        Dim ptstart As PointDouble = Nothing
        Dim ptend As PointDouble = Nothing
        If t_no = 0 Then '表明符号是插入的点 
            angle = 0
            Dim upheight1 As String = ""
            Dim upheight2 As String = ""
            Dim z_cdHeight As String = ""
            Dim Isproepr As Integer = 0
            Call Func.LayParamClass.Getlay_cpt_property(cpt_no, ptstart, upheight1, ptend, upheight1, upheight2, z_cdHeight, Isproepr)
            '------以楼层为准
            If Isproepr = 1 Then '是楼层的标高
                upheight1 = Func.DBOperationClass.GetInsProperPapram(rec.type, "基础顶绝对标高(mm)")
                z_cdHeight = Func.DBOperationClass.GetInsProperPapram(rec.type, "支撑点底标高(mm)")
            End If

            If IsNumeric(upheight1) = False Then
                Dim layfrom As Int32 = Func.PaperClass.Getlayerfrom(Func.LayerObjectClass.GetPaperIdByFno(fno))
                height = Func.PaperClass.GetFloorHeight(layfrom)
            Else
                ' CInt rounds, so a stored "1250.6" gives 1251.
                height = CInt(upheight1)
            End If
        Else
            If Func.LayParamClass.GetLay_cpt_tipboard_param(t_no, pt1.X, pt1.Y, _
                                                            pt2.X, pt2.Y, angle, height) = False Then
                Return False
            End If
            Dim layfrom As Int32 = Func.PaperClass.Getlayerfrom(Func.LayerObjectClass.GetPaperIdByFno(fno))
            Dim ldmbg As Double = Func.PaperClass.GetfloorLDMBG(PubModule.g_db, layfrom) '楼面标高
            ' For example, a tip height of 500 on a floor whose elevation is 3.6 gives 500 + 3600
            ' = 4100.
            height = height + ldmbg * 1000

        End If
        Return True

    End Function
    ''' <summary>
    ''' 满堂布基调整 
    ''' </summary>
    ''' <param name="gfno"></param>
    ''' <param name="gfid"></param>
    ''' <param name="gObj"></param>
    Private Sub GirderAdjustHeight(ByVal gfno As Integer, ByVal gfid As Integer,
                              ByVal gObj As CadLib.GraphicsBlock, ByVal bfno As Integer, ByVal bfid As Integer)

        ' Redraws a girder with heights from one board, dispatching on shape: a polyline goes to
        ' LineGirderAdjust and any other shape to ArcGirderAdjust. Cps holds just the girder's two
        ' endpoints, so each routine produces one segment. If the board is absent, the routine
        ' returns without drawing and CptRedrawn is not raised.
        Dim boardObj As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(bfno, bfid)
        If boardObj Is Nothing Then Exit Sub
        '----------构建横梁端点-----------------
        Dim Cps(1) As PointDouble
        gObj.GetBegEndPoint(Cps(0), Cps(1))
        If TypeOf (gObj) Is PolyLineBlock Then
            Call Me.LineGirderAdjust(Cps, gfno, gfid, bfno, bfid)
        Else
            Call Me.ArcGirderAdjust(Cps, gfno, gfid, bfno, bfid)
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds a straight girder for each consecutive pair of points in cPs. Each segment gets a
    ''' new fid and four parts: the outline at gfno, the pattern at gfno+1, the name text at gfno+2
    ''' and the description text at gfno+3, offset inward by FontSize. Pens and pattern are copied
    ''' from the existing three parts, which must all exist. Both end heights are evaluated on the
    ''' board's tip line, so a sloped tip can give, say, 3800 at one end and 4100 at the other.
    ''' </summary>
    Private Sub LineGirderAdjust(ByVal cPs() As PointDouble, ByVal gfno As Integer, ByVal gfid As Integer, ByVal bfno As Integer, ByVal bfid As Integer)
        Dim gireder1 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno, gfid)
        If gireder1 Is Nothing Then Exit Sub
        Dim gireder_penCode As Integer = gireder1.PenCode
        Dim gireder2 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno + 1, gfid)
        If gireder2 Is Nothing Then Exit Sub
        Dim gireder_PatternCode As Integer = gireder2.PatternCode
        Dim gireder3 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno + 2, gfid)
        If gireder3 Is Nothing Then Exit Sub
        Dim gireder_Penchangdu As Integer = gireder3.PenCode
        Dim StartPoint As PointDouble = New PointDouble
        Dim EndPoint As PointDouble = New PointDouble
        gireder1.GetBegEndPoint(StartPoint, EndPoint)
        Dim rec As GraphyRec = New GraphyRec
        Call Me.CadObj.GetRecByfid(gfno, gfid, rec)
        ' The girder width is looked up from the record's type; GetGirderPs receives half of it as
        ' the offset to each side of the centre line.
        Dim gyerderw As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(rec.type), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(rec.type)))
        Dim tippt1 As PointDouble = Nothing
        Dim tippt2 As PointDouble = Nothing
        Dim angle As Double = 0
        Dim height As Double = 0
        If Me.GetTipBaordParam(bfno, bfid, tippt1, tippt2, angle, height) = False Then Exit Sub
        For i As Integer = 1 To cPs.Length - 1
            Dim uphieht1 As String = ""
            Dim uphieht2 As String = ""
            uphieht1 = Func.ComponentMath.GetCPTHeightByTipboard(cPs(i - 1), tippt1, tippt2, angle, height)
            uphieht2 = Func.ComponentMath.GetCPTHeightByTipboard(cPs(i), tippt1, tippt2, angle, height)
            Dim upheight As String = ""
            Dim downheight As String = ""
            ' The girder's current up and down heights are kept; if either is empty, both fall
            ' back to the type's instance properties.
            Call Func.LayParamClass.GetLayParam(Me.CadObj, gfno, gfid, Nothing, upheight, downheight)
            If upheight = "" Or downheight = "" Then
                upheight = Func.DBOperationClass.GetInsProperPapram(rec.type, "楼层 底标高(mm)")
                downheight = Func.DBOperationClass.GetInsProperPapram(rec.type, "支撑点底标高(mm)")
            End If
            ' ApendLayParam stores both end heights with their points and returns the id written
            ' into rec.status.
            Dim status1 As Int32 = Func.LayParamClass.ApendLayParam(uphieht1, cPs(i - 1), uphieht2, cPs(i), upheight, downheight, 0)
            '--------------写入横梁
            rec.status = status1
            '获取FID
            rec.fid = ProjFid.NextVal
            Dim PtDelete() As PointDouble = Nothing
            Dim ptGireders() As PointDouble = Nothing
            rec.caption = Func.DBOperationClass.GetNameByType(rec.type)
            Call Func.GraphySizeClass.GetGirderPs(cPs(i - 1), cPs(i), CInt(gyerderw / 2), PtDelete, ptGireders)
            '------------------------------
            AddLines(gfno, rec, Me.CadObj, PtDelete, gireder_penCode, 0)
            AddLines(gfno + 1, rec, Me.CadObj, ptGireders, gireder_penCode, gireder_PatternCode)
            ' The name text uses the outline pen plus one; the description text below it uses the
            ' outline pen unchanged.
            AddLineFont(gfno + 2, rec, Me.CadObj, PtDelete(0), PtDelete(1), gyerderw, gireder_penCode + 1)
            '-------------边框基础底标高，支撑点底标高
            rec.caption = Func.DBOperationClass.GetdescriptByType(rec.type)
            AddLineFont(gfno + 3, rec, Me.CadObj, PtDelete(0), PtDelete(1), gyerderw - GirderClass.FontSize, gireder_penCode)
            ' Raised after each drawn segment, telling RightClick to delete the old parts.
            CptRedrawn = True
        Next
    End Sub
    ''' <summary>
    ''' 弧形横梁的调整方式
    ''' </summary>
    ''' <param name="cPs"></param>
    ''' <param name="gfno"></param>
    ''' <param name="gfid"></param>
    ''' <param name="bfno"></param>
    ''' <param name="bfid"></param>
    ''' <remarks></remarks>
    Private Sub ArcGirderAdjust(ByVal cPs() As PointDouble, ByVal gfno As Integer, ByVal gfid As Integer, ByVal bfno As Integer, ByVal bfid As Integer)
        ' Arc counterpart of LineGirderAdjust. For each pair of points it adds a new arc outline
        ' on the old centre and radius, a pattern region bounded by arcs at radius minus and plus
        ' gyerderw and joined by two radial lines, and the two texts. Here gyerderw is already
        ' half the girder width; for example, a width of 300 and a radius of 5000 give arcs at
        ' 4850 and 5150.
        Dim oldgireder As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno, gfid)
        Dim Digaireder_penCode As Integer = oldgireder.PenCode
        Dim gireder2 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno + 1, gfid)
        Dim gireder_PatternCode As Integer = gireder2.PatternCode '图案
        Dim gireder3 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno + 2, gfid)
        Dim gireder_Penchangdu As Integer = gireder3.PenCode '边界
        Dim rec As GraphyRec = New GraphyRec
        Call Me.CadObj.GetRecByfid(gfno, gfid, rec)
        Dim gyerderw As Integer = CInt(Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(rec.type), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(rec.type))) / 2)
        Dim tippt1 As PointDouble = Nothing
        Dim tippt2 As PointDouble = Nothing
        Dim angle As Double = 0
        Dim height As Double = 0
        If Me.GetTipBaordParam(bfno, bfid, tippt1, tippt2, angle, height) = False Then Exit Sub

        Dim bfobj As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(bfno, bfid)
        Dim uphieht1 As String = ""
        Dim uphieht2 As String = ""
        Dim EndAngle As Double = 0
        '获取弧形圆心和半径
        Dim oldObjPt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(oldgireder.DblMbr)
        Dim oldradius As Double = Func.ComponentMath.GetRadiusByMbr(oldgireder.DblMbr)
        Dim Enoldangle As Double = 360 - CType(oldgireder, ArcBlock).EndAng
        Dim Stoldangle As Double = 360 - CType(oldgireder, ArcBlock).StartAng
        Dim ptold1 As PointDouble = Func.ComponentMath.GetExtendPt(oldObjPt, Enoldangle, oldradius)
        Dim ptold2 As PointDouble = Func.ComponentMath.GetExtendPt(oldObjPt, Stoldangle, oldradius)

        Dim angle1 As Double = 0
        Dim angle2 As Double = 0
        Dim TextObj As TextObjectBlock = New TextObjectBlock
        TextObj.TextSize = GirderClass.FontSize
        For i As Integer = 1 To cPs.Length - 1
            Dim stAngle As Double = Func.ComponentMath.GetLineAngle(cPs(i - 1), oldObjPt)
            Dim enAngle As Double = Func.ComponentMath.GetLineAngle(cPs(i), oldObjPt)
            Dim centerAngle As Double = (enAngle + stAngle) / 2 '弧形中心线的角度
            Dim centerPT As PointDouble = Func.ComponentMath.GetExtendPt(oldObjPt, centerAngle, oldradius)
            '--------抬头上的高度----------------------------------
            uphieht1 = ""
            uphieht2 = ""
            uphieht1 = Func.ComponentMath.GetCPTHeightByTipboard(cPs(i - 1), tippt1, tippt2, angle, height)
            uphieht2 = Func.ComponentMath.GetCPTHeightByTipboard(cPs(i), tippt1, tippt2, angle, height)
            '------------------------------------
            Dim tangle1 As Double = 0
            Dim tangle2 As Double = 0
            ' The two points are ordered by their angle from ptold1, the old arc's mirrored end
            ' point, so angle1 belongs to the point met first along the old arc.
            tangle1 = Func.ComponentMath.GetTowLinesAngle(ptold1, cPs(i - 1), oldObjPt) '第一个角度
            tangle2 = Func.ComponentMath.GetTowLinesAngle(ptold1, cPs(i), oldObjPt)
            '--设置横梁的起始角度----------------------------
            If tangle1 < tangle2 Then  '说明起点在前
                angle1 = Func.ComponentMath.GetLineAngle(cPs(i - 1), oldObjPt)
                angle2 = Func.ComponentMath.GetLineAngle(cPs(i), oldObjPt)
            Else
                angle1 = Func.ComponentMath.GetLineAngle(cPs(i), oldObjPt)
                angle2 = Func.ComponentMath.GetLineAngle(cPs(i - 1), oldObjPt)
            End If
            ' When the start angle exceeds the end angle, 360 is added to the end so the sweep
            ' runs upward; for example, 350 to 20 becomes 350 to 380.
            If angle1 > angle2 Then
                angle2 = angle2 + 360 '从小到大遍历角度添加
            End If
            '-----设置柱子参数-----------------------------------------------
            Dim upheight As String = ""
            Dim downheight As String = ""
            Call Func.LayParamClass.GetLayParam(Me.CadObj, gfno, gfid, Nothing, upheight, downheight)
            If upheight = "" Or downheight = "" Then
                upheight = Func.DBOperationClass.GetInsProperPapram(rec.type, "楼层 底标高(mm)")
                downheight = Func.DBOperationClass.GetInsProperPapram(rec.type, "支撑点底标高(mm)")
            End If
            Dim status As Integer = Func.LayParamClass.ApendLayParam(uphieht1, cPs(i - 1), uphieht2, cPs(i), upheight, downheight, 0)
            rec.fid = ProjFid.NextVal()

            rec.status = status
            rec.caption = Func.DBOperationClass.GetNameByType(rec.type)
            Call AddArc(gfno, rec, Me.CadObj, oldObjPt, oldradius, angle1, angle2, Digaireder_penCode) '添加横梁一

            '******添加图案
            Dim LineGireders(1) As PolyLineBlock
            Dim Mypoints1() As PointDouble = Nothing
            Dim Mypoints2() As PointDouble = Nothing
            '获取扩展的线条
            Call Func.ComponentMath.GetArcTowPs(oldObjPt, oldradius - gyerderw, angle1, angle2, Mypoints1)
            '获取扩展的线条
            Call Func.ComponentMath.GetArcTowPs(oldObjPt, oldradius + gyerderw, angle1, angle2, Mypoints2)
            ' Mypoints1 and Mypoints2 hold the end points of the inner and outer arcs; pairing
            ' index 0 and index 1 across them gives the two radial edges that close the pattern.
            LineGireders(0) = Me.LineObj(Mypoints1(0), Mypoints2(0))
            LineGireders(1) = Me.LineObj(Mypoints1(1), Mypoints2(1))

            Dim ArcUion(1) As ArcBlock
            ArcUion(0) = Me.ArcObj(oldObjPt, oldradius - gyerderw, angle1, angle2)
            ArcUion(1) = Me.ArcObj(oldObjPt, oldradius + gyerderw, angle1, angle2)

            AddUnion(gfno + 1, rec, Me.CadObj, LineGireders, ArcUion, Digaireder_penCode, gireder_PatternCode)
            '******

            AddArcFont(gfno + 2, rec, Me.CadObj, oldObjPt, oldradius, angle1, angle2, gyerderw, Digaireder_penCode + 1) '添加横梁三
            ' Both texts use the outline pen plus one; the description text is laid at gyerderw
            ' minus FontSize.
            rec.caption = Func.DBOperationClass.GetdescriptByType(rec.type)
            AddArcFont(gfno + 3, rec, Me.CadObj, oldObjPt, oldradius, angle1, angle2, gyerderw - GirderClass.FontSize, Digaireder_penCode + 1) '添加横梁三
            CptRedrawn = True

        Next

    End Sub
    ''' <summary>
    '''满堂布基移动
    ''' </summary>
    ''' <param name="gfno"></param>
    ''' <param name="gfid"></param>
    Private Sub GirderAdjust(ByVal gfno As Integer, ByVal gfid As Integer, ByVal obj As CadLib.GraphicsBlock)
        ' Redraws a girder without a board, keeping its geometry and rebuilding its parameter
        ' record according to IsQLType. Class 0 calls ApendLayParam with no arguments, 1 copies
        ' the two up-heights and the down-height, and 2 copies the heights together with the
        ' endpoints; class 3 leaves the status at 0. The new parts are added under a fresh fid and
        ' CptRedrawn is raised. An absent part, or a failed parameter read for classes 1 and 2,
        ' exits before anything is drawn.
        Dim gireder2 As CadLib.GraphicsBlock
        Dim gireder_PatternCode As Integer  '图案
        Dim gireder3 As CadLib.GraphicsBlock '边界
        Dim gireder_Penchangdu As Integer
        ''**********************************横梁******************************
        Dim rec As GraphyRec = New GraphyRec
        Dim gireder1 As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno, gfid, rec)
        If gireder1 Is Nothing Then Exit Sub
        Dim gireder_penCode As Integer = gireder1.PenCode
        gireder2 = CadObj.GetObjValue(gfno + 1, gfid)
        If gireder2 Is Nothing Then Exit Sub
        gireder_PatternCode = gireder2.PatternCode '图案
        gireder3 = CadObj.GetObjValue(gfno + 2, gfid)
        If gireder3 Is Nothing Then Exit Sub
        gireder_Penchangdu = gireder3.PenCode '边界
        Dim uselayslist As Integer = 0
        Dim layerparamClss As Integer = IsQLType(gfno, gfid)
        ' Here gyerderw is the full width and is halved at each use; for example, 300 gives
        ' offsets of 150.
        Dim gyerderw As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(rec.type), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(rec.type)))
        If TypeOf (obj) Is PolyLineBlock Then
            Dim StartPoint As PointDouble = Nothing
            Dim EndPoint As PointDouble = Nothing
            '-----------Name,Upheight,StartPoint,EndPoint,UpHeight1,Downheight,Bkjn,Zcd, ''配置文件中的信息
            Call obj.GetBegEndPoint(StartPoint, EndPoint)
            If layerparamClss = 0 Then
                uselayslist = Func.LayParamClass.ApendLayParam()
            ElseIf layerparamClss = 1 Then
                Dim UpHight As String = ""
                Dim UpHight1 As String = ""
                Dim Downhight As String = ""
                If Func.LayParamClass.GetLayParam(Me.CadObj, gfno, gfid, UpHight, UpHight1, Downhight) = False Then Exit Sub
                uselayslist = Func.LayParamClass.ApendLayParam(UpHight, UpHight1, Downhight) '柱子的布基
            ElseIf layerparamClss = 2 Then
                Dim upheight1 As String = ""
                Dim b_height As String = ""
                Dim upheight As String = ""
                Dim zcd_height As String = ""
                If Func.LayParamClass.GetLayParam(Me.CadObj, gfno, gfid, StartPoint, upheight, EndPoint, upheight1, b_height, zcd_height) = False Then
                    Exit Sub
                End If
                uselayslist = Func.LayParamClass.ApendLayParam(upheight, StartPoint, upheight1, EndPoint, b_height, zcd_height, 0)
            End If
            '--------------写入横梁
            rec.status = uselayslist
            '获取FID
            rec.fid = ProjFid.NextVal
            Dim PtDelete() As PointDouble = Nothing
            Dim ptGireders() As PointDouble = Nothing
            rec.caption = Func.DBOperationClass.GetNameByType(rec.type)

            Call Func.GraphySizeClass.GetGirderPs(StartPoint, EndPoint, CInt(gyerderw / 2), PtDelete, ptGireders)
            '------------------------------
            AddLines(gfno, rec, Me.CadObj, PtDelete, gireder_penCode, 0)
            AddLines(gfno + 1, rec, Me.CadObj, ptGireders, gireder_penCode, gireder_PatternCode)
            ' Unlike LineGirderAdjust, the name and description texts here reuse the pen of the
            ' existing third part.
            AddLineFont(gfno + 2, rec, Me.CadObj, PtDelete(0), PtDelete(1), gyerderw, gireder_Penchangdu)
            '-------------边框基础底标高，支撑点底标高
            rec.caption = Func.DBOperationClass.GetdescriptByType(rec.type)
            AddLineFont(gfno + 3, rec, Me.CadObj, PtDelete(0), PtDelete(1), gyerderw - GirderClass.FontSize, gireder_penCode)
        Else '移动圆弧横梁，就是弧形构件
            Dim startpt As PointDouble = Nothing
            Dim EndPt As PointDouble = Nothing
            obj.GetBegEndPoint(startpt, EndPt)
            '-----必须存在开固的
            If layerparamClss = 0 Then
                uselayslist = Func.LayParamClass.ApendLayParam()
            ElseIf layerparamClss = 1 Then
                Dim UpHight As String = ""
                Dim UpHight1 As String = ""
                Dim Downhight As String = ""
                If Func.LayParamClass.GetLayParam(Me.CadObj, gfno, gfid, UpHight, UpHight1, Downhight) = False Then Exit Sub
                uselayslist = Func.LayParamClass.ApendLayParam(UpHight, UpHight1, Downhight) '柱子的布基
            ElseIf layerparamClss = 2 Then
                Dim upheight1 As String = ""
                Dim b_height As String = ""
                Dim upheight As String = ""
                Dim zcd_height As String = ""
                If Func.LayParamClass.GetLayParam(Me.CadObj, gfno, gfid, startpt, upheight, EndPt, upheight1, b_height, zcd_height) = False Then
                    Exit Sub
                End If
                uselayslist = Func.LayParamClass.ApendLayParam(upheight, startpt, upheight1, EndPt, b_height, zcd_height, 0)
            End If
            '--------------写入横梁
            rec.status = uselayslist
            '获取FID
            rec.fid = ProjFid.NextVal()
            Dim StartAngle As Double = 0
            ''获取旧的横梁的角度和圆心 
            Dim oldObjPt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(gireder1.DblMbr)
            Dim oldradius As Double = Func.ComponentMath.GetRadiusByMbr(gireder1.DblMbr)
            Dim Enoldangle As Double = 360 - CType(gireder1, ArcBlock).EndAng
            Dim Stoldangle As Double = 360 - CType(gireder1, ArcBlock).StartAng
            Dim ptold1 As PointDouble = Func.ComponentMath.GetExtendPt(oldObjPt, Enoldangle, oldradius)
            Dim ptold2 As PointDouble = Func.ComponentMath.GetExtendPt(oldObjPt, Stoldangle, oldradius)

            Dim angle1 As Double = 0
            Dim EndAngle As Double = 0
            Dim tangle1 As Double = 0
            Dim tangle2 As Double = 0
            ' The endpoints are ordered along the old arc by their angle from its mirrored end
            ' point, and 360 is added below when the sweep would run backwards.
            tangle1 = Func.ComponentMath.GetTowLinesAngle(ptold1, startpt, oldObjPt) '第一个角度
            tangle2 = Func.ComponentMath.GetTowLinesAngle(ptold1, EndPt, oldObjPt)
            '--设置横梁的起始角度----------------------------
            If tangle1 < tangle2 Then  '说明起点在前
                angle1 = Func.ComponentMath.GetLineAngle(startpt, oldObjPt)
                EndAngle = Func.ComponentMath.GetLineAngle(EndPt, oldObjPt)
            Else
                angle1 = Func.ComponentMath.GetLineAngle(EndPt, oldObjPt)
                EndAngle = Func.ComponentMath.GetLineAngle(startpt, oldObjPt)
            End If
            If angle1 > EndAngle Then
                EndAngle = EndAngle + 360 '从小到大遍历角度添加
            End If
            rec.caption = Func.DBOperationClass.GetNameByType(rec.type)
            Call AddArc(gfno, rec, Me.CadObj, oldObjPt, oldradius, angle1, EndAngle, gireder_penCode) '添加横梁一

            '******添加图案
            Dim LineGireders(1) As PolyLineBlock
            Dim Mypoints1() As PointDouble = Nothing
            Dim Mypoints2() As PointDouble = Nothing
            '获取扩展的线条
            Call Func.ComponentMath.GetArcTowPs(oldObjPt, oldradius - CInt(gyerderw / 2), angle1, EndAngle, Mypoints1)
            '获取扩展的线条
            Call Func.ComponentMath.GetArcTowPs(oldObjPt, oldradius + CInt(gyerderw / 2), angle1, EndAngle, Mypoints2)
            LineGireders(0) = Me.LineObj(Mypoints1(0), Mypoints2(0))
            LineGireders(1) = Me.LineObj(Mypoints1(1), Mypoints2(1))

            Dim ArcUion(1) As ArcBlock
            ' The pattern arcs sit half a width inside and outside the original radius.
            ArcUion(0) = Me.ArcObj(oldObjPt, oldradius - CInt(gyerderw / 2), angle1, EndAngle)
            ArcUion(1) = Me.ArcObj(oldObjPt, oldradius + CInt(gyerderw / 2), angle1, EndAngle)
            AddUnion(gfno + 1, rec, Me.CadObj, LineGireders, ArcUion, gireder_penCode, gireder_PatternCode)
            '******

            AddArcFont(gfno + 2, rec, Me.CadObj, oldObjPt, oldradius, angle1, EndAngle, gyerderw, gireder_Penchangdu) '添加横梁三
            rec.caption = Func.DBOperationClass.GetdescriptByType(rec.type)
            AddArcFont(gfno + 3, rec, Me.CadObj, oldObjPt, oldradius, angle1, EndAngle, gyerderw - GirderClass.FontSize, gireder_Penchangdu) '添加横梁三
        End If
        CptRedrawn = True
    End Sub
    ''' <summary>
    '''满堂布基移动
    ''' </summary>
    ''' <remarks></remarks>
    Private Function EditCptParam(ByVal Isproepr As Integer, ByVal upheight1 As String, ByVal pt1 As PointDouble, ByVal upheight2 As String, ByVal pt2 As PointDouble, ByVal downheight As String, ByVal zcdheight As String) As Integer
        '-----------Isproepr,Upheight1,Pt1,upheigt2,pt2,DownHeight,ZCDBGHeight 配置文件中的信息----------------
        Dim itemid As Integer = Func.LayParamClass.GetLay_cpt_itemNextId()
        ' Appends a new item row pointing at a new property row that stores the given heights and
        ' both points, and returns the item id for use as a record status. Nothing existing is
        ' modified, and the item's other links are 0.
        Dim propertyid As Integer = Func.LayParamClass.GetLay_cpt_propertyNextId()
        Func.LayParamClass.Insertlay_cpt_item(itemid, propertyid, 0, 0, 0)
        Func.LayParamClass.Insertlay_cpt_property(propertyid, Isproepr, upheight1, upheight2, downheight, zcdheight, pt1.X, pt1.Y, pt2.X, pt2.Y)
        '----------注意：二层柱子是没有抬头线的--------------------------------转换坐标
        Return itemid
    End Function
    ''' <summary>
    '''满堂布基移动
    ''' </summary>
    ''' <remarks></remarks>
    Private Function EditCptParam(ByVal Isproepr As Integer, ByVal upheight1 As String, ByVal upheight2 As String, ByVal downheight As String, ByVal zcdHeight As String, ByVal id2 As Integer) As Integer
        '-----------Isproepr,Upheight1,Pt1,upheigt2,pt2,DownHeight,ZCDBGHeight 配置文件中的信息----------------
        Dim itemid As Integer = Func.LayParamClass.GetLay_cpt_itemNextId()
        ' Works like the point overload but stores zero coordinates and links id2 into the new
        ' item; DLCTAdjustHeight passes the column's spl_no there.
        Dim propertyid As Integer = Func.LayParamClass.GetLay_cpt_propertyNextId()
        '---id2 指向旧的柱子信息
        Func.LayParamClass.Insertlay_cpt_item(itemid, propertyid, id2, 0, 0)
        Func.LayParamClass.Insertlay_cpt_property(propertyid, Isproepr, upheight1, upheight2, downheight, zcdHeight, 0, 0, 0, 0)
        '----------注意：二层柱子是没有抬头线的--------------------------------转换坐标
        Return itemid
    End Function
    ''' <summary>
    ''' Moves an odd pen code up to the next even one, so 7 becomes 8, and leaves an even code or an
    ''' absent object as it is; repeated calls therefore change the pen at most once.
    ''' </summary>
    Private Sub SetComColor(ByVal fno As Integer, ByVal fid As Integer)
        Dim gyerderObj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If gyerderObj Is Nothing Then Exit Sub
        If gyerderObj.PenCode Mod 2 = 0 Then Exit Sub
        CadObj.SetGraphyColor(fno, fid, gyerderObj.PenCode + 1)
    End Sub
#End Region
End Class
