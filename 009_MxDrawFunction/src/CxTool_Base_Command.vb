Imports RaldaZa.MxBase
Imports RaldaZa.MxBase.Command
Imports MxDrawXLib

' CxTool_Base_Command (absent from the tree): the base of the rebar tool's drawing commands, written from the commands
' that inherit it (CxTool_Move, CxTool_FZX_Circle_Command, the profile-view commands, CxToolHelp). The drawing window
' (MxCadObject) runs it as its control's command (Esc or a right click stops it): CommandRun, which by default runs
' CommandRunning, asks the user for its picks; once StartDynDraw has been called, DynWorldDrawing draws the preview as
' the cursor moves. When the command has ended, the preview stops and OnClosed is called.
Public MustInherit Class CxTool_Base_Command
    Implements IExcuteCommand

    Private mCadObj As MxCadObject
    Private mIsRunning As Boolean
    Private mDynDraw As Boolean

    ''' <summary>The first and the second point the command has been given (Nothing until then).</summary>
    Protected spt As MxDrawPoint
    Protected ept As MxDrawPoint
    ''' <summary>The point the preview works out for the cursor, which the picks take.</summary>
    Protected alignPt As MxDrawPoint

    Public Property Param As ExcuteParam Implements IExcuteCommand.Param

    ''' <summary>The drawing window the command runs on.</summary>
    Public ReadOnly Property CadObj As MxCadObject
        Get
            Return mCadObj
        End Get
    End Property

    Public ReadOnly Property IsControlCommand As Boolean Implements IExcuteCommand.IsControlCommand
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property IsRunning As Boolean Implements IExcuteCommand.IsRunning
        Get
            Return mIsRunning
        End Get
    End Property

    Public MustOverride Function GetName() As String Implements IExcuteCommand.GetName

    Public Sub Run(pCadDraw As MxCadDraw) Implements IExcuteCommand.Run
        mCadObj = CType(pCadDraw, MxCadObject)
        Dim args As Object() = If(Param Is Nothing OrElse Param.inArgs Is Nothing, New Object() {}, Param.inArgs)
        mIsRunning = True
        Try
            ' The runner gives the command no id of the control's.
            CommandRun(0, args)
        Finally
            mIsRunning = False
        End Try
    End Sub

    Public Sub Close() Implements IExcuteCommand.Close
        If mDynDraw Then
            RemoveHandler mCadObj.MxDraw.DynWorldDraw, AddressOf OnDynWorldDraw
            mDynDraw = False
        End If
        OnClosed()
    End Sub

    ''' <summary>What the command does; by default its CommandRunning.</summary>
    Protected Overridable Sub CommandRun(ByVal id As Short, ByVal ParamArray inObjs() As Object)
        CommandRunning(id, inObjs)
    End Sub

    Protected Overridable Sub CommandRunning(ByVal id As Short, ByVal ParamArray inObjs() As Object)
    End Sub

    ''' <summary>From now on the preview (DynWorldDrawing) follows the cursor.</summary>
    Protected Sub StartDynDraw(ByVal ParamArray inObjs() As Object)
        If mDynDraw Then Return
        AddHandler CadObj.MxDraw.DynWorldDraw, AddressOf OnDynWorldDraw
        mDynDraw = True
    End Sub

    Private Sub OnDynWorldDraw(sender As Object, e As AxMxDrawXLib._DMxDrawXEvents_DynWorldDrawEvent)
        DynWorldDrawing(e)
    End Sub

    ''' <summary>Draws the preview for the cursor at (e.dX, e.dY) into e.pWorldDraw.</summary>
    Protected Overridable Sub DynWorldDrawing(ByVal e As AxMxDrawXLib._DMxDrawXEvents_DynWorldDrawEvent)
    End Sub

    ''' <summary>Called once the command has ended.</summary>
    Protected Overridable Sub OnClosed()
    End Sub

    ''' <summary>Whether the user ended the last request by Esc or a right click.</summary>
    Protected Function IsEscOrMouseRight(ByVal ParamArray inObjs() As Object) As Boolean
        Return CadObj.IsEscOrMouseRight()
    End Function

    ''' <summary>Whether the request did not end with a pick (mcCancel).</summary>
    Protected Function IsCancelExit(ByVal status As MCAD_McUiPrStatus, ByVal ParamArray inObjs() As Object) As Boolean
        Return status = MCAD_McUiPrStatus.mcCancel
    End Function

    ''' <summary>Whether the user ended the command: the request ended without a pick, by Esc or a right click.</summary>
    Protected Function BoolExitCommand(ByVal status As MCAD_McUiPrStatus, ByVal ParamArray inObjs() As Object) As Boolean
        Return status <> MCAD_McUiPrStatus.mcOk AndAlso CadObj.IsEscOrMouseRight()
    End Function

    ''' <summary>Draws the line through the points into the preview, in the colour.</summary>
    Protected Sub DrawingDynLine(ByVal pts As MxDrawPoint(), ByVal pWorldDraw As MxDrawWorldDraw, ByVal clr As Color)
        Dim pl As MxDrawPolyline = MxMath.PolylineUtil.NewPolyline(pts, False)
        CadObj.SetEntityLayerColor(pl, Nothing, clr)
        pWorldDraw.DrawEntity(pl)
    End Sub
End Class
