Imports RaldaZa.MxBase
Imports RaldaZa.MxBase.Command
Imports RaldaZa.MxBase.Hook

' MxDrawFunction.Command.ExcuteMixedBase (absent from the tree), written from CxTool_FZX_LS_Command: a command of the
' drawing window that sets the window up (Executing) and then runs alongside the user's own work, on the keys and mouse
' buttons pressed on the drawing, until it is disposed (or another command takes its place); OnClosed then undoes the
' set-up.
Namespace Command
    Public MustInherit Class ExcuteMixedBase
        Implements IExcuteCommand, IDisposable

        Private mCadObj As MxCadDraw
        Private mIsRunning As Boolean

        Public Property Param As ExcuteParam Implements IExcuteCommand.Param

        ''' <summary>The drawing window the command runs on.</summary>
        Public ReadOnly Property CadObj As MxCadDraw
            Get
                Return mCadObj
            End Get
        End Property

        Public ReadOnly Property IsControlCommand As Boolean Implements IExcuteCommand.IsControlCommand
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property IsRunning As Boolean Implements IExcuteCommand.IsRunning
            Get
                Return mIsRunning
            End Get
        End Property

        Public MustOverride Function GetName() As String Implements IExcuteCommand.GetName

        ''' <summary>Sets the window up; False when the command does not start.</summary>
        Protected MustOverride Function Executing(pCadObj As MxCadDraw, ParamArray inargs() As Object) As Boolean

        Protected Overridable Sub OnClosed()
        End Sub

        Protected Overridable Sub OnKeyEvent(e As HookKeyEventArgs)
        End Sub

        Protected Overridable Sub OnMouse(e As HookMouseEventArgs)
        End Sub

        Public Sub Run(pCadDraw As MxCadDraw) Implements IExcuteCommand.Run
            mCadObj = pCadDraw
            Dim args As Object() = If(Param Is Nothing OrElse Param.inArgs Is Nothing, New Object() {}, Param.inArgs)
            If Not Executing(pCadDraw, args) Then Return
            mIsRunning = True
            AddHandler pCadDraw.HookKeyEvent, AddressOf OnKeyEvent
            AddHandler pCadDraw.HookMouseEvent, AddressOf OnMouse
        End Sub

        Public Sub Close() Implements IExcuteCommand.Close
            If Not mIsRunning Then Return
            mIsRunning = False
            RemoveHandler mCadObj.HookKeyEvent, AddressOf OnKeyEvent
            RemoveHandler mCadObj.HookMouseEvent, AddressOf OnMouse
            OnClosed()
        End Sub

        ''' <summary>Ends the command on its window.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If mIsRunning Then mCadObj.CloseEndExcute()
        End Sub
    End Class
End Namespace
