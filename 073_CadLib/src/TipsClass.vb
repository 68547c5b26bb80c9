' Drives the on-canvas input hint of the CAD view. TipsClass holds the current hint kind, its
' label and up to two typed values, and pairs them with a WinForms TextBox that the caller assigns
' to TextValue. Init must supply the CadCore and MIGraphy objects before any other call, since the
' mouse and key paths go through them. Mouse moves push the hint to the graphics core and read
' back its values and the text box position. KeyPress opens the text box on the first accepted
' key, Text_KeyPress filters keys typed into it, and Enter writes the typed values into the last
' point of the CadCore trace arrays.
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Only the five base values are distinct and every later name equals one of them, so comparisons
''' in TipsClass see the base value whatever name a caller used.
''' </summary>
Public Enum TipType
    NoneTip = 0
    LabelTip = 1
    ''' <summary>
    ''' A single typed value. Enter hands its text to CadObj.EnterTextValue unchanged, and this is
    ''' the only kind for which KeyPress accepts letters.
    ''' </summary>
    InputTip = 2
    ''' <summary>
    ''' A length typed against an angle. Enter places the new trace point from the previous one, so
    ''' the trace needs at least two slots.
    ''' </summary>
    NextPosTip = 3
    ''' <summary>
    ''' The only kind with two fields, X and Y. Tab switches between them, and SetTipInfo keeps the
    ''' active field when this kind is sent again.
    ''' </summary>
    CurPosTip = 4
    ' the names the component library (074) and the program (081) give, each the hint its callers mean: none, a
    ' label, a typed value, the length and angle to the next point, or the cursor's position
    PromptStr = LabelTip
    Null = NoneTip
    UserPick = LabelTip
    ttstep = LabelTip
    TT_COMMAND = LabelTip
    TT_INFO = LabelTip
    TipPoint = CurPosTip
    Tip1 = LabelTip
    ptSelect = LabelTip
    ptBasePoint = LabelTip
    Input = InputTip
    [Select] = LabelTip
    Tip2 = InputTip
    Order = NoneTip
    eCommon = LabelTip
    UserDefine = NoneTip
    EnterTip = LabelTip
    HelpTip = LabelTip
    valueTip = NextPosTip
    Point = LabelTip
    ttAskPoint = LabelTip
    ttAskForDblPoint = LabelTip
    KeyMessage = LabelTip
    EventTip = LabelTip
    关闭 = NoneTip
    STEP_INFO = LabelTip
    COMMADTIP = LabelTip
    Click = LabelTip
    Alert = LabelTip
    Edit = InputTip
    普通 = LabelTip
    参数输入 = InputTip
    ShowHelp = LabelTip
    命令提示 = LabelTip
    StatusText = LabelTip
    SelectPoint = LabelTip
    TypeLeftClick = LabelTip
    提示 = LabelTip
    距离 = InputTip
    TextTip = LabelTip
    SelectTip = LabelTip
    top3 = InputTip
    top4 = LabelTip
    top2 = LabelTip
    oneparam = LabelTip
    Info = LabelTip
    Normal = LabelTip
    Message = LabelTip
    TypeText = LabelTip
    MouseTip = LabelTip
    SetString = NoneTip
    PointAngle = LabelTip
    InputString = InputTip
    LineInput = InputTip
    Information = LabelTip
    None = NoneTip
    Assist = LabelTip
    Triger = InputTip
    红标 = CurPosTip
    黄标 = NextPosTip
    TIP_INFO = LabelTip
    ShowPoint = NextPosTip
    ShowLen = CurPosTip
    ttInput = InputTip
    ttTipNone = LabelTip
    ttTip = LabelTip
    ttNone = NoneTip
    坐标输入 = NextPosTip
    InputPointType = CurPosTip
    显示跟随 = CurPosTip
    极点图元 = NextPosTip
    MoveTip = LabelTip
    condition_input = NextPosTip
    selection = LabelTip
    point_input = CurPosTip
    FloatinputInf = InputTip
    InstallInf = LabelTip
    Analysis = NoneTip
    tt_PartName = LabelTip
    tt_Length = CurPosTip
    TOperation_B = LabelTip
    TOperation_T = InputTip
    Str = LabelTip
    EditTip = InputTip
    ActiveTip = LabelTip
    NormalMessage = LabelTip
    Length = NextPosTip
    Len = CurPosTip
    Sel = LabelTip
    stInfo = LabelTip
    AUXInfo = InputTip
    selObj = LabelTip
    TIP_ID_TIP = LabelTip
    TIP_ID_STATUS_BAR = NextPosTip
    TIP_ID_PROMPT_MSG = CurPosTip
    RightText = InputTip
    R_TopText = LabelTip
    L_TopText = LabelTip
    input_inf = LabelTip
    Func = LabelTip
    Y_N = NoneTip
    Value = InputTip
    Ts_Input = InputTip
    Ts_Select = LabelTip
    Enter = InputTip
    Pass = LabelTip
    Ready = CurPosTip
    strKey = NextPosTip
    strPoint = CurPosTip
    strSelect = LabelTip
    InputBox = InputTip
    Text = InputTip
    tiGetOneObject = LabelTip
    tiNoTip = NoneTip
    tipSpecial = LabelTip
    tipNormal = LabelTip
    BarTip = LabelTip
    PltOnly = LabelTip
    InputCmd = LabelTip
    XYCorner = NextPosTip
    FirstPoint = CurPosTip
    Follow = LabelTip
    CLASSNAME = LabelTip
    [Step] = LabelTip
    Session = LabelTip
    App = LabelTip
    TEXT_DRAWING_LABEL = NextPosTip
    TEXT_NULL = LabelTip
    TEXT_DRAWING = CurPosTip
    INPUT_COORDPOINT = LabelTip
    HintMsg = LabelTip
    Polyline = LabelTip
    TIP_NONE = NoneTip
    eInputData = LabelTip
    PromptingTip = LabelTip
    Common = LabelTip
    NormalTip = LabelTip
    Mid = LabelTip
    Right = InputTip
    eTextInput = InputTip
    Help = LabelTip
    NO_KEY = LabelTip
    Line_Arc = NextPosTip
    Clear = NoneTip
    Custom = LabelTip
    MsgTip = LabelTip
    RelaCoord = NextPosTip
    CustomerRelaCoord = CurPosTip
    CommandTip = LabelTip
    TypeMeng = LabelTip
    TIP_INPUT = InputTip
    TIP_LIST = InputTip
    EditLayer = LabelTip
    PICK = LabelTip
    STARTPOINT = CurPosTip
    Prompt_TipInfo = LabelTip
    EnterIntList_TipInfo = NoneTip
    InputName_TipInfo = InputTip
    LeftInfo = LabelTip
    LeftButtonInfo = LabelTip
    Primary = LabelTip
    Selec = LabelTip
    NomalTip = LabelTip
    EditText = InputTip
    Hide = NoneTip
    去括号 = LabelTip
    LeftControl = LabelTip
    TipInput = InputTip
    TipInfo = LabelTip
    TipMsg = LabelTip
    NoType = NoneTip
    MouseMove = LabelTip
End Enum

''' <summary>
''' Four distinct cursor values, and every later name is an alias of one of them.
''' </summary>
Public Enum CursorType
    DefCursor = 0
    CrossCursor = 1
    RectCursor = 2
    RotateCursor = 3
    ' the names the component library (074) and the program (081) give, each the cursor its callers mean
    NormalCursor = DefCursor
    CTSelect = RectCursor
    csCur_Normal = DefCursor
    CT_SELECT = RectCursor
    DrawCursor = CrossCursor
    selectobj = RectCursor
    [Default] = DefCursor
    [Select] = RectCursor
    LinLn = CrossCursor
    CROSS = CrossCursor
    ARROW = DefCursor
    Crossing = CrossCursor
    crArrow = DefCursor
    crPick = RectCursor
    Pick = RectCursor
    Normal = DefCursor
    SelectCursor = RectCursor
    CT_CAD3D = RotateCursor
    单选 = RectCursor
    SELECT1_CURSOR = RectCursor
    PICKUP = RectCursor
    Kit = CrossCursor
    Point = CrossCursor
    Hand = DefCursor
    选择 = RectCursor
    追踪 = CrossCursor
    CUR_NORMAL = DefCursor
    SELECT_OBJECT = RectCursor
    RectangleSelect = RectCursor
    PlatformCursor = DefCursor
    十字标线 = CrossCursor
    Pen = CrossCursor
    crLineDraw = CrossCursor
    PointerCursor = DefCursor
    CUR_INPUT = CrossCursor
    XCursor = CrossCursor
    draw = CrossCursor
    CSPen = CrossCursor
    CSSingleSelect = RectCursor
    ct_Normal = DefCursor
    ct_Pen = CrossCursor
    CInsert = CrossCursor
    Selected = RectCursor
    DEFAULT_CR = DefCursor
    DefaultCursor = DefCursor
    Copy = CrossCursor
    NameGet = RectCursor
    Lay = CrossCursor
    Auto = DefCursor
    sele = RectCursor
    CURSOR_ID_SELECT = RectCursor
    NotSet = DefCursor
    Pointer = DefCursor
    Local = DefCursor
    LineTrace = CrossCursor
    Click = CrossCursor
    Rect = RectCursor
    CURSOR_DRAFT_SMART = CrossCursor
    Edit = CrossCursor
    PickRect = RectCursor
    Slect = RectCursor
    Selection = RectCursor
    CURSOR_PICK = RectCursor
    CURSOR_NULL = DefCursor
    LINEPLUS = CrossCursor
    eGenPt = CrossCursor
    eSelect = RectCursor
    QPick = RectCursor
    Choose = RectCursor
    POINTSEL = RectCursor
    FreeCursor = DefCursor
    CatchLineCursor = CrossCursor
    SELLINE = RectCursor
    CurArrow = DefCursor
    CurstomPointer = DefCursor
    TypeSelect = RectCursor
    CursorSelect = RectCursor
    POLYLINE = CrossCursor
    NormalSel = RectCursor
    DrawLine = CrossCursor
    Digit = CrossCursor
    crNone = DefCursor
    None = DefCursor
    OneLine = CrossCursor
End Enum

''' <summary>
''' Ten distinct tool values from 0 to 9, plus RepaintCadView at -1. TipsClass only compares
''' CadObj.CurTool with PLineTool.
''' </summary>
Public Enum ToolInfo
    SelectedTool = 0
    PanTool = 1
    LineTool = 2
    ''' <summary>
    ''' When the current tool is this one, Enter-placed points are handed to the core with
    ''' AddTracePt and then dropped from the trace arrays.
    ''' </summary>
    PLineTool = 3
    PointTool = 4
    CustomTool = 5
    TextTool = 6
    RectTool = 7
    EllipseTool = 8
    ArcTool = 9
    ' the names the component library (074) and the program (081) give, each the engine tool of what its command
    ' does with the click: one point read (PointTool), two (LineTool), a polyline the right button ends (PLineTool),
    ' objects picked or a window (SelectedTool), a rectangle (RectTool), an arc (ArcTool)
    Arc = ArcTool
    Null = SelectedTool
    TI_TRACE = LineTool
    TI_SELECT = SelectedTool
    ToolDelete = PLineTool
    entrytool = SelectedTool
    toolDefault = SelectedTool
    toolMovePoint = LineTool
    [Select] = SelectedTool
    TPoint = PointTool
    None = SelectedTool
    RepaintCadView = -1 ' not a tool: BaseComponet.SettipMsg keeps the current one under this name
    SingleSelect = PointTool
    Input = PLineTool
    DynSelect = SelectedTool
    tiROOMLINE = PointTool
    tiROOMRECT = RectTool
    tiDEFAULT = SelectedTool
    AddTR = PointTool
    Main = SelectedTool
    SelectPt = PointTool
    SelectObj = SelectedTool
    空命令 = SelectedTool
    SELECT_TOOL = SelectedTool
    PICKGRAPHY = SelectedTool
    ResetRecord = SelectedTool
    auto_select = SelectedTool
    拾取图元 = SelectedTool
    Arrow = SelectedTool
    Point = PointTool
    ContainSelect = SelectedTool
    LeftRight = PointTool
    Format_InfoConsult = SelectedTool
    Dibian = SelectedTool
    定制工具 = SelectedTool
    非工具 = PointTool
    TempSelect = SelectedTool
    TextBox1 = LineTool
    VECTOR = SelectedTool
    PointSelect = SelectedTool
    SelectFromAcad = SelectedTool
    GetZero = PointTool
    PointObj = PointTool
    SelectGraphic = SelectedTool
    SegSelect = PLineTool
    FillRec = PointTool
    NoTool = SelectedTool
    Manual = ArcTool
    [Nothing] = ArcTool
    线程选择 = PLineTool
    TOOL_PICK = PointTool
    PointToPoint = PLineTool
    tiMotionCmd = PLineTool
    自由权 = PLineTool
    DrawLine = PLineTool
    InputBox = PointTool
    JDSQCZJGD = PLineTool
    SelectTool = SelectedTool
    selection = SelectedTool
    draw = PLineTool
    EndPT = PointTool
    Single_select = SelectedTool
    ti_SelectFeature = SelectedTool
    ti_canle = PLineTool
    TInputPolyLine = SelectedTool
    SelectV = PointTool
    TextV = LineTool
    PickUp = SelectedTool
    NormalSelect = SelectedTool
    StartComponent = PointTool
    Lay = SelectedTool
    select_point = PointTool
    stSelectObjByCurLayer = SelectedTool
    mtdl = SelectedTool
    TOOL_SELECT = SelectedTool
    TOOL_TRACE = PLineTool
    Text = LineTool
    SelectOneFromMap = SelectedTool
    JX = LineTool
    JX_on = SelectedTool
    Tool_Null = SelectedTool
    LINE = PointTool
    PolyLineTrace = PLineTool
    P3 = PointTool
    Pick = SelectedTool
    InputScreen = PointTool
    Click = SelectedTool
    Rectangle = RectTool
    ByLayerToolWithText = SelectedTool
    LinePanel = LineTool
    Toollimite = SelectedTool
    PltOnly = PointTool
    SELAreaObj = SelectedTool
    TraceLine = PLineTool
    REGION_EDIT = SelectedTool
    SELPOINT = LineTool
    DrawLineParal = PointTool
    DrawLeng = LineTool
    SelectGraphyObj = SelectedTool
    NoAction = SelectedTool
    NULL_TOOL = SelectedTool
    BLOCK_TOOL = PLineTool
    CP_TOOL_SELECT = SelectedTool
    PointChangePole = PointTool
    TOOL_NONE = SelectedTool
    eGetGraphyData = PointTool
    eGraphySelect = SelectedTool
    DrawPolyline = PLineTool
    MouseMove = PointTool
    SetPoint = SelectedTool
    Wall = SelectedTool
    VertLine = PointTool
    SelSingle = SelectedTool
    LineTracking = PointTool
    [Default] = SelectedTool
    Choose = SelectedTool
    Temp = PointTool
    LayerOperator = PLineTool
    ObjectTool = SelectedTool
    GETPOINT = PointTool
    InsertWallDeco = SelectedTool
    GridTool = PointTool
    DrawTool = PLineTool
    CatchLineTool = SelectedTool
    CanBox = SelectedTool
    Gicolas_Line = SelectedTool
    TOOL_POINT = PointTool
    toolSelect = SelectedTool
    SELECT_SPACE = PointTool
    SELECT_OBJ = SelectedTool
    POLYLINE = PLineTool
    idle = SelectedTool
    Enter = SelectedTool
    selectset = SelectedTool
    Info = PointTool
    Pointloc = LineTool
    DrawPoint = PointTool
    DrawLineAng = LineTool
    YXTool = PLineTool
    SelectMode = SelectedTool
    Normal = SelectedTool
    WallColumn = PointTool
    Cell = SelectedTool
    选择 = SelectedTool '069 BaseComponet: the selection tool
End Enum

''' <summary>
''' All state lives in the fields below and is shared by the mouse and key handlers, so the order of
''' calls decides which values Enter uses.
''' </summary>
Public Class TipsClass
#Region "内部类成员变量定义"
    Public CurType As TipType           '当前提示类型
    Private CurLabel As String       '当前标示名
    ''' <summary>
    ''' Value1 and Value2 are text, not numbers. Value1 holds the first field or the single value,
    ''' and Value2 holds the second field for CurPosTip. MouseMoving and both Tab paths overwrite
    ''' them with what the core returns.
    ''' </summary>
    Private Value1 As String
    Private Value2 As String
    ''' <summary>
    ''' The numeric second value as read back from the core. Text_KeyPress uses it as the angle,
    ''' while EnterKeyPress parses Value2 instead.
    ''' </summary>
    Private dValue2 As Double
    ''' <summary>
    ''' The key paths only switch between 1 and 2. With 0, KeyPress rejects every key other than
    ''' Enter and Tab.
    ''' </summary>
    Private InputBox As Integer = 1         '当前光标位置 1-Text1， 2-Text2, 0 - 没有光标
    ''' <summary>
    ''' Last position given to MouseMoving. The Tab paths send it again so the core refreshes the
    ''' hint in place.
    ''' </summary>
    Public CurMousePT As Point           '当前整型鼠标位置
    ''' <summary>
    ''' Filled only by GetTipValue, and applied whenever the box is shown or moved.
    ''' </summary>
    Private TextBoxPT As Point         '文本框的位置
    Private CadObj As CadCore          'cad核心类对象
    Private CoreObj As MapFileCoreLib.MIGraphy       '核心类对象
    ''' <summary>
    ''' Must be assigned by the caller before any key call or GetInputValue. The class only moves,
    ''' fills, shows and hides it.
    ''' </summary>
    Public TextValue As TextBox
    ''' <summary>
    ''' Collects characters with codes above 256 typed through KeyPress for an InputTip. It is reset
    ''' whenever the box is empty.
    ''' </summary>
    Private chsText As String
#End Region
    ''' <summary>
    ''' Both references are dereferenced by every later method, so this must run first.
    ''' </summary>
    Public Sub Init(ByRef objCad As CadCore, ByRef objCore As MapFileCoreLib.MIGraphy)
        CadObj = objCad
        CoreObj = objCore
    End Sub

    '/// <summary>
    '/// 设置提示信息
    '/// </summary>
    Public Sub SetTipInfo(ByVal UserTip As TipType, ByVal TipLabel As String, ByVal TipValue As String)
        ' Value2 is left as it was, and keeps its old text until the next MouseMoving reads it
        ' back from the core.
        CurType = UserTip
        CurLabel = TipLabel
        Value1 = TipValue
        ' Sending a CurPosTip again keeps whichever field Tab selected, while any other kind goes
        ' back to the first field.
        If CurType <> TipType.CurPosTip Then InputBox = 1
    End Sub

    '/// <summary>
    '/// 获取用户的输入值
    '/// </summary>
    '/// <param name="val1">第一个值</param>
    '/// <param name="val2">第二个值</param>
    Public Sub GetInputValue(ByRef val1 As String, ByRef val2 As String)
        ' While the box is visible, its text replaces the stored value of the active field. For
        ' example, a CurPosTip with InputBox 2 and Value1 "100" returns "100" and the box text.
        ' Any other kind returns one value, with val2 empty.
        If TextValue.Visible = True Then
            If CurType = TipType.CurPosTip Then
                If InputBox = 1 Then
                    val1 = TextValue.Text
                    val2 = Value2
                Else
                    val1 = Value1
                    val2 = TextValue.Text
                End If
            Else
                val1 = TextValue.Text
                val2 = ""
            End If
        Else
            ' With the box hidden, the stored values are returned as MouseMoving last read them
            ' from the core.
            val1 = Value1
            If CurType = TipType.CurPosTip Then
                val2 = Value2
            Else
                val2 = ""
            End If
        End If
    End Sub

    '/// <summary>
    '/// 鼠标移动处理
    '/// </summary>
    '/// <param name="e">鼠标位置</param>
    Public Sub MouseMoving(ByRef e As Point)
        ' The hint is sent before the move and the results are read after it, replacing Value1,
        ' Value2, dValue2 and TextBoxPT with what the core returns for the new position.
        CoreObj.SetTipInfo(CurType, CurLabel, Value1, Value2, InputBox, e.X, e.Y)
        CoreObj.MouseMove(0, e.X, e.Y)
        CurMousePT.X = e.X
        CurMousePT.Y = e.Y
        CoreObj.GetTipValue(Value1, Value2, dValue2, TextBoxPT.X, TextBoxPT.Y)
    End Sub

    '/// <summary>
    '/// Tab键处理
    '/// </summary>
    Public Sub TabKeyPress()
        ' The box is hidden while its text changes, then shown again at the position the core
        ' returns.
        TextValue.Visible = False
        ' The box text is saved into the field being left and the other field's stored text is
        ' loaded, so edits survive switching. With InputBox 0 neither branch runs, and only the
        ' refresh below happens.
        If InputBox = 1 Then
            Value1 = TextValue.Text
            InputBox = 2
            TextValue.Text = Value2
        ElseIf InputBox = 2 Then
            Value2 = TextValue.Text
            InputBox = 1
            TextValue.Text = Value1
        End If
        TextValue.SelectAll()
        ' Passes 5 as the hint kind and as the move mode, whereas the Tab branch in KeyPress sends
        ' CurType and 0.
        CoreObj.SetTipInfo(5, CurLabel, Value1, Value2, InputBox, CurMousePT.X, CurMousePT.Y)
        CoreObj.MouseMove(5, CurMousePT.X, CurMousePT.Y)
        CoreObj.GetTipValue(Value1, Value2, dValue2, TextBoxPT.X, TextBoxPT.Y)
        TextValue.Left = TextBoxPT.X
        TextValue.Top = TextBoxPT.Y
        TextValue.Visible = True
    End Sub

    '/// <summary>
    '/// 回车键
    '/// </summary>
    '/// <remarks></remarks>
    Private Sub EnterKeyPress()
        ' Uses the stored strings, not the box text. The " 度" suffix is stripped from Value2 and
        ' the angle is negated. For example, Value1 "500" and Value2 "30 度" give length 500 at
        ' angle -30 from point i-1.
        If CurType = TipType.NextPosTip Then
            ' The last slot receives the computed point and i-1 must exist, so a trace with a
            ' single slot fails here.
            Dim i As Integer = CadObj.TraceReal.Length - 1
            ' CInt and CType round fractional text to the nearest integer, with halves going to
            ' the even one, and throw InvalidCastException on text that is not a number.
            CadObj.TraceReal(i) = MathClass.GetEndPoint(CadObj.TraceReal(i - 1), -CInt(Value2.Replace(" 度", "")), CType(Value1, Integer))
            ' The file and screen forms are recomputed from the real point so that the three
            ' arrays stay in step.
            CadObj.TraceOri(i) = CadObj.RealToFile(CadObj.TraceReal(i))
            CadObj.TraceSrc(i) = CadObj.RealToSrcInt(CadObj.TraceReal(i))
            ' For the polyline tool, the point goes to the core and then all three arrays shrink
            ' by one, dropping the last slot. For example, three slots become two.
            If CadObj.CurTool = ToolInfo.PLineTool Then
                CoreObj.AddTracePt(CadObj.TraceSrc(i).X, CadObj.TraceSrc(i).Y, CadObj.TraceOri(i).X, CadObj.TraceOri(i).Y)
                CadObj.GetTracePS(False)
                ReDim Preserve CadObj.TraceSrc(CadObj.TraceSrc.Length - 2)
                ReDim Preserve CadObj.TraceOri(CadObj.TraceOri.Length - 2)
                ReDim Preserve CadObj.TraceReal(CadObj.TraceReal.Length - 2)
            End If
            CadObj.EnterTextValue(Value1, "")
        ElseIf CurType = TipType.CurPosTip Then
            ' X comes from Value1 and Y from Value2. Nothing is removed from the arrays in this
            ' branch.
            Dim i As Integer = CadObj.TraceReal.Length - 1
            CadObj.TraceReal(i).X = CType(Value1, Integer)
            CadObj.TraceReal(i).Y = CType(Value2, Integer)
            CadObj.TraceOri(i) = CadObj.RealToFile(CadObj.TraceReal(i))
            CadObj.TraceSrc(i) = CadObj.RealToSrcInt(CadObj.TraceReal(i))
            CadObj.EnterTextValue(Value1, Value1)
        ElseIf CurType = TipType.InputTip Then
            CadObj.EnterTextValue(Value1, "")
        End If
    End Sub

    '/// <summary>
    '/// 键盘输入处理（允许输入的有 数字，减号，回车，Tab键）
    '/// </summary>
    '/// <param name="keyChar"></param>
    '/// <returns>返回1 该键有效；返回0 该键无效</returns>
    Public Function KeyPress(ByVal keyChar As Char) As Boolean
        ' True means the key was consumed. False leaves it to the caller.
        Dim KeyCode As Integer = AscW(keyChar)
        ' CurType > LabelTip admits InputTip, NextPosTip and CurPosTip, so NoneTip and LabelTip
        ' never take Enter here.
        If KeyCode = 13 AndAlso CurType > TipType.LabelTip Then ' enter 键
            EnterKeyPress()
            Return True
        End If
        ' This branch only toggles the field and refreshes the core. Unlike TabKeyPress, it leaves
        ' the text box untouched.
        If KeyCode = 9 AndAlso CurType = TipType.CurPosTip Then ' tab 键
            If InputBox = 1 Then
                InputBox = 2
            ElseIf InputBox = 2 Then
                InputBox = 1
            End If
            CoreObj.SetTipInfo(CInt(CurType), CurLabel, Value1, Value2, InputBox, CurMousePT.X, CurMousePT.Y)
            CoreObj.MouseMove(0, CurMousePT.X, CurMousePT.Y)
            CoreObj.GetTipValue(Value1, Value2, dValue2, TextBoxPT.X, TextBoxPT.Y)
            Return True
        End If
        If InputBox = 0 Then Return False
        ' Codes 0, 37 and 39 skip the filter and only reload the active field's stored text. Every
        ' other key must be '-', an ASCII digit or letter, or have a code above 256.
        Select Case KeyCode
            Case 0, 37, 39 ' 37 左方向键, 39 右方向键
            Case Else
                If Not (keyChar = "-" _
                    OrElse (keyChar >= "0" AndAlso keyChar <= "9") _
                    OrElse (keyChar >= "A" AndAlso keyChar <= "Z") _
                    OrElse (keyChar >= "a" AndAlso keyChar <= "z") _
                    OrElse KeyCode > 256) Then
                    Return False
                End If
        End Select
        '数字，说明是输入数据，这个时候就是文本框显示的时候了
        TextValue.Left = TextBoxPT.X
        TextValue.Top = TextBoxPT.Y
        Dim CurText As String
        If InputBox = 1 Then
            CurText = Value1
        Else
            CurText = Value2
        End If
        If KeyCode = 37 Then
            TextValue.Text = CurText
        ElseIf KeyCode = 39 Then
            TextValue.Text = CurText
            TextValue.SelectionStart = 1
        ElseIf KeyCode = 0 Then
            TextValue.Text = CurText
            TextValue.SelectAll()
        ElseIf (keyChar >= "0" AndAlso keyChar <= "9") OrElse keyChar = "-" Then
            TextValue.Text = CStr(keyChar)
            TextValue.SelectionStart = 1
        ElseIf (keyChar >= "A" AndAlso keyChar <= "Z") OrElse (keyChar >= "a" AndAlso keyChar <= "z") OrElse KeyCode > 256 Then
            If CurType = TipType.InputTip Then
                ' Codes above 256 accumulate in chsText, and the box shows its first half whenever
                ' the count is even. For example, X typed into an empty box gives chsText "X" and
                ' box "X". A following Y makes "XY", length 2, so the box shows "X".
                If KeyCode > 256 Then
                    If TextValue.Text.Length = 0 Then
                        chsText = ""
                        TextValue.Text = CStr(keyChar)
                    End If
                    chsText = chsText & CStr(keyChar)
                    If chsText.Length Mod 2 = 0 Then
                        TextValue.Text = chsText.Substring(0, chsText.Length / 2)
                        TextValue.SelectionStart = TextValue.Text.Length
                    End If
                Else
                    TextValue.Text = CStr(keyChar)
                    TextValue.SelectionStart = 1
                End If
            Else
                Return False
            End If
        End If
        ' Showing and focusing the box moves further typing into the box itself.
        TextValue.Visible = True
        TextValue.Focus()
        Return True
    End Function

    '/// <summary>
    '/// 控件获得焦点后的键盘检测
    '/// </summary>
    '/// <param name="sender"></param>
    '/// <param name="e"></param>
    '/// <remarks></remarks>
    Public Sub Text_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Escape or Enter hides the box and focuses its parent, which must not be Nothing.
        ' Processing continues, so Enter still commits below.
        If e.KeyChar = Chr(Keys.Escape) OrElse e.KeyChar = Chr(Keys.Enter) Then
            TextValue.Visible = False
            TextValue.Parent.Focus()
        End If
        ' A length only. Anything but ASCII digits and Backspace is cancelled by setting KeyChar
        ' to Chr(0), so '-', '.' and Escape never reach the box.
        If CurType = TipType.NextPosTip Then '距离轴交点
            If e.KeyChar = Chr(Keys.Enter) Then
                Dim i As Integer = CadObj.TraceReal.Length - 1
                ' The angle comes from dValue2, the number read back from the core, and the length
                ' from the box text. The rest mirrors EnterKeyPress, including the shrink for the
                ' polyline tool.
                CadObj.TraceReal(i) = MathClass.GetEndPoint(CadObj.TraceReal(i - 1), -dValue2, CType(TextValue.Text, Integer))
                CadObj.TraceOri(i) = CadObj.RealToFile(CadObj.TraceReal(i))
                CadObj.TraceSrc(i) = CadObj.RealToSrcInt(CadObj.TraceReal(i))
                If CadObj.CurTool = ToolInfo.PLineTool Then
                    CoreObj.AddTracePt(CadObj.TraceSrc(i).X, CadObj.TraceSrc(i).Y, CadObj.TraceOri(i).X, CadObj.TraceOri(i).Y)
                    CadObj.GetTracePS(False)
                    ReDim Preserve CadObj.TraceSrc(CadObj.TraceSrc.Length - 2)
                    ReDim Preserve CadObj.TraceOri(CadObj.TraceOri.Length - 2)
                    ReDim Preserve CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                End If
                CadObj.EnterTextValue(TextValue.Text, "")
            ElseIf (e.KeyChar < "0" OrElse e.KeyChar > "9") AndAlso e.KeyChar <> Chr(Keys.Back) Then
                e.KeyChar = Chr(0)
            End If
        ElseIf CurType = TipType.CurPosTip Then
            If e.KeyChar = Chr(Keys.Enter) Then
                ' The box text is stored in the active field first, so both coordinates are
                ' current before the point is written.
                If InputBox = 1 Then
                    Value1 = TextValue.Text
                Else
                    Value2 = TextValue.Text
                End If
                Dim i As Integer = CadObj.TraceReal.Length - 1
                ' CInt rounds halves to even, so "-3.5" becomes -4 and "2.5" becomes 2.
                CadObj.TraceReal(i).X = CInt(Value1)
                CadObj.TraceReal(i).Y = CInt(Value2)
                CadObj.TraceOri(i) = CadObj.RealToFile(CadObj.TraceReal(i))
                CadObj.TraceSrc(i) = CadObj.RealToSrcInt(CadObj.TraceReal(i))
                CadObj.EnterTextValue(Value1, Value1)
            ElseIf e.KeyChar = "-" Then
                ' A minus is kept only as the first character, and only once.
                If TextValue.SelectionStart > 0 OrElse TextValue.Text.IndexOf("-") >= 0 Then
                    e.KeyChar = Chr(0)
                End If
            ElseIf e.KeyChar = "." Then
                ' A decimal point is kept once, and never first or straight after a lone minus.
                ' For example, "-" then "." is cancelled, while "-3" then "." is kept.
                If TextValue.Text.IndexOf(".") >= 0 Then
                    e.KeyChar = Chr(0)
                ElseIf TextValue.Text.Length = 0 Then
                    e.KeyChar = Chr(0)
                ElseIf "-" = TextValue.Text.Substring(0, 1) AndAlso TextValue.Text.Length = 1 Then
                    e.KeyChar = Chr(0)
                End If
            ElseIf (e.KeyChar < "0" OrElse e.KeyChar > "9") AndAlso e.KeyChar <> Chr(Keys.Back) Then
                e.KeyChar = Chr(0)
            End If
        ElseIf CurType = TipType.InputTip Then
            ' Free text: no key is filtered, and Enter passes the box text as it is.
            If e.KeyChar = Chr(Keys.Enter) Then
                CadObj.EnterTextValue(TextValue.Text, "")
            End If
        End If
    End Sub

End Class
