' Routes input events from the 2D drawing surface, and optionally from a 3D view, to whichever
' editing tool object is active. It also switches that tool by a component-type value and keeps
' the property panel's category and class combo boxes in step with it. Init must run first: it
' stores the CAD core and 3D component and fills the shared globals sysPath, g_db and
' g_ProperParam. Load then binds the canvas and subscribes the forwarding handlers.
' SetComponentMode calls Leave on the old tool, builds the new one, updates the panel through
' SetCtlProper, and installs the tool through SetCurComponet, which gives it the shared references
' before its Init. 3D click handlers are attached and detached through AddHandlerIn3D, Exit3DEdit
' and the CAD2D and EscToCAD2D modes, and CancelSelected widens a deselection to every feature
' number of the same component.
Imports CadLib
Imports CPT3D
Imports SqlDB
Imports Func
Imports Cad3DLib

''' <summary>
''' One instance owns the active tool, but the mode fields below are Shared, so every instance reads
''' and writes the same current mode.
''' </summary>
Public Class ReckonFormClass
    Public CadObj As CadCore
    Public CPT3D As CPT3DClass
    ''' <summary>
    ''' Holds the 3D view only while CAD3D mode is on. It is taken from CPT3D.GetCad3D and set back
    ''' to Nothing when returning to 2D. Every 3D handler method checks it for Nothing before
    ''' attaching or removing anything.
    ''' </summary>
    Private Cad3D As Core3D = Nothing
    ''' <summary>
    ''' Copied from sysPath in Init and handed to each tool by SetCurComponet.
    ''' </summary>
    Public ProjectPath As String

    ''' <summary>
    ''' The tool that receives every forwarded event. While it is Nothing, text, key, mouse and
    ''' left-click events are dropped.
    ''' </summary>
    Private CurComponet As BaseComponet
    ''' <summary>
    ''' Shared across instances. SetComponentMode copies the old value into
    ''' NoneComponetClass.PreComponent before overwriting it, and SetCtlProper and ComponentDClick
    ''' both read it.
    ''' </summary>
    Public Shared CurComponentType As ComponentType
    Public Shared EditFno As Integer
    ''' <summary>
    ''' True while the 3D double-click and right-click handlers are attached to Cad3D. It lets
    ''' AddHandlerIn3D subscribe only once and Exit3DEdit unsubscribe only what was subscribed. A
    ''' second AddHandler would deliver each 3D click to the tool twice.
    ''' </summary>
    Private bAddHandler As Boolean = False

    ''' <summary>
    ''' Must run before Load and SetComponentMode. It writes module-level globals that other methods
    ''' here read: sysPath for the background layer path, and g_ProperParam for the property panel
    ''' in SetFunctionCPT, SetCtlProper and ComponentDClick.
    ''' </summary>
    Public Sub Init(ByVal theCadObj As CadCore, ByVal theCPT3D As CPT3DClass, ByVal Path As String, ByVal dbData As DbClass, ByVal ProperParam As UserCtlProper)
        CadObj = theCadObj
        CPT3D = theCPT3D
        sysPath = Path
        g_db = dbData
        g_ProperParam = ProperParam
        ' ProjectPath and sysPath start out equal. Only ProjectPath is passed to tools; the
        ' background layer is read from sysPath.
        ProjectPath = sysPath
    End Sub
    ''' <summary>
    ''' Returns False without subscribing any handler if CadObj is missing, the graphics binding
    ''' fails, or the empty background layer cannot be added. After a False result no canvas event
    ''' reaches a tool. The background layer file is sysPath followed by the
    ''' data\default\CadEmpty.DAM subpath.
    ''' </summary>
    Public Function Load(ByRef drawForm As Form, ByRef drawPanel As Panel) As Boolean
        If CadObj Is Nothing OrElse Not CadObj.SetGraphyObj(drawForm, drawPanel, -1) Then Return False
        If CadObj.AddLayer(sysPath & "\data\default\CadEmpty.DAM", "back", 10000, -1) = False Then
            MsgBox("Add CadEmpty Layer error")
            Return False
        End If
        ' Each call adds another subscription for all nine events, so Load should run once per
        ' CadObj. Otherwise every event is forwarded to the tool once per call.
        AddHandler CadObj.ComponentTextEnter, AddressOf ComponentTextEnter
        AddHandler CadObj.ComponentLeftClick, AddressOf ComponentLeftClick
        AddHandler CadObj.ComponentRightClick, AddressOf ComponentRightClick
        AddHandler CadObj.ComponentMouseMove, AddressOf ComponentMouseMove
        AddHandler CadObj.ComponentKeyPress, AddressOf ComponentKeyPress
        AddHandler CadObj.ComponentMouseUp, AddressOf ComponentMouseUp
        AddHandler CadObj.ComponentMouseDown, AddressOf ComponentMouseDown
        AddHandler CadObj.CancelSelected, AddressOf CancelSelected
        AddHandler CadObj.ComponentDClick, AddressOf ComponentDClick
        ' Gives the drawing panel keyboard focus before the first repaint, so key presses go to
        ' the canvas rather than to another control.
        drawPanel.Focus()
        CadObj.Repaint(1)
        Return True
    End Function
    ''' <summary>
    ''' Used by the delete, change-name and height modes so their tools also get clicks picked in
    ''' the 3D view. The pick restriction is reset to 0 even when no 3D view exists. A 3D
    ''' double-click is routed to ComponentLeftClick, so the tool treats it exactly like a 2D left
    ''' click.
    ''' </summary>
    Public Sub AddHandlerIn3D()
        CPT3D.SetPickRestrict(0)
        If Cad3D Is Nothing Then Exit Sub
        If bAddHandler = False Then
            AddHandler Cad3D.ComponentLeftDoubleClick, AddressOf ComponentLeftClick
            AddHandler Cad3D.ComponentRightClick, AddressOf ComponentRightClick
            bAddHandler = True
        End If

        ' Runs on every call, even when the handlers were already attached, so entering one of
        ' these modes always leaves 3D rotation.
        Cad3D.ExitCAD3DRotate()
    End Sub
    ''' <summary>
    ''' Does nothing unless a 3D view exists and its click handlers are attached. The key-press
    ''' handler is not removed here; it belongs to the CAD3D, CAD2D and EscToCAD2D branches of
    ''' SetComponentMode.
    ''' </summary>
    Public Sub Exit3DEdit()
        If Cad3D Is Nothing OrElse Not bAddHandler Then Exit Sub
        RemoveHandler Cad3D.ComponentLeftDoubleClick, AddressOf ComponentLeftClick
        RemoveHandler Cad3D.ComponentRightClick, AddressOf ComponentRightClick
        bAddHandler = False
        ' Detaches the current tool from the 3D view so it no longer draws or picks there after
        ' the handlers are gone.
        If Not CurComponet Is Nothing Then CurComponet.Cad3D = Nothing
    End Sub
    ''' <summary>
    ''' Installs a tool as the target of all forwarded events. The context menu, tip and status text
    ''' left by the previous tool are cleared first. The references are assigned before Init is
    ''' called, so the tool's Init can already use CadObj, Cad3D, ProjectPath and this object.
    ''' Passing Nothing leaves no active tool, and forwarded events are then ignored.
    ''' </summary>
    Public Sub SetCurComponet(ByRef obj As BaseComponet)
        CadObj.PanelDraw.ContextMenuStrip = Nothing
        CadObj.SetTipInfo(TipType.TIP_NONE, "", "")
        CadObj.SetStatusTip("")
        CurComponet = obj
        If CurComponet IsNot Nothing Then
            CurComponet.CadObj = CadObj
            CurComponet.Cad3D = Cad3D
            CurComponet.ProjectPath = ProjectPath
            CurComponet.ReckonObj = Me
            CurComponet.Init()
        End If
        If CurComponet Is Nothing Then Exit Sub
    End Sub
    Private Sub ComponentTextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If Not CurComponet Is Nothing Then CurComponet.TextEnter(Value1, Value2)
    End Sub
    ''' <summary>
    ''' When no tool is active, a right click still clears the context menu, tip and status text
    ''' through SetCurComponet(Nothing); ret is left as the caller passed it.
    ''' </summary>
    Private Sub ComponentRightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Not CurComponet Is Nothing Then
            CurComponet.RightClick(X, Y, ret)
        Else
            SetCurComponet(Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Also receives 3D double-clicks once AddHandlerIn3D has subscribed it to Cad3D.
    ''' </summary>
    Private Sub ComponentLeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Not CurComponet Is Nothing Then CurComponet.LeftClick(X, Y, ret)
    End Sub
    ''' <summary>
    ''' Mouse move, down and up pass only the point to the tool. The ret flag from the CAD core is
    ''' never set for these three events.
    ''' </summary>
    Private Sub ComponentMouseMove(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Not CurComponet Is Nothing Then CurComponet.MouseMove(New Point(X, Y))
    End Sub
    ''' <summary>
    ''' Acts only in None mode, and only when the CAD core has both a selected feature number and a
    ''' selected id. A throwaway NoneComponetClass expands the selection into
    ''' SetToolClass.SelectFnos and adds those objects to the selection. The property panel then
    ''' shows the first entry of the expanded list together with the first selected id.
    ''' </summary>
    Private Sub ComponentDClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If CurComponentType = ComponentType.None Then
            Dim tmpComponent As New NoneComponetClass
            tmpComponent.CadObj = CadObj
            If CadObj.SelectFno Is Nothing Then Exit Sub
            If CadObj.SelectFid Is Nothing Then Exit Sub
            tmpComponent.SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos)
            tmpComponent.AddSelectObj(SetToolClass.SelectFnos, CadObj.SelectFid, False)
            ' Index 0 is used for both arrays, so with several objects selected only the first
            ' one's properties are displayed.
            g_ProperParam.SetCurObjproperty(SetToolClass.SelectFnos(0), CadObj.SelectFid(0))
            CadObj.Repaint(1)
        End If
    End Sub
    ''' <summary>
    ''' A component is drawn as several feature layers that share one fid, so deselecting any one of
    ''' them must deselect the others too. GetFNO maps the incoming fno to a value compared against
    ''' each class's layer constants to find the family. Feature numbers that match no branch leave
    ''' the selection unchanged.
    ''' </summary>
    Private Sub CancelSelected(ByVal fno As Integer, ByVal fid As Integer)
        Dim tmpFno As Integer = LayerObjectClass.GetFNO(fno)
        If tmpFno = AxesClass.FNO OrElse tmpFno = AxesClass.FNO1 OrElse tmpFno = AxesClass.FNO2 OrElse tmpFno = AxesClass.FFNO1 OrElse
            tmpFno = AxesClass.FNO3 OrElse tmpFno = AxesClass.FNO4 OrElse tmpFno = AxesClass.FFNO2 OrElse tmpFno = AxesClass.OFNO OrElse
            tmpFno = AxesClass.OFFNO OrElse tmpFno = AxesClass.FNO5 Then
            AxesCancelSelected(fno, fid)
        ElseIf tmpFno = BaseClass.TJCNO OrElse tmpFno = BaseClass.TJCNO1 OrElse
            tmpFno = BaseClass.TJCNO2 OrElse tmpFno = BaseClass.TJFCNO Then
            TTJCancelSelected(fno, fid)
        ElseIf tmpFno = DJCTClass.CTCNO Then
            CadObj.RemoveSelected(fno, fid, True)
            CadObj.RemoveSelected(fno + 1, fid, True)
        ElseIf tmpFno = DJCTClass.CTFCNO Then
            CadObj.RemoveSelected(fno, fid, True)
            CadObj.RemoveSelected(fno - 1, fid, True)
        ElseIf tmpFno = DrawJCLClass.JCLCNO OrElse tmpFno = DrawJCLClass.JCLCNO1 OrElse
            tmpFno = DrawJCLClass.JCLFCNO OrElse tmpFno = DrawJCLClass.JCLMSCNO Then
            JCLCancelSelected(fno, fid)
            Exit Sub
        ElseIf tmpFno = LayMTJClass.MTCNO Then
            CadObj.RemoveSelected(fno, fid, True)
            CadObj.RemoveSelected(fno + 1, fid, True)
        ElseIf tmpFno = LayMTJClass.MTFCNO Then
            CadObj.RemoveSelected(fno - 1, fid, True)
            CadObj.RemoveSelected(fno, fid, True)
        ElseIf tmpFno = WallClass.QCNO OrElse tmpFno = WallClass.QCNO1 OrElse
               tmpFno = WallClass.QCNO2 OrElse tmpFno = WallClass.QFCNO Then
            WallCancelSelected(fno, fid)
        ElseIf tmpFno = DoorClass.MCNO OrElse tmpFno = DoorClass.MCNO1 OrElse
               tmpFno = DoorClass.MFCNO Then
            DoorCancelSelected(fno, fid)
        ElseIf tmpFno = PoleClass.ZCNO OrElse tmpFno = PoleClass.ZFCNO Then
            PoleCancelSelected(fno, fid)
        ElseIf tmpFno = GirderClass.LCNO OrElse tmpFno = GirderClass.LCNO1 OrElse tmpFno = GirderClass.LFCNO OrElse
               tmpFno = GirderClass.MSCNO Then
            GirderCancelSelected(fno, fid)
        ElseIf tmpFno = QFGGirderClass.QFGLCNO OrElse tmpFno = QFGGirderClass.QFGLCNO1 OrElse tmpFno = QFGGirderClass.QFGLFCNO Then
            QFGGirderCancelSelected(fno, fid)
        ElseIf tmpFno = BoardClass.PBCNO OrElse tmpFno = BoardClass.PBFCNO Then
            BoardCancelSelected(fno, fid)
        ElseIf tmpFno = DecorateClass.ZSCNO OrElse tmpFno = DecorateClass.ZSFCNO OrElse tmpFno = DecorateClass.ZSLABCNO Then
            DecorateCancelSelected(fno, fid)
        ElseIf tmpFno = WQJSJClass.JSJCNO OrElse tmpFno = WQJSJClass.JSJFCNO Then
            JSJCancelSelected(fno, fid)
        ElseIf tmpFno = JZMJClass.JZMJCNO OrElse tmpFno = JZMJClass.JZMJFCNO Then
            JZMJCancelSelected(fno, fid)
        ElseIf tmpFno = AssistanCPTClass.ACNO Then
            CadObj.RemoveSelected(fno, fid, True)
        End If
    End Sub
    ''' <summary>
    ''' Deselects all ten axis layers for this fid, including the clicked one. Each target is fno +
    ''' (constant - GetFNO(fno)), which keeps whatever difference fno has beyond its GetFNO value.
    ''' For example, if fno equals its GetFNO value the targets are exactly the ten constants; if
    ''' fno is that value plus d, each target is its constant plus d.
    ''' </summary>
    Private Sub AxesCancelSelected(ByVal fno As Integer, ByVal fid As Integer)
        Dim tmpFno As Integer = LayerObjectClass.GetFNO(fno)
        CadObj.RemoveSelected(fno + (AxesClass.FNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (AxesClass.FNO1 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (AxesClass.FNO2 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (AxesClass.FFNO1 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (AxesClass.FNO3 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (AxesClass.FNO4 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (AxesClass.FFNO2 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (AxesClass.OFNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (AxesClass.OFFNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (AxesClass.FNO5 - tmpFno), fid, True)
    End Sub
    ''' <summary>
    ''' Same offset scheme as AxesCancelSelected, applied to the four layers of this family.
    ''' </summary>
    Private Sub TTJCancelSelected(ByVal fno As Integer, ByVal fid As Integer)
        Dim tmpFno As Integer = LayerObjectClass.GetFNO(fno)
        CadObj.RemoveSelected(fno + (BaseClass.TJCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (BaseClass.TJCNO1 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (BaseClass.TJCNO2 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (BaseClass.TJFCNO - tmpFno), fid, True)
    End Sub
    ''' <summary>
    ''' Clears the four layers of this family with the same offset scheme. CancelSelected exits
    ''' right after this call.
    ''' </summary>
    Private Sub JCLCancelSelected(ByVal fno As Integer, ByVal fid As Integer)
        Dim tmpFno As Integer = LayerObjectClass.GetFNO(fno)
        CadObj.RemoveSelected(fno + (DrawJCLClass.JCLCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (DrawJCLClass.JCLCNO1 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (DrawJCLClass.JCLFCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (DrawJCLClass.JCLMSCNO - tmpFno), fid, True)
    End Sub
    ''' <summary>
    ''' Clears the four layers of this family using the same constant-minus-GetFNO offset.
    ''' </summary>
    Private Sub WallCancelSelected(ByVal fno As Integer, ByVal fid As Integer)
        Dim tmpFno As Integer = LayerObjectClass.GetFNO(fno)
        CadObj.RemoveSelected(fno + (WallClass.QCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (WallClass.QCNO1 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (WallClass.QCNO2 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (WallClass.QFCNO - tmpFno), fid, True)
    End Sub
    ''' <summary>
    ''' Clears the three layers of this family, keeping fno's offset from its GetFNO value.
    ''' </summary>
    Private Sub DoorCancelSelected(ByVal fno As Integer, ByVal fid As Integer)
        Dim tmpFno As Integer = LayerObjectClass.GetFNO(fno)
        CadObj.RemoveSelected(fno + (DoorClass.MCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (DoorClass.MCNO1 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (DoorClass.MFCNO - tmpFno), fid, True)
    End Sub
    ''' <summary>
    ''' Two-layer family: the clicked layer and its partner are both cleared with the same offset.
    ''' </summary>
    Private Sub PoleCancelSelected(ByVal fno As Integer, ByVal fid As Integer)
        Dim tmpFno As Integer = LayerObjectClass.GetFNO(fno)
        CadObj.RemoveSelected(fno + (PoleClass.ZCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (PoleClass.ZFCNO - tmpFno), fid, True)
    End Sub
    ''' <summary>
    ''' Clears the four layers of this family, computing each target by the same offset as above.
    ''' </summary>
    Private Sub GirderCancelSelected(ByVal fno As Integer, ByVal fid As Integer)
        Dim tmpFno As Integer = LayerObjectClass.GetFNO(fno)
        CadObj.RemoveSelected(fno + (GirderClass.LCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (GirderClass.LCNO1 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (GirderClass.LFCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (GirderClass.MSCNO - tmpFno), fid, True)
    End Sub
    ''' <summary>
    ''' Two-layer family, cleared with the same offset scheme.
    ''' </summary>
    Private Sub BoardCancelSelected(ByVal fno As Integer, ByVal fid As Integer)
        Dim tmpFno As Integer = LayerObjectClass.GetFNO(fno)
        CadObj.RemoveSelected(fno + (BoardClass.PBCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (BoardClass.PBFCNO - tmpFno), fid, True)
    End Sub
    ''' <summary>
    ''' Clears the three layers of this family with the same offset.
    ''' </summary>
    Private Sub DecorateCancelSelected(ByVal fno As Integer, ByVal fid As Integer)
        Dim tmpFno As Integer = LayerObjectClass.GetFNO(fno)
        CadObj.RemoveSelected(fno + (DecorateClass.ZSCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (DecorateClass.ZSFCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (DecorateClass.ZSLABCNO - tmpFno), fid, True)
    End Sub
    ''' <summary>
    ''' Two-layer family, cleared with the same offset scheme.
    ''' </summary>
    Private Sub JSJCancelSelected(ByVal fno As Integer, ByVal fid As Integer)
        Dim tmpFno As Integer = LayerObjectClass.GetFNO(fno)
        CadObj.RemoveSelected(fno + (WQJSJClass.JSJCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (WQJSJClass.JSJFCNO - tmpFno), fid, True)
    End Sub
    ''' <summary>
    ''' Two-layer family, cleared with the same offset scheme.
    ''' </summary>
    Private Sub JZMJCancelSelected(ByVal fno As Integer, ByVal fid As Integer)
        Dim tmpFno As Integer = LayerObjectClass.GetFNO(fno)
        CadObj.RemoveSelected(fno + (JZMJClass.JZMJCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (JZMJClass.JZMJFCNO - tmpFno), fid, True)
    End Sub
    ''' <summary>
    ''' Clears the three layers of this family with the same offset.
    ''' </summary>
    Private Sub QFGGirderCancelSelected(ByVal fno As Integer, ByVal fid As Integer)
        Dim tmpFno As Integer = LayerObjectClass.GetFNO(fno)
        CadObj.RemoveSelected(fno + (QFGGirderClass.QFGLCNO - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (QFGGirderClass.QFGLCNO1 - tmpFno), fid, True)
        CadObj.RemoveSelected(fno + (QFGGirderClass.QFGLFCNO - tmpFno), fid, True)
    End Sub
    Private Sub ComponentKeyPress(ByVal key As Integer)
        If Not CurComponet Is Nothing Then CurComponet.KeyPress(key)
    End Sub
    Private Sub ComponentMouseDown(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Not CurComponet Is Nothing Then CurComponet.MouseDown(New Point(X, Y))
    End Sub
    Private Sub ComponentMouseUp(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Not CurComponet Is Nothing Then CurComponet.MouseUp(New Point(X, Y))
    End Sub
    ''' <summary>
    ''' Refills the panel's category text and class list while keeping the user's current choice
    ''' where possible. If the current ComboClass text appears in the new list, that index is
    ''' reselected and the grid's current row is remembered. Otherwise the first entry is selected
    ''' and the grid is left as is. For example, with list {"A","B","C"}, current text "B" and grid
    ''' row 4 current, SelectedIndex becomes 1 and the current cell becomes row 4, column 2.
    ''' </summary>
    Private Sub SetFunctionCPT(ByVal combotype As String, ByVal comboClass() As String)
        ' An empty list returns at once, leaving the combo boxes and grid untouched.
        If comboClass Is Nothing Or comboClass.Length = 0 Then Exit Sub
        Dim i As Integer = 0
        Dim j As Integer = -1
        Dim n As Integer
        For n = 0 To comboClass.Length - 1
            If comboClass(n) = g_ProperParam.ComboClass.Text Then
                i = n
                ' With no current grid row, j stays -1 and the final step that restores the grid
                ' cell is skipped.
                If g_ProperParam.gridComponent.CurrentRow Is Nothing Then
                    Exit For
                End If
                j = g_ProperParam.gridComponent.CurrentRow.Index
                Exit For
            End If
        Next n
        g_ProperParam.ComboType.Text = combotype
        ' The old items are replaced, not merged, so after this call the class combo holds only
        ' the given entries.
        g_ProperParam.ComboClass.Items.Clear()
        g_ProperParam.ComboClass.Items.AddRange(comboClass)
        g_ProperParam.ComboClass.SelectedIndex = i
        ' j is set only when the previous class text matched, so a changed class never moves the
        ' grid selection.
        If j = -1 Then Exit Sub
        g_ProperParam.gridComponent.CurrentCell = g_ProperParam.gridComponent.Rows(j).Cells(2)
    End Sub
    ''' <summary>
    ''' Switches on the shared CurComponentType, which SetComponentMode has already set to the same
    ''' value as mode. For a drawing tool it loads that tool's category and class list, then locks
    ''' the category combo. The class combo stays enabled where the tool lets the user pick among
    ''' entries, such as the wall, door-window, pole and girder lists.
    ''' </summary>
    Private Sub SetCtlProper(ByVal mode As ComponentType)
        Select Case CurComponentType
            ' None and all axis modes unlock both combos without changing their contents.
            Case ComponentType.None
                g_ProperParam.ComboType.Enabled = True
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.AxesDraw, ComponentType.AxesMove, ComponentType.AxesDelete, ComponentType.AxesCombin,
                ComponentType.AxesLineAdd, ComponentType.AxesLineDel, ComponentType.AxesLineMove, ComponentType.AxesLineRotate,
                ComponentType.AxesRename, ComponentType.AxesLock, ComponentType.AxesExtenLine
                g_ProperParam.ComboType.Enabled = True
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.DJCT, ComponentType.DJCTOff, ComponentType.DJCTEddy
                Call SetFunctionCPT("基础", New String() {"独立基础(桩承台)"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.DrawTTJ
                Call SetFunctionCPT("基础", New String() {"条形基础(桩承台)"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.MTJ, ComponentType.OffMTJ, ComponentType.UnionMTJ, ComponentType.QGMTJ
                Call SetFunctionCPT("基础", New String() {"满堂基础(桩承台)"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.JCL, ComponentType.BaseOffJCL, ComponentType.BreakJCL, ComponentType.JCLSize
                Call SetFunctionCPT("基础", New String() {"基础梁"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.DBFS
                Call SetFunctionCPT("基础", New String() {"底板防水"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.CBFS
                Call SetFunctionCPT("基础", New String() {"侧壁防水"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.SKFS
                Call SetFunctionCPT("基础", New String() {"上口防水"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.dbhjd
                Call SetFunctionCPT("基础", New String() {"底板后浇带"})
                g_ProperParam.ComboType.Enabled = False
                ' One of the single-entry cases that still leaves the class combo enabled, like
                ' LayConnerPC and OutWallFS below.
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.JKKW, ComponentType.JKQG, ComponentType.JKHB
                Call SetFunctionCPT("基础", New String() {"基坑开挖"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.JSJ, ComponentType.JSJEddy
                Call SetFunctionCPT("基础", New String() {"集水井"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            ' Eight wall modes share one ten-entry list. If the user's current wall class is in
            ' it, SetFunctionCPT keeps that choice selected.
            Case ComponentType.DrawWall, ComponentType.CreateWall, ComponentType.WallCopy,
                ComponentType.WallOff, ComponentType.ArcWall, ComponentType.DTJB, ComponentType.WallExTend, ComponentType.ArcWallThree
                Call SetFunctionCPT("墙,栏板(杆)", New String() {"砌体外墙", "砌体内墙", "砼外墙", "砼内墙", "电梯井墙", "间壁墙", "砖基础", "栏板", "栏杆", "幕墙"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.LabMCD
                Call SetFunctionCPT("门窗洞", New String() {"门", "窗", "洞", "飘窗", "门联窗"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.MidLabMCD
                Call SetFunctionCPT("门窗洞", New String() {"门", "窗", "洞"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.LayConnerPC
                Call SetFunctionCPT("门窗洞", New String() {"转角飘窗"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.DrawZ, ComponentType.OffSet, ComponentType.ManyOffSet, ComponentType.CreatePole,
                ComponentType.EddySet, ComponentType.AutoPoleSet
                Call SetFunctionCPT("柱", New String() {"框架柱", "构造柱", "墙柱"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.DrawGirder, ComponentType.DrawArcGirder, ComponentType.DrawArcGirder1, ComponentType.OffGirder,
                ComponentType.CreateGirder, ComponentType.BreakGirder, ComponentType.SetTipGirder, ComponentType.GirderSize,
                ComponentType.GirderExtend, ComponentType.UnionGirder
                Call SetFunctionCPT("梁", New String() {"框架梁", "次梁", "独立梁", "连梁"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.LabLoopGirder
                Call SetFunctionCPT("圈,反,过梁", New String() {"圈梁"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.LabReverseGirder, ComponentType.DrawReverseGirder
                Call SetFunctionCPT("圈,反,过梁", New String() {"反梁"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.LabCrossGirder, ComponentType.AutoGirder, ComponentType.GirderLay
                Call SetFunctionCPT("圈,反,过梁", New String() {"过梁"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.DrawCT, ComponentType.CTLay
                Call SetFunctionCPT("圈,反,过梁", New String() {"窗台"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.WallPole
                Call SetFunctionCPT("圈,反,过梁", New String() {"墙构造柱"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.StyleBoard, ComponentType.BoardQG, ComponentType.UnionBoard, ComponentType.SetBoard,
                ComponentType.OffBoard, ComponentType.BoardWD
                Call SetFunctionCPT("板,楼梯", New String() {"平板"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.Stairs
                Call SetFunctionCPT("板,楼梯", New String() {"楼梯"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.RoomDeco
                Call SetFunctionCPT("装饰", New String() {"房间"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.OutWallDeco
                Call SetFunctionCPT("装饰", New String() {"外墙面"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.LabPoleDeco
                Call SetFunctionCPT("装饰", New String() {"独立柱面"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.FloorGroundDeco
                Call SetFunctionCPT("装饰", New String() {"楼地面"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.CeilingDeco
                Call SetFunctionCPT("装饰", New String() {"天棚"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            ' WMDeco and TipHomeHight share this branch, and WMQJ below applies identical settings
            ' in its own branch.
            Case ComponentType.WMDeco, ComponentType.TipHomeHight
                Call SetFunctionCPT("装饰", New String() {"屋面"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.WMQJ
                Call SetFunctionCPT("装饰", New String() {"屋面"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.DrawDeco
                Call SetFunctionCPT("装饰", New String() {"楼地面", "天棚"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.GirderDeco
                Call SetFunctionCPT("装饰", New String() {"梁侧装饰"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.IntWallDeco
                Call SetFunctionCPT("装饰", New String() {"内墙面"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            ' The only listed drawing mode that leaves both the category and class combos enabled.
            Case ComponentType.TipCeiling
                Call SetFunctionCPT("装饰", New String() {"天棚"})
                g_ProperParam.ComboType.Enabled = True
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.TJXDeco
                Call SetFunctionCPT("装饰", New String() {"踢脚线"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.TBWC
                Call SetFunctionCPT("墙体保温", New String() {"砼墙内保温", "砖墙内保温"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.GirderBW
                Call SetFunctionCPT("墙体保温", New String() {"梁内保温"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.PoleBW
                Call SetFunctionCPT("墙体保温", New String() {"柱内保温"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.OutWallFS
                Call SetFunctionCPT("墙体保温", New String() {"外墙防水"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.OutWallBW
                ' OutWallBW and CreateBW reuse the same two-entry list as TBWC, with the class
                ' combo left enabled.
                Call SetFunctionCPT("墙体保温", New String() {"砼墙内保温", "砖墙内保温"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.CreateBW
                Call SetFunctionCPT("墙体保温", New String() {"砼墙内保温", "砖墙内保温"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = True
            Case ComponentType.WQJSJ
                Call SetFunctionCPT("杂项", New String() {"外墙脚手架"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.JZMJ
                Call SetFunctionCPT("杂项", New String() {"建筑面积"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.FGJZMJ
                Call SetFunctionCPT("杂项", New String() {"建筑面积"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.JZMJXS
                Call SetFunctionCPT("杂项", New String() {"建筑面积"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.PZCD
                Call SetFunctionCPT("杂项", New String() {"平整场地"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.JSJXS
                Call SetFunctionCPT("杂项", New String() {"外墙脚手架"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.lbqhjd
                Call SetFunctionCPT("杂项", New String() {"梁板墙后浇带"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.KTB
                Call SetFunctionCPT("杂项", New String() {"空调板"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.MGSS
                Call SetFunctionCPT("杂项", New String() {"明沟散水"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            Case ComponentType.YX
                Call SetFunctionCPT("杂项", New String() {"腰线"})
                g_ProperParam.ComboType.Enabled = False
                g_ProperParam.ComboClass.Enabled = False
            ' Any mode not listed unlocks both combos and leaves their contents as they were, for
            ' example delete, CAD3D, the change modes and the calculation modes.
            Case Else
                g_ProperParam.ComboType.Enabled = True
                g_ProperParam.ComboClass.Enabled = True
        End Select
    End Sub
    ''' <summary>
    ''' The order of steps matters. The old tool's Leave runs first, while it still holds its
    ''' references. The previous mode is then recorded and the new mode stored, and the selection is
    ''' cleared so the new tool starts with nothing selected. Finally the new tool is chosen, the
    ''' panel is updated, and the tool is installed. A mode handled by Case Else returns after the
    ''' selection is cleared, before the panel and tool are updated.
    ''' </summary>
    Public Sub SetComponentMode(ByVal mode As ComponentType)
        If Not CurComponet Is Nothing Then CurComponet.Leave()

        ' Lets the None tool know which mode was active before this switch.
        NoneComponetClass.PreComponent = CurComponentType
        CurComponentType = mode
        CadObj.ClearSelected(True)
        ' Stays Nothing for AxesCombin and AxesLock, for CAD3D when no 3D view is returned, and
        ' for CAD3DRotate outside 3D. SetCurComponet(Nothing) then leaves no active tool.
        Dim newComponet As BaseComponet = Nothing
        Select Case CurComponentType
            Case ComponentType.None
                CadObj.SetTool(ToolInfo.TOOL_NONE, Nothing, True)
                newComponet = New NoneComponetClass
                ' Returning to None also removes the 3D click handlers, so 3D picks stop reaching
                ' tools.
                Exit3DEdit()
            Case ComponentType.CAD3D
                ' Only the key-press handler is attached on entering 3D. The click handlers are
                ' attached later by AddHandlerIn3D. The in3DState flag set here is what the
                ' CAD3DRotate case checks.
                Cad3D = CPT3D.GetCad3D()
                If Not Cad3D Is Nothing Then
                    AddHandler Cad3D.ComponentKeyPress, AddressOf ComponentKeyPress
                    CadObj.in3DState = True
                    newComponet = New NoneComponetClass
                End If
            Case ComponentType.CAD2D
                CadObj.in3DState = False
                CadObj.SetTool(ToolInfo.TOOL_NONE, Nothing, True)
                newComponet = New NoneComponetClass
                ' Removal order matters because Exit3DEdit and the key-press RemoveHandler both
                ' need the Cad3D reference. It is therefore cleared last, after the 3D view has
                ' been exited.
                If Not Cad3D Is Nothing Then
                    CPT3D.Exit3D()
                    Exit3DEdit()
                    RemoveHandler Cad3D.ComponentKeyPress, AddressOf ComponentKeyPress
                    Cad3D = Nothing
                End If
                ' Runs whether or not a 3D view existed, so the 2D canvas is laid out again after
                ' every switch to this mode.
                CadObj.Resize()
            Case ComponentType.EscToCAD2D
                CadObj.in3DState = False
                CadObj.SetTool(ToolInfo.TOOL_NONE, Nothing, True)
                newComponet = New NoneComponetClass
                ' Handlers are removed only when CPT3D.EscExit3D reports success. If it returns
                ' False, Cad3D and its handlers stay in place even though in3DState is already
                ' False. The body repeats what Exit3DEdit does and also drops the key-press
                ' handler.
                If Not Cad3D Is Nothing AndAlso CPT3D.EscExit3D() Then
                    RemoveHandler Cad3D.ComponentKeyPress, AddressOf ComponentKeyPress
                    RemoveHandler Cad3D.ComponentLeftDoubleClick, AddressOf ComponentLeftClick
                    RemoveHandler Cad3D.ComponentRightClick, AddressOf ComponentRightClick
                    bAddHandler = False
                    If Not CurComponet Is Nothing Then CurComponet.Cad3D = Nothing
                    Cad3D = Nothing
                End If
                CadObj.Resize()
            Case ComponentType.AxesDraw
                newComponet = New DrawAxesClass
            Case ComponentType.AxesMove
                newComponet = New AxesMove
            Case ComponentType.AxesDelete
                newComponet = New AxesDelete
            ' No tool is built for AxesCombin or AxesLock. SetCtlProper still unlocks both combos,
            ' and the active tool becomes Nothing.
            Case ComponentType.AxesCombin
            Case ComponentType.AxesLineAdd
                newComponet = New AxeslineAddClass
            Case ComponentType.AxesLineDel
                newComponet = New AxesLineDelClass
            Case ComponentType.AxesLineMove
                newComponet = New AxesLineMoveClass
            Case ComponentType.AxesLineRotate
                newComponet = New AxeslineRotateClass
            Case ComponentType.AxesRename
                newComponet = New AxesReNameClass
            Case ComponentType.AxesLock
            Case ComponentType.AxesExtenLine
                newComponet = New AxesExtenLineClass
            Case ComponentType.DJCT
                newComponet = New DJCTClass
            Case ComponentType.DrawTTJ
                newComponet = New DrawTTJClass
            Case ComponentType.MTJ
                newComponet = New LayMTJClass
            Case ComponentType.TipMTJ
                newComponet = New MTJTipClass
            Case ComponentType.JCL
                newComponet = New DrawJCLClass
            Case ComponentType.DJCTOff
                newComponet = New DJCTOffClass
            Case ComponentType.DJCTEddy
                newComponet = New DJCTEddyClass
            Case ComponentType.BaseOffJCL
                newComponet = New BaseOffGirder
            Case ComponentType.OffMTJ
                newComponet = New OffMTJClass
            Case ComponentType.DBFS
                newComponet = New DBFSClass
            Case ComponentType.CBFS
                newComponet = New CBFSClass
            Case ComponentType.SKFS
                newComponet = New SKFSClass
            Case ComponentType.UnionMTJ
                newComponet = New UnionMTJClass
            Case ComponentType.QGMTJ
                newComponet = New MTJQGClass
            Case ComponentType.BreakJCL
                newComponet = New BreakJCLClass
            Case ComponentType.dbhjd
                newComponet = New dbhjdClass
            Case ComponentType.JKKW
                newComponet = New JKKWClass
            Case ComponentType.JKQG
                newComponet = New JKKWQGClass
            Case ComponentType.JKHB
                newComponet = New UnionJKKWClass
            Case ComponentType.JSJ
                newComponet = New LayJSJClass
            Case ComponentType.JSJEddy
                newComponet = New JSJEddyClass
            Case ComponentType.JCLSize
                newComponet = New JCLSizeClass
            Case ComponentType.DrawWall
                newComponet = New DrawWallClass
            Case ComponentType.CreateWall
                newComponet = New CreateWallClass
            Case ComponentType.WallCopy
                newComponet = New WalllCopyClass
            Case ComponentType.WallOff
                newComponet = New WallOffClass
            Case ComponentType.ArcWall
                newComponet = New DrawArcWallClass
            Case ComponentType.ArcWallThree
                newComponet = New DrawArcWallClass1
            Case ComponentType.DTJB
                newComponet = New DTJBClass
            Case ComponentType.WallExTend
                newComponet = New WallExtendClass
            Case ComponentType.CopyDTJB
                newComponet = New DTJBCopyClass
            Case ComponentType.LabMCD
                newComponet = New SetMCDClass
            Case ComponentType.MidLabMCD
                newComponet = New MidLayMCDClass
            Case ComponentType.LayConnerPC
                newComponet = New LayConnerPCClass
            Case ComponentType.DrawZ
                newComponet = New DrawZClass
            Case ComponentType.OffSet
                newComponet = New OffSetClass
            Case ComponentType.ManyOffSet
                newComponet = New ManyOffSetClass
            Case ComponentType.CreatePole
                newComponet = New PoleCreateClass
            Case ComponentType.EddySet
                newComponet = New ConnerSetClass
            Case ComponentType.AutoPoleSet
                newComponet = New AutoPoleClass
            Case ComponentType.DrawGirder
                newComponet = New DrawGirderClass
            Case ComponentType.DrawArcGirder
                newComponet = New DrawArcGirderClass
            Case ComponentType.DrawArcGirder1
                newComponet = New DrawArcGirderClass1
            Case ComponentType.LabLoopGirder
                newComponet = New LayLoopGirderClass
            Case ComponentType.LabReverseGirder
                newComponet = New LayReverseGirderClass
            Case ComponentType.LabCrossGirder
                newComponet = New CrossGirderClass
            Case ComponentType.AutoLoopGirder
                newComponet = New AutoLoopGirderClass
            Case ComponentType.OffGirder
                newComponet = New GirderOffClass
            Case ComponentType.CreateGirder
                newComponet = New CreateGirderClass
            Case ComponentType.AutoGirder
                newComponet = New AutoGirderClass
            Case ComponentType.GirderLay
                newComponet = New GirderLayClass
            Case ComponentType.DrawCT
                newComponet = New SetCTClass
            Case ComponentType.CTLay
                newComponet = New CTLayClass
            Case ComponentType.DrawReverseGirder
                newComponet = New DrawReverseGirderClass
            Case ComponentType.BreakGirder
                newComponet = New BreakGirderClass
            Case ComponentType.UnionGirder
                newComponet = New UnionGirderClass
            Case ComponentType.SetTipGirder
                newComponet = New SetTipGirderClass
            Case ComponentType.GirderSize
                newComponet = New GirderSizeClass
            Case ComponentType.GirderExtend
                newComponet = New GirderExtendClass
            Case ComponentType.WallPole
                newComponet = New LayWallPoleClass
            Case ComponentType.GirderBreakEdit
                newComponet = New GirderBreakSizeClass
            Case ComponentType.GirderKD
                newComponet = New ChaKanKDGirderClass
            Case ComponentType.StyleBoard
                newComponet = New BoardStyleClass
            Case ComponentType.BoardQG
                newComponet = New BoardQGClass
            Case ComponentType.UnionBoard
                newComponet = New UnionBoardClass
            Case ComponentType.Stairs
                newComponet = New StairsClass
            Case ComponentType.SetBoard
                newComponet = New SetTipBoardClass
            Case ComponentType.OffBoard
                newComponet = New OffBoarddClass
            Case ComponentType.BoardWD
                newComponet = New BoardWDClass
            Case ComponentType.RoomDeco
                newComponet = New RoomDecoClass
            Case ComponentType.OutWallDeco
                newComponet = New OutWallDecoClass
            Case ComponentType.LabPoleDeco
                newComponet = New LabPoleDecoClass
            Case ComponentType.FloorGroundDeco
                newComponet = New FloorGroundDecoClass
            Case ComponentType.CeilingDeco
                newComponet = New CeilingDecoClass
            Case ComponentType.WMDeco
                newComponet = New WMDecoClass
            Case ComponentType.WMQJ
                newComponet = New WMQJClass
            Case ComponentType.TipHomeHight
                newComponet = New SetTipHomeClass
            Case ComponentType.DrawDeco
                newComponet = New DrawDecoClass
            Case ComponentType.GirderDeco
                newComponet = New GirderDecoClass
            Case ComponentType.IntWallDeco
                newComponet = New IntWallDecoClass
            Case ComponentType.TipCeiling
                newComponet = New TipCeilingClass
            Case ComponentType.TJXDeco
                newComponet = New TJXDecoClass
            Case ComponentType.TBWC
                newComponet = New TBWCClass
            Case ComponentType.GirderBW
                newComponet = New GirderBWClass
            Case ComponentType.PoleBW
                newComponet = New PoleBWClass
            Case ComponentType.OutWallFS
                newComponet = New LayOutWallFSClass
            Case ComponentType.OutWallBW
                newComponet = New OutWallBaoWenClass
            Case ComponentType.CreateBW
                newComponet = New CreateBWClass
            Case ComponentType.WQJSJ
                newComponet = New WQJSJClass
            Case ComponentType.JZMJ
                newComponet = New JZMJClass
            Case ComponentType.FGJZMJ
                newComponet = New FGJZMJClass
            Case ComponentType.JZMJXS
                newComponet = New JZMJXSClass
            Case ComponentType.PZCD
                newComponet = New PZCDClass
            Case ComponentType.JSJXS
                newComponet = New WQJSJXSClass
            Case ComponentType.lbqhjd
                newComponet = New LBQHJDClass
            Case ComponentType.KTB
                newComponet = New KTBClass
            Case ComponentType.MGSS
                newComponet = New MGSSClass
            Case ComponentType.YX
                newComponet = New YXClass
            Case ComponentType.ZDYArea
                newComponet = New DeFinedAreaClass
            ' Delete, ChangeName and ComHeight call AddHandlerIn3D before SetCurComponet runs, so
            ' the new tool receives the 3D view reference and 3D clicks. Other modes do not attach
            ' the handlers themselves. Handlers attached by an earlier mode stay in place until
            ' None, CAD2D or EscToCAD2D removes them.
            Case ComponentType.delete
                newComponet = New DeleteComponent
                AddHandlerIn3D()
            Case ComponentType.ChangeName
                newComponet = New ComChangeNameClass
                AddHandlerIn3D()
            Case ComponentType.ComHeight
                newComponet = New ComHeightClass
                AddHandlerIn3D()
            Case ComponentType.ComReBoard
                newComponet = New ComReBoardHeightClass
            Case ComponentType.ComDQ
                newComponet = New ZLQdqClass
            Case ComponentType.SCPTCal
                newComponet = New SingleCPTCalcClass
            Case ComponentType.CPTMoveByAxes
                newComponet = New CPTMoveByAxes
            Case ComponentType.MoveCPT
                newComponet = New MoveCPTClass
            Case ComponentType.Area3D
                newComponet = New AreaCPT3DClass
            Case ComponentType.WallCloseLine
                newComponet = New WallCloseLineDelClass
            Case ComponentType.JX
                newComponet = New JXClass
            Case ComponentType.AreaCopy
                newComponet = New AreaCopyClass
            Case ComponentType.zqsjd
                newComponet = New ZQsjdClass
            Case ComponentType.SomeCPTsCal
                newComponet = New SomeCPTsCalcClass
            Case ComponentType.AreaCollation
                newComponet = New AreaCollationClass
            Case ComponentType.AreaCopy1
                newComponet = New CopyAreaFloorClass
            Case ComponentType.SingleDel
                newComponet = New SingleDeleteClass
            Case ComponentType.GraphyOver
                newComponet = New FindOverGraphyClass
            Case ComponentType.ChangGirderColor
                newComponet = New ChangleGirderColorClass
            Case ComponentType.ComReMTJH
                newComponet = New ComReMTJHeightClass
            Case ComponentType.LineCPTBreak
                newComponet = New LineCPTBreakClass
            Case ComponentType.LineCPTUnion
                newComponet = New LineCPTUnionClass
            Case ComponentType.ZQszqd
                newComponet = New ZQszqdClass
            Case ComponentType.Rotate
                newComponet = New CPTRotateClass
            Case ComponentType.TQDTZ
                newComponet = New TQDTZClass
            Case ComponentType.gjCalc
                newComponet = New GJCalcClass
            Case ComponentType.DDTZ
                newComponet = New DDTZClass
            Case ComponentType.DJCADLay
                newComponet = New DJCADLayClass
            Case ComponentType.YCXS
                newComponet = New YinCangXianShiClass
            Case ComponentType.CKGJSX
                newComponet = New CKCPTProperClass
            Case ComponentType.Assistanc
                newComponet = New AssistanCPTClass
            Case ComponentType.ComSizeChangeClass
                newComponet = New ComSizeChangeClass
            Case ComponentType.SizeLen
                newComponet = New SizeLenClass
            Case ComponentType.CPTFind
                newComponet = New CPTFindClass
            Case ComponentType.Test
                newComponet = New TestClass
            Case ComponentType.CAD
                newComponet = New CADClass

            Case ComponentType.PoleChangle
                newComponet = New ZuChangleClass
            Case ComponentType.AxisChangle
                newComponet = New AxisChangleClass
            Case ComponentType.DLJChangle
                newComponet = New DLJCConverClass
            Case ComponentType.GirderChangle
                newComponet = New GirderConverClass
            Case ComponentType.JCLChangle
                newComponet = New JCLConverClass
            Case ComponentType.MCDChangle
                newComponet = New MCDConverClass
            ' Acts only while in 3D. The recursive call to None first calls Leave on the current
            ' tool, installs a NoneComponetClass, calls Exit3DEdit and sets CurComponentType to
            ' None. Back here, the rotate tool is built, SetCtlProper reads None and unlocks both
            ' combos, and SetCurComponet replaces the None tool. Outside 3D no tool is built,
            ' while CurComponentType remains CAD3DRotate.
            Case ComponentType.CAD3DRotate
                If CadObj.in3DState Then
                    SetComponentMode(ComponentType.None)
                    newComponet = New CAD3DRotateClass
                End If
            ' Unknown modes return here with CurComponentType already changed and the selection
            ' already cleared.
            Case Else
                Exit Sub
        End Select
        ' The panel is updated before the tool is installed, so the category and class are already
        ' set when the tool's Init runs.
        SetCtlProper(CurComponentType)
        Call SetCurComponet(newComponet)
    End Sub
End Class
