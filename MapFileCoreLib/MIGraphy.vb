' MapFileCoreLib (the program's own 2D drawing engine, absent from the tree; written from what CadLib calls).
' MIGraphy: the open drawing (layers of objects kept in map files), the view that maps real coordinates to the
' panel, selection, the traced input of the drawing tools with its snaps, undo steps and painting.
'
' Conventions the callers rely on: flags are 1 for on and 2 (or 0) for off; real coordinates grow to the right
' and upward (as in the CAD files imported, so the screen shows them with Y turned over); file coordinates are
' real coordinates rounded to the engine's file unit (1);
' colours are packed R * 65536 + G * 256 + B; value arrays go in and out as Object (Integer() or Double()).
Imports System.IO
Imports System.Drawing.Drawing2D

Public Class MIGraphy
    Private Const HitPixels As Integer = 4
    Private Const SnapPixels As Integer = 8
    Private ReadOnly BackColor As Color = Color.Black

    Private ReadOnly layers As New List(Of MapLayer)
    Private ReadOnly validLayers As New List(Of Integer)
    Private ReadOnly selection As New List(Of KeyValuePair(Of Integer, Integer))
    Private sysPath As String = ""

    ' view: real point (cx, cy) at the panel centre, scale in pixels per real unit
    Private cx As Double = 5000000, cy As Double = 5000000, scale As Double = 1 / 32
    Private viewW, viewH As Integer
    Private hwnd As IntPtr = IntPtr.Zero
    Private back As Bitmap
    Private backDirty As Boolean = True
    Private _appMode As Integer

    ' undo steps: the edits since the last NewStep are the open step
    Private Class MapEdit
        Public Fno, Fid As Integer
        Public Before, After As MapObject
    End Class
    Private current As New List(Of MapEdit)
    Private ReadOnly undoSteps As New Stack(Of List(Of MapEdit))
    Private ReadOnly redoSteps As New Stack(Of List(Of MapEdit))

    ' traced input: fixed points plus the floating point under the cursor (real coordinates)
    Private _tool As Integer
    Private _mouseFunc As Integer
    Private ReadOnly fixedPts As New List(Of PtD)
    Private floating As PtD
    Private hasFloating As Boolean
    Private traceDone As Boolean
    Private snapped As Boolean
    Private winStart As PtD
    Private pendingX, pendingY As Double
    Private buttonDown As Integer
    Private lastX, lastY, downX, downY As Integer
    Private dragged As Boolean
    Private ctrlFno As Integer = -1, ctrlFid As Integer

    ' hint shown beside the cursor
    Private tipType As Integer
    Private tipLabel As String = ""
    Private tipV1 As String = "", tipV2 As String = ""
    Private tipAngle As Double
    Private tipBox As Integer
    Private tipFrozen As Boolean
    Private tipX, tipY As Integer

#Region "settings"
    Public Property FocusCaptured As Integer
    Public Property AxisCaptured As Integer
    Public Property LineCaptured As Integer
    Public Property CrossCaptured As Integer
    Public Property uprightCaptured As Integer
    Public Property mediaPtCaptured As Integer
    Public Property MoveEnable As Integer
    Public Property ctrlKey As Integer
    Public Property offsetX As Double
    Public Property offsetY As Double
    ''' <summary>The paper shown; layer numbers carry it as paper * 100000 + layer.</summary>
    Public Property PaperID As Integer

    ''' <summary>2 while a panel is bound (painting and mouse input on), 1 after it is released.</summary>
    Public ReadOnly Property AppMode As Integer
        Get
            Return _appMode
        End Get
    End Property

    ''' <summary>0 idle; -4 a selection window is open; -1 it was just closed; -2 the view is being dragged.</summary>
    Public ReadOnly Property MouseFunc As Integer
        Get
            Return _mouseFunc
        End Get
    End Property

    ''' <summary>
    ''' The drawing tool (CadLib.ToolInfo): 0 select, 1 pan, 2 line, 3 polyline, 4 point, 5 custom, 6 text, 7 rectangle,
    ''' 8 ellipse, 9 arc. Another tool starts a new trace; the same tool again keeps the points clicked so far (the tools
    ''' set theirs again with each step's tip, and reset the trace themselves when they start over).
    ''' </summary>
    Public Property Tool As Integer
        Get
            Return _tool
        End Get
        Set(ByVal value As Integer)
            If value <> _tool Then ResetTrace()
            _tool = value
        End Set
    End Property

    Public Property FormHandle As IntPtr
        Get
            Return hwnd
        End Get
        Set(ByVal value As IntPtr)
            hwnd = value
        End Set
    End Property

    Public ReadOnly Property UnDoEnabled As Integer
        Get
            Return If(undoSteps.Count > 0 OrElse current.Count > 0, 1, 0)
        End Get
    End Property

    Public ReadOnly Property ReDoEnabled As Integer
        Get
            Return If(redoSteps.Count > 0, 1, 0)
        End Get
    End Property

    Public Sub SetSysPath(ByVal path As String)
        sysPath = path
    End Sub

    ''' <summary>1 binds the panel (AppMode 2), 0 releases it (AppMode 1).</summary>
    Public Sub SetPanelStatus(ByVal status As Integer)
        _appMode = If(status = 1, 2, 1)
        backDirty = True
    End Sub

    ''' <summary>-1 empties the list; an empty list lets the tools act on every layer.</summary>
    Public Sub AddValidLayer(ByVal fno As Integer)
        If fno = -1 Then
            validLayers.Clear()
        ElseIf Not validLayers.Contains(fno) Then
            validLayers.Add(fno)
        End If
    End Sub
#End Region

#Region "layers"
    Private Function FindLayer(ByVal fno As Integer) As MapLayer
        For Each l As MapLayer In layers
            If l.Fno = fno Then Return l
        Next
        Return Nothing
    End Function

    Private Function NeedLayer(ByVal fno As Integer) As MapLayer
        Dim l As MapLayer = FindLayer(fno)
        If l Is Nothing Then Throw New InvalidOperationException("图层不存在: " & fno)
        Return l
    End Function

    ''' <summary>Closes every layer, then opens those a map space file lists, one "fno,alias,file" a line.</summary>
    Public Sub OpenMapSpace(ByVal fileName As String, ByVal options As Object)
        layers.Clear()
        selection.Clear()
        ClearHistory()
        ResetTrace()
        backDirty = True
        If String.IsNullOrEmpty(fileName) OrElse Not File.Exists(fileName) Then Return
        Dim dir As String = Path.GetDirectoryName(fileName)
        For Each line As String In File.ReadAllLines(fileName)
            Dim f() As String = line.Split(","c)
            If f.Length < 3 Then Continue For
            Dim layerFile As String = f(2).Trim()
            If Not Path.IsPathRooted(layerFile) Then layerFile = Path.Combine(dir, layerFile)
            AddLayer(layerFile, f(1).Trim(), CInt(f(0)), -1)
        Next
    End Sub

    ''' <summary>
    ''' Opens a layer file as layer fno, drawn after layer afterFno (-1: on top of all). A layer already open under
    ''' fno is closed first and the file given takes its number (the CAD import opens its layer 1 twice).
    ''' </summary>
    Public Sub AddLayer(ByVal fileName As String, ByVal aliasName As String, ByVal fno As Integer, ByVal afterFno As Integer)
        Dim open As MapLayer = FindLayer(fno)
        If open IsNot Nothing Then RemoveLayer(open)
        Dim l As New MapLayer With {.Fno = fno, .AliasName = aliasName, .FileName = fileName}
        l.Load()
        Dim after As MapLayer = If(afterFno = -1, Nothing, FindLayer(afterFno))
        If after Is Nothing Then
            layers.Add(l)
        Else
            layers.Insert(layers.IndexOf(after) + 1, l)
        End If
        backDirty = True
    End Sub

    ''' <summary>Kind 1 adds a pen (width, colour), kind 2 a brush (pattern, fore and back colour); codes count from 1.</summary>
    Public Sub AddResourceBlock(ByVal fno As Integer, ByVal kind As Integer, ByVal width As Integer, ByVal pattern As Integer,
                                ByVal style As Integer, ByVal color As Integer, ByVal backColor As Integer)
        Dim l As MapLayer = NeedLayer(fno)
        Dim r As New MapResource With {.Width = width, .Pattern = pattern, .Style = style, .Color = color, .BackColor = backColor}
        If kind = 1 Then
            l.Pens.Add(r)
        ElseIf kind = 2 Then
            l.Brushes.Add(r)
        Else
            Throw New ArgumentException("未知的资源类型: " & kind)
        End If
        backDirty = True
    End Sub

    ''' <summary>Closes the layer of that alias and gives back its file name.</summary>
    Public Sub DelLayer(ByVal aliasName As String, ByRef fileName As String)
        For Each l As MapLayer In layers
            If String.Equals(l.AliasName, aliasName, StringComparison.OrdinalIgnoreCase) Then
                fileName = l.FileName
                RemoveLayer(l)
                Return
            End If
        Next
        Throw New InvalidOperationException("图层不存在: " & aliasName)
    End Sub

    ''' <summary>Closes layer fno (-1: every layer); delFile 1 also deletes its files.</summary>
    Public Sub DelLayerByFno(ByVal fno As Integer, ByVal delFile As Integer)
        For Each l As MapLayer In layers.ToArray()
            If fno <> -1 AndAlso l.Fno <> fno Then Continue For
            RemoveLayer(l)
            If delFile = 1 Then l.DeleteFiles()
        Next
    End Sub

    Private Sub RemoveLayer(ByVal l As MapLayer)
        layers.Remove(l)
        selection.RemoveAll(Function(s) s.Key = l.Fno)
        ForgetLayer(current, l.Fno)
        For Each st As List(Of MapEdit) In undoSteps
            ForgetLayer(st, l.Fno)
        Next
        For Each st As List(Of MapEdit) In redoSteps
            ForgetLayer(st, l.Fno)
        Next
        backDirty = True
    End Sub

    Private Shared Sub ForgetLayer(ByVal st As List(Of MapEdit), ByVal fno As Integer)
        st.RemoveAll(Function(e) e.Fno = fno)
    End Sub

    Public Sub HaveLayer(ByVal fno As Integer, ByRef ret As Integer)
        ret = If(FindLayer(fno) Is Nothing, 0, 1)
    End Sub

    ''' <summary>ret 1 when the layer holds no object (or is not open).</summary>
    Public Sub IsLayerEmpty(ByVal fno As Integer, ByRef ret As Integer)
        Dim l As MapLayer = FindLayer(fno)
        ret = If(l Is Nothing OrElse l.Objects.Count = 0, 1, 0)
    End Sub

    ''' <summary>
    ''' mode 1 reads the layer's settings into the arguments, mode 2 writes them. A layer not open is passed over (the
    ''' arguments are left as they are): the CAD import window (074 InForm.Tree_init_lode) checks its layer tree, which
    ''' sets each layer's visibility, before it opens the layers.
    ''' </summary>
    Public Sub OperateLayerParam(ByVal fno As Integer, ByRef selected As Integer, ByRef visible As Integer, ByRef writeable As Integer,
            ByRef captured As Integer, ByRef maxScale As Integer, ByRef minScale As Integer, ByRef needData As Integer,
            ByRef useLayStyle As Integer, ByRef penColor As Integer, ByRef penWidth As Integer, ByRef brushPattern As Integer,
            ByRef brushFore As Integer, ByRef brushBack As Integer, ByRef graphyFont As String, ByRef graphySymbol As Integer,
            ByRef graphySize As Integer, ByRef graphyFontColor As Integer, ByRef showLabels As Integer, ByRef labelOverlap As Integer,
            ByRef labelColor As Integer, ByRef labelField As Integer, ByRef labelFont As String, ByRef labelSize As Integer,
            ByRef labelMinView As Integer, ByVal mode As Integer)
        If mode <> 1 AndAlso mode <> 2 Then Throw New ArgumentException("未知的操作方式: " & mode)
        Dim l As MapLayer = FindLayer(fno)
        If l Is Nothing Then Return
        If mode = 1 Then
            selected = l.Selected : visible = l.Visible : writeable = l.Writeable : captured = l.Captured
            maxScale = l.MaxScale : minScale = l.MinScale : needData = l.NeedData : useLayStyle = l.UseLayStyle
            penColor = l.PenColor : penWidth = l.PenWidth : brushPattern = l.BrushPattern : brushFore = l.BrushFore
            brushBack = l.BrushBack : graphyFont = l.GraphyFont : graphySymbol = l.GraphySymbol : graphySize = l.GraphySize
            graphyFontColor = l.GraphyFontColor : showLabels = l.ShowLabels : labelOverlap = l.LabelOverlap
            labelColor = l.LabelColor : labelField = l.LabelField : labelFont = l.LabelFont : labelSize = l.LabelSize
            labelMinView = l.LabelMinView
        ElseIf mode = 2 Then
            l.Selected = selected : l.Visible = visible : l.Writeable = writeable : l.Captured = captured
            l.MaxScale = maxScale : l.MinScale = minScale : l.NeedData = needData : l.UseLayStyle = useLayStyle
            l.PenColor = penColor : l.PenWidth = penWidth : l.BrushPattern = brushPattern : l.BrushFore = brushFore
            l.BrushBack = brushBack : l.GraphyFont = graphyFont : l.GraphySymbol = graphySymbol : l.GraphySize = graphySize
            l.GraphyFontColor = graphyFontColor : l.ShowLabels = showLabels : l.LabelOverlap = labelOverlap
            l.LabelColor = labelColor : l.LabelField = labelField : l.LabelFont = labelFont : l.LabelSize = labelSize
            l.LabelMinView = labelMinView
            If l.Selected <> 1 Then selection.RemoveAll(Function(s) s.Key = fno)
            backDirty = True
        Else
            Throw New ArgumentException("未知的操作方式: " & mode)
        End If
    End Sub

    ''' <summary>
    ''' Pen-code filter of a layer. mode 0 shows only the listed codes, mode 1 hides them (an empty list clears the
    ''' filter), mode 2 reads the list back (Nothing when none).
    ''' </summary>
    Public Sub OptLayerFilter(ByVal fno As Integer, ByVal mode As Integer, ByRef value As Object)
        Dim l As MapLayer = NeedLayer(fno)
        If mode = 2 Then
            value = If(l.Filter Is Nothing, Nothing, l.Filter.Clone())
            Return
        End If
        Dim codes() As Integer = CType(value, Integer())
        l.Filter = If(codes Is Nothing OrElse codes.Length = 0, Nothing, DirectCast(codes.Clone(), Integer()))
        l.FilterShowsOnly = (mode = 0)
        backDirty = True
    End Sub
#End Region

#Region "objects"
    Private Function FindObj(ByVal fno As Integer, ByVal fid As Integer) As MapObject
        Dim l As MapLayer = FindLayer(fno)
        If l Is Nothing Then Return Nothing
        Dim o As MapObject = Nothing
        l.Objects.TryGetValue(fid, o)
        Return o
    End Function

    Private Shared Function SameLayout(ByVal asked As Integer, ByVal stored As Integer) As Boolean
        If asked = 0 OrElse asked = stored Then Return True
        Dim pairs()() As Integer = {New Integer() {8, 60}, New Integer() {11, 61}, New Integer() {62, 63}}
        For Each p As Integer() In pairs
            If Array.IndexOf(p, asked) >= 0 AndAlso Array.IndexOf(p, stored) >= 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The stored values of object fid in the layout of its code (value Nothing when there is no such object, or
    ''' when code names another kind of object). code 0 asks for any kind; code comes back as the stored kind.
    ''' </summary>
    Public Sub GetObj(ByVal fno As Integer, ByVal fid As Integer, ByRef caption As String, ByRef type As Integer,
                      ByRef status As Integer, ByRef code As Integer, ByRef value As Object)
        value = Nothing
        Dim o As MapObject = FindObj(fno, fid)
        If o Is Nothing OrElse Not SameLayout(code, o.Code) Then Return
        caption = o.Caption : type = o.Type : status = o.Status : code = o.Code
        value = o.Param.Clone()
    End Sub

    Public Sub GetRec(ByVal fno As Integer, ByVal fid As Integer, ByRef caption As String, ByRef type As Integer, ByRef status As Integer)
        Dim o As MapObject = FindObj(fno, fid)
        If o Is Nothing Then Return
        caption = o.Caption : type = o.Type : status = o.Status
    End Sub

    Private Function WritableLayer(ByVal fno As Integer) As MapLayer
        Dim l As MapLayer = NeedLayer(fno)
        If l.Writeable <> 1 Then Throw New InvalidOperationException("图层不可修改: " & fno)
        Return l
    End Function

    ''' <summary>Stores an object (replacing one of the same fid) from the values its block's GetValues gives.</summary>
    Public Sub AddObj(ByVal code As Integer, ByVal fno As Integer, ByVal fid As Integer, ByVal caption As String, ByVal type As Integer,
                      ByVal status As Integer, ByVal pen As Integer, ByVal pattern As Integer, ByVal values As Object)
        Dim l As MapLayer = WritableLayer(fno)
        Dim o As New MapObject With {.Fid = fid, .Code = code, .Caption = If(caption, ""), .Type = type, .Status = status}
        o.Param = MapObject.FromValues(code, CType(values, Double()), o.Caption, pen, pattern)
        Dim before As MapObject = Nothing
        l.Objects.TryGetValue(fid, before)
        Store(l, fid, before, o)
    End Sub

    ''' <summary>
    ''' Changes an object. mode is a set of flags: 1 replaces the shape with values, 2 the caption, type and status.
    ''' pen and pattern -1 keep the object's own.
    ''' </summary>
    Public Sub EditObj(ByVal code As Integer, ByVal fno As Integer, ByVal fid As Integer, ByVal mode As Integer, ByVal caption As String,
                       ByVal type As Integer, ByVal status As Integer, ByVal values As Object, ByVal pen As Integer, ByVal pattern As Integer)
        Dim l As MapLayer = WritableLayer(fno)
        Dim before As MapObject = Nothing
        If Not l.Objects.TryGetValue(fid, before) Then Throw New InvalidOperationException("图形不存在: " & fno & "/" & fid)
        Dim o As MapObject = before.Clone()
        If (mode And 2) <> 0 Then
            o.Caption = If(caption, "") : o.Type = type : o.Status = status
        End If
        If (mode And 1) <> 0 Then
            o.Code = code
            o.Param = MapObject.FromValues(code, CType(values, Double()), o.Caption, If(pen = -1, before.Pen, pen), If(pattern = -1, before.Pattern, pattern))
        Else
            If pen <> -1 Then o.Pen = pen
            If pattern <> -1 Then o.Pattern = pattern
        End If
        Store(l, fid, before, o)
    End Sub

    Public Sub DelObj(ByVal fno As Integer, ByVal fid As Integer)
        Dim l As MapLayer = WritableLayer(fno)
        Dim before As MapObject = Nothing
        If Not l.Objects.TryGetValue(fid, before) Then Return
        Store(l, fid, before, Nothing)
    End Sub

    Public Sub SetObjPattern(ByVal fno As Integer, ByVal fid As Integer, ByVal pattern As Integer)
        Dim l As MapLayer = WritableLayer(fno)
        Dim before As MapObject = FindObj(fno, fid)
        If before Is Nothing Then Return
        Dim o As MapObject = before.Clone()
        o.Pattern = pattern
        Store(l, fid, before, o)
    End Sub

    ''' <summary>Draws the object with another pen of its layer.</summary>
    Public Sub SetObjColor(ByVal fno As Integer, ByVal fid As Integer, ByVal penCode As Integer)
        Dim l As MapLayer = WritableLayer(fno)
        Dim before As MapObject = FindObj(fno, fid)
        If before Is Nothing Then Return
        Dim o As MapObject = before.Clone()
        o.Pen = penCode
        Store(l, fid, before, o)
    End Sub

    Private Sub Store(ByVal l As MapLayer, ByVal fid As Integer, ByVal before As MapObject, ByVal after As MapObject)
        current.Add(New MapEdit With {.Fno = l.Fno, .Fid = fid, .Before = before, .After = after})
        redoSteps.Clear()
        Apply(l.Fno, fid, after)
    End Sub

    Private Sub Apply(ByVal fno As Integer, ByVal fid As Integer, ByVal o As MapObject)
        Dim l As MapLayer = FindLayer(fno)
        If l Is Nothing Then Return
        If o Is Nothing Then
            l.Objects.Remove(fid)
            selection.Remove(New KeyValuePair(Of Integer, Integer)(fno, fid))
        Else
            l.Objects(fid) = o.Clone()
        End If
        l.Modified = True
        backDirty = True
    End Sub

    Private Shared Function ToArrayOrNothing(ByVal list As List(Of Integer)) As Object
        If list.Count = 0 Then Return Nothing
        Return list.ToArray()
    End Function

    Public Sub GetAllObj(ByVal fno As Integer, ByRef value As Object)
        Dim l As MapLayer = FindLayer(fno)
        value = If(l Is Nothing, Nothing, ToArrayOrNothing(l.Objects.Keys.ToList()))
    End Sub

    ''' <summary>Fids whose field equals value: field 1 the fid, 2 the type, 3 the status.</summary>
    Public Sub GetObjByField(ByVal fno As Integer, ByRef value As Object, ByVal fieldId As Integer, ByVal fieldValue As Integer)
        Dim l As MapLayer = FindLayer(fno)
        value = Nothing
        If l Is Nothing Then Return
        Dim r As New List(Of Integer)
        For Each o As MapObject In l.Objects.Values
            Dim v As Integer
            Select Case fieldId
                Case 1 : v = o.Fid
                Case 2 : v = o.Type
                Case 3 : v = o.Status
                Case Else : Throw New ArgumentException("未知的字段: " & fieldId)
            End Select
            If v = fieldValue Then r.Add(o.Fid)
        Next
        value = ToArrayOrNothing(r)
    End Sub

    Public Sub GetFidsByPenCode(ByVal fno As Integer, ByVal penCode As Integer, ByRef value As Object)
        Dim l As MapLayer = FindLayer(fno)
        value = Nothing
        If l Is Nothing Then Return
        value = ToArrayOrNothing(l.Objects.Values.Where(Function(o) o.Pen = penCode).Select(Function(o) o.Fid).ToList())
    End Sub

    ''' <summary>
    ''' fno, fid pairs of the objects of layer fno (with that pen code, -1 any) that meet the box x1,y1 - x2,y2 in
    ''' real coordinates: compareFlag 0 tests their boxes only, 1 their drawn shape.
    ''' </summary>
    Public Sub GetLayerObj(ByVal fno As Integer, ByVal penCode As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer,
                           ByVal y2 As Integer, ByVal compareFlag As Integer, ByRef value As Object)
        Dim l As MapLayer = FindLayer(fno)
        value = Nothing
        If l Is Nothing Then Return
        Dim b As New BoxD(x1, y1, x2, y2)
        Dim r As New List(Of Integer)
        For Each o As MapObject In l.Objects.Values
            If penCode <> -1 AndAlso o.Pen <> penCode Then Continue For
            If Not o.Mbr().Intersects(b) Then Continue For
            If compareFlag = 1 AndAlso Not o.TouchesBox(b) Then Continue For
            r.Add(fno) : r.Add(o.Fid)
        Next
        value = ToArrayOrNothing(r)
    End Sub
#End Region

#Region "undo, save"
    ''' <summary>Closes the open step: edits from here on undo together.</summary>
    Public Sub NewStep()
        If current.Count > 0 Then
            undoSteps.Push(current)
            current = New List(Of MapEdit)
        End If
    End Sub

    Public Sub UnDo()
        NewStep()
        If undoSteps.Count = 0 Then Return
        Dim st As List(Of MapEdit) = undoSteps.Pop()
        For i As Integer = st.Count - 1 To 0 Step -1
            Apply(st(i).Fno, st(i).Fid, st(i).Before)
        Next
        redoSteps.Push(st)
    End Sub

    Public Sub ReDo()
        If redoSteps.Count = 0 Then Return
        NewStep()
        Dim st As List(Of MapEdit) = redoSteps.Pop()
        For Each e As MapEdit In st
            Apply(e.Fno, e.Fid, e.After)
        Next
        undoSteps.Push(st)
    End Sub

    Private Sub ClearHistory()
        current = New List(Of MapEdit)
        undoSteps.Clear()
        redoSteps.Clear()
    End Sub

    ''' <summary>Writes every changed layer to its file; the undo steps end here.</summary>
    Public Sub Save()
        For Each l As MapLayer In layers
            If l.Modified Then l.Save()
        Next
        ClearHistory()
    End Sub

    ''' <summary>Drops the changes since the last save: every layer is read again from its file.</summary>
    Public Sub Cancel()
        ClearHistory()
        selection.Clear()
        ResetTrace()
        backDirty = True
        For Each l As MapLayer In layers
            l.Load()
        Next
    End Sub
#End Region

#Region "view"
    Public Sub Resize(ByVal width As Integer, ByVal height As Integer)
        viewW = width : viewH = height
        backDirty = True
    End Sub

    Public Sub SetCurView(ByVal x As Double, ByVal y As Double, ByVal viewScale As Double)
        If viewScale <= 0 Then Throw New ArgumentException("比例必须大于0")
        cx = x : cy = y : scale = viewScale
        backDirty = True
    End Sub

    Public Sub GetCurView(ByRef x As Double, ByRef y As Double, ByRef viewScale As Double)
        x = cx : y = cy : viewScale = scale
    End Sub

    Public Sub SrcToReal(ByVal sx As Integer, ByVal sy As Integer, ByRef x As Double, ByRef y As Double)
        x = (sx - viewW / 2) / scale + cx
        y = (viewH / 2 - sy) / scale + cy
    End Sub

    Public Sub RealToSrc(ByVal x As Double, ByVal y As Double, ByRef sx As Double, ByRef sy As Double)
        sx = (x - cx) * scale + viewW / 2
        sy = viewH / 2 - (y - cy) * scale
    End Sub

    Public Sub RealToFile(ByVal x As Double, ByVal y As Double, ByRef fx As Integer, ByRef fy As Integer)
        fx = CInt(MapObject.ToFile(x))
        fy = CInt(MapObject.ToFile(y))
    End Sub

    Public Sub FileToReal(ByVal fx As Integer, ByVal fy As Integer, ByRef x As Double, ByRef y As Double)
        x = fx
        y = fy
    End Sub

    Private Function Raw(ByVal sx As Integer, ByVal sy As Integer) As PtD
        Dim p As PtD
        SrcToReal(sx, sy, p.X, p.Y)
        Return p
    End Function

    Private Function ToScreen(ByVal p As PtD) As PointF
        Return New PointF(CSng((p.X - cx) * scale + viewW / 2), CSng(viewH / 2 - (p.Y - cy) * scale))
    End Function

    Private Function ViewBox() As BoxD
        Dim a As PtD = Raw(0, 0), b As PtD = Raw(viewW, viewH)
        Return New BoxD(a.X, a.Y, b.X, b.Y)
    End Function

    ''' <summary>Fits the view to the objects of the given layers (Nothing or empty: every layer).</summary>
    Public Sub ViewAll(ByRef fnos() As Integer)
        Dim b As BoxD = Nothing, any As Boolean = False
        For Each l As MapLayer In layers
            If fnos IsNot Nothing AndAlso fnos.Length > 0 AndAlso Array.IndexOf(fnos, l.Fno) < 0 Then Continue For
            For Each o As MapObject In l.Objects.Values
                Dim m As BoxD = o.Mbr()
                b = If(any, New BoxD(Math.Min(b.XMin, m.XMin), Math.Min(b.YMin, m.YMin), Math.Max(b.XMax, m.XMax), Math.Max(b.YMax, m.YMax)), m)
                any = True
            Next
        Next
        If Not any Then Return
        FitBox(b)
    End Sub

    Private Sub FitBox(ByVal b As BoxD)
        cx = (b.XMin + b.XMax) / 2 : cy = (b.YMin + b.YMax) / 2
        Dim w As Double = b.XMax - b.XMin, h As Double = b.YMax - b.YMin
        If viewW > 0 AndAlso viewH > 0 AndAlso (w > 0 OrElse h > 0) Then
            scale = Math.Min(If(w > 0, viewW / (w * 1.1), Double.MaxValue), If(h > 0, viewH / (h * 1.1), Double.MaxValue))
        End If
        backDirty = True
    End Sub

    ''' <summary>Zooms around (x, y): a negative delta zooms in by a quarter, a positive one out.</summary>
    Public Sub MouseWheel(ByVal x As Integer, ByVal y As Integer, ByVal delta As Integer)
        If delta = 0 Then Return
        Dim p As PtD = Raw(x, y)
        scale = If(delta < 0, scale * 1.25, scale / 1.25)
        cx = p.X - (x - viewW / 2) / scale
        cy = p.Y - (viewH / 2 - y) / scale
        backDirty = True
        PaintScreen()
    End Sub

    ''' <summary>Centres the view on the object and selects it; ret 1 when it was found.</summary>
    Public Sub LocateGraphyObj(ByVal fno As Integer, ByVal fid As Integer, ByRef ret As Integer)
        Dim o As MapObject = FindObj(fno, fid)
        If o Is Nothing Then
            ret = 0
            Return
        End If
        Dim b As BoxD = o.Mbr()
        Dim v As BoxD = ViewBox()
        If b.XMax - b.XMin > v.XMax - v.XMin OrElse b.YMax - b.YMin > v.YMax - v.YMin Then
            FitBox(b)
        Else
            cx = (b.XMin + b.XMax) / 2 : cy = (b.YMin + b.YMax) / 2
        End If
        selection.Clear()
        selection.Add(New KeyValuePair(Of Integer, Integer)(fno, fid))
        backDirty = True
        ret = 1
        PaintScreen()
    End Sub
#End Region

#Region "selection"
    Private Function IsSelected(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Return selection.Contains(New KeyValuePair(Of Integer, Integer)(fno, fid))
    End Function

    ''' <summary>Layers the select tool and snaps work on: the valid layers (all when none), shown and selectable.</summary>
    Private Function Pickable(ByVal l As MapLayer) As Boolean
        If validLayers.Count > 0 AndAlso Not validLayers.Contains(l.Fno) Then Return False
        Return l.Selected = 1 AndAlso LayerShown(l)
    End Function

    Public Sub ClearSelected(ByVal repaint As Integer)
        selection.Clear()
        backDirty = True
        If repaint = 1 Then PaintScreen()
    End Sub

    Public Sub AppendSelected(ByVal fno As Integer, ByVal fid As Integer, ByVal repaint As Integer)
        If FindObj(fno, fid) Is Nothing OrElse IsSelected(fno, fid) Then Return
        selection.Add(New KeyValuePair(Of Integer, Integer)(fno, fid))
        backDirty = True
        If repaint = 1 Then PaintScreen()
    End Sub

    Public Sub RemoveSelected(ByVal fno As Integer, ByVal fid As Integer, ByVal repaint As Integer)
        If selection.Remove(New KeyValuePair(Of Integer, Integer)(fno, fid)) Then backDirty = True
        If repaint = 1 Then PaintScreen()
    End Sub

    ''' <summary>The selection as fno, fid pairs (Nothing when empty).</summary>
    Public Sub GetSelectedObj(ByRef value As Object)
        Dim r As New List(Of Integer)
        For Each s As KeyValuePair(Of Integer, Integer) In selection
            r.Add(s.Key) : r.Add(s.Value)
        Next
        value = ToArrayOrNothing(r)
    End Sub

    ''' <summary>Selects every object of layer fno (-1: of every pickable layer).</summary>
    Public Sub SelectAllObj(ByVal fno As Integer)
        For Each l As MapLayer In layers
            If fno = -1 AndAlso Not Pickable(l) Then Continue For
            If fno <> -1 AndAlso l.Fno <> fno Then Continue For
            For Each o As MapObject In l.Objects.Values
                If l.Shows(o) AndAlso Not IsSelected(l.Fno, o.Fid) Then selection.Add(New KeyValuePair(Of Integer, Integer)(l.Fno, o.Fid))
            Next
        Next
        backDirty = True
        PaintScreen()
    End Sub

    ''' <summary>
    ''' Selects at the screen point x, y (x2 = -1) or in the screen box x, y - x2, y2, on layer fno (-1: the
    ''' pickable layers) and pen code (-1: any). flag 0 replaces the selection, 1 adds to it.
    ''' </summary>
    Public Sub SelectLayerGraphy(ByVal x As Integer, ByVal y As Integer, ByVal fno As Integer, ByVal penCode As Integer,
                                 ByVal x2 As Integer, ByVal y2 As Integer, ByVal flag As Integer)
        If flag = 0 Then selection.Clear()
        If x2 = -1 Then
            Dim hit As KeyValuePair(Of Integer, Integer)
            If HitTest(x, y, fno, penCode, hit) AndAlso Not selection.Contains(hit) Then selection.Add(hit)
        Else
            SelectWindow(Raw(x, y), Raw(x2, y2), fno, penCode)
        End If
        backDirty = True
        PaintScreen()
    End Sub

    ''' <summary>The object a Ctrl press took out of the selection (fno -1 when it took none).</summary>
    Public Sub GetCtrlFid(ByRef fno As Integer, ByRef fid As Integer)
        fno = ctrlFno : fid = ctrlFid
    End Sub

    ''' <summary>The topmost shown object under the screen point on layer fno (-1: the pickable layers).</summary>
    Private Function HitTest(ByVal sx As Integer, ByVal sy As Integer, ByVal fno As Integer, ByVal penCode As Integer,
                             ByRef hit As KeyValuePair(Of Integer, Integer)) As Boolean
        Dim p As PtD = Raw(sx, sy)
        Dim tol As Double = HitPixels / scale
        For i As Integer = layers.Count - 1 To 0 Step -1
            Dim l As MapLayer = layers(i)
            If fno = -1 AndAlso Not Pickable(l) Then Continue For
            If fno <> -1 AndAlso (l.Fno <> fno OrElse Not LayerShown(l)) Then Continue For
            For Each o As MapObject In l.Objects.Values.Reverse()
                If penCode <> -1 AndAlso o.Pen <> penCode Then Continue For
                If Not l.Shows(o) OrElse Not o.Mbr().Inflate(tol).Contains(p.X, p.Y) Then Continue For
                If o.DistanceTo(p.X, p.Y) <= tol OrElse (o.Pattern > 0 AndAlso o.ContainsPoint(p.X, p.Y)) OrElse
                   (o.Code = 17 AndAlso o.ContainsPoint(p.X, p.Y)) Then
                    hit = New KeyValuePair(Of Integer, Integer)(l.Fno, o.Fid)
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    Private Sub SelectWindow(ByVal a As PtD, ByVal b As PtD, ByVal fno As Integer, ByVal penCode As Integer)
        Dim box As New BoxD(a.X, a.Y, b.X, b.Y)
        For Each l As MapLayer In layers
            If fno = -1 AndAlso Not Pickable(l) Then Continue For
            If fno <> -1 AndAlso (l.Fno <> fno OrElse Not LayerShown(l)) Then Continue For
            For Each o As MapObject In l.Objects.Values
                If penCode <> -1 AndAlso o.Pen <> penCode Then Continue For
                If l.Shows(o) AndAlso o.TouchesBox(box) AndAlso Not IsSelected(l.Fno, o.Fid) Then
                    selection.Add(New KeyValuePair(Of Integer, Integer)(l.Fno, o.Fid))
                End If
            Next
        Next
    End Sub
#End Region

#Region "traced input"
    Private Function IsDrawTool() As Boolean
        Return _tool >= 2 AndAlso _tool <= 9
    End Function

    ''' <summary>Points a tool takes before its trace is complete (0: it runs until ended by the right button).</summary>
    Private Function PointsToFinish() As Integer
        Select Case _tool
            Case 4, 6 : Return 1
            Case 2, 7, 8 : Return 2
            Case 9 : Return 3
        End Select
        Return 0
    End Function

    Public Sub ResetTrace()
        fixedPts.Clear()
        hasFloating = False
        traceDone = False
        snapped = False
        _mouseFunc = 0
    End Sub

    ''' <summary>Adds a fixed point given in screen and file coordinates (the screen pair is not needed).</summary>
    Public Sub AddTracePt(ByVal sx As Integer, ByVal sy As Integer, ByVal fx As Integer, ByVal fy As Integer)
        Dim p As PtD
        FileToReal(fx, fy, p.X, p.Y)
        fixedPts.Add(p)
    End Sub

    ''' <summary>
    ''' The trace: the fixed points and then the floating point, count in n and value an Integer array of all
    ''' screen x,y pairs followed by all file x,y pairs.
    ''' </summary>
    Public Sub GetTracePS(ByRef n As Integer, ByRef value As Object)
        Dim ps As New List(Of PtD)(fixedPts)
        If hasFloating Then ps.Add(floating)
        n = ps.Count
        Dim v(n * 4 - 1) As Integer
        For i As Integer = 0 To n - 1
            Dim sx, sy As Double
            RealToSrc(ps(i).X, ps(i).Y, sx, sy)
            v(i * 2) = CInt(Math.Round(sx)) : v(i * 2 + 1) = CInt(Math.Round(sy))
            RealToFile(ps(i).X, ps(i).Y, v(n * 2 + i * 2), v(n * 2 + i * 2 + 1))
        Next
        value = v
    End Sub

    ''' <summary>Moves the floating point to the snapped position under the screen point.</summary>
    Public Sub GetCapturePT(ByVal x As Integer, ByVal y As Integer)
        If traceDone Then
            fixedPts.Clear()
            traceDone = False
        End If
        floating = Capture(x, y)
        hasFloating = True
        PaintScreen()
    End Sub

    ''' <summary>
    ''' The real point for a screen point after the snaps switched on: end points, crossings, midpoints, the foot of
    ''' the perpendicular from the last fixed point, the nearest point of a line, in that order; then the polar
    ''' snap to the horizontal or vertical through the last fixed point.
    ''' </summary>
    Private Function Capture(ByVal sx As Integer, ByVal sy As Integer) As PtD
        Dim p As PtD = Raw(sx, sy)
        snapped = False
        Dim tol As Double = SnapPixels / scale
        Dim near As New List(Of MapObject)
        Dim area As BoxD = New BoxD(p.X, p.Y, p.X, p.Y).Inflate(tol)
        If FocusCaptured = 1 OrElse CrossCaptured = 1 OrElse mediaPtCaptured = 1 OrElse uprightCaptured = 1 OrElse LineCaptured = 1 Then
            For Each l As MapLayer In layers
                If l.Captured <> 1 OrElse Not LayerShown(l) Then Continue For
                For Each o As MapObject In l.Objects.Values
                    If l.Shows(o) AndAlso o.Mbr().Intersects(area) AndAlso o.DistanceTo(p.X, p.Y) <= tol Then near.Add(o)
                Next
            Next
        End If
        Dim best As PtD, bestD As Double = tol
        Dim found As Boolean = False
        Dim consider As Action(Of PtD) = Sub(c As PtD)
                           Dim d As Double = MapObject.Dist(c, p)
                           If d <= bestD Then best = c : bestD = d : found = True
                       End Sub
        If FocusCaptured = 1 Then
            For Each o As MapObject In near
                o.Vertices().ForEach(consider)
            Next
        End If
        If Not found AndAlso CrossCaptured = 1 Then
            Dim segs As New List(Of PtD())
            For Each o As MapObject In near
                For Each l As List(Of PtD) In o.Outlines()
                    For i As Integer = 0 To l.Count - 2
                        segs.Add(New PtD() {l(i), l(i + 1)})
                    Next
                Next
            Next
            For i As Integer = 0 To segs.Count - 1
                For j As Integer = i + 1 To segs.Count - 1
                    Dim c As PtD
                    If MapObject.Cross(segs(i)(0), segs(i)(1), segs(j)(0), segs(j)(1), c) Then consider(c)
                Next
            Next
        End If
        If Not found AndAlso mediaPtCaptured = 1 Then
            For Each o As MapObject In near
                o.MidPoints().ForEach(consider)
            Next
        End If
        If Not found AndAlso uprightCaptured = 1 AndAlso fixedPts.Count > 0 Then
            Dim last As PtD = fixedPts(fixedPts.Count - 1)
            For Each o As MapObject In near
                For Each s As PtD() In o.Segments()
                    Dim f As PtD
                    If MapObject.Foot(s(0), s(1), last, f) Then consider(f)
                Next
            Next
        End If
        If Not found AndAlso LineCaptured = 1 Then
            For Each o As MapObject In near
                For Each l As List(Of PtD) In o.Outlines()
                    For i As Integer = 0 To l.Count - 2
                        consider(MapObject.Nearest(l(i), l(i + 1), p))
                    Next
                Next
            Next
        End If
        If found Then
            snapped = True
            Return best
        End If
        If AxisCaptured = 1 AndAlso fixedPts.Count > 0 Then
            Dim last As PtD = fixedPts(fixedPts.Count - 1)
            Dim dx As Double = p.X - last.X, dy As Double = p.Y - last.Y
            If Math.Abs(dy) <= Math.Abs(dx) * Math.Tan(5 * Math.PI / 180) Then Return New PtD(p.X, last.Y)
            If Math.Abs(dx) <= Math.Abs(dy) * Math.Tan(5 * Math.PI / 180) Then Return New PtD(last.X, p.Y)
        End If
        Return p
    End Function

    Public Sub MouseDown(ByVal button As Integer, ByVal x As Integer, ByVal y As Integer)
        buttonDown = button
        downX = x : downY = y : lastX = x : lastY = y
        dragged = False
        ' a typed offset applies to the point of this press only
        pendingX = offsetX : pendingY = offsetY
        offsetX = 0 : offsetY = 0
        If button = CInt(MouseButtons.Middle) OrElse (_tool = 1 AndAlso button = CInt(MouseButtons.Left)) Then
            _mouseFunc = -2
            Return
        End If
        ctrlFno = -1
        If _tool = 0 AndAlso button = CInt(MouseButtons.Left) AndAlso ctrlKey = 1 Then
            Dim hit As KeyValuePair(Of Integer, Integer)
            If HitTest(x, y, -1, -1, hit) AndAlso selection.Remove(hit) Then
                ctrlFno = hit.Key : ctrlFid = hit.Value
                backDirty = True
                PaintScreen()
            End If
            Return
        End If
        If IsDrawTool() AndAlso Not traceDone Then
            floating = Capture(x, y)
            hasFloating = True
        End If
    End Sub

    ''' <summary>flag 0 is a move of the cursor; flag 5 only lays out the hint again.</summary>
    Public Sub MouseMove(ByVal flag As Integer, ByVal x As Integer, ByVal y As Integer)
        tipX = x : tipY = y
        If flag <> 5 Then
            If _mouseFunc = -2 AndAlso buttonDown <> 0 Then
                cx -= (x - lastX) / scale
                cy += (y - lastY) / scale
                If Math.Abs(x - downX) > 2 OrElse Math.Abs(y - downY) > 2 Then dragged = True
                backDirty = True
            ElseIf IsDrawTool() Then
                If traceDone Then
                    fixedPts.Clear()
                    traceDone = False
                End If
                floating = Capture(x, y)
                hasFloating = True
            ElseIf _tool = 0 Then
                floating = Raw(x, y)
                hasFloating = True
            End If
            lastX = x : lastY = y
        End If
        PaintScreen()
    End Sub

    Public Sub MouseUp(ByVal button As Integer, ByVal x As Integer, ByVal y As Integer)
        If _mouseFunc = -2 Then _mouseFunc = 0
        buttonDown = 0
    End Sub

    Public Sub MouseClick(ByVal button As Integer, ByVal x As Integer, ByVal y As Integer)
        If dragged OrElse _tool = 1 OrElse button = CInt(MouseButtons.Middle) Then
            dragged = False
            Return
        End If
        Dim left As Boolean = (button = CInt(MouseButtons.Left))
        If _tool = 0 Then
            If left AndAlso ctrlKey = 1 Then Return
            If Not left Then
                If _mouseFunc = -4 Then _mouseFunc = 0
            ElseIf _mouseFunc = -4 Then
                SelectWindow(winStart, Raw(x, y), -1, -1)
                _mouseFunc = -1
                floating = Raw(x, y) : hasFloating = True
                backDirty = True
            Else
                _mouseFunc = 0
                Dim hit As KeyValuePair(Of Integer, Integer)
                If HitTest(x, y, -1, -1, hit) Then
                    If Not selection.Contains(hit) Then selection.Add(hit)
                    backDirty = True
                Else
                    winStart = Raw(x, y)
                    floating = winStart : hasFloating = True
                    _mouseFunc = -4
                End If
            End If
        ElseIf IsDrawTool() Then
            If left Then
                If traceDone Then
                    fixedPts.Clear()
                    traceDone = False
                End If
                Dim p As PtD = Capture(x, y)
                p = New PtD(p.X + pendingX, p.Y + pendingY)
                fixedPts.Add(p)
                floating = p : hasFloating = (_tool <> 9)
                Dim need As Integer = PointsToFinish()
                If need > 0 AndAlso fixedPts.Count >= need Then
                    traceDone = True
                    hasFloating = False
                End If
            ElseIf PointsToFinish() = 0 AndAlso fixedPts.Count > 0 Then
                traceDone = True
            Else
                fixedPts.Clear()
            End If
        End If
        pendingX = 0 : pendingY = 0
        PaintScreen()
    End Sub

    Public Sub MouseDClick(ByVal x As Integer, ByVal y As Integer)
        If _tool = 0 Then
            Dim hit As KeyValuePair(Of Integer, Integer)
            If HitTest(x, y, -1, -1, hit) AndAlso Not selection.Contains(hit) Then
                selection.Add(hit)
                backDirty = True
            End If
        ElseIf PointsToFinish() = 0 AndAlso fixedPts.Count > 0 Then
            traceDone = True
        End If
        PaintScreen()
    End Sub

    ''' <summary>Esc drops the trace (and an open selection window), Backspace the last fixed point, the arrow keys move the view.</summary>
    Public Sub KeyPress(ByVal code As Integer)
        Select Case code
            Case 27
                ResetTrace()
            Case 8
                If fixedPts.Count > 0 AndAlso Not traceDone Then fixedPts.RemoveAt(fixedPts.Count - 1)
            Case 37 : cx -= viewW / 8 / scale : backDirty = True
            Case 39 : cx += viewW / 8 / scale : backDirty = True
            Case 38 : cy += viewH / 8 / scale : backDirty = True
            Case 40 : cy -= viewH / 8 / scale : backDirty = True
            Case Else
                Return
        End Select
        PaintScreen()
    End Sub

    ''' <summary>The hint beside the cursor: its kind (CadLib.TipType; 5 keeps the values and only moves the box), label, values and active box.</summary>
    Public Sub SetTipInfo(ByVal type As Integer, ByVal label As String, ByVal value1 As String, ByVal value2 As String,
                          ByVal inputBox As Integer, ByVal x As Integer, ByVal y As Integer)
        tipFrozen = (type = 5)
        If Not tipFrozen Then tipType = type
        tipLabel = If(label, "") : tipV1 = If(value1, "") : tipV2 = If(value2, "")
        tipBox = inputBox
        tipX = x : tipY = y
    End Sub

    ''' <summary>
    ''' The hint's values for the cursor: for the next-position hint the length and the angle (degrees,
    ''' anticlockwise from the X axis, as MathClass.GetEndPoint takes it negated) from the last fixed point; for the position hint the
    ''' cursor's real x and y. tx, ty is where the input box goes.
    ''' </summary>
    Public Sub GetTipValue(ByRef value1 As String, ByRef value2 As String, ByRef angle As Double, ByRef tx As Integer, ByRef ty As Integer)
        If Not tipFrozen AndAlso hasFloating Then
            If tipType = 3 AndAlso fixedPts.Count > 0 Then
                Dim last As PtD = fixedPts(fixedPts.Count - 1)
                Dim a As Double = Math.Atan2(floating.Y - last.Y, floating.X - last.X) * 180 / Math.PI
                If a < 0 Then a += 360
                tipAngle = Math.Round(a)
                If tipAngle >= 360 Then tipAngle -= 360
                tipV1 = CStr(CInt(MapObject.Dist(last, floating)))
                tipV2 = tipAngle & " 度"
            ElseIf tipType = 4 Then
                tipV1 = CStr(CInt(floating.X))
                tipV2 = CStr(CInt(floating.Y))
            End If
        End If
        value1 = tipV1 : value2 = tipV2 : angle = tipAngle
        tx = tipX + 16 + If(tipBox = 2, 80, 0)
        ty = tipY + 16
    End Sub
#End Region

#Region "painting"
    ''' <summary>Pending drawing of the caller in this screen box; the next paint restores it from the drawing.</summary>
    Public Sub AddClip(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        ' every paint copies the whole drawing to the panel, which covers the box
    End Sub

    ''' <summary>1 draws the layers again, 2 shows the drawing as it is (redrawn only after changes).</summary>
    Public Sub MapPaint(ByVal mode As Integer)
        If mode = 1 Then backDirty = True
        PaintScreen()
    End Sub

    Private Function LayerShown(ByVal l As MapLayer) As Boolean
        If l.Visible <> 1 Then Return False
        Dim denominator As Double = 1 / scale
        Return denominator >= l.MinScale AndAlso denominator <= l.MaxScale
    End Function

    Private Sub PaintScreen()
        If _appMode <> 2 OrElse hwnd = IntPtr.Zero OrElse viewW <= 0 OrElse viewH <= 0 Then Return
        If backDirty OrElse back Is Nothing Then RenderBack()
        Using frame As New Bitmap(back)
            Using g As Graphics = Graphics.FromImage(frame)
                DrawOverlay(g)
            End Using
            Using target As Graphics = Graphics.FromHwnd(hwnd)
                target.DrawImageUnscaled(frame, 0, 0)
            End Using
        End Using
    End Sub

    Private Sub RenderBack()
        If back Is Nothing OrElse back.Width <> viewW OrElse back.Height <> viewH Then
            If back IsNot Nothing Then back.Dispose()
            back = New Bitmap(viewW, viewH)
        End If
        Dim view As BoxD = ViewBox()
        Using g As Graphics = Graphics.FromImage(back)
            g.Clear(BackColor)
            For Each l As MapLayer In layers
                If Not LayerShown(l) Then Continue For
                For Each o As MapObject In l.Objects.Values
                    If l.Shows(o) AndAlso o.Mbr().Intersects(view) Then DrawObject(g, l, o, IsSelected(l.Fno, o.Fid))
                Next
            Next
        End Using
        backDirty = False
    End Sub

    Private Shared Function ToColor(ByVal packed As Integer) As Color
        Return Color.FromArgb(255, (packed >> 16) And 255, (packed >> 8) And 255, packed And 255)
    End Function

    ''' <summary>The object's pen; a selected object takes the pen after its own when the layer has one.</summary>
    Private Shared Function MakePen(ByVal l As MapLayer, ByVal code As Integer, ByVal selected As Boolean) As Pen
        Dim r As MapResource = l.GetPen(If(selected, code + 1, code))
        If r IsNot Nothing Then Return New Pen(ToColor(r.Color), Math.Max(1, r.Width))
        r = l.GetPen(code)
        Dim p As Pen = If(r IsNot Nothing, New Pen(ToColor(r.Color), Math.Max(1, r.Width)), New Pen(ToColor(l.PenColor), Math.Max(1, l.PenWidth)))
        If selected Then p.DashStyle = DashStyle.Dash
        Return p
    End Function

    Private Shared Function MakeBrush(ByVal l As MapLayer, ByVal code As Integer, ByVal selected As Boolean) As Brush
        Dim r As MapResource = l.GetBrush(If(selected AndAlso l.GetBrush(code + 1) IsNot Nothing, code + 1, code))
        Dim pattern As Integer = If(r Is Nothing, l.BrushPattern, r.Pattern)
        Dim fore As Color = ToColor(If(r Is Nothing, l.BrushFore, r.Color))
        Dim bk As Color = ToColor(If(r Is Nothing, l.BrushBack, r.BackColor))
        If pattern <= 0 Then Return Nothing
        If pattern = 1 Then Return New SolidBrush(fore)
        Return New HatchBrush(CType((pattern - 2) Mod 53, HatchStyle), fore, bk)
    End Function

    Private Sub DrawObject(ByVal g As Graphics, ByVal l As MapLayer, ByVal o As MapObject, ByVal selected As Boolean)
        Using pen As Pen = MakePen(l, o.Pen, selected)
            Dim brush As Brush = If(o.Pattern > 0 AndAlso o.IsClosed(), MakeBrush(l, o.Pattern, selected), Nothing)
            Try
                Select Case o.Code
                    Case 17
                        Dim px As Single = CSng(o.Param(1) * scale)
                        If px >= 2 AndAlso o.Caption <> "" Then
                            Dim at As PointF = ToScreen(New PtD(o.Param(3), o.Param(4)))
                            Using f As New Font(FontFamily.GenericSansSerif, px, GraphicsUnit.Pixel), b As New SolidBrush(pen.Color)
                                g.TranslateTransform(at.X, at.Y)
                                g.RotateTransform(CSng(o.Param(0)))
                                g.DrawString(o.Caption, f, b, 0, 0)
                                g.ResetTransform()
                            End Using
                        End If
                    Case 41
                        Dim at As PointF = ToScreen(New PtD(o.Param(0), o.Param(1)))
                        Using f As New Font(If(l.GraphyFont = "", FontFamily.GenericSansSerif.Name, l.GraphyFont), Math.Max(1, l.GraphySize), GraphicsUnit.Pixel),
                              b As New SolidBrush(ToColor(l.GraphyFontColor))
                            Dim s As String = ChrW(l.GraphySymbol)
                            Dim sz As SizeF = g.MeasureString(s, f)
                            g.DrawString(s, f, b, at.X - sz.Width / 2, at.Y - sz.Height / 2)
                        End Using
                    Case 26
                        Dim a As PointF = ToScreen(New PtD(o.Param(0), o.Param(1))), c As PointF = ToScreen(New PtD(o.Param(2), o.Param(3)))
                        Dim r As New RectangleF(Math.Min(a.X, c.X), Math.Min(a.Y, c.Y), Math.Abs(c.X - a.X), Math.Abs(c.Y - a.Y))
                        If brush IsNot Nothing Then g.FillEllipse(brush, r)
                        g.DrawEllipse(pen, r)
                    Case 11, 61
                        ' with Y turned over on screen, the arc's angles are the screen's (clockwise) angles
                        Dim arc As ArcD = o.ArcOf(0)
                        Dim a As PointF = ToScreen(New PtD(arc.Box.XMin, arc.Box.YMax)), c As PointF = ToScreen(New PtD(arc.Box.XMax, arc.Box.YMin))
                        If c.X - a.X >= 1 AndAlso c.Y - a.Y >= 1 Then
                            g.DrawArc(pen, New RectangleF(a.X, a.Y, c.X - a.X, c.Y - a.Y), CSng(arc.StartAng), CSng(arc.Sweep()))
                        End If
                    Case Else
                        If brush IsNot Nothing Then
                            Dim ring As PointF() = o.Ring().Select(AddressOf ToScreen).ToArray()
                            If ring.Length >= 3 Then g.FillPolygon(brush, ring)
                        End If
                        For Each line As List(Of PtD) In o.Outlines()
                            Dim ps As PointF() = line.Select(AddressOf ToScreen).ToArray()
                            If ps.Length >= 2 Then g.DrawLines(pen, ps)
                        Next
                End Select
                If l.ShowLabels = 1 AndAlso o.Code <> 17 AndAlso o.Caption <> "" AndAlso 1 / scale <= l.LabelMinView Then
                    Dim m As BoxD = o.Mbr()
                    Dim at As PointF = ToScreen(New PtD((m.XMin + m.XMax) / 2, (m.YMin + m.YMax) / 2))
                    Using f As New Font(If(l.LabelFont = "", FontFamily.GenericSansSerif.Name, l.LabelFont), Math.Max(1, l.LabelSize), GraphicsUnit.Point),
                          b As New SolidBrush(ToColor(l.LabelColor))
                        g.DrawString(o.Caption, f, b, at)
                    End Using
                End If
            Finally
                If brush IsNot Nothing Then brush.Dispose()
            End Try
        End Using
    End Sub

    Private Sub DrawOverlay(ByVal g As Graphics)
        Using pen As New Pen(Color.White) With {.DashStyle = DashStyle.Dash}
            If _tool = 0 AndAlso _mouseFunc = -4 AndAlso hasFloating Then
                Dim a As PointF = ToScreen(winStart), b As PointF = ToScreen(floating)
                g.DrawRectangle(pen, Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Abs(b.X - a.X), Math.Abs(b.Y - a.Y))
            ElseIf IsDrawTool() Then
                Dim ps As New List(Of PointF)(fixedPts.Select(AddressOf ToScreen))
                If hasFloating Then ps.Add(ToScreen(floating))
                If ps.Count >= 2 Then
                    Dim a As PointF = ps(0), b As PointF = ps(ps.Count - 1)
                    If _tool = 7 Then
                        g.DrawRectangle(pen, Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Abs(b.X - a.X), Math.Abs(b.Y - a.Y))
                    ElseIf _tool = 8 Then
                        g.DrawEllipse(pen, Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Abs(b.X - a.X), Math.Abs(b.Y - a.Y))
                    Else
                        g.DrawLines(pen, ps.ToArray())
                    End If
                End If
                If snapped AndAlso hasFloating Then
                    Dim s As PointF = ToScreen(floating)
                    g.DrawRectangle(Pens.Yellow, s.X - 4, s.Y - 4, 8, 8)
                End If
            End If
        End Using
        If tipType <> 0 Then
            Dim text As String = tipLabel
            If tipType >= 2 Then text &= " " & tipV1
            If tipType = 3 OrElse tipType = 4 Then text &= " , " & tipV2
            Using f As New Font(FontFamily.GenericSansSerif, 9), b As New SolidBrush(Color.Yellow)
                g.DrawString(text, f, b, tipX + 16, tipY - 16)
            End Using
        End If
    End Sub
#End Region
End Class
