' Connects a map and drawing engine (CoreObj) to a Windows Forms panel and exposes it to a host
' form. Mouse and key events on the panel go first to the engine and then out to the host through
' the Component* events. The host also gets calls for layers, objects, selection, coordinate
' conversion, undo/redo and save, and most calls that change data run under lockObj. SetGraphyObj
' must run before the panel handlers fire, because it creates TipTool's text box, which every
' handler reads. Several members hold state that other calls read later: the trace arrays, the
' selection arrays, DataChanged and the drawing state (tool, cursor). A timer re-checks the
' hardware key every three minutes unless Lock has raised LockC.
Imports MapFileCoreLib
Public Class CadCore
    ''' <summary>
    ''' Every public call ends up on this engine object. Map_Closing sets it to Nothing, so
    ''' Map_Resize and Resize test it before use.
    ''' </summary>
    Private CoreObj As New MIGraphy
    ''' <summary>
    ''' Map_Resize and Resize rebuild g.g from the panel handle. Map_MouseMove passes g's MinX..MaxY
    ''' box to the engine as a clip whenever HaveEdit is set.
    ''' </summary>
    Public g As ExtGraphics = New ExtGraphics
    '图形控件
    Public PanelDraw As Panel
    ''' <summary>
    ''' The form that holds PanelDraw. Its FormClosing event gets the save prompt, and it is
    ''' disabled while tool 6 processes a click.
    ''' </summary>
    Private PanelForm As Form
    Public MainForm As Form
    '状态栏
    Public statusTip As ToolStripStatusLabel
    ''' <summary>
    ''' Both labels belong to the host. SetStatusTip writes statusTip without a null check, so the
    ''' host must assign it first.
    ''' </summary>
    Public statusNumTip As ToolStripStatusLabel
    '偏移位置
    Private offsetXText As ToolStripTextBox
    ''' <summary>
    ''' Optional offset boxes bound by SetOffset. Map_MouseDown reads them before each press and
    ''' then clears them.
    ''' </summary>
    Private offsetYText As ToolStripTextBox
    '回退、重做菜单
    Private redoMenu As ToolStripMenuItem
    ''' <summary>
    ''' The undo/redo menu items and buttons (SetRedoUndo). RefreshRedo enables them from the
    ''' engine's flags and skips any left as Nothing.
    ''' </summary>
    Private undoMenu As ToolStripMenuItem
    '回退、重做按钮
    Private redoButton As ToolStripButton
    Private undoButton As ToolStripButton

    '全局变量定义
    '上一位置
    Dim LastLocation As PointDouble = New PointDouble
    '当前位置
    Dim CurPosition As PointDouble = New PointDouble
    '绘图区宽、高
    Dim GraphyWidth As Integer
    ''' <summary>
    ''' Panel client size in pixels, refreshed on each bind or resize and passed to CoreObj.Resize.
    ''' </summary>
    Dim GraphyHeight As Integer

    ''' <summary>
    ''' Layer numbers checked by IsCPTFno and IsOpenCPTFno after GetFNO reduces them. While it is
    ''' Nothing, both checks return False.
    ''' </summary>
    Public fnosColl As Collection = Nothing
    ''' <summary>
    ''' While True, GetSelectedObj leaves the selection alone, so a selection set through
    ''' SelectedObjIn3D is kept, and Repaint raises ComponentReShow3D.
    ''' </summary>
    Public in3DState As Boolean = False
    ''' <summary>
    ''' Parallel arrays: SelectFno(i) and SelectFid(i) describe the same selected object. Both are
    ''' Nothing when nothing is selected.
    ''' </summary>
    Public SelectFno() As Integer = Nothing
    Public SelectFid() As Integer = Nothing
    '追踪位置
    Public TraceSrc() As Point = Nothing
    ''' <summary>
    ''' Parallel arrays filled by GetTracePS, with one entry per trace point. TraceSrc holds screen
    ''' pixels, TraceOri holds file coordinates, and TraceReal holds the real coordinates converted
    ''' from TraceOri.
    ''' </summary>
    Public TraceOri() As Point = Nothing
    Public TraceReal() As PointDouble = Nothing
    '当前工具
    Public CurTool As ToolInfo
    '数据修改过
    Public DataChanged As Boolean = False
    '当前图幅
    Public CurPaper As Integer
    '屏幕提示框
    Private TipTool As New TipsClass

    ''' <summary>
    ''' The cursor SetFormCursor restores after a pan or tool change. SetTool sets it to the default
    ''' cursor for the select tool and the cross cursor for all others.
    ''' </summary>
    Private thisCursor As CursorType = CursorType.DefCursor

    ''' <summary>
    ''' The first trace point, saved when tool 0 reports MouseFunc -4. Map_MouseClick appends it as
    ''' the closing point once MouseFunc turns -1.
    ''' </summary>
    Dim firstSrcPos As Point
    Dim firstOriPos As Point
    Dim firstRealPos As PointDouble
    ''' <summary>
    ''' Set when an arrow key goes to the engine. Validating then cancels exactly one validation so
    ''' the panel keeps focus.
    ''' </summary>
    Dim arrowKeyPress As Boolean = False
    '三维控件
    Public proc3D As Info3D = New Info3D

    Public Event ComponentTextEnter(ByVal Value1 As String, ByVal Value2 As String)
    ''' <summary>
    ''' Each mouse event passes ret ByRef, but the handlers in this class never read back what the
    ''' host sets there.
    ''' </summary>
    Public Event ComponentDClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
    Public Event ComponentLeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
    Public Event ComponentRightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
    Public Event ComponentMouseMove(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
    Public Event ComponentMouseUp(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
    Public Event ComponentMouseDown(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
    Public Event ComponentKeyPress(ByVal key As Integer)
    ''' <summary>
    ''' Raised after a Ctrl+press when the engine reports an object under the pointer (fno other
    ''' than -1).
    ''' </summary>
    Public Event CancelSelected(ByVal fno As Integer, ByVal fid As Integer)

    ''' <summary>
    ''' Raised after object changes. An edit raises Delete and then Change for the same object, so a
    ''' listener drops and rebuilds it.
    ''' </summary>
    Public Event ComponentGJChange(ByVal Cno As Integer, ByVal Fid As Integer)
    Public Event ComponentGJDelete(ByVal Cno As Integer, ByVal Fid As Integer)
    Public Event ComponentReShow3D()
    '定时监测加密锁
    Private dog As Timers.Timer
    ''' <summary>
    ''' Stored by SetSysPath, which also passes the same path to the engine.
    ''' </summary>
    Private defSysPath As String
    '锁定锁
    Dim lockObj As New Object
    '起点编号
    Private CPTNumCol As Collection = New Collection
    ''' <summary>
    ''' Public lock object offered to the host. The members here lock lockObj instead.
    ''' </summary>
    Public threadLock As New Object
    ''' <summary>
    ''' Nesting counter changed by Lock and UnLock. DogTime skips its check while the counter is
    ''' above zero, so every Lock needs a matching UnLock.
    ''' </summary>
    Private LockC As Integer = 0

    ''' <summary>
    ''' Calls may nest. Two Locks need two UnLocks before the periodic key check runs again.
    ''' </summary>
    Public Sub Lock()
        LockC = LockC + 1
    End Sub

    Public Sub UnLock()
        LockC = LockC - 1
    End Sub

    ''' <summary>
    ''' The engine stores these capture flags as integers: 1 means on and 2 means off. The getter
    ''' returns True only for 1, so any other stored value reads as False. The same pattern holds
    ''' for the other capture properties that follow.
    ''' </summary>
    Public Property FocusCaptured() As Boolean
        Get
            If CoreObj.FocusCaptured = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                CoreObj.FocusCaptured = 1
            Else
                CoreObj.FocusCaptured = 2
            End If
        End Set
    End Property

    Public Property AxisCaptured() As Boolean
        Get
            If CoreObj.AxisCaptured = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                CoreObj.AxisCaptured = 1
            Else
                CoreObj.AxisCaptured = 2
            End If
        End Set
    End Property

    Public Property LineCaptured() As Boolean
        Get
            If CoreObj.LineCaptured = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                CoreObj.LineCaptured = 1
            Else
                CoreObj.LineCaptured = 2
            End If
        End Set
    End Property

    Public Property CrossCaptured() As Boolean
        Get
            If CoreObj.CrossCaptured = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                CoreObj.CrossCaptured = 1
            Else
                CoreObj.CrossCaptured = 2
            End If
        End Set
    End Property

    Public Property UprightCaptured() As Boolean
        Get
            If CoreObj.uprightCaptured = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                CoreObj.uprightCaptured = 1
            Else
                CoreObj.uprightCaptured = 2
            End If
        End Set
    End Property

    Public Property MediaPtCaptured() As Boolean
        Get
            If CoreObj.mediaPtCaptured = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                CoreObj.mediaPtCaptured = 1
            Else
                CoreObj.mediaPtCaptured = 2
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the capture flags, this flag writes 0, not 2, for False. The getter still treats only
    ''' 1 as True.
    ''' </summary>
    Public Property MoveEnable() As Boolean
        Get
            If CoreObj.MoveEnable = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                CoreObj.MoveEnable = 1
            Else
                CoreObj.MoveEnable = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' The engine's current mouse mode code. Map_MouseClick acts on -4 and -1 for tool 0, and
    ''' Map_MouseUp resets the cursor on -2.
    ''' </summary>
    Public ReadOnly Property MouseFunc() As Integer
        Get
            Return CoreObj.MouseFunc
        End Get
    End Property

    ''' <summary>
    ''' Both boxes must be passed. Map_MouseDown tests only offsetXText before it reads offsetYText.
    ''' </summary>
    Public Sub SetOffset(ByRef TextX As ToolStripTextBox, ByRef TextY As ToolStripTextBox)
        offsetXText = TextX
        offsetYText = TextY
        AddHandler offsetXText.KeyPress, AddressOf TextKeyPress
        AddHandler offsetYText.KeyPress, AddressOf TextKeyPress
    End Sub

    ''' <summary>
    ''' Lets the offset boxes accept only a signed decimal. A minus is allowed only at the caret
    ''' start and only once. A point is refused when the text already has one, is empty, or is only
    ''' "-". For example, "-" followed by "." is blocked, but "-3." is accepted. Digits and
    ''' Backspace pass, and any other key becomes vbNullChar, which drops it.
    ''' </summary>
    Private Sub TextKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tex As ToolStripTextBox = CType(sender, ToolStripTextBox)
        If e.KeyChar = "-" Then
            If tex.SelectionStart > 0 OrElse tex.Text.IndexOf("-") >= 0 Then
                e.KeyChar = vbNullChar
            End If
        ElseIf e.KeyChar = "." Then
            If tex.Text.IndexOf(".") >= 0 Then
                e.KeyChar = vbNullChar
            ElseIf tex.Text.Length = 0 Then
                e.KeyChar = vbNullChar
            ElseIf tex.Text.Substring(0, 1) = "-" AndAlso tex.Text.Length = 1 Then
                e.KeyChar = vbNullChar
            End If
        ElseIf e.KeyChar < "0" OrElse e.KeyChar > "9" Then
            If e.KeyChar <> ControlChars.Back Then
                e.KeyChar = vbNullChar
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the engine tool and rebuilds its list of valid layers. Passing -1 first empties the
    ''' list, then each number in ValidFno is added, so Nothing leaves the list empty. The selection
    ''' is cleared with a repaint unless clearSelected is False. The panel takes focus so the next
    ''' keys reach Map_KeyPress.
    ''' </summary>
    Public Sub SetTool(ByVal tool As ToolInfo, Optional ByVal ValidFno() As Integer = Nothing, Optional ByVal clearSelected As Boolean = True)
        CurTool = tool
        ' Must come before the loop. Without it, layers from an earlier tool would stay valid.
        CoreObj.AddValidLayer(-1)
        If Not ValidFno Is Nothing Then
            For idx As Integer = 0 To ValidFno.Length - 1
                CoreObj.AddValidLayer(ValidFno(idx))
            Next
        End If

        CoreObj.Tool = tool
        If clearSelected = True Then
            CoreObj.ClearSelected(1)
        End If

        If tool = ToolInfo.SelectedTool Then
            thisCursor = CursorType.DefCursor
        Else
            thisCursor = CursorType.CrossCursor
        End If
        SetFormCursor()
        PanelDraw.Focus()
    End Sub

    ''' <summary>
    ''' Sets the on-screen hint through TipTool. The focus steps below run only when a drawing form
    ''' is bound.
    ''' </summary>
    Public Sub SetTipInfo(ByVal UserTip As TipType, Optional ByVal TipLabel As String = "", Optional ByVal TipValue As String = "")
        TipTool.SetTipInfo(UserTip, TipLabel, TipValue)
        If Not PanelForm Is Nothing Then
            PanelForm.Focus()
            ' the form hands its focus to the drawing, so the keys typed for the tip reach Map_KeyPress
            PanelDraw.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Binds the engine to the drawing form and its panel: size, graphics, the hint's input box, the closing
    ''' prompt and the periodic key check, then the panel's mouse and key handlers. ValidFno is handed to the
    ''' engine's valid layers (-1 empties them). Returns False, after a message, when the binding fails.
    ''' </summary>
    Public Function SetGraphyObj(ByRef drawForm As Form, ByRef drawPanel As Panel, Optional ByVal ValidFno As Integer = -1) As Boolean
        Try
            PanelForm = drawForm
            PanelDraw = drawPanel
            GraphyWidth = PanelDraw.ClientSize.Width
            GraphyHeight = PanelDraw.ClientSize.Height
            g.g = Graphics.FromHwnd(PanelDraw.Handle)
            CoreObj.FormHandle = PanelDraw.Handle
            CoreObj.Resize(GraphyWidth, GraphyHeight)
            CoreObj.AddValidLayer(ValidFno)
            ' TextValue is Nothing only on the first call. Later calls skip this block, so
            ' handlers and the closing prompt are never attached twice.
            If TipTool.TextValue Is Nothing Then
                TipTool.Init(Me, CoreObj)
                TipTool.TextValue = New TextBox
                TipTool.TextValue.Visible = False
                AddHandler TipTool.TextValue.KeyPress, AddressOf TipTool.Text_KeyPress
                AddHandler TipTool.TextValue.PreviewKeyDown, AddressOf Text_PreviewKeyDown
                AddHandler TipTool.TextValue.LostFocus, AddressOf Text_LostFocus
                AddHandler PanelForm.FormClosing, AddressOf Map_Closing
            End If
            ' Runs on every call, so a rebound panel gets the hint's text box too.
            PanelDraw.Controls.Add(TipTool.TextValue)
            '定时监测加密锁
            If dog Is Nothing Then
                ' The Elapsed event runs DogTime every 180000 ms, which is three minutes. The
                ' timer is created once per instance.
                dog = New Timers.Timer()
                dog.Interval = 180000
                AddHandler dog.Elapsed, AddressOf DogTime
                dog.Enabled = True
            End If
            ' Attaching the panel handlers last means no event reaches them before the graphics
            ' and the hint box exist.
            BindPanel()
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Attaches the panel's mouse, paint, size and key handlers, marks the panel active in the
    ''' engine (status 1) and paints once. ReBindPanel and ClosePanel detach the same set of
    ''' handlers, so calling this twice without ClosePanel would attach every handler twice.
    ''' </summary>
    Public Sub BindPanel()
        AddHandler PanelDraw.MouseEnter, AddressOf Map_MouseEnter
        AddHandler PanelDraw.MouseClick, AddressOf Map_MouseClick
        AddHandler PanelDraw.MouseDoubleClick, AddressOf Map_MouseDClick
        AddHandler PanelDraw.MouseDown, AddressOf Map_MouseDown
        AddHandler PanelDraw.MouseMove, AddressOf Map_MouseMove
        AddHandler PanelDraw.MouseUp, AddressOf Map_MouseUp
        AddHandler PanelDraw.MouseWheel, AddressOf Map_MouseWheel
        AddHandler PanelDraw.Paint, AddressOf Map_Paint
        AddHandler PanelDraw.Resize, AddressOf Map_Resize
        AddHandler PanelDraw.PreviewKeyDown, AddressOf Map_PreviewKeyDown
        AddHandler PanelDraw.KeyPress, AddressOf Map_KeyPress
        AddHandler PanelDraw.Validating, AddressOf Validating
        CoreObj.SetPanelStatus(1)
        Repaint()
    End Sub

    ''' <summary>
    ''' Moves the engine to another panel. The handlers are removed from the old panel, the engine
    ''' gets the new handle and size, the same handlers are attached to the new panel, and the view
    ''' is repainted.
    ''' </summary>
    Public Sub ReBindPanel(ByRef panelObj As Panel)
        RemoveHandler PanelDraw.MouseEnter, AddressOf Map_MouseEnter
        RemoveHandler PanelDraw.MouseClick, AddressOf Map_MouseClick
        RemoveHandler PanelDraw.MouseDoubleClick, AddressOf Map_MouseDClick
        RemoveHandler PanelDraw.MouseDown, AddressOf Map_MouseDown
        RemoveHandler PanelDraw.MouseMove, AddressOf Map_MouseMove
        RemoveHandler PanelDraw.MouseUp, AddressOf Map_MouseUp
        RemoveHandler PanelDraw.MouseWheel, AddressOf Map_MouseWheel
        RemoveHandler PanelDraw.Paint, AddressOf Map_Paint
        RemoveHandler PanelDraw.Resize, AddressOf Map_Resize
        RemoveHandler PanelDraw.PreviewKeyDown, AddressOf Map_PreviewKeyDown
        RemoveHandler PanelDraw.KeyPress, AddressOf Map_KeyPress
        RemoveHandler PanelDraw.Validating, AddressOf Validating
        PanelDraw = panelObj
        CoreObj.FormHandle = PanelDraw.Handle
        GraphyWidth = PanelDraw.Width
        GraphyHeight = PanelDraw.Height
        CoreObj.Resize(GraphyWidth, GraphyHeight)
        AddHandler PanelDraw.MouseEnter, AddressOf Map_MouseEnter
        AddHandler PanelDraw.MouseClick, AddressOf Map_MouseClick
        AddHandler PanelDraw.MouseDoubleClick, AddressOf Map_MouseDClick
        AddHandler PanelDraw.MouseDown, AddressOf Map_MouseDown
        AddHandler PanelDraw.MouseMove, AddressOf Map_MouseMove
        AddHandler PanelDraw.MouseUp, AddressOf Map_MouseUp
        AddHandler PanelDraw.MouseWheel, AddressOf Map_MouseWheel
        AddHandler PanelDraw.Paint, AddressOf Map_Paint
        AddHandler PanelDraw.Resize, AddressOf Map_Resize
        AddHandler PanelDraw.PreviewKeyDown, AddressOf Map_PreviewKeyDown
        AddHandler PanelDraw.KeyPress, AddressOf Map_KeyPress
        AddHandler PanelDraw.Validating, AddressOf Validating
        CoreObj.SetPanelStatus(1)
        Repaint()
    End Sub

    ''' <summary>
    ''' Detaches the handlers and marks the panel inactive (status 0). BindPanel or ReBindPanel must
    ''' follow before the panel responds again.
    ''' </summary>
    Public Sub ClosePanel()
        RemoveHandler PanelDraw.MouseEnter, AddressOf Map_MouseEnter
        RemoveHandler PanelDraw.MouseClick, AddressOf Map_MouseClick
        RemoveHandler PanelDraw.MouseDoubleClick, AddressOf Map_MouseDClick
        RemoveHandler PanelDraw.MouseDown, AddressOf Map_MouseDown
        RemoveHandler PanelDraw.MouseMove, AddressOf Map_MouseMove
        RemoveHandler PanelDraw.MouseUp, AddressOf Map_MouseUp
        RemoveHandler PanelDraw.MouseWheel, AddressOf Map_MouseWheel
        RemoveHandler PanelDraw.Paint, AddressOf Map_Paint
        RemoveHandler PanelDraw.Resize, AddressOf Map_Resize
        RemoveHandler PanelDraw.PreviewKeyDown, AddressOf Map_PreviewKeyDown
        RemoveHandler PanelDraw.KeyPress, AddressOf Map_KeyPress
        RemoveHandler PanelDraw.Validating, AddressOf Validating
        CoreObj.SetPanelStatus(0)
    End Sub

    ''' <summary>
    ''' Any exception from the engine becomes False with no message, unlike AddLayer.
    ''' </summary>
    Public Function OpenMapSpace(ByVal FileName As String) As Boolean
        Try
            CoreObj.OpenMapSpace(FileName, Nothing)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A missing file returns False without touching the engine. Engine errors show a message and
    ''' return False. AfterFno -1 is passed to the engine as given.
    ''' </summary>
    Public Function AddLayer(ByVal FileName As String, ByVal AliasName As String, ByVal FNO As Integer, Optional ByVal AfterFno As Integer = -1) As Boolean
        SyncLock lockObj
            Try
                If IO.File.Exists(FileName) = True Then
                    CoreObj.AddLayer(FileName, AliasName, FNO, AfterFno)
                Else
                    Return False
                End If
                Return True
            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Packs the colour into one integer as R*65536+G*256+B. For example, R=255, G=128, B=0 gives
    ''' 16711680+32768+0 = 16744448. The 1 after FNO selects a pen resource, which AddLayerBrush
    ''' sets to 2.
    ''' </summary>
    Public Sub AddLayerColor(ByVal FNO As Integer, ByVal ColorID As Integer, ByVal R As Byte, ByVal G As Byte, ByVal B As Byte, Optional ByVal Width As Integer = 1)
        SyncLock lockObj
            CoreObj.AddResourceBlock(FNO, 1, Width, 1, 1, R * 65536 + G * 256 + B, 0)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Brush resource (kind 2). The foreground and background colours are each packed the same way
    ''' as in AddLayerColor, and Pattern goes in the slot where the pen uses 1.
    ''' </summary>
    Public Sub AddLayerBrush(ByVal FNO As Integer, ByVal BrushID As Integer, ByVal Pattern As Byte, ByVal ForeR As Byte, ByVal ForeG As Byte, ByVal ForeB As Byte, ByVal BackR As Byte, ByVal BackG As Byte, ByVal BackB As Byte)
        SyncLock lockObj
            CoreObj.AddResourceBlock(FNO, 2, 1, Pattern, 1, ForeR * 65536 + ForeG * 256 + ForeB, BackR * 65536 + BackG * 256 + BackB)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Deletes every file of one layer on disk. The name is upper-cased so the ".MAP" test matches
    ''' any letter case. A name containing ".MAP" has its .map, .dat, .id, .idx and .tab files
    ''' deleted. Any other name has ".DAM" stripped, then its .dam, .dad, .dai and .dax files
    ''' deleted. A file that does not exist is skipped. An error shows a message and returns False.
    ''' </summary>
    Private Function DelMapFile(ByVal FileName As String) As Boolean
        FileName = FileName.ToUpper()
        SyncLock lockObj
            Try
                If FileName.Contains(".MAP") Then
                    FileName = FileName.Replace(".MAP", "")
                    If IO.File.Exists(FileName + ".map") Then
                        IO.File.Delete(FileName + ".map")
                    End If
                    If IO.File.Exists(FileName + ".dat") Then
                        IO.File.Delete(FileName + ".dat")
                    End If
                    If IO.File.Exists(FileName + ".id") Then
                        IO.File.Delete(FileName + ".id")
                    End If
                    If IO.File.Exists(FileName + ".idx") Then
                        IO.File.Delete(FileName + ".idx")
                    End If
                    If IO.File.Exists(FileName + ".tab") Then
                        IO.File.Delete(FileName + ".tab")
                    End If
                Else
                    FileName = FileName.Replace(".DAM", "")
                    If IO.File.Exists(FileName + ".dam") Then
                        IO.File.Delete(FileName + ".dam")
                    End If
                    If IO.File.Exists(FileName + ".dad") Then
                        IO.File.Delete(FileName + ".dad")
                    End If
                    If IO.File.Exists(FileName + ".dai") Then
                        IO.File.Delete(FileName + ".dai")
                    End If
                    If IO.File.Exists(FileName + ".dax") Then
                        IO.File.Delete(FileName + ".dax")
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            End Try
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' The engine returns the layer's file name in Fname, and DelMapFile uses that name to delete
    ''' the files. The result of DelMapFile is not checked, so this overload returns True whenever
    ''' the engine call itself succeeds.
    ''' </summary>
    Public Function DelLayer(ByVal AlaisName As String, Optional ByVal DelFile As Boolean = False) As Boolean
        SyncLock lockObj
            Try
                Dim Fname As String = ""
                CoreObj.DelLayer(AlaisName, Fname)
                If DelFile = True Then
                    DelMapFile(Fname)
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' The file deletion is left to the engine through the flag: 1 deletes the files and 0 keeps
    ''' them.
    ''' </summary>
    Public Function DelLayer(ByVal FNO As Integer, Optional ByVal DelFile As Boolean = False) As Boolean
        SyncLock lockObj
            Try
                If DelFile = True Then
                    CoreObj.DelLayerByFno(FNO, 1)
                Else
                    CoreObj.DelLayerByFno(FNO, 0)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            End Try
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' Calls the engine only when it reports UnDoEnabled = 1. Otherwise it does nothing and still
    ''' returns True. The menu and button state is refreshed by Undo_Click, not here.
    ''' </summary>
    Public Function UnDo() As Boolean
        SyncLock lockObj
            Try
                If CoreObj.UnDoEnabled = 1 Then
                    CoreObj.UnDo()
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End SyncLock
    End Function

    Private Function ReDo() As Boolean
        SyncLock lockObj
            Try
                If CoreObj.ReDoEnabled = 1 Then
                    CoreObj.ReDo()
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' Engine data is saved first, then DataChanged is cleared, then the 3D data is saved.
    ''' RefreshRedo runs after the lock is released, and only on success, because saving can change
    ''' what undo and redo may do.
    ''' </summary>
    Public Function Save() As Boolean
        SyncLock lockObj
            Try
                CoreObj.Save()
                DataChanged = False
                proc3D.Save()
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
        RefreshRedo()
        Return True
    End Function

    ''' <summary>
    ''' Discards pending changes in the engine and the 3D data and clears DataChanged. Unlike Save,
    ''' it does not refresh the undo and redo controls.
    ''' </summary>
    Public Function Cancel() As Boolean
        SyncLock lockObj
            Try
                CoreObj.Cancel()
                DataChanged = False
                proc3D.Cancel()
            Catch ex As Exception
                Return False
            End Try
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' Clicks are ignored while the hint's text box is open, so typing a value is not interrupted.
    ''' The same guard starts every mouse handler.
    ''' </summary>
    Private Sub Map_MouseDClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If TipTool.TextValue.Visible = True Then
            Exit Sub
        End If
        CoreObj.MouseDClick(e.X, e.Y)
        Dim ret As Boolean
        RaiseEvent ComponentDClick(e.X, e.Y, ret)
    End Sub

    ''' <summary>
    ''' Host-facing: raises ComponentTextEnter and always returns True.
    ''' </summary>
    Public Function EnterTextValue(ByVal Value1 As String, ByVal Value2 As String) As Boolean
        RaiseEvent ComponentTextEnter(Value1, Value2)
        Return True
    End Function

    ''' <summary>
    ''' Sends the click to the engine, then keeps the trace arrays in step with the tool. Tool 6
    ''' disables the drawing form during the engine call, and the Finally block re-enables it even
    ''' if the call throws. For tool 2, the trace point count is read before the click.
    ''' </summary>
    Private Sub Map_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If TipTool.TextValue.Visible = True Then
            Exit Sub
        End If

        If CoreObj.Tool = 6 Then
            If Not PanelForm Is Nothing Then
                PanelForm.Enabled = False
            End If
        End If

        Dim Traceflag As Integer
        If CoreObj.Tool = 2 Then
            ' Only the count is read, so the trace arrays are not rebuilt here.
            Traceflag = GetTracePS(True)
        End If
        Try
            CoreObj.MouseClick(e.Button, e.X, e.Y)
        Finally
            If Not PanelForm Is Nothing Then
                PanelForm.Enabled = True
            End If
        End Try

        Dim ret As Boolean
        '连续绘图处理
        If CoreObj.Tool = 0 AndAlso CoreObj.MouseFunc = -4 Then
            If Not TraceSrc Is Nothing Then
                firstSrcPos = TraceSrc(0)
                firstOriPos = TraceOri(0)
                firstRealPos = TraceReal(0)
                Exit Sub
            End If
        Else
            If CoreObj.Tool = 0 AndAlso CoreObj.MouseFunc = -1 Then
                ' With tool 0 and MouseFunc -1 the figure is closed. The trace arrays keep index 0
                ' and get the stored first point at index 1, so they hold two points.
                ReDim Preserve TraceSrc(1)
                ReDim Preserve TraceOri(1)
                ReDim Preserve TraceReal(1)
                TraceSrc(1) = firstSrcPos
                TraceOri(1) = firstOriPos
                TraceReal(1) = firstRealPos
            Else
                GetTracePS()
                ' AndAlso binds tighter than OrElse, so this reads as (tool 2 with one point
                ' before the click) or tool 3. In those cases the newest point is dropped. For
                ' example, a fresh trace of 3 points is cut to 2.
                If CoreObj.Tool = 2 AndAlso Traceflag = 1 OrElse CoreObj.Tool = 3 Then
                    ReDim Preserve TraceSrc(TraceSrc.Length - 2)
                    ReDim Preserve TraceOri(TraceOri.Length - 2)
                    ReDim Preserve TraceReal(TraceReal.Length - 2)
                End If
            End If

            If e.Button = MouseButtons.Left Then
                RaiseEvent ComponentLeftClick(e.X, e.Y, ret)
            ElseIf e.Button = MouseButtons.Right Then
                RaiseEvent ComponentRightClick(e.X, e.Y, ret)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A press on a panel without focus only gives it focus and is otherwise ignored. Ctrl counts
    ''' only when it is the sole modifier, because ModifierKeys must equal Keys.Control, so
    ''' Ctrl+Shift does not count.
    ''' </summary>
    Private Sub Map_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If TipTool.TextValue.Visible = True Then
            Exit Sub
        End If

        If PanelDraw.Focused = False Then
            PanelDraw.Focus()
            Exit Sub
        End If

        Dim ctrlDown As Boolean = False
        If Control.ModifierKeys = Keys.Control Then
            ctrlDown = True
        End If

        If e.Button = Windows.Forms.MouseButtons.Middle Then
            PanelDraw.Cursor = Cursors.Hand
        End If
        If ctrlDown = True Then
            CoreObj.ctrlKey = 1
        Else
            CoreObj.ctrlKey = 0
        End If
        '偏移位置
        If Not offsetXText Is Nothing Then
            ' A box that does not parse leaves the engine's earlier offset in place.
            Dim offVal As Double
            If Double.TryParse(offsetXText.Text, offVal) Then
                CoreObj.offsetX = offVal
            End If
            If Double.TryParse(offsetYText.Text, offVal) Then
                CoreObj.offsetY = offVal
            End If
        End If

        CoreObj.MouseDown(e.Button, e.X, e.Y)

        ' Both boxes are cleared after the press, so a typed offset applies to one press only.
        If Not offsetXText Is Nothing Then
            offsetXText.Text = ""
            offsetYText.Text = ""
        End If

        If ctrlDown = True Then
            Dim fid, fno As Integer
            ' The engine reports the object under a Ctrl+press. An fno of -1 means there is none.
            CoreObj.GetCtrlFid(fno, fid)
            If fno <> -1 Then
                RaiseEvent CancelSelected(fno, fid)
            End If
        End If

        Dim ret As Boolean = False
        RaiseEvent ComponentMouseDown(e.X, e.Y, ret)
    End Sub

    ''' <summary>
    ''' Mouse moves count only in app mode 2. The pending edit box is added as a clip, the hint
    ''' follows the pointer, and the trace arrays are rebuilt before the host sees the move.
    ''' </summary>
    Private Sub Map_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If CoreObj.AppMode <> 2 Then
            Exit Sub
        End If

        If TipTool.TextValue.Visible = True Then Exit Sub
        If g.HaveEdit = True Then
            CoreObj.AddClip(g.MinX, g.MinY, g.MaxX, g.MaxY)
        End If
        TipTool.MouseMoving(e.Location)
        GetTracePS()
        Dim ret As Boolean = False
        g.ResetClip()
        RaiseEvent ComponentMouseMove(e.X, e.Y, ret)
    End Sub

    Private Sub Map_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If CoreObj.AppMode <> 2 Then
            Exit Sub
        End If

        If TipTool.TextValue.Visible = True Then Exit Sub
        ' Mode -2 is the middle-button pan, which set the hand cursor in Map_MouseDown. The tool
        ' cursor is restored before the engine ends the drag.
        If CoreObj.MouseFunc = -2 Then SetFormCursor()
        CoreObj.MouseUp(e.Button, e.X, e.Y)

        Dim ret As Boolean = False
        RaiseEvent ComponentMouseUp(e.X, e.Y, ret)
    End Sub

    ''' <summary>
    ''' Wheel moves are reported to the host as ComponentMouseMove, because no wheel event exists.
    ''' </summary>
    Private Sub Map_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If TipTool.TextValue.Visible = True Then Exit Sub
        CoreObj.MouseWheel(e.X, e.Y, e.Delta)
        Dim ret As Boolean = False
        RaiseEvent ComponentMouseMove(e.X, e.Y, ret)
    End Sub

    ''' <summary>
    ''' Zooms about the panel centre by sending a fixed wheel step: -12 zooms in and +12 zooms out.
    ''' For an 800x600 panel the centre is (400, 300).
    ''' </summary>
    Public Sub Zoom(ByVal ZoomIn As Boolean)
        If ZoomIn = True Then
            CoreObj.MouseWheel(CInt(PanelDraw.Width / 2), CInt(PanelDraw.Height / 2), -12)
        Else
            CoreObj.MouseWheel(CInt(PanelDraw.Width / 2), CInt(PanelDraw.Height / 2), 12)
        End If
    End Sub

    Public Sub ViewAll(ByRef fnos() As Integer)
        CoreObj.ViewAll(fnos)
    End Sub

    ''' <summary>
    ''' While a hint is active, TipTool sees the key first unless it is Enter with the text box
    ''' hidden. If TipTool returns True, it consumed the key and the engine never gets it. Otherwise
    ''' the engine and the host both get the key's code.
    ''' </summary>
    Private Sub Map_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If TipTool.CurType <> TipType.NoneTip Then
            If e.KeyChar <> Chr(13) OrElse (Not TipTool.TextValue Is Nothing AndAlso TipTool.TextValue.Visible = True) Then
                If TipTool.KeyPress(e.KeyChar) = True Then
                    Exit Sub
                End If
            End If
        End If
        CoreObj.KeyPress(AscW(e.KeyChar))
        RaiseEvent ComponentKeyPress(AscW(e.KeyChar))
    End Sub

    Private Sub Map_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    ''' <summary>
    ''' With a hint active, only Left and Right go to TipTool, as characters built from their key
    ''' codes. With no hint, keys Left through Down (codes 37 to 40) go to the engine as key values.
    ''' </summary>
    Private Sub Map_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        If TipTool.CurType <> TipType.NoneTip Then
            If e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right Then
                TipTool.KeyPress(ChrW(e.KeyCode))
            End If
        Else
            If e.KeyValue >= Keys.Left AndAlso e.KeyValue <= Keys.Down Then
                CoreObj.KeyPress(e.KeyValue)
                arrowKeyPress = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' An arrow key may move focus away from the panel. Cancelling this one validation keeps focus,
    ''' and the flag is reset so later validations pass.
    ''' </summary>
    Private Sub Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If arrowKeyPress Then
            e.Cancel = True
            arrowKeyPress = False
        End If
    End Sub

    ''' <summary>
    ''' Redraws only in app mode 2. Mode 2 of MapPaint is the same call RefreshShow makes.
    ''' </summary>
    Private Sub Map_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If CoreObj.AppMode = 2 Then
            CoreObj.MapPaint(2)
        End If
    End Sub

    ''' <summary>
    ''' When data has changed, the user is asked whether to save. Cancel keeps the form open, and so
    ''' does a failed save. No, or a successful save, drops the engine reference.
    ''' </summary>
    Private Sub Map_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If DataChanged = True Then
            Dim mr As MsgBoxResult = MsgBox("项目内容已修改，是否保存?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "程序退出提示")
            If mr = MsgBoxResult.Cancel Then
                e.Cancel = True
                Exit Sub
            ElseIf mr = MsgBoxResult.Yes Then
                If Save() = False Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If
        CoreObj = Nothing
    End Sub

    ''' <summary>
    ''' A zero client size, as when the form is minimized, is skipped. Graphics from the old handle
    ''' is disposed and created again at the new size before the engine is resized.
    ''' </summary>
    Private Sub Map_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        If PanelDraw.ClientSize.Width = 0 OrElse PanelDraw.ClientSize.Height = 0 Then
            Exit Sub
        End If

        GraphyWidth = PanelDraw.ClientSize.Width
        GraphyHeight = PanelDraw.ClientSize.Height
        If Not g Is Nothing Then
            g.g.Dispose()
            g.g = Nothing
            g.g = Graphics.FromHwnd(PanelDraw.Handle)
        End If
        If Not CoreObj Is Nothing Then
            CoreObj.FormHandle = PanelDraw.Handle
            CoreObj.Resize(GraphyWidth, GraphyHeight)
        End If
    End Sub

    ''' <summary>
    ''' Public copy of the resize steps, for a host that changes the panel size without a Resize
    ''' event.
    ''' </summary>
    Public Sub Resize()
        If PanelDraw.ClientSize.Width = 0 OrElse PanelDraw.ClientSize.Height = 0 Then
            Exit Sub
        End If

        GraphyWidth = PanelDraw.ClientSize.Width
        GraphyHeight = PanelDraw.ClientSize.Height
        If Not g Is Nothing Then
            g.g.Dispose()
            g.g = Nothing
            g.g = Graphics.FromHwnd(PanelDraw.Handle)
        End If
        If Not CoreObj Is Nothing Then
            CoreObj.FormHandle = PanelDraw.Handle
            CoreObj.Resize(GraphyWidth, GraphyHeight)
        End If
    End Sub

    ''' <summary>
    ''' Entering the panel brings the drawing form to the front when it lacks focus. Otherwise the
    ''' panel takes focus, unless the hint's text box is open, so the box keeps its keys.
    ''' </summary>
    Private Sub Map_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not PanelForm Is Nothing Then
            If PanelForm.ContainsFocus = False Then
                PanelForm.Focus()
            ElseIf TipTool.TextValue.Visible = False Then
                PanelDraw.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tab is passed to the hint only for the current-position hint.
    ''' </summary>
    Private Sub Text_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        If e.KeyCode = Keys.Tab Then
            If TipTool.CurType = TipType.CurPosTip Then
                TipTool.TabKeyPress()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the hint's text box hides it, which re-enables the mouse handlers that test its
    ''' visibility.
    ''' </summary>
    Private Sub Text_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        TipTool.TextValue.Visible = False
    End Sub

    ''' <summary>
    ''' Loaded cursors by resource name, so each cursor file is read once per instance.
    ''' </summary>
    Private cursorCache As New System.Collections.Generic.Dictionary(Of String, Cursor)

    ''' <summary>
    ''' Loads the cursor from a resource stored with this class's type, keyed by file name, and
    ''' caches it.
    ''' </summary>
    Private Function LoadCursor(ByVal name As String) As Cursor
        Dim cur As Cursor = Nothing
        If Not cursorCache.TryGetValue(name, cur) Then
            cur = New Cursor(Me.GetType(), name)
            cursorCache.Add(name, cur)
        End If
        Return cur
    End Function

    ''' <summary>
    ''' Tool 1 always shows the hand cursor. Other tools get the cursor stored by SetTool or
    ''' SetCursor.
    ''' </summary>
    Private Sub SetFormCursor()
        If CoreObj.Tool = 1 Then
            PanelDraw.Cursor = Cursors.Hand
        Else
            SetCursor(thisCursor)
        End If
    End Sub

    ''' <summary>
    ''' Stores the choice and applies it to the panel. A CursorType value not listed here is stored
    ''' but leaves the panel cursor unchanged.
    ''' </summary>
    Public Sub SetCursor(ByVal curCursor As CursorType)
        thisCursor = curCursor
        If curCursor = CursorType.DefCursor Then
            PanelDraw.Cursor = LoadCursor("DefCursor.cur")
        ElseIf curCursor = CursorType.CrossCursor Then
            PanelDraw.Cursor = LoadCursor("CrossCursor.cur")
        ElseIf curCursor = CursorType.RectCursor Then
            PanelDraw.Cursor = LoadCursor("RectCursor.cur")
        ElseIf curCursor = CursorType.RotateCursor Then
            PanelDraw.Cursor = LoadCursor("RotateCursor.cur")
        End If
    End Sub

    ''' <summary>
    ''' Copies an empty layer template under a new name, overwriting any existing files. If
    ''' CadEmpty.DAM exists, the four DA* files are copied. Otherwise the five MAP-family files are
    ''' copied. DataPath is joined directly to the name, so it needs a trailing separator.
    ''' </summary>
    Public Sub CreateLayerFile(ByVal DataPath As String, ByVal Name As String)
        SyncLock lockObj
            If IO.File.Exists(DataPath & "CadEmpty.DAM") = True Then
                IO.File.Copy(DataPath & "CadEmpty.DAD", DataPath & Name & ".DAD", True)
                IO.File.Copy(DataPath & "CadEmpty.DAI", DataPath & Name & ".DAI", True)
                IO.File.Copy(DataPath & "CadEmpty.DAX", DataPath & Name & ".DAX", True)
                IO.File.Copy(DataPath & "CadEmpty.DAM", DataPath & Name & ".DAM", True)
            Else
                IO.File.Copy(DataPath & "CadEmpty.DAT", DataPath & Name & ".DAT", True)
                IO.File.Copy(DataPath & "CadEmpty.ID", DataPath & Name & ".ID", True)
                IO.File.Copy(DataPath & "CadEmpty.IDX", DataPath & Name & ".IDX", True)
                IO.File.Copy(DataPath & "CadEmpty.MAP", DataPath & Name & ".MAP", True)
                IO.File.Copy(DataPath & "CadEmpty.TAB", DataPath & Name & ".TAB", True)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Reads a layer's settings. The final argument 1 asks the engine to fill the values in, then
    ''' each integer flag becomes True only when it is 1.
    ''' </summary>
    Public Sub GetLayerInfo(ByVal FNO As Integer, ByRef layer As GLayer)
        Dim selected As Integer
        Dim visible As Integer
        Dim writeable As Integer
        Dim captured As Integer
        Dim NeedData As Integer
        Dim UseLayStyle As Integer
        Dim ShowLabels As Integer
        Dim LabelOverlap As Integer
        CoreObj.OperateLayerParam(FNO, selected, visible, writeable, captured, _
                layer.MaxScale, layer.MinScale, NeedData, UseLayStyle, layer.GraphyPenColor, _
                layer.GraphyPenWidth, layer.BrushPattern, layer.BrushForeColor, _
                layer.BrushBackColor, layer.GraphyFont, layer.GraphySymbol, layer.GraphySize, _
                layer.GraphyFontColor, ShowLabels, LabelOverlap, layer.LabelColor, _
                layer.LabelField, layer.LabelFont, layer.LabelSize, layer.LabelMinView, 1)
        layer.Selected = IIf(selected = 1, True, False)
        layer.Visiable = IIf(visible = 1, True, False)
        layer.Writeable = IIf(writeable = 1, True, False)
        layer.Captured = IIf(captured = 1, True, False)
        layer.DataNeeded = IIf(NeedData = 1, True, False)
        layer.UseLayerStyle = IIf(UseLayStyle = 1, True, False)
        layer.NeedLabel = IIf(ShowLabels = 1, True, False)
        layer.LabelOverlap = IIf(LabelOverlap = 1, True, False)
    End Sub

    ''' <summary>
    ''' Writes a layer's settings with the same parameter list as GetLayerInfo, with the final
    ''' argument 2 selecting a write. Flags are encoded as 1 for True and 2 for False.
    ''' </summary>
    Public Sub SetLayerInfo(ByVal FNO As Integer, ByRef layer As GLayer)
        Dim selected As Integer = IIf(layer.Selected = True, 1, 2)
        Dim visible As Integer = IIf(layer.Visiable = True, 1, 2)
        Dim writeable As Integer = IIf(layer.Writeable = True, 1, 2)
        Dim captured As Integer = IIf(layer.Captured = True, 1, 2)
        Dim NeedData As Integer = IIf(layer.DataNeeded = True, 1, 2)
        Dim UseLayStyle As Integer = IIf(layer.UseLayerStyle = True, 1, 2)
        Dim ShowLabels As Integer = IIf(layer.NeedLabel = True, 1, 2)
        Dim LabelOverlap As Integer = IIf(layer.LabelOverlap = True, 1, 2)
        SyncLock lockObj
            CoreObj.OperateLayerParam(FNO, selected, visible, writeable, captured, _
                    layer.MaxScale, layer.MinScale, NeedData, UseLayStyle, layer.GraphyPenColor, _
                    layer.GraphyPenWidth, layer.BrushPattern, layer.BrushForeColor, _
                    layer.BrushBackColor, layer.GraphyFont, layer.GraphySymbol, layer.GraphySize, _
                    layer.GraphyFontColor, ShowLabels, LabelOverlap, layer.LabelColor, _
                    layer.LabelField, layer.LabelFont, layer.LabelSize, layer.LabelMinView, 2)
        End SyncLock
    End Sub

    ''' <summary>
    ''' The engine returns pairs laid out as fno, fid, fno, fid and so on. Six integers give
    ''' MaxIndex 2 and three selected objects. When the engine returns Nothing, both selection
    ''' arrays become Nothing.
    ''' </summary>
    Public Sub GetSelectedObj()
        If in3DState = True Then Exit Sub
        Dim I As Integer
        Dim Value As Object = Nothing
        CoreObj.GetSelectedObj(Value)
        Dim ValueArray() As Integer = CType(Value, Integer())
        If ValueArray Is Nothing Then
            SelectFno = Nothing
            SelectFid = Nothing
            Exit Sub
        End If
        Dim MaxIndex As Integer = CInt(ValueArray.Length / 2) - 1
        ReDim SelectFno(MaxIndex)
        ReDim SelectFid(MaxIndex)
        For I = 0 To MaxIndex
            SelectFno(I) = ValueArray(I * 2)
            SelectFid(I) = ValueArray(I * 2 + 1)
        Next
        ValueArray = Nothing
    End Sub

    ''' <summary>
    ''' A fid of 0 clears the selection. Any other fid makes a one-item selection.
    ''' </summary>
    Public Sub SelectedObjIn3D(ByVal Fno As Integer, ByVal Fid As Integer)
        If Fid = 0 Then
            SelectFno = Nothing
            SelectFid = Nothing
            Exit Sub
        End If
        ReDim SelectFno(0)
        ReDim SelectFid(0)
        SelectFno(0) = Fno
        SelectFid(0) = Fid
    End Sub

    ''' <summary>
    ''' Writes into the existing selection arrays index by index. They need at least Fids.Length
    ''' entries already.
    ''' </summary>
    Public Sub SelectedObjIn3D(ByVal Fno() As Integer, ByVal Fids() As Integer)
        For idx As Integer = 0 To Fids.Length - 1
            SelectFno(idx) = Fno(idx)
            SelectFid(idx) = Fids(idx)
        Next
    End Sub

    ''' <summary>
    ''' The last argument 0 is the only difference from SelectLayerGraphyF, which passes 1. The -1
    ''' defaults are passed to the engine unchanged.
    ''' </summary>
    Public Sub SelectLayerGraphy(ByVal x As Integer, ByVal y As Integer, Optional ByVal fno As Integer = -1, Optional ByVal pencode As Integer = -1, _
           Optional ByVal x2 As Integer = -1, Optional ByVal y2 As Integer = -1)
        CoreObj.SelectLayerGraphy(x, y, fno, pencode, x2, y2, 0)
    End Sub

    Public Sub SelectLayerGraphyF(ByVal x As Integer, ByVal y As Integer, Optional ByVal fno As Integer = -1, Optional ByVal pencode As Integer = -1, _
          Optional ByVal x2 As Integer = -1, Optional ByVal y2 As Integer = -1)
        CoreObj.SelectLayerGraphy(x, y, fno, pencode, x2, y2, 1)
    End Sub

    Public Sub GetCapturePT(ByVal x As Integer, ByVal y As Integer)
        CoreObj.GetCapturePT(x, y)
    End Sub

    ''' <summary>
    ''' The engine's array holds the screen pairs first and then the file pairs. With 2 points it is
    ''' sx0,sy0,sx1,sy1,fx0,fy0,fx1,fy1, so TraceOri(1).X is at index 2*2+1*2 = 6. OnlyNum returns
    ''' the count without rebuilding the arrays. A count of 0 leaves all three arrays empty.
    ''' </summary>
    Public Function GetTracePS(Optional ByVal OnlyNum As Boolean = False) As Integer
        Dim PointsNum As Integer
        Dim I As Integer
        Dim Value As Object = Nothing
        Dim ValueArray() As Integer = Nothing
        CoreObj.GetTracePS(PointsNum, Value)
        ValueArray = CType(Value, Integer())
        If OnlyNum = True Then
            Return PointsNum
        End If
        ReDim TraceSrc(PointsNum - 1)
        ReDim TraceOri(PointsNum - 1)
        ReDim TraceReal(PointsNum - 1)
        For I = 0 To PointsNum - 1
            TraceSrc(I).X = ValueArray(I * 2)
            TraceSrc(I).Y = ValueArray(I * 2 + 1)
            TraceOri(I).X = ValueArray(PointsNum * 2 + I * 2)
            TraceOri(I).Y = ValueArray(PointsNum * 2 + I * 2 + 1)
            CoreObj.FileToReal(TraceOri(I).X, TraceOri(I).Y, TraceReal(I).X, TraceReal(I).Y)
        Next
        Return PointsNum
    End Function

    Public Sub SelectAllObjs(ByVal fno As Integer)
        CoreObj.SelectAllObj(fno)
    End Sub

    ''' <summary>
    ''' Fills a block the caller already made. A new GraphyRec takes the record fields, and the
    ''' result is dropped.
    ''' </summary>
    Public Function GetObjValue(ByRef obj As GraphicsBlock, ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim rec As New GraphyRec
        Return obj.Read(CoreObj, fno, fid, rec)
    End Function

    Public Function GetObjValue(ByVal fno As Integer, ByVal fid As Integer) As GraphicsBlock
        Dim rec As New GraphyRec
        Return GetObjValue(fno, fid, rec)
    End Function

    Public Function GetObjValue(ByRef obj As GraphicsBlock, ByVal fno As Integer, ByVal fid As Integer, ByRef rec As GraphyRec) As Boolean
        Return obj.Read(CoreObj, fno, fid, rec)
    End Function

    ''' <summary>
    ''' The engine returns the record fields, a type code and the coordinates as a Double array. The
    ''' code picks the block class, and codes 62 and 63 both give UnionBlock. An unknown code
    ''' returns Nothing and leaves rec.fid as it was.
    ''' </summary>
    Public Function GetObjValue(ByVal fno As Integer, ByVal fid As Integer, ByRef rec As GraphyRec) As GraphicsBlock
        Dim values() As Double = Nothing
        Dim objCode As Integer = 0
        Dim obj As GraphicsBlock = Nothing
        Dim valueObj As Object = Nothing
        CoreObj.GetObj(fno, fid, rec.caption, rec.type, rec.status, objCode, valueObj)
        values = CType(valueObj, Double())
        Select Case objCode
            Case 5
                obj = New LineBlock
            Case 8
                obj = New PolyLineExBlock
            Case 11
                obj = New ArcExBlock
            Case 17
                obj = New TextObjectBlock
            Case 20
                obj = New RectBlock
            Case 26
                obj = New EllipseBlock
            Case 41
                obj = New TrueTypePointBlock
            Case 60
                obj = New PolyLineBlock
            Case 61
                obj = New ArcBlock
            Case 62
                obj = New UnionBlock
            Case 63
                obj = New UnionBlock
        End Select
        If Not obj Is Nothing Then
            obj.Read(CoreObj, values)
            rec.fid = fid
        End If
        values = Nothing
        Return obj
    End Function

    ''' <summary>
    ''' Fills only the record fields, without geometry, and always returns True.
    ''' </summary>
    Public Function GetRecByfid(ByVal fno As Integer, ByVal fid As Integer, ByRef rec As GraphyRec) As Boolean
        CoreObj.GetRec(fno, fid, rec.caption, rec.type, rec.status)
        rec.fid = fid
        Return True
    End Function

    ''' <summary>
    ''' The repaint flag goes to the engine as 1 or 0, so several appends can be batched and painted
    ''' once.
    ''' </summary>
    Public Sub AppendSelected(ByVal fno As Integer, ByVal fid As Integer, Optional ByVal repaint As Boolean = True)
        SyncLock lockObj
            If repaint = True Then
                CoreObj.AppendSelected(fno, fid, 1)
            Else
                CoreObj.AppendSelected(fno, fid, 0)
            End If
        End SyncLock
    End Sub

    Public Sub RemoveSelected(ByVal fno As Integer, ByVal fid As Integer, Optional ByVal repaint As Boolean = True)
        SyncLock lockObj
            If repaint = True Then
                CoreObj.RemoveSelected(fno, fid, 1)
            Else
                CoreObj.RemoveSelected(fno, fid, 0)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Compares the layer number without its paper part against fnosColl.
    ''' </summary>
    Private Function IsCPTFno(ByVal fno As Integer) As Boolean
        If fnosColl Is Nothing Then
            Return False
        End If
        Dim outFno As Integer = GetFNO(fno)
        If fnosColl.Contains(outFno) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Like IsCPTFno, but layers 202 and 802 never count.
    ''' </summary>
    Private Function IsOpenCPTFno(ByVal fno As Integer) As Boolean
        If fnosColl Is Nothing Then
            Return False
        End If
        Dim outFno As Integer = GetFNO(fno)
        If outFno = 202 Or outFno = 802 Then
            Return False
        End If
        If fnosColl.Contains(outFno) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes the paper part that GetRealFno adds. 300202 gives 202. A negative number gives
    ''' 100000 plus its remainder, so -3 becomes 99997.
    ''' </summary>
    Private Function GetFNO(ByVal fno As Integer) As Integer
        If fno < 0 Then
            fno = fno Mod 100000
            fno = 100000 + fno
            Return fno
        Else
            Return fno Mod 100000
        End If
    End Function

    ''' <summary>
    ''' Marks the data changed, hands the block's values, pen and pattern to the engine, and raises
    ''' ComponentGJChange. Returns False when the block has no values.
    ''' </summary>
    Public Function AppendObject(ByVal fno As Integer, ByRef obj As GraphicsBlock, ByRef rec As GraphyRec) As Boolean
        SyncLock lockObj
            DataChanged = True
            Dim s As Object = obj.GetValues()
            If s Is Nothing Then
                Return False
            End If
            CoreObj.AddObj(obj.ObjCode, fno, rec.fid, rec.caption, rec.type, rec.status, obj.PenCode, obj.PatternCode, s)
            RaiseEvent ComponentGJChange(fno, rec.fid)
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' Asks 3D listeners to drop and rebuild one object, without changing any data.
    ''' </summary>
    Public Function ReShowObjectIn3D(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        RaiseEvent ComponentGJDelete(fno, fid)
        RaiseEvent ComponentGJChange(fno, fid)
    End Function

    ''' <summary>
    ''' Deletes in the engine, marks the data changed and tells listeners. Always returns True
    ''' unless the engine throws.
    ''' </summary>
    Public Function DeleteObject(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        SyncLock lockObj
            DataChanged = True
            CoreObj.DelObj(fno, fid)
            RaiseEvent ComponentGJDelete(fno, fid)
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' For open start-point layers, adds each fid of the layer to CPTNumCol, keyed by the fid. Fids
    ''' already present are skipped, so calling this again adds only new ones.
    ''' </summary>
    Public Sub GetOpenCPTNum(ByVal fno As Integer)
        If IsOpenCPTFno(fno) = False Then
            Exit Sub
        End If
        Dim fids() As Integer = Nothing
        GetAllObjs(fno, fids)
        If Not fids Is Nothing Then
            For idx As Integer = 0 To fids.Length - 1
                If CPTNumCol.Contains(fids(idx)) Then
                    Continue For
                Else
                    CPTNumCol.Add(fids(idx), fids(idx))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces an object's geometry and keeps its style: -1 is passed for pen and pattern. The fid
    ''' is logged with the 3D data first. An exception shows a message and does not raise the
    ''' events.
    ''' </summary>
    Public Function EditObject(ByVal fno As Integer, ByVal fid As Integer, ByRef obj As GraphicsBlock, ByRef rec As GraphyRec) As Boolean
        SyncLock lockObj
            Try
                DataChanged = True
                proc3D.AddEditFid(fid)
                Dim s As Object = obj.GetValues()
                If s Is Nothing Then
                    Return False
                End If
                CoreObj.EditObj(obj.ObjCode, fno, rec.fid, 3, rec.caption, rec.type, rec.status, s, -1, -1)
                RaiseEvent ComponentGJDelete(fno, fid)
                RaiseEvent ComponentGJChange(fno, fid)
                Return True
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Same as EditObject, but it also sends the block's pen and pattern codes and has no exception
    ''' handler.
    ''' </summary>
    Public Function EditObjectWithStyle(ByVal fno As Integer, ByVal fid As Integer, ByRef obj As GraphicsBlock, ByRef rec As GraphyRec) As Boolean
        SyncLock lockObj
            DataChanged = True
            proc3D.AddEditFid(fid)
            Dim s As Object = obj.GetValues()
            If s Is Nothing Then
                Return False
            End If
            CoreObj.EditObj(obj.ObjCode, fno, rec.fid, 3, rec.caption, rec.type, rec.status, s, obj.PenCode, obj.PatternCode)
            RaiseEvent ComponentGJDelete(fno, fid)
            RaiseEvent ComponentGJChange(fno, fid)
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' Only notifies listeners, for changes already made in the engine by other calls.
    ''' </summary>
    Public Sub EditObjectOther(ByVal fno As Integer, ByVal fid As Integer)
        RaiseEvent ComponentGJDelete(fno, fid)
        RaiseEvent ComponentGJChange(fno, fid)
    End Sub

    ''' <summary>
    ''' fids is Nothing when the layer has no objects. Otherwise it gets a copy of the engine's
    ''' array.
    ''' </summary>
    Public Sub GetAllObjs(ByVal fno As Integer, ByRef fid() As Integer)
        fid = Nothing
        Dim i As Integer
        Dim ValueArray() As Integer = Nothing
        Dim Value As Object = Nothing
        CoreObj.GetAllObj(fno, Value)
        ValueArray = CType(Value, Integer())
        If ValueArray Is Nothing Then Exit Sub
        ReDim fid(ValueArray.Length - 1)
        For i = 0 To ValueArray.Length - 1
            fid(i) = ValueArray(i)
        Next
        ValueArray = Nothing
    End Sub

    Public Sub GetFidsByField(ByVal fno As Integer, ByRef fids() As Integer, ByVal fieldId As Integer, ByVal fieldValue As Integer)
        Dim valueObj As Object = Nothing
        CoreObj.GetObjByField(fno, valueObj, fieldId, fieldValue)
        fids = CType(valueObj, Integer())
    End Sub

    Public Sub GetFidsByPenCode(ByVal fno As Integer, ByVal pencode As Integer, ByRef fids() As Integer)
        Dim valueObj As Object = Nothing
        CoreObj.GetFidsByPenCode(fno, pencode, valueObj)
        fids = CType(valueObj, Integer())
    End Sub

    Public Function GetLayerObj(ByVal fno As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByRef fids() As Integer, Optional ByVal OnlyCmpMbr As Boolean = True) As Boolean
        Return GetLayerObjWithPen(fno, -1, x1, y1, x2, y2, fids, OnlyCmpMbr)
    End Function

    ''' <summary>
    ''' OnlyCmpMbr True is sent as flag 0, and False as 1. The result comes as fno, fid pairs, and
    ''' only the fids at odd positions are kept: 6 integers give 3 fids. Returns False when the
    ''' engine finds nothing.
    ''' </summary>
    Public Function GetLayerObjWithPen(ByVal fno As Integer, ByVal pencode As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByRef fids() As Integer, Optional ByVal OnlyCmpMbr As Boolean = True) As Boolean
        Dim cmpflag As Integer = 1
        If OnlyCmpMbr = True Then
            cmpflag = 0
        End If
        Dim valueObj As Object = Nothing
        CoreObj.GetLayerObj(fno, pencode, x1, y1, x2, y2, cmpflag, valueObj)
        If valueObj Is Nothing Then Return False
        Dim ValueArray() As Integer = CType(valueObj, Integer())
        Dim MaxIndex As Integer = CInt(ValueArray.Length / 2) - 1
        ReDim fids(MaxIndex)
        Dim I As Integer
        For I = 0 To MaxIndex
            fids(I) = ValueArray(I * 2 + 1)
        Next
        ValueArray = Nothing
        Return True
    End Function

    Public Function HaveLayer(ByVal fno As Integer) As Boolean
        Dim ret As Integer
        CoreObj.HaveLayer(fno, ret)
        Return IIf(ret = 1, True, False)
    End Function

    ''' <summary>
    ''' SrcToReal and the functions after it call the engine's conversion between screen, file and
    ''' real coordinates. RealToSrc keeps the screen point as Doubles, and RealToSrcInt returns
    ''' whole pixels.
    ''' </summary>
    Public Function SrcToReal(ByVal SrcPoint As Point) As PointDouble
        Dim RealPoint As PointDouble
        '屏幕坐标与底图原始坐标
        CoreObj.SrcToReal(SrcPoint.X, SrcPoint.Y, RealPoint.X, RealPoint.Y)
        Return RealPoint
    End Function

    Public Function RealToSrc(ByVal rPoint As PointDouble) As PointDouble
        Dim RealPoint As PointDouble
        '实际坐标与屏幕坐标
        CoreObj.RealToSrc(rPoint.X, rPoint.Y, RealPoint.X, RealPoint.Y)
        Return RealPoint
    End Function

    Public Function RealToSrcInt(ByVal rPoint As PointDouble) As Point
        Dim SrcPoint As Point
        '实际坐标与屏幕坐标
        CoreObj.RealToSrc(rPoint.X, rPoint.Y, SrcPoint.X, SrcPoint.Y)
        Return SrcPoint
    End Function

    Public Function RealToFile(ByVal rPoint As PointDouble) As Point
        Dim SrcPoint As Point
        '实际坐标与图形坐标
        CoreObj.RealToFile(rPoint.X, rPoint.Y, SrcPoint.X, SrcPoint.Y)
        Return SrcPoint
    End Function

    Public Function FileToReal(ByVal rPoint As Point) As PointDouble
        Dim RealPoint As PointDouble
        '实际坐标与图形坐标
        CoreObj.FileToReal(rPoint.X, rPoint.Y, RealPoint.X, RealPoint.Y)
        Return RealPoint
    End Function

    Public Sub ResetTracePS()
        CoreObj.ResetTrace()
    End Sub

    ''' <summary>
    ''' Clears the engine's selection, with or without a repaint, and empties SelectFno and
    ''' SelectFid. Exceptions are swallowed, so the local arrays stay as they were if the engine
    ''' throws.
    ''' </summary>
    Public Sub ClearSelected(Optional ByVal repaint As Boolean = True)
        SyncLock lockObj
            Try
                If repaint = True Then
                    CoreObj.ClearSelected(1)
                Else
                    CoreObj.ClearSelected(0)
                End If
                SelectFno = Nothing
                SelectFid = Nothing
            Catch ex As Exception

            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Closes the current edit step in the engine, then refreshes undo and redo, since a new step
    ''' changes what they can do.
    ''' </summary>
    Public Sub NewStep()
        SyncLock lockObj
            CoreObj.NewStep()
        End SyncLock
        RefreshRedo()
    End Sub

    ''' <summary>
    ''' Pattern codes below 1 are ignored. SetGraphyColor treats colour codes the same way.
    ''' </summary>
    Public Sub SetGraphyPattern(ByVal fno As Integer, ByVal fid As Integer, ByVal patternCode As Integer)
        If patternCode < 1 Then
            Exit Sub
        End If
        SyncLock lockObj
            CoreObj.SetObjPattern(fno, fid, patternCode)
        End SyncLock
    End Sub

    Public Sub SetGraphyColor(ByVal fno As Integer, ByVal fid As Integer, ByVal colorCode As Integer)
        If colorCode < 1 Then
            Exit Sub
        End If
        SyncLock lockObj
            CoreObj.SetObjColor(fno, fid, colorCode)
        End SyncLock
    End Sub

    Public Sub RefreshShow()
        If CoreObj.AppMode = 2 Then
            CoreObj.MapPaint(2)
        End If
    End Sub

    ''' <summary>
    ''' Mode 1 of MapPaint is a full repaint, whereas RefreshShow passes 2. In 3D state, the 3D view
    ''' is asked to redraw unless RepaintType is 2.
    ''' </summary>
    Public Sub Repaint(Optional ByVal RepaintType As Integer = 1)
        If CoreObj.AppMode = 2 Then
            CoreObj.MapPaint(1)
            If in3DState AndAlso RepaintType <> 2 Then
                RaiseEvent ComponentReShow3D()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mode 2 reads the filter. SetLayerFilter uses 0 when visible is True and 1 otherwise.
    ''' </summary>
    Public Sub GetLayerFilter(ByVal fno As Integer, ByRef Filters() As Integer)
        Dim valueObj As Object = Nothing

        CoreObj.OptLayerFilter(fno, 2, valueObj)
        Filters = CType(valueObj, Integer())
    End Sub

    Public Sub SetLayerFilter(ByVal fno As Integer, ByRef Filters() As Integer, Optional ByVal visible As Boolean = False)
        Dim valueObj As Object = Filters
        SyncLock lockObj
            If visible = True Then
                CoreObj.OptLayerFilter(fno, 0, valueObj)
            Else
                CoreObj.OptLayerFilter(fno, 1, valueObj)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Sets the paper used by GetRealFno(fno) and passes the same ID to the engine.
    ''' </summary>
    Public Sub SetCurPaperID(ByVal PaperID As Integer)
        SyncLock lockObj
            CurPaper = PaperID
            CoreObj.PaperID = PaperID
        End SyncLock
    End Sub

    ''' <summary>
    ''' Each area query builds a new CloseArea bound to this object and the engine, runs one query
    ''' and releases it, so no state carries over between calls.
    ''' </summary>
    Public Sub GetCloseAreaByPoint(ByVal FNOs() As Integer, ByVal pt As Point, ByRef CloseGraphy() As GraphicsBlock)
        Dim obj As New CloseArea
        obj.Init(Me, CoreObj)
        obj.GetCloseAreaByPoint(FNOs, pt, CloseGraphy)
        obj = Nothing
    End Sub
    '获取内部区域
    Public Sub GetInnerArea(ByVal FNOs() As Integer, ByRef CloseGraphy() As GraphicsBlock)
        Dim obj As New CloseArea
        obj.Init(Me, CoreObj)
        obj.GetInnerArea(FNOs, CloseGraphy)
        obj = Nothing
    End Sub
    '获取外部区域
    Public Sub GetOuterArea(ByVal FNOs() As Integer, ByRef CloseGraphy() As GraphicsBlock)
        Dim obj As New CloseArea
        obj.Init(Me, CoreObj)
        obj.GetOuterArea(FNOs, CloseGraphy)
        obj = Nothing
    End Sub
    '获取外部区域关联的fno,fid
    Public Sub GetOuterFnoFid(ByVal FNOs() As Integer, ByRef ResultFnoFid() As CloseFnoFid)
        Dim obj As New CloseArea
        obj.Init(Me, CoreObj)
        obj.GetOuterFnoFid(FNOs, ResultFnoFid)
        obj = Nothing
    End Sub

    ''' <summary>
    ''' True only when the engine reports 1.
    ''' </summary>
    Public Function IsLayerEmpty(ByVal fno As Integer) As Boolean
        Dim ret As Integer
        CoreObj.IsLayerEmpty(fno, ret)
        If ret = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Adds the current paper as the part above 100000. Paper 3 with layer 202 gives 300202.
    ''' </summary>
    Public Function GetRealFno(ByVal fno As Integer) As Integer
        Return CurPaper * 100000 + fno
    End Function

    Public Function GetRealFno(ByVal PaperID As Integer, ByVal fno As Integer) As Integer
        Return PaperID * 100000 + fno
    End Function

    ''' <summary>
    ''' Keeps the paper part of srcFno and swaps in a new layer number. The paper comes from
    ''' dividing by 100000 and rounding with CInt, so 300202 gives 3 and ReplacFno(300202, 5) gives
    ''' 300005.
    ''' </summary>
    Public Function ReplacFno(ByVal srcFno As Integer, ByVal fno As Integer) As Integer
        Return CInt(srcFno / 100000) * 100000 + fno
    End Function

    Public Sub SetStatusTip(ByVal tip As String)
        statusTip.Text = tip
    End Sub

    ''' <summary>
    ''' Asks the engine to bring the object into view. Returns True only when the engine reports 1.
    ''' </summary>
    Public Function LocateGraphy(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim ret As Integer
        CoreObj.LocateGraphyObj(fno, fid, ret)
        If ret = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Defaults centre the view at (5,000,000, 5,000,000) with a scale of 1/32.
    ''' </summary>
    Public Sub SetCurView(Optional ByVal x As Double = 5 * 1000 * 1000, Optional ByVal y As Double = 5 * 1000 * 1000, Optional ByVal scale As Double = 1 / 32)
        CoreObj.SetCurView(x, y, scale)
    End Sub

    Public Sub GetCurView(ByRef x As Double, ByRef y As Double, ByRef scale As Double)
        CoreObj.GetCurView(x, y, scale)
    End Sub

    Public Sub GetInputValue(ByRef val1 As String, ByRef val2 As String)
        TipTool.GetInputValue(val1, val2)
    End Sub

    ''' <summary>
    ''' Blocks until the key check passes. Retry checks again, and Cancel ends the process.
    ''' </summary>
    Public Function IsRunning() As Boolean
        Do While True
            If WELSAVIOLockClass.MyCheck = True Then
                Return True
            End If
            If MsgBox("没检测到加密锁，请检查加密锁是否正常连接，再重试。取消按钮将会停止软件功能，需重新启动软件！", MsgBoxStyle.RetryCancel, "提示") = MsgBoxResult.Cancel Then
                Application.ExitThread()
                Environment.Exit(0)
                Return False
            End If
        Loop
    End Function

    ''' <summary>
    ''' Does nothing while LockC is above zero. The timer is stopped while the dialog loops, so
    ''' later ticks cannot stack prompts, and the Finally block restarts it however the loop ends.
    ''' </summary>
    Private Sub DogTime(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        If LockC > 0 Then
            Exit Sub
        End If
        Try
            dog.Enabled = False
            Do While True
                If WELSAVIOLockClass.MyCheck = True Then
                    dog.Enabled = True
                    Exit Sub
                End If
                If MsgBox("没检测到加密锁，请检查加密锁是否正常连接，再重试。取消按钮将会停止软件功能，需重新启动软件！", MsgBoxStyle.RetryCancel, "提示") = MsgBoxResult.Cancel Then
                    Application.ExitThread()
                    Environment.Exit(0)
                    Exit Sub
                End If
            Loop
        Finally
            dog.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Stores the four controls and sends both menu and button clicks to the same handlers. All
    ''' four must be passed, because handlers are attached without null checks.
    ''' </summary>
    Public Sub SetRedoUndo(ByRef redoMenuItem As ToolStripMenuItem, _
                           ByRef undoMenuItem As ToolStripMenuItem, _
                           ByRef redoToolBtn As ToolStripButton, _
                           ByRef undoToolBtn As ToolStripButton)
        redoMenu = redoMenuItem
        undoMenu = undoMenuItem
        redoButton = redoToolBtn
        undoButton = undoToolBtn
        AddHandler redoMenu.Click, AddressOf Redo_Click
        AddHandler undoMenu.Click, AddressOf Undo_Click
        AddHandler redoButton.Click, AddressOf Redo_Click
        AddHandler undoButton.Click, AddressOf Undo_Click
        RefreshRedo()
    End Sub

    ''' <summary>
    ''' Each click refreshes the enabled state after the engine call, because that call changes what
    ''' undo and redo can do.
    ''' </summary>
    Private Sub Undo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        UnDo()
        RefreshRedo()
    End Sub

    Private Sub Redo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ReDo()
        RefreshRedo()
    End Sub

    ''' <summary>
    ''' Enables each control only when the engine flag is 1.
    ''' </summary>
    Private Sub RefreshRedo()
        Dim redoStatus As Boolean = False
        If CoreObj.ReDoEnabled = 1 Then
            redoStatus = True
        End If
        Dim undoStatus As Boolean = False
        If CoreObj.UnDoEnabled = 1 Then
            undoStatus = True
        End If
        If Not redoButton Is Nothing Then
            redoButton.Enabled = redoStatus
        End If
        If Not redoMenu Is Nothing Then
            redoMenu.Enabled = redoStatus
        End If
        If Not undoButton Is Nothing Then
            undoButton.Enabled = undoStatus
        End If
        If Not undoMenu Is Nothing Then
            undoMenu.Enabled = undoStatus
        End If
    End Sub

    Public Sub SetSysPath(ByVal sysPath As String)
        defSysPath = sysPath
        CoreObj.SetSysPath(sysPath)
    End Sub
End Class
