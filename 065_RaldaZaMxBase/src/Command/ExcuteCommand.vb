' RaldaZa.MxBase.Command (absent from the tree): the drawing window's command runner, written from MxCadDraw's calls
' (ExcuteFunc, Excute, CloseEndExcute, CanCloseMainForm) and the commands 009 hands it. One command runs at a time: a
' new one ends the one still running. A default command (ExcuteCommandFunction, or a command object of the program)
' runs as the control's command, so the control tells it is running and Esc or a right click stops it; a custom
' function (ExcuteFunction) is called as it is. A command still running when its Run returns (one that lives on the
' window's key and mouse events) stays the current one until it is ended.
Namespace Command

    ''' <summary>What a command does, given the drawing window and its arguments.</summary>
    Public Delegate Sub CommandRunFunc(pCadDraw As MxCadDraw, param As ExcuteParam)

    ''' <summary>A command's arguments: those its caller passes, and the button that started it.</summary>
    Public Class ExcuteParam
        Public inArgs As Object()
        Public Property Button As Object
    End Class

    ''' <summary>A command that the runner can run and end.</summary>
    Public Interface IExcuteCommand
        Property Param As ExcuteParam
        ''' <summary>Whether it runs as the control's command (True) or is called as it is.</summary>
        ReadOnly Property IsControlCommand As Boolean
        ReadOnly Property IsRunning As Boolean
        Function GetName() As String
        Sub Run(pCadDraw As MxCadDraw)
        ''' <summary>Ends the command (called once it has returned, or to end it early).</summary>
        Sub Close()
    End Interface

    ''' <summary>A command made of a function.</summary>
    Public MustInherit Class ExcuteFunctionBase
        Implements IExcuteCommand

        Private ReadOnly mRun As CommandRunFunc
        Private mIsRunning As Boolean
        Public Property Param As ExcuteParam Implements IExcuteCommand.Param

        Protected Sub New(run As CommandRunFunc)
            mRun = run
        End Sub

        Public MustOverride ReadOnly Property IsControlCommand As Boolean Implements IExcuteCommand.IsControlCommand

        Public ReadOnly Property IsRunning As Boolean Implements IExcuteCommand.IsRunning
            Get
                Return mIsRunning
            End Get
        End Property

        Public Function GetName() As String Implements IExcuteCommand.GetName
            Return mRun.Method.Name
        End Function

        Public Sub Run(pCadDraw As MxCadDraw) Implements IExcuteCommand.Run
            mIsRunning = True
            Try
                mRun(pCadDraw, Param)
            Finally
                mIsRunning = False
            End Try
        End Sub

        Public Sub Close() Implements IExcuteCommand.Close
            mIsRunning = False
        End Sub
    End Class

    ''' <summary>A custom function: called as it is.</summary>
    Public Class ExcuteFunction
        Inherits ExcuteFunctionBase
        Public Sub New(run As CommandRunFunc)
            MyBase.New(run)
        End Sub
        Public Overrides ReadOnly Property IsControlCommand As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    ''' <summary>A default command: runs as the control's command.</summary>
    Public Class ExcuteCommandFunction
        Inherits ExcuteFunctionBase
        Public Sub New(run As CommandRunFunc)
            MyBase.New(run)
        End Sub
        Public Overrides ReadOnly Property IsControlCommand As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    ''' <summary>Runs one command at a time on a drawing window, and what is to follow once it has ended.</summary>
    Public Class ExcuteCmdManager
        Private mCurrent As IExcuteCommand
        Private mCadDraw As MxCadDraw
        Private ReadOnly mAfterEnd As New List(Of Action)

        ''' <summary>The command that is running; Nothing when none is.</summary>
        Public ReadOnly Property CurrentCommand As IExcuteCommand
            Get
                Return mCurrent
            End Get
        End Property

        ''' <summary>Ends the running command (if any), then runs this one with the arguments; the command is given back.</summary>
        Public Function Excute(pCadDraw As MxCadDraw, pCmd As IExcuteCommand, param As ExcuteParam) As IExcuteCommand
            If mCurrent IsNot Nothing Then CloseEndExcute()
            pCmd.Param = param
            mCurrent = pCmd
            mCadDraw = pCadDraw
            pCadDraw.IsRuningCommand = True
            Try
                If pCmd.IsControlCommand Then
                    pCadDraw.MxDraw.RunCommand(pCmd.GetName(), Sub() pCmd.Run(pCadDraw))
                Else
                    pCmd.Run(pCadDraw)
                End If
            Catch
                If mCurrent Is pCmd Then EndCurrent()
                Throw
            End Try
            ' A command that is still running once Run has returned lives on the window's events until it is ended.
            If mCurrent Is pCmd AndAlso Not pCmd.IsRunning Then EndCurrent()
            Return pCmd
        End Function

        ''' <summary>Ends the running command: the control stops it and it is closed.</summary>
        Public Sub CloseEndExcute()
            If mCurrent Is Nothing Then Return
            mCadDraw.MxDraw.StopAllCommand()
            EndCurrent()
        End Sub

        ''' <summary>Calls the action once the running command has ended (at once when none runs).</summary>
        Friend Sub AfterEnd(action As Action)
            If mCurrent Is Nothing Then
                action()
            Else
                mAfterEnd.Add(action)
            End If
        End Sub

        Private Sub EndCurrent()
            Dim cmd = mCurrent
            mCurrent = Nothing
            mCadDraw.IsRuningCommand = False
            cmd.Close()
            Dim actions = mAfterEnd.ToArray()
            mAfterEnd.Clear()
            For Each a In actions
                a()
            Next
        End Sub
    End Class

    ''' <summary>Ends the commands of a drawing window before something that must wait for them (closing the window).</summary>
    Public Class CloseMxCommand
        ''' <summary>
        ''' Asks the running command to stop; the callback runs (with the window and the argument) once it has ended,
        ''' at once when no command runs.
        ''' </summary>
        Public Shared Sub CloseMxCmd(pCadDraw As MxCadDraw, callBack As CommandRunFunc, arg As Object)
            Dim param As New ExcuteParam
            param.inArgs = New Object() {arg}
            pCadDraw.MxDraw.StopAllCommand()
            pCadDraw.ExcuteCmdMgr.AfterEnd(Sub() callBack(pCadDraw, param))
        End Sub
    End Class
End Namespace
