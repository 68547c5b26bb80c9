' Wraps one MxDraw ActiveX control in a CadDrawControl and gives the rest of the program one
' object for drawing, selection, layers, undo/redo and command execution. The constructor builds
' the control, links it back to this instance and creates the MangerLinkComponet that the grid,
' polar, ortho and object-snap properties forward to. Drawing methods hand geometry to the
' control, take back an object id and resolve it with ObjectIdToObject to return a typed entity.
' Commands go through the shared ExcuteCmdMgr, and CanCloseMainForm with CallBackClose holds a
' form close until any running command has ended.
Imports AxMxDrawXLib
Imports MxDrawXLib
Imports System.Windows.Forms
Imports RaldaZa.MxBase.MxGraphic
Imports RaldaZa.MxBase.Layer
Imports RaldaZa.MxBase.Command
Imports RaldaZa.MxBase.Block
Imports RaldaZa.MxBase.Hook
Public Class MxCadDraw
    Public Property Name As String
    Public PickObjControls As New List(Of CxLinkComponent)

    Public ReadOnly Property MangerLinkComponet As MangerLinkComponet

    ''' <summary>
    ''' Local copy returned by the DynPreviousInputPoint getter; the property only writes to the
    ''' control and never reads the point back from it.
    ''' </summary>
    Private _DynPreviousInputPoint As MxDrawPoint
    Public Property DynPt As MxDrawPoint
    Public Property MxDraw() As AxMxDrawX
    Public Property IsRuningCommand() As Boolean
    Public Property DynPreviousInputPoint As MxDrawPoint
        Get
            Return _DynPreviousInputPoint
        End Get
        Set(value As MxDrawPoint)
            ' Nothing clears the control's previous input point rather than passing a null point
            ' on; in both branches the local copy is updated afterwards, so the getter reports the
            ' last value set.
            If value Is Nothing Then
                MxCustomMethod.ClearPreviousInputPoint(MxDraw)
            Else
                MxCustomMethod.SetPreviousInputPoint(MxDraw, value)
            End If
            _DynPreviousInputPoint = value
        End Set
    End Property
  
    ''' <summary>
    ''' This property and the three after it read and write the control directly and keep no state
    ''' of their own.
    ''' </summary>
    Public Property EnableSelect As Boolean
        Get
            Return MxDraw.EnableIntelliSelect
        End Get
        Set(value As Boolean)
            MxDraw.EnableIntelliSelect = value
        End Set
    End Property
    '是否允许夹点编辑；
    Public Property EnableEditGripPoint As Boolean
        Get
            Return MxDraw.EditGripPoint
        End Get
        Set(value As Boolean)
            MxDraw.EditGripPoint = value
        End Set
    End Property
    '是否显示工具条；
    Public Property ShowToolBars As Boolean
        Get
            Return MxDraw.ShowToolBars
        End Get
        Set(value As Boolean)
            MxDraw.ShowToolBars = value
        End Set
    End Property
    '是否显示状态条；
    Public Property ShowStatusBar As Boolean
        Get
            Return MxDraw.ShowStatusBar
        End Get
        Set(value As Boolean)
            MxDraw.ShowStatusBar = value
        End Set
    End Property

    ''' <summary>
    ''' These four forward to MangerLinkComponet, which the constructor creates, so they work on any
    ''' constructed instance.
    ''' </summary>
    Public Property ShowGridMode As Boolean
        Get
            Return Me.MangerLinkComponet.ShowGridMode
        End Get
        Set(value As Boolean)
            Me.MangerLinkComponet.ShowGridMode = value
        End Set
    End Property
    Public Property ShowPoloarTracee As Boolean
        Get
            Return Me.MangerLinkComponet.ShowPoloarTracee
        End Get
        Set(value As Boolean)
            Me.MangerLinkComponet.ShowPoloarTracee = value
        End Set
    End Property
    Public Property ShowORTHOMODE As Boolean
        Get
            Return Me.MangerLinkComponet.ShowORTHOMODE
        End Get
        Set(value As Boolean)
            Me.MangerLinkComponet.ShowORTHOMODE = value
        End Set
    End Property
    Public Property ShowOSMODE As Boolean
        Get
            Return Me.MangerLinkComponet.ShowOSMODE
        End Get
        Set(value As Boolean)
            Me.MangerLinkComponet.ShowOSMODE = value
        End Set
    End Property

    ''' <summary>
    ''' Set to True by IsEscOrMouseRight on a right-click exit; nothing in this class sets it back
    ''' to False.
    ''' </summary>
    Public Property IsExitMouseRight As Boolean

    '判断当前命令是否是取消还是退出鼠标右键
    Public Function IsEscOrMouseRight() As Boolean

        ' Esc and right-click both count as an exit and return True; only right-click also sets
        ' IsExitMouseRight and clears the previous input point. Any other exit state returns False
        ' and changes nothing.
        Dim exitType As MxExitState = MxCustomMethod.GetExitCommandState(Me.MxDraw)
        If exitType = MxExitState.Esc OrElse exitType = MxExitState.MouseRight Then
            If exitType = MxExitState.MouseRight Then
                IsExitMouseRight = True

                Me.MxDraw.ClearPreviousInputPoint()
            End If
            Return True
        End If
        Return False
 
    End Function

    '按鼠标右键弹出的菜单
    Public Property MouseRightContextMenuStrip As ContextMenuStrip

    '取得已选择图形6
    Public Function GetSeletEntitys() As MxDrawEntity()
        MxDraw.MakeCurrentOcx() '让ocx 窗体获取焦点
        Return GraphicFilter.GetSelectEntity(Nothing)
    End Function


    '根据对象Id 转换成 MxDraw图形对象
    Public Function ObjectIdToEntity(id As Long) As MxDrawEntity
        ' Negative ids are made positive before the lookup, so -42 and 42 both resolve object 42;
        ' an object that is not an entity comes back as Nothing through TryCast.
        Dim cusID As Long = Math.Abs(id)
        Dim ent As MxDrawEntity = TryCast(MxDraw.ObjectIdToObject(cusID), MxDrawEntity)
        Return ent
    End Function
    '根据nandle  句柄 转换成 MxDraw图形对象
    Public Function ObjectHandleToEntity(handle As String) As MxDrawEntity
        ' TryCast gives Nothing when the handle resolves to an object that is not an entity.
        Dim entity As MxDrawEntity = TryCast(MxDraw.HandleToObject(handle), MxDrawEntity)
        Return entity
    End Function

    Public Sub ZoomAll()
        MxDraw.ZoomAll()
    End Sub

    Public Sub ZoomWindow(minPt As MxDrawPoint, maxpt As MxDrawPoint)
        MxDraw.ZoomWindow(minPt.x, minPt.y, maxpt.x, maxpt.y)
    End Sub

    '创建图层
    Public Sub CreateLayer(layName As String, Optional pcolor As Color = Nothing)

        ' A blank or whitespace-only name does nothing.
        If (String.IsNullOrWhiteSpace(layName)) Then
            Return
        End If

        ' A missing layer is created with the RGB part of the colour; an existing layer keeps its
        ' other settings and only gets its colour set through LayerOperate.SetLayerColor.
        If False = LayerOperate.IsHaveLayer(MxDraw, layName) Then
            Dim cmColor As MxDrawMcCmColor = New MxDrawMcCmColorClass()
            Dim colorPpp As Color = pcolor
            cmColor.SetRGB(colorPpp.R, colorPpp.G, colorPpp.B)
            LayerOperate.CreateLayer(MxDraw, layName, cmColor, False)
        Else
            LayerOperate.SetLayerColor(MxDraw, layName, pcolor)
        End If
    End Sub

    Public Sub SetEntityLayerColor(pEnt As IMxDrawEntity, Optional layName As String = Nothing, Optional pcolor As Color = Nothing)
        If (pEnt Is Nothing) Then
            Return
        End If

        ' The layer is created first if missing, so the assignment names a layer that exists; a
        ' blank name leaves the entity's layer unchanged.
        If Not String.IsNullOrWhiteSpace(layName) Then
            CreateLayer(layName)
            pEnt.Layer = layName
        End If
        Dim pppcolor As Color = pcolor
        ' An empty Color, which is what the entity receives when the argument is omitted, leaves
        ' its colour untouched; otherwise only R, G and B are copied and alpha is dropped.
        If Not pppcolor.IsEmpty Then
            Dim cmColor As MxDrawMcCmColor = New MxDrawMcCmColorClass()
            cmColor.SetRGB(pppcolor.R, pppcolor.G, pppcolor.B)
            pEnt.TrueColor = cmColor
        End If
    End Sub

    Public Sub SetEntityLayerColor(pId As Long, Optional layName As String = Nothing, Optional pcolor As Color = Nothing)
        ' Resolves the id and defers to the overload above, which returns at once when the id does
        ' not give an entity.
        Dim pEnt As MxDrawEntity = TryCast(MxDraw.ObjectIdToObject(pId), MxDrawEntity)
        SetEntityLayerColor(pEnt, layName, pcolor)
    End Sub

    Public Sub SetEntityLineType(pEnt As IMxDrawEntity, lineT As LineType)
        ' The name of the LineType enum value is what the entity receives as its line type name.
        pEnt.LineType = lineT.ToString()
    End Sub

    Public Function OpenDwgFile(fileName As String) As Boolean
        Return MxDraw.OpenDwgFile(fileName)
    End Function
    '
    ' 摘要: 
    '     输出drawing为金山pdf文件图形对象;
    Public Function ExprotPdf(fileName As String, dPaperH As Double, dPaperW As Double, isExpordLayout As Boolean) As Boolean
        ' The title argument is fixed, and paper height is passed before width.
        Return MxDraw.ExprotPdf(fileName, dPaperH, dPaperW, "标题1", isExpordLayout)
    End Function


    Public Function DrawCustomEntity(guidName As String) As MxDrawCustomEntity

        ' Creation goes through a property request on the current space: GetProp with
        ' "AddCustomEntity," plus the guid name returns a result buffer whose first object id is
        ' the new entity.
        Dim mxdb As MxDrawBlockTableRecord = MxDraw.GetDatabase().CurrentSpace
        Dim res As MxDrawResbuf = mxdb.GetProp("AddCustomEntity," + guidName)
        Dim mxcustomEntity As MxDrawCustomEntity = MxDraw.ObjectIdToObject(res.AtObjectId(0))

        ' The entity is looked up before the buffer is emptied and its COM reference released, so
        ' the buffer is not held after the call returns.
        res.RemoveAll()
        System.Runtime.InteropServices.Marshal.ReleaseComObject(res)
        Return mxcustomEntity
    End Function

    Public Function DrawBlock(ents As IList) As MxDrawBlockReference
        ' The block's base point is the centre of the combined bounding box of all the given
        ' entities.
        Dim allPts = MxMath.GeometryMath.GetMaxBoundingBox(ents)
        Dim mxbox As New MxBox(allPts.Item(0), allPts.Item(1))
        Dim centerPt As MxDrawPoint = mxbox.GetCenterPt()

        ' The untyped list is copied into a typed array because ConstructBlockReference takes
        ' MxDrawEntity(); an item that does not convert to MxDrawEntity makes the copy throw.
        Dim mxdEnts(ents.Count - 1) As MxDrawEntity
        For i As Integer = 0 To ents.Count - 1
            mxdEnts(i) = ents(i)
        Next
        Dim bkRef = GraphicConstruct.ConstructBlockReference(MxDraw, mxdEnts, centerPt, "", True, True)
        Return bkRef
    End Function
    '添加图案填充
    Public Function DrawHatch(ByVal profile As MxDrawPolyline, Optional pTransparency As Integer = 120, Optional canSelect As Boolean = False) As MxDrawHatch
        ' The hatch is built from the polyline outline and then added, and the object returned is
        ' the one the drawing holds under the new id, not the constructed one.
        Dim mxhatch As MxDrawHatch = GraphicConstruct.ConstructHatch(profile, pTransparency, canSelect)
        Dim hatchId As Long = MxDraw.DrawEntity(mxhatch)
        Dim hatch As MxDrawHatch = TryCast(MxDraw.ObjectIdToObject(hatchId), MxDrawHatch)
        Return hatch
    End Function


    Public Function DrawPolyline(ByVal listPt As MxDrawPoint(), Optional listBugle As List(Of Double) = Nothing) As MxDrawEntity
        ' Built as an open polyline, then added and resolved by id like the other Draw methods.
        Dim polyline As MxDrawPolyline = MxMath.PolylineUtil.NewPolyline(listPt, False)
        Dim plId As Long = MxDraw.DrawEntity(polyline)
        Dim ent As MxDrawEntity = TryCast(MxDraw.ObjectIdToObject(plId), MxDrawEntity)
        Return ent
    End Function
    Public Function DrawEntity(ent As IMxDrawEntity) As MxDrawEntity
        ' Returns what ObjectIdToObject gives for the new id, or Nothing if that object is not an
        ' MxDrawEntity.
        Dim id As Long = MxDraw.DrawEntity(ent)
        Dim mxent As MxDrawEntity = TryCast(MxDraw.ObjectIdToObject(id), MxDrawEntity)
        Return mxent
    End Function

    Public Function DrawMText(value As String, pt As MxDrawPoint, ang As Double, size As Double) As MxDrawMText
        '设置绘文字默认的文字样式为TrueType字体类型
        MxDraw.AddTextStyle2("MyTrueTypeStyle", "新宋体", 1.0)
        MxDraw.TextStyle = "MyTrueTypeStyle"
        ' Degrees to radians, e.g. ang 90 gives π/180 × 90 ≈ 1.5708.
        Dim radisAng As Double = Math.PI / 180.0 * ang
        Dim textId As Long = MxDraw.DrawMText(pt.x, pt.y, value, size, CDbl(30000), radisAng, 7)
        Dim mtext As MxDrawMText = TryCast(MxDraw.ObjectIdToObject(textId), MxDrawMText)
        Return mtext

    End Function

    Public Function DrawText(value As String, pt As MxDrawPoint, ang As Double, size As Double) As MxDrawText
        Dim radisAng As Double = Math.PI / 180.0 * ang
        Dim txt = GraphicConstruct.ConstructText(value, pt, ang, size)
        Dim textId As Long = MxDraw.DrawEntity(txt)
        Dim mText As MxDrawText = TryCast(MxDraw.ObjectIdToObject(textId), MxDrawText)
        Return mText
    End Function

    Public Function DrawLine(pt1 As MxDrawPoint, pt2 As MxDrawPoint) As MxDrawLine
        Dim lid As Long = MxDraw.DrawLine(pt1.x, pt1.y, pt2.x, pt2.y)
        Dim line As MxDrawLine = TryCast(MxDraw.ObjectIdToObject(lid), MxDrawLine)
        Return line
    End Function

    Public Function DrawArc(centerPt As MxDrawPoint, radius As Double, sAng As Double, eAng As Double) As MxDrawArc
        ' Start and end angles arrive in degrees and go through AngleToRadian before DrawArc1.
        Dim sAngRad As Double = MxMath.GeometryMath.AngleToRadian(sAng)
        Dim eAngRad As Double = MxMath.GeometryMath.AngleToRadian(eAng)
        Dim arcId As Long = MxDraw.DrawArc1(centerPt.x, centerPt.y, radius, sAngRad, eAngRad)
        Dim arc As MxDrawArc = TryCast(MxDraw.ObjectIdToObject(arcId), MxDrawArc)
        Return arc
    End Function
    Public Function DrawCircle(centerPt As MxDrawPoint, radius As Double) As MxDrawCircle
        Dim cid As Long = MxDraw.DrawCircle(centerPt.x, centerPt.y, radius)
        Dim cir As MxDrawCircle = TryCast(MxDraw.ObjectIdToObject(cid), MxDrawCircle)
        Return cir
    End Function

    Public Function DrawArc(startPt As MxDrawPoint, centerPt As MxDrawPoint, endPt As MxDrawPoint) As MxDrawArc
        ' Unlike the centre/radius overload, the three points are passed straight through with no
        ' angle conversion.
        Dim arcId As Long = MxDraw.DrawArc2(startPt.x, startPt.y, centerPt.x, centerPt.y, endPt.x, endPt.y)
        Dim arc As MxDrawArc = TryCast(MxDraw.ObjectIdToObject(arcId), MxDrawArc)
        Return arc
    End Function
    Public ReadOnly Property MainForm As Form
        Get
            ' WinForms ParentForm, so this is Nothing until SetParentControl has placed the
            ' control on a form.
            Return _Control.ParentForm
        End Get
    End Property
    ''' <summary>
    ''' Each constructor overwrites this, so it refers to the most recently constructed instance.
    ''' </summary>
    Public Shared Property ActivityMxDraw As MxCadDraw
    Public Sub New()
        ' Order matters: MxDraw has to come from the new control before SetMxDraw links back and
        ' before the system variable and MangerLinkComponet use it.
        _Control = New CadDrawControl()
        MxDraw = _Control.CadObj
        _Control.SetMxDraw(Me)
        ActivityMxDraw = Me
        ' The dynamic input system variable is switched off for every new instance.
        MxCadSystemVar.SetBlnSysVar(MxDraw, MxCadSystemVar.MxblnSysVarName.DYNINPUT, False)
        _MangerLinkComponet = New MangerLinkComponet(MxDraw)
    End Sub

    Public Sub SetParentControl(pParentControl As Control)
        ' The control fills its parent, and RegisterMx.RegisterControl runs each time a parent is
        ' set.
        _Control.Dock = DockStyle.Fill
        pParentControl.Controls.Add(_Control)
        RegisterMx.RegisterControl()
    End Sub

    Public Shared Function GetMxDrawByControl(control As Control) As MxCadDraw
        ' Only the first child is checked, so the instance is found only when SetParentControl
        ' added its control to a parent that had no earlier children.
        If control.Controls.Count = 0 Then Return Nothing
        If Not TypeOf control.Controls(0) Is CadDrawControl Then Return Nothing
        Dim TempControl = DirectCast(control.Controls(0), CadDrawControl)
        Return TempControl.MxDraw
    End Function
    '仅仅是显示，不需要操作；
    Public Sub SetOnlyShow()
        ' Turns off grip editing, selection, bounding events, the status bar and the grid for a
        ' view-only control; toolbars are left as they are.
        EnableEditGripPoint = False
        EnableSelect = False
        IsBoundingsEvent = False
        ShowStatusBar = False
        MxCustomMethod.SetGridMode(MxDraw, False)
    End Sub

    Dim _InputTextBox As DynInput
    Dim _Control As CadDrawControl
    Public ReadOnly Property DynInput As DynInput
        Get
            ' Created on first access over the control's InputControl1 and reused after that.
            If _InputTextBox Is Nothing Then

                _InputTextBox = New DynInput(_Control.InputControl1)
            End If
            Return _InputTextBox
        End Get
    End Property

    ''' <summary>
    ''' Defaults to True; SetOnlyShow sets it to False.
    ''' </summary>
    Private _IsBoundingsEvent As Boolean = True
    Public Property IsBoundingsEvent() As Boolean
        Get
            Return _IsBoundingsEvent
        End Get
        Set(value As Boolean)
            _IsBoundingsEvent = value
        End Set
    End Property

#Region "Hook"
    Public Event HookKeyEvent(e As HookKeyEventArgs)
    Public Event HookMouseEvent(e As HookMouseEventArgs)
    ''' <summary>
    ''' Friend, so only code inside this assembly can raise the public hook events through this
    ''' instance.
    ''' </summary>
    Friend Sub HookKeyDelegate(e As HookKeyEventArgs)
        RaiseEvent HookKeyEvent(e)
    End Sub
    Friend Sub HookMouseDelegate(e As HookMouseEventArgs)
        RaiseEvent HookMouseEvent(e)
    End Sub
#End Region

#Region "Redo  Undo "
    Private redoButton As ToolStripButton
    Private undoButton As ToolStripButton

    ''' <summary>
    ''' 设置Redo/Undo按钮
    ''' </summary>
    Public Sub SetRedoUndo(ByRef redoToolBtn As ToolStripButton, ByRef undoToolBtn As ToolStripButton)
        ' Undo history is cleared whenever buttons are attached, so steps made before this call
        ' can't be undone from them.
        MxDraw.ClearUndoData() '清除重做/撤销的数据
        '创建重做/撤销的对象
        If redoToolBtn IsNot Nothing AndAlso undoToolBtn IsNot Nothing Then
            redoButton = redoToolBtn
            undoButton = undoToolBtn
            '将事件绑定到按钮
            AddHandler redoButton.Click, AddressOf Redo_Click
            AddHandler undoButton.Click, AddressOf Undo_Click
        End If
        '更新按钮的状态
        RefreshRedoUndo()
    End Sub
 
    Public Sub NewStep()
        ' Marks an undo boundary so that a later Undo returns to this point, then refreshes the
        ' buttons to match.
        MxCustomMethod.UndoMark(MxDraw)
        RefreshRedoUndo()
    End Sub
    Public Shared Sub UndoBack(cadObj As AxMxDrawX)
    End Sub
    Private Sub Undo_Click(sender As Object, e As EventArgs)
        ' A fresh UndoDataClass is made for each click, and button states are recomputed because
        ' the undo stack has changed.
        Dim undo As New UndoDataClass(Me)
        undo.Undo()
        RefreshRedoUndo()
    End Sub
    Private Sub Redo_Click(sender As Object, e As EventArgs)
        Dim undo As New UndoDataClass(Me)
        undo.Redo()
        RefreshRedoUndo()
    End Sub
    ''' <summary>
    ''' 更新按钮的状态
    ''' </summary>
    Private Sub RefreshRedoUndo()
        ' Does nothing until both buttons have been set through SetRedoUndo.
        If Not (redoButton Is Nothing) AndAlso Not (undoButton Is Nothing) Then
            Dim canRedo As Boolean = MxCustomMethod.CanRedo(MxDraw)
            redoButton.Enabled = canRedo
            Dim canUndo As Boolean = MxCustomMethod.CanUndo(MxDraw)
            undoButton.Enabled = canUndo
        End If
    End Sub
#End Region

#Region "命令"
    ''' <summary>
    ''' One manager per instance; all three Excute overloads go through it with this instance as
    ''' owner.
    ''' </summary>
    Friend ExcuteCmdMgr As New Command.ExcuteCmdManager

    '开始自定义命令
    Public Function ExcuteFunc(run As Command.CommandRunFunc, ParamArray inObjs As Object()) As Command.IExcuteCommand
        ' ExcuteFunc wraps run in ExcuteFunction, while Excute wraps the same delegate type in
        ' ExcuteCommandFunction; the arguments go unchanged into ExcuteParam.inArgs.
        Dim param = New Command.ExcuteParam()
        param.inArgs = inObjs
        Return ExcuteCmdMgr.Excute(Me, New Command.ExcuteFunction(run), param)
    End Function
    '开始默认命令
    Public Function Excute(run As Command.CommandRunFunc, ParamArray inObjs As Object()) As Command.IExcuteCommand
        Dim param = New Command.ExcuteParam()
        param.inArgs = inObjs
        Return ExcuteCmdMgr.Excute(Me, New Command.ExcuteCommandFunction(run), param)
    End Function
    ''' <summary>
    ''' Takes a command object the caller has already built.
    ''' </summary>
    Public Function Excute(pCurCmd As Command.IExcuteCommand, ParamArray inObjs As Object()) As Command.IExcuteCommand
        Dim param = New Command.ExcuteParam()
        param.inArgs = inObjs
        Return ExcuteCmdMgr.Excute(Me, pCurCmd, param)
    End Function

    Public Sub CloseEndExcute()
        ExcuteCmdMgr.CloseEndExcute()
    End Sub
    ''' <summary>
    ''' 1.尝试结束当前执行的命令
    ''' 2.继续循环,直至全部结束
    ''' 3.结束完所有命令,关闭主窗体
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns>是否可以最后关闭主窗体</returns>
    Public Function CanCloseMainForm(e As System.Windows.Forms.FormClosingEventArgs) As Boolean
        ' While a command runs, the close is cancelled and CloseMxCmd is asked to end it; its
        ' callback runs CallBackClose, which starts the close again and comes back here until
        ' nothing runs and True is returned.
        If MxDraw.IsRuningCommand("") Then
            CloseMxCommand.CloseMxCmd(Me, Sub(a0, a1) CallBackClose(), Nothing)
            e.Cancel = True
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub CallBackClose()

        ' Walks up ParentForm to the outermost form, e.g. a control on an MDI child closes the MDI
        ' parent.
        Dim mainF = _Control.ParentForm
        While mainF.ParentForm IsNot Nothing
            mainF = mainF.ParentForm
        End While
        mainF.Close()
    End Sub

#End Region

#Region "实体"

     
    ''' <summary>
    ''' Overridable, so a subclass can return its own MxEntity type or Nothing; the callers below
    ''' skip Nothing results.
    ''' </summary>
    Public Overridable Function CreateMxEntity(pEnt As MxDrawEntity) As MxEntity
        Dim tempEnt = New MxEntity()
        tempEnt.SetData(Me, pEnt)
        Return tempEnt
    End Function

    Public Function GetAllEntity(layerName As String) As List(Of MxEntity)
        ' Every entity on the layer is wrapped through CreateMxEntity.
        Dim ents = GraphicFilter.GetAllEntity(layerName, Nothing, False)
        Dim listEnts = New List(Of MxEntity)
        For Each e In ents
            Dim tempEnt = CreateMxEntity(e)
            If tempEnt IsNot Nothing Then
                listEnts.Add(tempEnt)
            End If
        Next
        Return listEnts
    End Function

#End Region
#Region "鼠标事物"
    '坐标点获取实体
    Public Function GetEntityOfPoint(minPt As MxDrawPoint, Optional layerName As String = "") As List(Of MxEntity)
        ' Each match is wrapped through CreateMxEntity, so an override decides both the type
        ' returned and which entities are dropped.
        Dim ents = GraphicFilter.GetEntityOfPoint(minPt, 7, layerName, Nothing, True)
        Dim listEnts = New List(Of MxEntity)
        For Each e In ents
            Dim tempEnt = CreateMxEntity(e)
            If tempEnt IsNot Nothing Then
                listEnts.Add(tempEnt)
            End If
        Next
        Return listEnts
    End Function
    '坐标区域获取实体
    Public Function GetEntityOfRect(minPt As MxDrawPoint, maxPt As MxDrawPoint, Optional layerName As String = "") As List(Of MxEntity)
        ' Same wrapping as above, applied to the entities inside the rectangle.
        Dim ents = GraphicFilter.GetEntityOfRect(minPt, maxPt, layerName, Nothing, True, True)
        Dim listEnts = New List(Of MxEntity)
        For Each e In ents
            Dim tempEnt = CreateMxEntity(e)
            If tempEnt IsNot Nothing Then
                listEnts.Add(tempEnt)
            End If
        Next
        Return listEnts
    End Function

    Public Function GetEntityOfPl(pl As MxDrawPolyline, Optional layerName As String = "") As List(Of MxEntity)
        ' Same wrapping as above, applied to the entities GetEntityOfPl finds for the polyline.
        Dim ents = GraphicFilter.GetEntityOfPl(pl, layerName, Nothing, True, True)
        Dim listEnts = New List(Of MxEntity)
        For Each e In ents
            Dim tempEnt = CreateMxEntity(e)
            If tempEnt IsNot Nothing Then
                listEnts.Add(tempEnt)
            End If
        Next
        Return listEnts
    End Function

#End Region

End Class
