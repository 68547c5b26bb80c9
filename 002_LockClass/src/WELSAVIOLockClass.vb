' Exposes static wrappers over a lazily created IBaseLockBLL for login, logout, permission and
' online checks. InitValidate starts a 30-second timer whose handler calls IsOnLine and, once it
' reports offline, stops itself and runs UserLoginOut, which raises LockExitingEvent before
' logging out. TimeStart and TimeEnd manage a separate cancellable background polling loop using
' the same LockBLL.
Imports FENLALIO
Imports FENLALIO.Model
Imports System.Threading.Tasks
Imports System.Threading


Public NotInheritable Class WELSAVIOLockClass
    ''' <summary>
    ''' 退出事件
    ''' </summary>
    Public Shared Event LockExitingEvent(sender As Object)

    Private Shared _timeOnLineTask As Task
    Private Shared _cancellationTokenSource As CancellationTokenSource

    Private Shared count As Integer = 1

    Private Shared _lockBLL As IBaseLockBLL = Nothing
    ''' <summary>
    ''' Created as a LockDAL on first access and reused afterwards, so the ?. calls below find an
    ''' instance.
    ''' </summary>
    Public Shared ReadOnly Property LockBLL As IBaseLockBLL
        Get
            If _lockBLL Is Nothing Then
                _lockBLL = New LockDAL()
            End If
            Return _lockBLL
        End Get
    End Property

    Private Shared mTimer As System.Timers.Timer = Nothing

    Public Shared Sub InitValidate()
        If mTimer Is Nothing Then
            mTimer = New System.Timers.Timer()
            mTimer.Interval = 30000
        End If
        ' The Enabled check keeps a second call from attaching another Elapsed handler while the
        ' timer runs; after an offline stop the handler is removed, so a later call reattaches
        ' exactly one.
        If Not mTimer Is Nothing AndAlso Not mTimer.Enabled Then

            AddHandler mTimer.Elapsed, AddressOf mTimerElapsed
            mTimer.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread every 30 seconds, so UserLoginOut
    ''' and LockExitingEvent subscribers run off the UI thread here.
    ''' </summary>
    Private Shared Sub mTimerElapsed(sender As Object, e As System.Timers.ElapsedEventArgs)
        Dim isOnLine As Boolean = WELSAVIOLockClass.LockBLL.IsOnLine()
        If Not isOnLine Then
            mTimer.Enabled = False

            RemoveHandler mTimer.Elapsed, AddressOf mTimerElapsed
            WELSAVIOLockClass.UserLoginOut()
        End If
    End Sub

    ''' <summary>
    ''' Cancels any previous loop, then starts a long-running task that checks IsOnLine every 5
    ''' seconds and invokes act once on the first offline result before ending; a cancellation is
    ''' noticed only at the next iteration, up to 5 seconds later.
    ''' </summary>
    Private Shared Sub TimeStart(act As Action)
        TimeEnd()
        _cancellationTokenSource = New CancellationTokenSource()
        Dim onLineCheck = Sub(token As CancellationToken)
                              While True
                                  If token.IsCancellationRequested Then
                                      Return
                                  End If
                                  Dim isOnLine As Boolean = WELSAVIOLockClass.LockBLL.IsOnLine()
                                  If Not isOnLine Then
                                      If Not act Is Nothing Then
                                          act.Invoke()
                                      End If
                                      Return
                                  End If
                                  System.Threading.Thread.Sleep(TimeSpan.FromSeconds(5))
                              End While

                          End Sub
        _timeOnLineTask = New Task(Sub() onLineCheck(_cancellationTokenSource.Token), _cancellationTokenSource.Token, TaskCreationOptions.LongRunning)
        _timeOnLineTask.Start()
    End Sub

    Public Shared Function SysAPIObj() As Object
        Return CommonBase.SharesysAPIObj
    End Function

    Public Shared Function IsOnLine() As Boolean
        Return LockBLL?.IsOnLine()
    End Function

    ''' <summary>
    ''' Signals cancellation and drops both references without waiting for the task to finish; any
    ''' exception is swallowed.
    ''' </summary>
    Private Shared Sub TimeEnd()
        Try
            If Not _cancellationTokenSource Is Nothing Then
                _cancellationTokenSource.Cancel()
                _cancellationTokenSource = Nothing
            End If

            _timeOnLineTask = Nothing


        Catch ex As Exception

        End Try
    End Sub


    Public Shared Function IsCheckMajor(specProduct As SpecialtyProductEnum) As Tuple(Of Boolean, String)
        Return LockBLL?.IsCheckMajor(specProduct)
    End Function


    Public Shared Function IsCheckMajorCalculate(specProduct As SpecialtyProductEnum, areaName As String) As Tuple(Of Integer, String)
        Return LockBLL?.IsCheckMajorCalculate(specProduct, areaName)
    End Function

    Public Shared Function PermissionMajorType() As Dictionary(Of String, String)
        Return LockBLL?.PermissionMajorType()
    End Function

    Public Shared Function LoginDefaulte() As Boolean
        Return LockBLL?.LoginDefaulte()
    End Function

    Friend Shared Function GetApplyInfo() As ApplyInfo
        Dim userInfo = LockBLL?.GetUserInfo()
        Return userInfo.Item1
    End Function

    Public Shared Function UserLoginOut() As Boolean
        RaiseEvent LockExitingEvent(Nothing)
        Return LockBLL?.UserLoginOut(False)
    End Function


    ''' <summary>
    ''' 建议使用返回int 的版本
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function UserLogin(Optional isSaveToken As Boolean = True) As Boolean
        ' When login fails with the reason named 云锁验证登录失败, the current online state decides the
        ' result instead of the failure flag.
        Dim result As Tuple(Of Boolean, String) = LockBLL?.UserLogin(isSaveToken)
        If Not result.Item1 AndAlso result.Item2 = LoginInfoEnum.云锁验证登录失败.ToString() Then
            Return IsOnLine()
        Else
            Return result.Item1
        End If
    End Function

    Public Shared Function UserLoginResult() As LoginInfoEnum
        Dim result As Tuple(Of Boolean, String) = LockBLL?.UserLogin(False, False)
        Dim res As LoginInfoEnum = LoginInfoEnum.未知
        ' If Item2 is not a LoginInfoEnum name or number, TryParse sets res to the enum's zero
        ' value.
        [Enum].TryParse(result.Item2, res)
        Return res
    End Function

End Class
