Imports System.Drawing
Imports System.Windows.Forms

Public Enum TipType
    NoneTip = 0
    LabelTip = 1
    InputTip = 2
    NextPosTip = 3
    CurPosTip = 4
    ' the names the component library (074) and the program (081) give; the engine knows only the values above
    PromptStr = 5
    Null = 6
    UserPick = 7
    ttstep = 8
    TT_COMMAND = 9
    TT_INFO = 10
    TipPoint = 11
    Tip1 = 12
    ptSelect = 13
    ptBasePoint = 14
    Input = 15
    [Select] = 16
    Tip2 = 17
    Order = 18
    eCommon = 19
    UserDefine = 20
    EnterTip = 21
    HelpTip = 22
    valueTip = 23
    Point = 24
    ttAskPoint = 25
    ttAskForDblPoint = 26
    KeyMessage = 27
    EventTip = 28
    关闭 = 29
    STEP_INFO = 30
    COMMADTIP = 31
    Click = 32
    Alert = 33
    Edit = 34
    普通 = 35
    参数输入 = 36
    ShowHelp = 37
    命令提示 = 38
    StatusText = 39
    SelectPoint = 40
    TypeLeftClick = 41
    提示 = 42
    距离 = 43
    TextTip = 44
    SelectTip = 45
    top3 = 46
    top4 = 47
    top2 = 48
    oneparam = 49
    Info = 50
    Normal = 51
    Message = 52
    TypeText = 53
    MouseTip = 54
    SetString = 55
    PointAngle = 56
    InputString = 57
    LineInput = 58
    Information = 59
    None = 60
    Assist = 61
    Triger = 62
    红标 = 63
    黄标 = 64
    TIP_INFO = 65
    ShowPoint = 66
    ShowLen = 67
    ttInput = 68
    ttTipNone = 69
    ttTip = 70
    ttNone = 71
    坐标输入 = 72
    InputPointType = 73
    显示跟随 = 74
    极点图元 = 75
    MoveTip = 76
    condition_input = 77
    selection = 78
    point_input = 79
    FloatinputInf = 80
    InstallInf = 81
    Analysis = 82
    tt_PartName = 83
    tt_Length = 84
    TOperation_B = 85
    TOperation_T = 86
    Str = 87
    EditTip = 88
    ActiveTip = 89
    NormalMessage = 90
    Length = 91
    Len = 92
    Sel = 93
    stInfo = 94
    AUXInfo = 95
    selObj = 96
    TIP_ID_TIP = 97
    TIP_ID_STATUS_BAR = 98
    TIP_ID_PROMPT_MSG = 99
    RightText = 100
    R_TopText = 101
    L_TopText = 102
    input_inf = 103
    Func = 104
    Y_N = 105
    Value = 106
    Ts_Input = 107
    Ts_Select = 108
    Enter = 109
    Pass = 110
    Ready = 111
    strKey = 112
    strPoint = 113
    strSelect = 114
    InputBox = 115
    Text = 116
    tiGetOneObject = 117
    tiNoTip = 118
    tipSpecial = 119
    tipNormal = 120
    BarTip = 121
    PltOnly = 122
    InputCmd = 123
    XYCorner = 124
    FirstPoint = 125
    Follow = 126
    CLASSNAME = 127
    [Step] = 128
    Session = 129
    App = 130
    TEXT_DRAWING_LABEL = 131
    TEXT_NULL = 132
    TEXT_DRAWING = 133
    INPUT_COORDPOINT = 134
    HintMsg = 135
    Polyline = 136
    TIP_NONE = 137
    eInputData = 138
    PromptingTip = 139
    Common = 140
    NormalTip = 141
    Mid = 142
    Right = 143
    eTextInput = 144
    Help = 145
    NO_KEY = 146
    Line_Arc = 147
    Clear = 148
    Custom = 149
    MsgTip = 150
    RelaCoord = 151
    CustomerRelaCoord = 152
    CommandTip = 153
    TypeMeng = 154
    TIP_INPUT = 155
    TIP_LIST = 156
    EditLayer = 157
    PICK = 158
    STARTPOINT = 159
    Prompt_TipInfo = 160
    EnterIntList_TipInfo = 161
    InputName_TipInfo = 162
    LeftInfo = 163
    LeftButtonInfo = 164
    Primary = 165
    Selec = 166
    NomalTip = 167
    EditText = 168
    Hide = 169
    去括号 = 170
    LeftControl = 171
    TipInput = 172
    TipInfo = 173
    TipMsg = 174
    NoType = 175
    MouseMove = 176
End Enum

Public Enum CursorType
    DefCursor = 0
    CrossCursor = 1
    RectCursor = 2
    RotateCursor = 3
    ' the names the component library (074) and the program (081) give; the engine knows only the values above
    NormalCursor = 4
    CTSelect = 5
    csCur_Normal = 6
    CT_SELECT = 7
    DrawCursor = 8
    selectobj = 9
    [Default] = 10
    [Select] = 11
    LinLn = 12
    CROSS = 13
    ARROW = 14
    Crossing = 15
    crArrow = 16
    crPick = 17
    Pick = 18
    Normal = 19
    SelectCursor = 20
    CT_CAD3D = 21
    单选 = 22
    SELECT1_CURSOR = 23
    PICKUP = 24
    Kit = 25
    Point = 26
    Hand = 27
    选择 = 28
    追踪 = 29
    CUR_NORMAL = 30
    SELECT_OBJECT = 31
    RectangleSelect = 32
    PlatformCursor = 33
    十字标线 = 34
    Pen = 35
    crLineDraw = 36
    PointerCursor = 37
    CUR_INPUT = 38
    XCursor = 39
    draw = 40
    CSPen = 41
    CSSingleSelect = 42
    ct_Normal = 43
    ct_Pen = 44
    CInsert = 45
    Selected = 46
    DEFAULT_CR = 47
    DefaultCursor = 48
    Copy = 49
    NameGet = 50
    Lay = 51
    Auto = 52
    sele = 53
    CURSOR_ID_SELECT = 54
    NotSet = 55
    Pointer = 56
    Local = 57
    LineTrace = 58
    Click = 59
    Rect = 60
    CURSOR_DRAFT_SMART = 61
    Edit = 62
    PickRect = 63
    Slect = 64
    Selection = 65
    CURSOR_PICK = 66
    CURSOR_NULL = 67
    LINEPLUS = 68
    eGenPt = 69
    eSelect = 70
    QPick = 71
    Choose = 72
    POINTSEL = 73
    FreeCursor = 74
    CatchLineCursor = 75
    SELLINE = 76
    CurArrow = 77
    CurstomPointer = 78
    TypeSelect = 79
    CursorSelect = 80
    POLYLINE = 81
    NormalSel = 82
    DrawLine = 83
    Digit = 84
    crNone = 85
    None = 86
    OneLine = 87
End Enum

Public Enum ToolInfo
    SelectedTool = 0
    PanTool = 1
    LineTool = 2
    PLineTool = 3
    PointTool = 4
    CustomTool = 5
    TextTool = 6
    RectTool = 7
    EllipseTool = 8
    ArcTool = 9
    ' the names the component library (074) and the program (081) give; the engine knows only the values above
    Arc = 10
    Null = 11
    TI_TRACE = 12
    TI_SELECT = 13
    ToolDelete = 14
    entrytool = 15
    toolDefault = 16
    toolMovePoint = 17
    [Select] = 18
    TPoint = 19
    None = 20
    RepaintCadView = 21
    SingleSelect = 22
    Input = 23
    DynSelect = 24
    tiROOMLINE = 25
    tiROOMRECT = 26
    tiDEFAULT = 27
    AddTR = 28
    Main = 29
    SelectPt = 30
    SelectObj = 31
    空命令 = 32
    SELECT_TOOL = 33
    PICKGRAPHY = 34
    ResetRecord = 35
    auto_select = 36
    拾取图元 = 37
    Arrow = 38
    Point = 39
    ContainSelect = 40
    LeftRight = 41
    Format_InfoConsult = 42
    Dibian = 43
    定制工具 = 44
    非工具 = 45
    TempSelect = 46
    TextBox1 = 47
    VECTOR = 48
    PointSelect = 49
    SelectFromAcad = 50
    GetZero = 51
    PointObj = 52
    SelectGraphic = 53
    SegSelect = 54
    FillRec = 55
    NoTool = 56
    Manual = 57
    [Nothing] = 58
    线程选择 = 59
    TOOL_PICK = 60
    PointToPoint = 61
    tiMotionCmd = 62
    自由权 = 63
    DrawLine = 64
    InputBox = 65
    JDSQCZJGD = 66
    SelectTool = 67
    selection = 68
    draw = 69
    EndPT = 70
    Single_select = 71
    ti_SelectFeature = 72
    ti_canle = 73
    TInputPolyLine = 74
    SelectV = 75
    TextV = 76
    PickUp = 77
    NormalSelect = 78
    StartComponent = 79
    Lay = 80
    select_point = 81
    stSelectObjByCurLayer = 82
    mtdl = 83
    TOOL_SELECT = 84
    TOOL_TRACE = 85
    Text = 86
    SelectOneFromMap = 87
    JX = 88
    JX_on = 89
    Tool_Null = 90
    LINE = 91
    PolyLineTrace = 92
    P3 = 93
    Pick = 94
    InputScreen = 95
    Click = 96
    Rectangle = 97
    ByLayerToolWithText = 98
    LinePanel = 99
    Toollimite = 100
    PltOnly = 101
    SELAreaObj = 102
    TraceLine = 103
    REGION_EDIT = 104
    SELPOINT = 105
    DrawLineParal = 106
    DrawLeng = 107
    SelectGraphyObj = 108
    NoAction = 109
    NULL_TOOL = 110
    BLOCK_TOOL = 111
    CP_TOOL_SELECT = 112
    PointChangePole = 113
    TOOL_NONE = 114
    eGetGraphyData = 115
    eGraphySelect = 116
    DrawPolyline = 117
    MouseMove = 118
    SetPoint = 119
    Wall = 120
    VertLine = 121
    SelSingle = 122
    LineTracking = 123
    [Default] = 124
    Choose = 125
    Temp = 126
    LayerOperator = 127
    ObjectTool = 128
    GETPOINT = 129
    InsertWallDeco = 130
    GridTool = 131
    DrawTool = 132
    CatchLineTool = 133
    CanBox = 134
    Gicolas_Line = 135
    TOOL_POINT = 136
    toolSelect = 137
    SELECT_SPACE = 138
    SELECT_OBJ = 139
    POLYLINE = 140
    idle = 141
    Enter = 142
    selectset = 143
    Info = 144
    Pointloc = 145
    DrawPoint = 146
    DrawLineAng = 147
    YXTool = 148
    SelectMode = 149
    Normal = 150
    WallColumn = 151
    Cell = 152
    选择 = SelectedTool '069 BaseComponet: the selection tool
End Enum

''' <summary>
''' Holds the hint box state. Init must run and TextValue must be assigned before any mouse or key
''' handler, since they all use CadObj, CoreObj and TextValue.
''' </summary>
Public Class TipsClass
#Region "内部类成员变量定义"
    Public CurType As TipType           '当前提示类型
    Private CurLabel As String       '当前标示名
    Private Value1 As String
    Private Value2 As String
    Private dValue2 As Double
    Private InputBox As Integer = 1         '当前光标位置 1-Text1， 2-Text2, 0 - 没有光标
    Public CurMousePT As Point           '当前整型鼠标位置
    Private TextBoxPT As Point         '文本框的位置
    Private CadObj As CadCore          'cad核心类对象
    Private CoreObj As MapFileCoreLib.MIGraphy       '核心类对象
    Public TextValue As TextBox
    Private chsText As String
#End Region
    Public Sub Init(ByRef objCad As CadCore, ByRef objCore As MapFileCoreLib.MIGraphy)
        CadObj = objCad
        CoreObj = objCore
    End Sub

    '/// <summary>
    '/// 设置提示信息
    '/// </summary>
    Public Sub SetTipInfo(ByVal UserTip As TipType, ByVal TipLabel As String, ByVal TipValue As String)
        CurType = UserTip
        CurLabel = TipLabel
        Value1 = TipValue
        ' Only CurPosTip has two fields, so it keeps the selected field across calls. Every other
        ' tip goes back to field 1.
        If CurType <> TipType.CurPosTip Then InputBox = 1
    End Sub

    '/// <summary>
    '/// 获取用户的输入值
    '/// </summary>
    '/// <param name="val1">第一个值</param>
    '/// <param name="val2">第二个值</param>
    Public Sub GetInputValue(ByRef val1 As String, ByRef val2 As String)
        ' While the box is shown, its text stands in for the field being edited and the other
        ' value comes from the stored copy. val2 is always empty outside CurPosTip.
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
        ' State goes to the core before the move so it can lay out the hint. GetTipValue then
        ' overwrites Value1, Value2, dValue2 and the box position from the core.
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
        ' The box is hidden while it moves. The text of the field being left is stored before the
        ' other field's text is loaded.
        TextValue.Visible = False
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
        CoreObj.SetTipInfo(5, CurLabel, Value1, Value2, InputBox, CurMousePT.X, CurMousePT.Y)
        CoreObj.MouseMove(5, CurMousePT.X, CurMousePT.Y)
        CoreObj.GetTipValue(Value1, Value2, dValue2, TextBoxPT.X, TextBoxPT.Y)
        ' The position is read only after GetTipValue has computed it for the new field.
        TextValue.Left = TextBoxPT.X
        TextValue.Top = TextBoxPT.Y
        TextValue.Visible = True
    End Sub

    '/// <summary>
    '/// 回车键
    '/// </summary>
    '/// <remarks></remarks>
    Private Sub EnterKeyPress()
        If CurType = TipType.NextPosTip Then
            ' Needs at least two trace points, since the new end point is built from the one
            ' before it.
            Dim i As Integer = CadObj.TraceReal.Length - 1
            ' The " 度" suffix is cut and the angle negated, so "30 度" gives -30. CInt and CType
            ' throw on empty or non-numeric text and round decimals, e.g. "12.7" to 13.
            CadObj.TraceReal(i) = MathClass.GetEndPoint(CadObj.TraceReal(i - 1), -CInt(Value2.Replace(" 度", "")), CType(Value1, Integer))
            CadObj.TraceOri(i) = CadObj.RealToFile(CadObj.TraceReal(i))
            CadObj.TraceSrc(i) = CadObj.RealToSrcInt(CadObj.TraceReal(i))
            ' A polyline point is handed to the core, then the last slot is dropped from all three
            ' arrays so their lengths stay equal, e.g. 5 to 4.
            If CadObj.CurTool = ToolInfo.PLineTool Then
                CoreObj.AddTracePt(CadObj.TraceSrc(i).X, CadObj.TraceSrc(i).Y, CadObj.TraceOri(i).X, CadObj.TraceOri(i).Y)
                CadObj.GetTracePS(False)
                ReDim Preserve CadObj.TraceSrc(CadObj.TraceSrc.Length - 2)
                ReDim Preserve CadObj.TraceOri(CadObj.TraceOri.Length - 2)
                ReDim Preserve CadObj.TraceReal(CadObj.TraceReal.Length - 2)
            End If
            CadObj.EnterTextValue(Value1, "")
        ElseIf CurType = TipType.CurPosTip Then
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
        Dim KeyCode As Integer = AscW(keyChar)
        ' Enter acts only for InputTip, NextPosTip and CurPosTip.
        If KeyCode = 13 AndAlso CurType > TipType.LabelTip Then ' enter 键
            EnterKeyPress()
            Return True
        End If
        ' Tab only switches the active field and does not show the box.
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
        ' With no field selected, no other key is accepted.
        If InputBox = 0 Then Return False
        Select Case KeyCode
            ' Codes 0, 37 and 39 skip the filter and reload the stored text instead of replacing
            ' it.
            Case 0, 37, 39 ' 37 左方向键, 39 右方向键
            Case Else
                ' Allowed are minus, ASCII digits and letters, and any code above 256.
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
            ' A digit or minus starts new text with that character, with the caret after it.
            TextValue.Text = CStr(keyChar)
            TextValue.SelectionStart = 1
        ElseIf (keyChar >= "A" AndAlso keyChar <= "Z") OrElse (keyChar >= "a" AndAlso keyChar <= "z") OrElse KeyCode > 256 Then
            ' Letters and codes above 256 are accepted only in InputTip.
            If CurType = TipType.InputTip Then
                ' chsText restarts when the box is empty. The box shows the first half once the
                ' length is even, so four such characters display two.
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
        ' Focus moves to the box so further keys reach Text_KeyPress.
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
        ' The box is hidden on Escape or Enter, but handling goes on, so Enter still commits
        ' below.
        If e.KeyChar = Chr(Keys.Escape) OrElse e.KeyChar = Chr(Keys.Enter) Then
            TextValue.Visible = False
            TextValue.Parent.Focus()
        End If
        If CurType = TipType.NextPosTip Then '距离轴交点
            If e.KeyChar = Chr(Keys.Enter) Then
                Dim i As Integer = CadObj.TraceReal.Length - 1
                ' Uses the numeric dValue2 from the core, not the shown angle text. Empty distance
                ' text throws.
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
                ' The typed text is saved into the active field before both fields are converted.
                If InputBox = 1 Then
                    Value1 = TextValue.Text
                Else
                    Value2 = TextValue.Text
                End If
                Dim i As Integer = CadObj.TraceReal.Length - 1
                ' CInt rounds the decimal text the filter allows, e.g. "-4.6" to -5.
                CadObj.TraceReal(i).X = CInt(Value1)
                CadObj.TraceReal(i).Y = CInt(Value2)
                CadObj.TraceOri(i) = CadObj.RealToFile(CadObj.TraceReal(i))
                CadObj.TraceSrc(i) = CadObj.RealToSrcInt(CadObj.TraceReal(i))
                CadObj.EnterTextValue(Value1, Value1)
            ElseIf e.KeyChar = "-" Then
                ' Minus is allowed only at the start and only once.
                If TextValue.SelectionStart > 0 OrElse TextValue.Text.IndexOf("-") >= 0 Then
                    e.KeyChar = Chr(0)
                End If
            ElseIf e.KeyChar = "." Then
                ' A point is allowed once, never first and never right after a lone minus.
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
            ' The text is passed on unfiltered.
            If e.KeyChar = Chr(Keys.Enter) Then
                CadObj.EnterTextValue(TextValue.Text, "")
            End If
        End If
    End Sub

End Class
