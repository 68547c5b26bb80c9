' Checks whether the user may run each product, either through a hardware or cloud lock in a
' native library or through an online member account served by the UcSysAPI object built in the
' constructor. The current mode is kept in _loockToolType: LoginDefaulte sets it from the token
' file at startup, the login dialogs set it after a code login, and every check branches on it.
' Each product check calls OpenCommonMod before CheckValidRegInfo and treats a return of 1 as
' granted. Initdog starts two repeating timers that re-verify in the background. When a retry is
' cancelled or a relogin fails, LockExiting unhooks them and raises LockExitingEvent.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports System.Windows.Forms

''' <summary>
''' State here is shared between the UI thread and the two timer callbacks, which
''' System.Timers.Timer runs on thread-pool threads. IsLockOnline, IsYunTip and IsDogTip are read
''' and written from both sides without locking.
''' </summary>
Public Class BaseLockClass
    Private count As Integer = 1

    ''' <summary>
    ''' Set False while a check is failing or a prompt is pending, and True once a check passes.
    ''' Because the timer callbacks write it, a reader can observe the False written just before a
    ''' retry prompt.
    ''' </summary>
    Public IsLockOnline As Boolean = True
    Public IsTJOverTime As Boolean = False
    Public IsGJOverTime As Boolean = False     '钢筋模型锁
    Public IsAZOverTiem As Boolean = False     '安装模型锁
    '加密锁的控制
    Private dog As Timers.Timer
    ''' <summary>
    ''' tipdog drives LockDogTime, which re-checks the hardware lock. The dog field above drives
    ''' UseOnLineTime, which re-checks cloud and member logins.
    ''' </summary>
    Private tipdog As Timers.Timer
    '加密锁初始化控制
    Private firstCount As Integer = 0

    ''' <summary>
    ''' Reentrancy guard for UseOnLineTime. Elapsed keeps firing every interval while a message box
    ''' from an earlier run is still open, so a later run sees True and returns at once. IsDogTip
    ''' plays the same role for LockDogTime.
    ''' </summary>
    Private IsYunTip As Boolean = False
    Private IsDogTip As Boolean = False
    ''' <summary>
    ''' Product values passed to CheckValidRegInfo. A return of exactly 1 means the lock grants that
    ''' product, and CheckSingleLock maps SpecialtyProductEnum members onto these fields.
    ''' </summary>
    Private ReadOnly TJDogValue As Integer = 21601         '土建
    Private ReadOnly GJDogValue As Integer = 21602         '钢筋
    Private ReadOnly AZDogValue As Integer = 21603         '安装
    Private ReadOnly FMDogValue As Integer = 21604         '翻模
    Private ReadOnly AZTXDogValue As Integer = 21605       '安装套向
    Private ReadOnly AIFMDogValue As Integer = 21606       'Ai翻模
    Private ReadOnly DLGJDogValue As Integer = 21607       '道路钢筋
    Private ReadOnly ZXSJDogValue As Integer = 22201       '造价设备
    Private ReadOnly YTHSJDogValue As Integer = 12270      '家装
    Private ReadOnly XNYDogValue As Integer = 2000001

    'BIM土建模型加密锁的值
    Private ReadOnly BIMCydeVo_TJ As Integer = 22501
    Private ReadOnly BIMCydeVo_AZ As Integer = 22502
    Private ReadOnly BIMCydeVo_QL As Integer = 22503
    Private ReadOnly BIMCydeVo_JC As Integer = 22504
    Private ReadOnly BIMCydeVo_TZGL As Integer = 22505
    ' BIM速算模型加密锁的值
    Private ReadOnly BIMSuSuan As Integer = 22600
    'BIM钢筋模型加密锁的值
    Private ReadOnly BIMGangjin_DS As Integer = 22511  '袋式
    Private ReadOnly BIMGangjin_XL As Integer = 22512   '柱帽
    ' 地域
    Private Area As String = ""
    '地域的子类
    Private AreaNum As Integer = 0
    ''' <summary>
    ''' Set True only after UserLoginByCode succeeds in a login flow or in IsCheckLockAndMember.
    ''' While it is True, IsCheckLockAndMember returns True without contacting the service.
    ''' </summary>
    Private IsYunLock As Boolean = False
    ''登录锁类型
    Private _loockToolType As LockToolTypesEnum = LockToolTypesEnum.未知
    ''' <summary>
    ''' Created once in the constructor. Every method that reaches the service goes through it, and
    ''' most guard against Nothing or a missing token before using it.
    ''' </summary>
    Private _sysAPIObj As FENLALIO.UcSysAPI
    ''' <summary>
    ''' True means no timer pair is active: this is the initial state and the state after
    ''' LockExiting. Initdog sets it False so that a second call does not add another pair of
    ''' timers.
    ''' </summary>
    Private IsLoocExit As Boolean = True
    ''' <summary>
    ''' Exports of the native lock library. In this class CheckDogExist returning 0 makes
    ''' IsCheckSingleLockAll re-run LoginDefaulte before probing.
    ''' </summary>
    <DllImport("SLock64.Dll", EntryPoint:="CheckDogExist", CallingConvention:=CallingConvention.StdCall)>
    Public Shared _
        Function CheckDogExist() _
        As Integer

    End Function
    ''' <summary>
    ''' Both CheckValidRegInfo overloads bind the same native entry point. Every call in this class
    ''' uses the Integer form and compares the result with 1, except the region check in
    ''' CaclTJCheckDog, which compares with 0.
    ''' </summary>
    <DllImport("SLock64.Dll", EntryPoint:="CheckValidRegInfo", CallingConvention:=CallingConvention.StdCall)>
    Public Shared _
        Function CheckValidRegInfo(ByVal MID As Integer) _
        As Integer

    End Function
    <DllImport("SLock64.Dll", EntryPoint:="CheckValidRegInfo", CallingConvention:=CallingConvention.StdCall)>
    Public Shared _
        Function CheckValidRegInfo(ByVal MID As String, ByVal isOpenMod As Integer) _
        As Integer

    End Function
    Public Declare Sub OpenModByID _
        Lib "SLock64.Dll" Alias "OpenModByID" (ByVal MID As Integer)
    ''' <summary>
    ''' Called before each CheckValidRegInfo query in this class. The product checks all follow that
    ''' order.
    ''' </summary>
    Public Declare Sub OpenCommonMod _
        Lib "SLock64.Dll" Alias "OpenCommonMod" ()
    Public Declare Function DeRegDat _
        Lib "SLock64.Dll" Alias "DeRegDat" (ByVal sourceFile As String, ByVal destFile As String) _
        As Integer
    Public Declare Function CheckValidRegInfoNew _
        Lib "SLock64.Dll" Alias "CheckValidRegInfoNew" (ByVal uid As String, isOpenId As Integer) _
        As Integer
    Public Declare Sub SetLockNames _
        Lib "SLock64.Dll" Alias "SetLockNames" (ByVal names As String)
    Public Declare Sub SetLockIds _
        Lib "SLock64.Dll" Alias "SetLockIds" (ByVal ids As String)
    Public Declare Function CheckOpenIds _
        Lib "SLock64.Dll" Alias "CheckOpenIds" (ByVal kind As Integer) _
        As Integer
    Public Declare Function CheckLicError _
        Lib "SLock64.Dll" Alias "CheckLicError" (ByVal uid As String) _
        As Integer
    Declare Ansi Function DeCode _
        Lib "SLock64.Dll" Alias "DeCode" (ByVal aText As String, ByRef bText As String) As Integer
    <DllImport("SLock64.Dll", EntryPoint:="XXXX", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)>
    Public Shared _
        Function XXXX(ByVal aText As String, ByRef bText As String) As Integer

    End Function

    ''' <summary>
    ''' Receives the LoginParameter taken from the service's ApplyInfo. The login flows treat True
    ''' as a cloud-lock login and then switch _loockToolType to LockToolTypesEnum.云锁.
    ''' </summary>
    <DllImport("SLock64.Dll", EntryPoint:="UserLoginByCode", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)>
    Public Shared _
        Function UserLoginByCode(ByVal aCode As String) _
        As Boolean

    End Function

    ''' <summary>
    ''' Wrapped by LockUserLoginOut. The login flows call it right before UserLoginByCode, so each
    ''' code login follows a logout call.
    ''' </summary>
    <DllImport("SLock64.Dll", EntryPoint:="UserLoginOut", CallingConvention:=CallingConvention.StdCall)>
    Public Shared Function UserLoginOut() As Boolean
    End Function
    ''' <summary>
    ''' Raised by LockExiting with a Nothing sender. It is the only event this class raises when a
    ''' background or interactive check gives up.
    ''' </summary>
    Public Event LockExitingEvent(ByVal sender)

    ''' <summary>
    ''' Typed as Object, so member access through this property elsewhere in the class (IsTokenID,
    ''' TokenID, IsNetworking and others) is late-bound and resolved at run time. A derived class
    ''' may override it and return a different object.
    ''' </summary>
    Public Overridable ReadOnly Property SysAPIObj As Object
        Get
            Return _sysAPIObj
        End Get
    End Property

    Friend ReadOnly Property LoockToolTyp As LockToolTypesEnum
        Get
            Return _loockToolType
        End Get
    End Property

    ''' <summary>
    ''' The null-conditional yields Nothing when _sysAPIObj is Nothing, and that converts to False
    ''' for the Boolean result.
    ''' </summary>
    Public Overridable ReadOnly Property IsTokenID As Boolean
        Get
            Return _sysAPIObj?.IsTokenID
        End Get
    End Property

    ''' <summary>
    ''' Only builds the service object from the three arguments. Callers must still call InitArea
    ''' before CaclTJCheckDog and Initdog to start background checks.
    ''' </summary>
    Public Sub New(ByVal url As String, ByVal keyId As String, ByVal key As String)
        _sysAPIObj = New FENLALIO.UcSysAPI(url, keyId, key)
    End Sub
    ''' <summary>
    ''' Reduces a free-form region string to one canonical name by substring match, in the fixed
    ''' order below, with the first hit winning. For example "湖南省长沙市" becomes "湖南", which
    ''' InitAreaNum turns into 70730. Input matching none of the names falls back to "北京". A Nothing
    ''' argument throws on Contains.
    ''' </summary>
    Public Sub InitArea(ByVal area As String)
        '1. 得到地域
        If area.Contains("福建") Then
            area = "福建"
        ElseIf area.Contains("宁夏") Then
            area = "宁夏"
        ElseIf area.Contains("陕西") Then
            area = "陕西"
        ElseIf area.Contains("北京") Then
            area = "北京"
        ElseIf area.Contains("广西") Then
            area = "广西"
        ElseIf area.Contains("湖南") Then
            area = "湖南"
        ElseIf area.Contains("天津") Then
            area = "天津"
        ElseIf area.Contains("广西") Then
            area = "广西"
        ElseIf area.Contains("重庆") Then
            area = "重庆"
        ElseIf area.Contains("河北") Then
            area = "河北"
        ElseIf area.Contains("吉林") Then
            area = "吉林"
        ElseIf area.Contains("内蒙古") Then
            area = "内蒙古"
        ElseIf area.Contains("上海") Then
            area = "上海"
        ElseIf area.Contains("山西") Then
            area = "山西"
        ElseIf area.Contains("辽宁") Then
            area = "辽宁"
        ElseIf area.Contains("黑龙江") Then
            area = "黑龙江"
        ElseIf area.Contains("江苏") Then
            area = "江苏"
        ElseIf area.Contains("浙江") Then
            area = "浙江"
        ElseIf area.Contains("安徽") Then
            area = "安徽"
        ElseIf area.Contains("江西") Then
            area = "江西"
        ElseIf area.Contains("山东") Then
            area = "山东"
        ElseIf area.Contains("河南") Then
            area = "河南"
        ElseIf area.Contains("湖北") Then
            area = "湖北"
        ElseIf area.Contains("广东") Then
            area = "广东"
        ElseIf area.Contains("海南") Then
            area = "海南"
        ElseIf area.Contains("四川") Then
            area = "四川"
        ElseIf area.Contains("贵州") Then
            area = "贵州"
        ElseIf area.Contains("云南") Then
            area = "云南"
        ElseIf area.Contains("甘肃") Then
            area = "甘肃"
        ElseIf area.Contains("青海") Then
            area = "青海"
        ElseIf area.Contains("新疆") Then
            area = "新疆"
        ElseIf area.Contains("西藏") Then
            area = "西藏"
        Else
            area = "北京"
        End If
        InitDogKey(area)
    End Sub

    ''' <summary>
    ''' Stores the code for the canonical region in AreaNum, which CaclTJCheckDog passes to
    ''' CheckValidRegInfo.
    ''' </summary>
    Private Sub InitDogKey(ByVal Area As String)
        AreaNum = InitAreaNum(Area)
    End Sub

    ''' <summary>
    ''' Fixed lookup from region name to the code stored in AreaNum. Every name InitArea can produce
    ''' has a case here, so AreaNum is 0 only while InitArea has not been called.
    ''' </summary>
    Private Function InitAreaNum(ByVal area As String) As Integer
        Select Case area
            Case "福建"
                Return 70590
            Case "宁夏"
                Return 70950
            Case "陕西"
                Return 70910
            Case "北京"
                Return 70010
            Case "湖南"
                Return 70730
            Case "天津"
                Return 70022
            Case "广西"
                Return 70770
            Case "重庆"
                Return 70023
            Case "河北"
                Return 70310
            Case "吉林"
                Return 70430
            Case "内蒙古"
                Return 70470
            Case "上海"
                Return 70021
            Case "山西"
                Return 70350
            Case "辽宁"
                Return 70024
            Case "黑龙江"
                Return 70450
            Case "江苏"
                Return 70025
            Case "浙江"
                Return 70570
            Case "安徽"
                Return 70550
            Case "江西"
                Return 70790
            Case "山东"
                Return 70530
            Case "河南"
                Return 70370
            Case "湖北"
                Return 70027
            Case "广东"
                Return 70020
            Case "海南"
                Return 70890
            Case "四川"
                Return 70028
            Case "贵州"
                Return 70850
            Case "云南"
                Return 70870
            Case "甘肃"
                Return 70930
            Case "青海"
                Return 70971
            Case "新疆"
                Return 70990
            Case "西藏"
                Return 70891
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Creates two timers of 180000 ms, which is three minutes. AutoReset is left at its default,
    ''' so each fires repeatedly until disabled. The IsLoocExit guard keeps repeated calls from
    ''' creating another pair until LockExiting resets it.
    ''' </summary>
    Public Overridable Sub Initdog()
        If IsLoocExit Then

            dog = New Timers.Timer()
            dog.Interval = 180000
            AddHandler dog.Elapsed, AddressOf Me.UseOnLineTime

            dog.Enabled = True

            tipdog = New Timers.Timer()
            tipdog.Interval = 180000
            AddHandler tipdog.Elapsed, AddressOf Me.LockDogTime

            tipdog.Enabled = True
            IsLoocExit = False
        End If
    End Sub
    ''' <summary>
    ''' Requires Initdog to have run first, since it dereferences both timers. IsLoadUiAddin calls
    ''' it when the default login fails.
    ''' </summary>
    Private Sub StopTime()
        tipdog.Enabled = False
        tipdog.Dispose()
        dog.Enabled = False
        dog.Dispose()
    End Sub

    ''' <summary>
    ''' Detaches both handlers but leaves the timers enabled, so later Elapsed events no longer
    ''' reach this class. It also resets IsLoocExit so that Initdog can build a fresh pair. Like
    ''' StopTime, it needs the timers to exist.
    ''' </summary>
    Public Sub LockExiting()
        RemoveHandler dog.Elapsed, AddressOf Me.UseOnLineTime
        RemoveHandler tipdog.Elapsed, AddressOf Me.LockDogTime
        IsLoocExit = True
        RaiseEvent LockExitingEvent(Nothing)
    End Sub

    ''' <summary>
    ''' Background re-check for cloud and member logins, which does nothing when no token is held.
    ''' The cloud branch loops on Retry. The member branch asks the service whether the token is
    ''' still in use and falls back to the login dialog when it is not.
    ''' </summary>
    Private Sub UseOnLineTime(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        If SysAPIObj Is Nothing OrElse Not SysAPIObj.IsTokenID Then Exit Sub
        If _loockToolType = LockToolTypesEnum.云锁 Then
            Do While True
                ' IsYunTip is reset to False before each Continue Do, so that this guard lets the
                ' retry pass instead of returning.
                If IsYunTip Then
                    Return
                Else
                    IsYunTip = True
                End If
                ' IsOtherLoginTime returns True on both of its networked and offline paths, so the
                ' hardware probe below runs only when it returned False, that is, with no token or
                ' after an exception.
                If IsOtherLoginTime() Then
                    IsLockOnline = True
                    IsYunTip = False
                    Exit Do
                End If
                If Not IsCheckSingleLockAll() Then
                    IsLockOnline = False
                    If MsgBox("未检测到云锁，请检查云锁是否正确安装和配置",
                       MsgBoxStyle.RetryCancel, "提示") = MsgBoxResult.Retry Then
                        IsYunTip = False
                        Continue Do
                    Else
                        LockExiting()
                    End If
                End If
                IsLockOnline = True
                IsYunTip = False
                Exit Do
            Loop
        ElseIf _loockToolType = LockToolTypesEnum.会员账户锁 Then
            If IsYunTip Then
                Return
            Else
                IsYunTip = True
            End If
            ' Exceptions from the service are swallowed here, so a failing call ends this tick
            ' quietly. IsYunTip is still cleared after the Try.
            Try
                If SysAPIObj.IsNetworking Then
                    If Not SysAPIObj.UseOnLine(SysAPIObj.TokenID) Then
                        IsLockOnline = False
                        If Not LoginAllUser(Nothing, Nothing) Then
                            LockExiting()
                        End If

                    End If
                    IsLockOnline = True
                    ' When the service's IsAllSpecialtyOverdue result is False, the expiry message
                    ' is shown and IsLockOnline is left False.
                    Dim lists As List(Of FENLALIO.Model.SpecialtyInfo) = SysAPIObj.GetSpecialtyList()
                    Dim isAllSpecialtyOverdue As Boolean = SysAPIObj.IsAllSpecialtyOverdue(lists)
                    If Not isAllSpecialtyOverdue Then
                        IsLockOnline = False
                        MsgBox("该账户已过期", MsgBoxStyle.Information, "示例软件")
                    End If
                Else
                    IsLockOnline = False
                    MsgBox("该账户已经在其它地方登入或者网络中断，需要重新登入", MsgBoxStyle.Information, "示例软件")
                    If Not LoginAllUser(Nothing, Nothing) Then
                        LockExiting()
                    Else
                        IsLockOnline = True
                    End If
                End If
            Catch ex As Exception
            End Try
            IsYunTip = False
        End If
    End Sub

    ''' <summary>
    ''' Switches the lock type to member account before checking. When isMsg is True, the expiry
    ''' message is shown up front. When the service result is False, the purchase page opens modally
    ''' and the list is fetched again, so the value returned reflects any change made in that
    ''' dialog. It returns False when no token is held.
    ''' </summary>
    Friend Overridable Function UserIsOverdue(ByVal isMsg As Boolean) As Boolean
        If SysAPIObj Is Nothing OrElse Not SysAPIObj.IsTokenID Then Return False
        Dim lists As List(Of FENLALIO.Model.SpecialtyInfo) = SysAPIObj.GetSpecialtyList()
        Dim isAllSpecialtyOverdue As Boolean = SysAPIObj.IsAllSpecialtyOverdue(lists)
        SetLockType(LockToolTypesEnum.会员账户锁)
        If isMsg Then
            MsgBox("该账户已过期", MsgBoxStyle.Information, "示例软件")
        End If

        If Not isAllSpecialtyOverdue Then
            Dim browserFrm As New FENLALIO.WebBrowserFrm(SysAPIObj.GetPayPageHttpsUrl, "购买会员版")
            browserFrm.ScriptErrorsSuppressed = True
            browserFrm.OrderUrl = SysAPIObj.GetMyPayOrderHttpsUrl
            browserFrm.FormBorderStyle = FormBorderStyle.FixedToolWindow
            browserFrm.ShowDialog()
            lists = SysAPIObj.GetSpecialtyList()
            isAllSpecialtyOverdue = SysAPIObj.IsAllSpecialtyOverdue(lists)
        End If


        Return isAllSpecialtyOverdue
    End Function

    ''' <summary>
    ''' Background re-check for the hardware lock only. IsDogTip is cleared at the end on every
    ''' path, including when the lock type is not hardware.
    ''' </summary>
    Private Sub LockDogTime(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        If IsSinglLock() Then
            Do While True
                If IsDogTip Then
                    Return
                Else
                    IsDogTip = True
                End If
                If Not IsCheckSingleLockAll() Then
                    IsLockOnline = False
                    If MsgBox("未检测到加密锁，请检查加密锁是否正确安装和配置",
                       MsgBoxStyle.RetryCancel, "示例软件") = MsgBoxResult.Retry Then
                        IsDogTip = False
                        Continue Do
                    Else
                        LockExiting()
                        Exit Do
                    End If
                Else
                    IsLockOnline = True
                End If
                Exit Do
            Loop
        End If
        IsDogTip = False
    End Sub

    ''' <summary>
    ''' Synchronous counterpart of the timer checks, used by the CheckDog family. It has no
    ''' reentrancy guard. Each branch clears IsLockOnline before it checks, and the final value of
    ''' IsLockOnline is the result.
    ''' </summary>
    Private Function CheckLockOnLine() As Boolean
        Select Case _loockToolType
            Case LockToolTypesEnum.云锁
                Do While True
                    IsLockOnline = False
                    If IsOtherLoginTime() Then
                        IsLockOnline = True
                        IsYunTip = False
                        Exit Do
                    End If
                    If Not IsCheckSingleLockAll() Then
                        If MsgBox("未检测到云锁，请检查云锁是否正确安装和配置",
                       MsgBoxStyle.RetryCancel, "提示") = MsgBoxResult.Retry Then
                            IsYunTip = False
                            Continue Do
                        Else
                            LockExiting()
                            Exit Do
                        End If
                    Else
                        IsLockOnline = True
                    End If
                    Exit Do
                Loop
            ' For member accounts, the last assignment makes the result equal to the service's
            ' IsAllSpecialtyOverdue value, taken after the purchase page when that value was False
            ' at first.
            Case LockToolTypesEnum.会员账户锁
                Try
                    If SysAPIObj.IsNetworking Then
                        If Not SysAPIObj.UseOnLine(SysAPIObj.TokenID) Then
                            IsLockOnline = False
                            If Not LoginAllUser(Nothing, Nothing) Then
                                LockExiting()
                            End If

                        End If
                        IsLockOnline = True
                        Dim lists As List(Of FENLALIO.Model.SpecialtyInfo) = SysAPIObj.GetSpecialtyList()
                        Dim isAllSpecialtyOverdue As Boolean = SysAPIObj.IsAllSpecialtyOverdue(lists)
                        If Not isAllSpecialtyOverdue Then
                            Dim browserFrm As New FENLALIO.WebBrowserFrm(SysAPIObj.GetPayPageHttpsUrl, "购买会员版")

                            browserFrm.ScriptErrorsSuppressed = True
                            browserFrm.OrderUrl = SysAPIObj.GetMyPayOrderHttpsUrl

                            browserFrm.FormBorderStyle = FormBorderStyle.FixedToolWindow
                            browserFrm.ShowDialog()
                            lists = SysAPIObj.GetSpecialtyList()
                            isAllSpecialtyOverdue = SysAPIObj.IsAllSpecialtyOverdue(lists)
                        End If
                        IsLockOnline = isAllSpecialtyOverdue
                    Else
                        IsLockOnline = False
                        MsgBox("该账户已经在其它地方登入或者网络中断，需要重新登入", MsgBoxStyle.Information, "示例软件")
                        If Not LoginAllUser(Nothing, Nothing) Then
                            LockExiting()
                        Else
                            IsLockOnline = True
                        End If
                    End If
                Catch ex As Exception
                End Try
            ' Retry repeats the probe until the lock is found or the user cancels. Cancel calls
            ' LockExiting and returns False.
            Case LockToolTypesEnum.硬件锁
                Do While True
                    IsLockOnline = False
                    If Not IsCheckSingleLockAll() Then
                        If MsgBox("未检测到加密锁，请检查加密锁是否正确安装和配置",
                           MsgBoxStyle.RetryCancel, "示例软件") = MsgBoxResult.Retry Then
                            Continue Do
                        End If
                        LockExiting()
                    Else
                        IsLockOnline = True
                    End If
                    Exit Do
                Loop
            Case Else
        End Select
        Return IsLockOnline
    End Function

    ''' <summary>
    ''' The per-product checks below share one pattern: OpenCommonMod, then CheckValidRegInfo with
    ''' that product's value compared with 1. They do not look at _loockToolType.
    ''' </summary>
    Friend Overridable Function CheckSingleDog() As Boolean
        OpenCommonMod()
        If CheckValidRegInfo(TJDogValue) = 1 Then Return True
        Return False
    End Function

    Friend Overridable Function CheckSingleDogGJ() As Boolean
        OpenCommonMod()
        If CheckValidRegInfo(GJDogValue) = 1 Then Return True
        Return False
    End Function



    Friend Overridable Function CheckSingleDogAZ() As Boolean
        OpenCommonMod()

        If CheckValidRegInfo(AZDogValue) = 1 Then Return True
        Return False
    End Function

    Friend Overridable Function CheckSingleDogFM() As Boolean
        OpenCommonMod()
        If CheckValidRegInfo(FMDogValue) = 1 Then Return True

        Return False
    End Function

    Friend Overridable Function CheckSingleDogAIFM() As Boolean
        OpenCommonMod()
        If CheckValidRegInfo(AIFMDogValue) = 1 Then Return True
        Return False
    End Function
    Friend Overridable Function CheckSingleDogDLGJ() As Boolean
        OpenCommonMod()
        If CheckValidRegInfo(DLGJDogValue) = 1 Then Return True
        Return False
    End Function
    Friend Overridable Function CheckZXSJDog() As Boolean
        ''判断造价
        OpenCommonMod()
        If CheckValidRegInfo(ZXSJDogValue) = 1 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Sends the same query as CheckSingleDog, using TJDogValue.
    ''' </summary>
    Friend Overridable Function CheckVersions() As Boolean
        OpenCommonMod()
        If CheckValidRegInfo(TJDogValue) = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' CheckDog, FMCheckDog, GJCheckDog, AZCheckDog and XNYCheckDog all delegate to
    ''' CheckLockOnLine. Each therefore checks whichever lock type is current rather than a specific
    ''' product.
    ''' </summary>
    Friend Overridable Function CheckDog() As Boolean
        Return CheckLockOnLine()
    End Function

    '土建登入进行检查
    Friend Overridable Function CaclTJCheckDog() As Integer
        ' Return codes: 1 means the product is granted, 2 means it is not, 3 means the relogin
        ' dialog did not succeed, and 4 means the region check failed. The region check runs only
        ' when CheckValidRegInfo(70000) is not 1, and it fails when CheckValidRegInfo(AreaNum)
        ' returns 0. For example, with AreaNum 70730 and a lock answering 0 for it, the result is
        ' 4. The 70000 query is sent before any OpenCommonMod call.
        If IsSinglLock() Then
            If CheckValidRegInfo(70000) <> 1 Then
                OpenCommonMod()
                If CheckValidRegInfo(AreaNum) = 0 Then
                    Return 4
                End If
            End If
            OpenCommonMod()
            If CheckValidRegInfo(TJDogValue) = 1 Then
                Return 1
            Else
                Return 2
            End If
        Else
            ' Account path. A session the service no longer recognises triggers logout and the
            ' login dialog before the same region and product queries run.
            If IsOtherLogin() Then
                MsgBox("该账户已经在其它地方登入，需要重新登入", MsgBoxStyle.Information, "示例软件")
                LockUserLoginOut()
                If Not LoginAllUser(Nothing, Nothing) Then
                    Return 3
                End If
                If CheckValidRegInfo(70000) <> 1 Then
                    OpenCommonMod()
                    If CheckValidRegInfo(AreaNum) = 0 Then
                        Return 4
                    End If
                End If
                OpenCommonMod()
                If CheckValidRegInfo(TJDogValue) = 1 Then
                    Return 1
                End If
            Else
                If CheckValidRegInfo(70000) <> 1 Then
                    OpenCommonMod()
                    If CheckValidRegInfo(AreaNum) = 0 Then
                        Return 4
                    End If
                End If
                OpenCommonMod()
                If CheckValidRegInfo(TJDogValue) = 1 Then
                    Return 1
                End If
            End If
            ' Any path reaching this point returns 2.
            If Me.IsSinglLock Then
                Return 2
            Else
                Return 2
            End If
        End If

    End Function

    Friend Overridable Function FMCheckDog() As Boolean
        Return CheckLockOnLine()
    End Function

    ''' <summary>
    ''' Uses the same 1, 2 and 3 codes as CaclTJCheckDog for AIFMDogValue, without the region check,
    ''' so 4 is never returned here.
    ''' </summary>
    Friend Overridable Function AIFMLoginCheckDog() As Integer

        If IsSinglLock() Then
            OpenCommonMod()
            If CheckValidRegInfo(AIFMDogValue) = 1 Then
                Return 1
            Else
                Return 2
            End If

        Else
            If IsOtherLogin() Then
                MsgBox("该账户已经在其它地方登入，需要重新登入", MsgBoxStyle.Information, "示例软件")
                LockUserLoginOut()
                If Not LoginAllUser(Nothing, Nothing) Then
                    Return 3
                End If
                OpenCommonMod()
                If CheckValidRegInfo(AIFMDogValue) = 1 Then
                    Return 1
                End If
            Else
                OpenCommonMod()
                If CheckValidRegInfo(AIFMDogValue) = 1 Then
                    Return 1
                End If
            End If
            If Me.IsSinglLock Then
                Return 2
            Else
                Return 2
            End If
        End If

    End Function
    '钢筋登入进行检查
    Friend Overridable Function CaclGJCheckDog() As Integer
        ' Same structure and return codes as AIFMLoginCheckDog, querying GJDogValue.
        If IsSinglLock() Then
            OpenCommonMod()
            If CheckValidRegInfo(GJDogValue) = 1 Then
                Return 1
            Else
                Return 2
            End If
        Else
            If IsOtherLogin() Then
                MsgBox("该账户已经在其它地方登入，需要重新登入", MsgBoxStyle.Information, "示例软件")
                LockUserLoginOut()
                If Not LoginAllUser(Nothing, Nothing) Then
                    Return 3
                End If
                OpenCommonMod()
                If CheckValidRegInfo(GJDogValue) = 1 Then
                    Return 1
                End If
            Else
                OpenCommonMod()
                If CheckValidRegInfo(GJDogValue) = 1 Then
                    Return 1
                End If
            End If
            If Me.IsSinglLock Then
                Return 2
            Else
                Return 2
            End If
        End If

    End Function


    Friend Overridable Function GJCheckDog() As Boolean
        Return CheckLockOnLine()
    End Function

    ''' <summary>
    ''' Private single-product queries with the same OpenCommonMod-then-compare pattern as the
    ''' CheckSingleDog family.
    ''' </summary>
    Private Function gjMyCheck() As Boolean
        OpenCommonMod()
        If CheckValidRegInfo(GJDogValue) = 1 Then
            Return True
        Else
            Return False
        End If
    End Function


    Private Function AZMyCheck() As Boolean
        OpenCommonMod()
        If CheckValidRegInfo(AZDogValue) = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    Friend Overridable Function AZCheckDog() As Boolean
        Return CheckLockOnLine()

    End Function

    Friend Overridable Function XNYCheckDog() As Boolean
        Return CheckLockOnLine()

    End Function

    ''' <summary>
    ''' Queries ZXSJDogValue, so its result matches CheckZXSJDog for the same lock state.
    ''' </summary>
    Friend Overridable Function CheckXNYDog() As Boolean
        OpenCommonMod()
        If CheckValidRegInfo(ZXSJDogValue) = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    '得到程序根目录
    Friend Function GetPorgramFiles() As String
        ' Appends "\..\" to the assembly's file path, so a file name joined to it reads like
        ' "dir\x.dll\..\TokenID.config". Windows path normalization resolves that to the file in
        ' the assembly's folder.
        Return System.Reflection.Assembly.GetExecutingAssembly.Location + "\..\"
    End Function
    '加载插件
    Public Overridable Function IsLoadUiAddin() As Boolean
        ' A False result from LoginDefaulte stops and disposes both timers, so Initdog must have
        ' run before this is called.
        Dim result = LoginDefaulte()
        If Not result Then
            StopTime()
        End If
        Return result
    End Function
    '得到登入默认的TokeID和登入锁类型
    Friend Function GetLoginDefaulteLockType() As LockToolTypesEnum
        ' TokenID.config holds "token|lockType", with the lock type as the enum's integer. Only a
        ' split into exactly two parts is parsed, so a missing file or a token containing "|"
        ' yields 未知. A non-numeric second part makes CInt throw.
        Dim lockType = LockToolTypesEnum.未知
        Dim rootPath = GetPorgramFiles()
        Dim tokenIDFilePath = rootPath + "TokenID.config"
        If File.Exists(tokenIDFilePath) Then
            Dim textContent = File.ReadAllText(tokenIDFilePath)
            Dim tokeIDS = textContent.Split("|")
            If tokeIDS.Length = 2 Then
                lockType = CInt(tokeIDS(1))
            End If
        End If
        Return lockType
    End Function
    '登录默认
    Friend Overridable Function LoginDefaulte() As Boolean
        ' Restores the saved session. A missing file, a malformed line or the 未知 type gives False.
        ' For cloud and member types, the saved token is installed, the service's ApplyInfo is
        ' fetched and a code login is tried. When that login fails, the service's
        ' IsAllSpecialtyOverdue value is returned instead. The hardware type returns True without
        ' any query.
        Dim rootPath = GetPorgramFiles()
        Dim tokenIDFilePath = rootPath + "TokenID.config"
        If File.Exists(tokenIDFilePath) Then
            Dim textContent = File.ReadAllText(tokenIDFilePath)
            Dim tokeIDS = textContent.Split("|")
            If tokeIDS.Length <> 2 Then
                Return False
            End If
            Dim lockType = CInt(tokeIDS(1))
            SetLockType(lockType)
            If _loockToolType = LockToolTypesEnum.未知 Then
                Return False
            End If
            If _loockToolType = LockToolTypesEnum.云锁 OrElse _loockToolType = LockToolTypesEnum.会员账户锁 Then
                '云锁验证

                IsLockOnline = False
                SysAPIObj.TokenID = tokeIDS(0)
                Dim applyInfo As FENLALIO.Model.ApplyInfo = SysAPIObj.GetBackUserApplyInfo(SysAPIObj.TokenID)
                Dim issign = False
                If applyInfo IsNot Nothing Then
                    Dim loginParameter = applyInfo.LoginParameter
                    issign = UserLoginByCode(loginParameter)
                End If
                If Not issign Then
                    '检查会员是否有效
                    Dim lists As List(Of FENLALIO.Model.SpecialtyInfo) = SysAPIObj.GetSpecialtyList()
                    Dim isAllSpecialtyOverdue As Boolean = SysAPIObj.IsAllSpecialtyOverdue(lists)
                    Return isAllSpecialtyOverdue
                Else
                    Return issign
                End If
            ElseIf _loockToolType = LockToolTypesEnum.硬件锁 Then
                Return True
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads the file's ACL, appends full-control allow entries for the account names "Everyone"
    ''' and "Users", and writes the ACL back. This runs right after SaveTokenID writes the file.
    ''' </summary>
    Private Sub AddSecurityControll2File(ByVal filePath As String)
        Dim fileInfo As New FileInfo(filePath)
        ' Get a FileSecurity object that represents the
        ' current security settings.
        Dim fSecurity As FileSecurity = fileInfo.GetAccessControl()

        ' Add the FileSystemAccessRule to the security settings.
        fSecurity.AddAccessRule(New FileSystemAccessRule("Everyone", FileSystemRights.FullControl, AccessControlType.Allow))
        fSecurity.AddAccessRule(New FileSystemAccessRule("Users", FileSystemRights.FullControl, AccessControlType.Allow))

        ' Set the new access settings.
        fileInfo.SetAccessControl(fSecurity)
    End Sub

    '删除Token的值
    Public Overridable Sub DeleteTokenID()
        ' Removes the saved session, so the next LoginDefaulte returns False.
        Dim rootPath = GetPorgramFiles()
        Dim tokenIDFilePath = rootPath + "TokenID.config"
        If File.Exists(tokenIDFilePath) Then
            File.Delete(tokenIDFilePath)
        End If
    End Sub

    ''' <summary>
    ''' Every change of mode in this class passes through here, and the checks above branch on the
    ''' value it sets.
    ''' </summary>
    Friend Sub SetLockType(ByVal t As LockToolTypesEnum)
        _loockToolType = t
    End Sub

    '保存TokenId
    Public Overridable Sub SaveTokenID()
        ' An empty token is written when none is held, which keeps the two-part format that
        ' LoginDefaulte expects. Token "abc" is saved as "abc|" followed by the lock type's
        ' integer.
        Dim tokenID = String.Empty
        If _sysAPIObj.IsTokenID Then
            tokenID = _sysAPIObj.TokenID
        End If
        SaveTokenID(_loockToolType, tokenID)
    End Sub

    ''' <summary>
    ''' Deletes any old file, makes sure the folder exists, writes the line and then widens the
    ''' file's ACL. CreateDirectory receives the path up to the last backslash, which still ends in
    ''' the "\.." segment and resolves to the assembly folder.
    ''' </summary>
    Friend Sub SaveTokenID(ByVal lockType As LockToolTypesEnum, ByVal TokenID As String)
        Dim rootPath = GetPorgramFiles()
        Dim tokenIDFilePath = rootPath + "TokenID.config"
        If File.Exists(tokenIDFilePath) Then
            File.Delete(tokenIDFilePath)
        End If
        Directory.CreateDirectory(tokenIDFilePath.Substring(0, tokenIDFilePath.LastIndexOf("\")))
        File.WriteAllText(tokenIDFilePath, String.Format("{0}|{1}", TokenID, CInt(lockType)))
        AddSecurityControll2File(tokenIDFilePath)

    End Sub


    ''' <summary>
    ''' Returns Nothing when there is no service object, no token or no network. Otherwise it
    ''' returns whatever the service gives back for the current token.
    ''' </summary>
    Friend Function GetApplyInfo() As FENLALIO.Model.ApplyInfo
        Dim applyInfo As FENLALIO.Model.ApplyInfo = Nothing
        If SysAPIObj Is Nothing OrElse Not SysAPIObj.IsTokenID Then Return applyInfo
        If SysAPIObj.IsNetworking Then
            applyInfo = SysAPIObj.GetBackUserApplyInfo(SysAPIObj.TokenID)
        End If
        Return applyInfo
    End Function

    '检查是不是其他地方登入，
    Private Function IsOtherLoginTime() As Boolean
        ' A Nothing ApplyInfo while online is treated as a login elsewhere, which leads to logout
        ' and the login dialog. Offline, the dialog opens directly. Both networked and offline
        ' paths return True whatever the dialog outcome, and only a missing token or an exception
        ' returns False.
        If SysAPIObj Is Nothing OrElse Not SysAPIObj.IsTokenID Then Return False
        Try
            If SysAPIObj.IsNetworking Then
                Dim info As FENLALIO.Model.ApplyInfo = SysAPIObj.GetBackUserApplyInfo(SysAPIObj.TokenID)
                If info Is Nothing Then
                    MsgBox("该账户已经在其它地方登入，需要重新登入", MsgBoxStyle.Information, "示例软件")
                    LockUserLoginOut()
                    If Not LoginAllUser(Nothing, Nothing) Then
                        LockExiting()
                    End If
                End If
                Return True
            Else
                MsgBox("该账户已经在其它地方登入或者网络中断，需要重新登入", MsgBoxStyle.Information, "示例软件")
                If Not LoginAllUser(Nothing, Nothing) Then
                    LockExiting()
                End If
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Check with no UI. It returns True only when online and the service returns Nothing for the
    ''' token. Offline, missing token and exceptions all give False.
    ''' </summary>
    Private Function IsOtherLogin() As Boolean
        If SysAPIObj Is Nothing OrElse Not SysAPIObj.IsTokenID Then Return False
        Try
            If SysAPIObj.IsNetworking Then
                Dim info As FENLALIO.Model.ApplyInfo = SysAPIObj.GetBackUserApplyInfo(SysAPIObj.TokenID)
                If info Is Nothing Then
                    Return True
                End If
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    '会员退出
    Friend Overridable Function MemberExit() As Boolean
        ' Asks the service to end the session for the current token. It returns False when there
        ' is no service object or no token.
        If SysAPIObj Is Nothing OrElse Not SysAPIObj.IsTokenID Then Return False
        Return SysAPIObj.UserLoginOut(SysAPIObj.TokenID)

    End Function

    ''' <summary>
    ''' Has no As clause, so it returns Object holding a Boolean. It is True for both the cloud and
    ''' the member lock types.
    ''' </summary>
    Private Function IsYunLockAndMember()
        Return _loockToolType = LockToolTypesEnum.云锁 OrElse _loockToolType = LockToolTypesEnum.会员账户锁
    End Function
    Private Function IsSinglLock() As Boolean
        Return _loockToolType = LockToolTypesEnum.硬件锁
    End Function

    Public Function LockUserLoginOut() As Boolean
        Return UserLoginOut()
    End Function

    ''' <summary>
    ''' Fills two parallel five-slot arrays: slot 0 is the account and slots 1 to 4 are BIM土建,
    ''' BIM钢筋, BIM安装 and 智能翻模, marked "1" when granted. In hardware mode only lock queries run and
    ''' the result is True. In account mode, a missing ApplyInfo logs out and returns False. A
    ''' successful code login with AuditRemark other than "已过期" fills the flags from the lock.
    ''' Otherwise slots 1 to 4 show expiry times from list entries 1 to 4, which need at least five
    ''' entries.
    ''' </summary>
    Friend Overridable Function GetCurAllState(ByRef Names As String(), ByRef Values As String()) As Boolean
        '账号 土建 钢筋 安装 翻模
        ReDim Names(4)
        Names(0) = "账号"
        Names(1) = "BIM土建"
        Names(2) = "BIM钢筋"
        Names(3) = "BIM安装"
        Names(4) = "智能翻模"
        ReDim Values(4)
        Values(0) = "非账号"
        Values(1) = "0"
        Values(2) = "0"
        Values(3) = "0"
        Values(4) = "0"
        If IsSinglLock() Then
            If CheckSingleDog() Then
                Values(1) = "1"
            End If
            If CheckSingleDogGJ() Then
                Values(2) = "1"
            End If
            If CheckSingleDogAZ() Then
                Values(3) = "1"
            End If
            If CheckSingleDogAIFM() Then
                Values(4) = "1"
            End If
            Return True

        Else
            Dim applyInfo As FENLALIO.Model.ApplyInfo = SysAPIObj.GetBackUserApplyInfo(SysAPIObj.TokenID)

            If applyInfo Is Nothing Then
                MsgBox("该账户已经在其它地方登入，需要重新登入", MsgBoxStyle.Information, "示例软件")
                LockUserLoginOut()
                Return False
            End If
            If Not SysAPIObj.IsTokenID Then Return False
            Dim loginParameter = applyInfo.LoginParameter
            Dim issign = False
            Try
                issign = UserLoginByCode(loginParameter)
            Catch ex As Exception
            End Try

            If issign AndAlso applyInfo.AuditRemark <> "已过期" Then
                Values(0) = applyInfo.UserName
                If CheckSingleDog() Then
                    Values(1) = "1"
                End If
                If CheckSingleDogGJ() Then
                    Values(2) = "1"
                End If
                If CheckSingleDogAZ() Then
                    Values(3) = "1"
                End If
                If CheckSingleDogAIFM() Then
                    Values(4) = "1"
                End If
                Return True
            Else
                Dim lists As List(Of FENLALIO.Model.SpecialtyInfo) = SysAPIObj.GetSpecialtyList()
                Values(0) = applyInfo.UserName
                Values(1) = "到期时间：" & lists(1).OverdueTime
                Values(2) = "到期时间：" & lists(2).OverdueTime
                Values(3) = "到期时间：" & lists(3).OverdueTime
                Values(4) = "到期时间：" & lists(4).OverdueTime
                Return SysAPIObj.IsAllSpecialtyOverdue(lists)
            End If

        End If
    End Function

    ''' <summary>
    ''' Shows the login form modally, then resets both arrays, so a cancelled login returns False
    ''' with default values. A successful code login switches to 云锁 and collects the granted
    ''' products. If any are granted, tipDlg lists them and the result is True. Otherwise the mode
    ''' becomes member account, and either the purchase page runs and its re-queried result is
    ''' returned, or expiry times are filled and the result is True.
    ''' </summary>
    Friend Overridable Function LoginAllUser(ByRef Names As String(), ByRef Values As String()) As Boolean
        Dim t As New FENLALIO.LoginForm(SysAPIObj)
        t.ShowDialog()
        '账号 土建 钢筋 安装 翻模
        ReDim Names(4)
        Names(0) = "账号"
        Names(1) = "BIM土建"
        Names(2) = "BIM钢筋"
        Names(3) = "BIM安装"
        Names(4) = "智能翻模"
        ReDim Values(4)
        Values(0) = "非账号"
        Values(1) = "0"
        Values(2) = "0"
        Values(3) = "0"
        Values(4) = "0"
        If Not t.IsResult Then Return False

        Dim successInfo As String = ""
        Dim applyInfo As FENLALIO.Model.ApplyInfo = SysAPIObj.GetBackUserApplyInfo(SysAPIObj.TokenID)
        Dim loginParameter = applyInfo.LoginParameter
        IsYunLock = False
        LockUserLoginOut()
        Dim issign = UserLoginByCode(loginParameter)

        Values(0) = applyInfo.UserName
        ' Grown by one element per granted product, in a fixed order. For example, if only 土建 and
        ' 安装 are granted, it ends as {"BIM土建", "BIM安装"}, and Nothing means none were granted.
        Dim singleLockGPRODUCTName() As String = Nothing
        If issign Then
            IsYunLock = True
            SetLockType(LockToolTypesEnum.云锁)

            If CheckSingleDog() Then
                If singleLockGPRODUCTName Is Nothing Then
                    ReDim singleLockGPRODUCTName(0)
                Else
                    ReDim Preserve singleLockGPRODUCTName(singleLockGPRODUCTName.Length)
                End If
                singleLockGPRODUCTName(singleLockGPRODUCTName.Length - 1) = "BIM土建"
                Values(1) = "1"
            End If
            If CheckSingleDogGJ() Then
                If singleLockGPRODUCTName Is Nothing Then
                    ReDim singleLockGPRODUCTName(0)
                Else
                    ReDim Preserve singleLockGPRODUCTName(singleLockGPRODUCTName.Length)
                End If
                singleLockGPRODUCTName(singleLockGPRODUCTName.Length - 1) = "BIM钢筋"
                Values(2) = "1"
            End If
            If CheckSingleDogAZ() Then
                If singleLockGPRODUCTName Is Nothing Then
                    ReDim singleLockGPRODUCTName(0)
                Else
                    ReDim Preserve singleLockGPRODUCTName(singleLockGPRODUCTName.Length)
                End If
                singleLockGPRODUCTName(singleLockGPRODUCTName.Length - 1) = "BIM安装"
                Values(3) = "1"
            End If


            If CheckSingleDogAIFM() Then
                If singleLockGPRODUCTName Is Nothing Then
                    ReDim singleLockGPRODUCTName(0)
                Else
                    ReDim Preserve singleLockGPRODUCTName(singleLockGPRODUCTName.Length)
                End If
                singleLockGPRODUCTName(singleLockGPRODUCTName.Length - 1) = "智能翻模"
                Values(4) = "1"
            End If

            ''存在硬件锁
            If singleLockGPRODUCTName IsNot Nothing Then
                Dim tipForm As New tipDlg
                tipForm.SetTipInfo(singleLockGPRODUCTName)
                tipForm.ShowDialog()
                Return True
            End If
        End If
        '没有硬件锁
        Dim lists As List(Of FENLALIO.Model.SpecialtyInfo) = SysAPIObj.GetSpecialtyList()
        ' Reached when the code login failed, or when it succeeded but the lock granted none of
        ' the four products. In the second case the mode set to 云锁 above is replaced by member
        ' account.
        Dim isAllSpecialtyOverdue As Boolean = SysAPIObj.IsAllSpecialtyOverdue(lists)
        '有号，登录会员锁类型，调用原始的，土建，钢筋到期，其他的翻模过期的情况
        SetLockType(LockToolTypesEnum.会员账户锁)

        If Not isAllSpecialtyOverdue Then
            Dim browserFrm As New FENLALIO.WebBrowserFrm(SysAPIObj.GetPayPageHttpsUrl, "购买会员版")

            browserFrm.ScriptErrorsSuppressed = True
            browserFrm.OrderUrl = SysAPIObj.GetMyPayOrderHttpsUrl

            browserFrm.FormBorderStyle = FormBorderStyle.FixedToolWindow
            browserFrm.ShowDialog()
            lists = SysAPIObj.GetSpecialtyList()
            isAllSpecialtyOverdue = SysAPIObj.IsAllSpecialtyOverdue(lists)
            Return isAllSpecialtyOverdue
        Else
            Values(0) = applyInfo.UserName
            Values(1) = "到期时间：" & lists(1).OverdueTime
            Values(2) = "到期时间：" & lists(2).OverdueTime
            Values(3) = "到期时间：" & lists(3).OverdueTime
            Values(4) = "到期时间：" & lists(4).OverdueTime
        End If
        Return True
    End Function

    ''' <summary>
    ''' Hardware mode checks only the requested product. In account mode, a login elsewhere leads to
    ''' the dialog. The first call after a reset fetches ApplyInfo and tries a code login, and
    ''' success sets IsYunLock so later calls return True at once. When the code login fails, the
    ''' result comes from IsMemberAllottedTime.
    ''' </summary>
    Friend Overridable Function IsCheckLockAndMember(ByVal specProduct As SpecialtyProductEnum) As Boolean
        If IsSinglLock() Then
            Return CheckSingleLock(specProduct)
        Else
            If IsOtherLogin() Then
                MsgBox("该账户已经在其它地方登入，需要重新登入", MsgBoxStyle.Information, "示例软件")
                '其他用户登入，所有用户重新登录
                Return LoginAllUser(Nothing, Nothing)
            ElseIf SysAPIObj IsNot Nothing AndAlso Not IsYunLock Then
                '监测第一次到期时间
                IsYunLock = False
                ' Offline, the relogin dialog is shown here, and its result is not used by this
                ' method.
                Dim applyInfo As FENLALIO.Model.ApplyInfo = Nothing
                Try
                    If SysAPIObj.IsNetworking Then
                        applyInfo = SysAPIObj.GetBackUserApplyInfo(SysAPIObj.TokenID)
                        If applyInfo Is Nothing Then
                            Return False
                        End If
                    Else
                        MsgBox("该账户已经在其它地方登入或者网络中断，需要重新登入", MsgBoxStyle.Information, "示例软件")
                        LoginAllUser(Nothing, Nothing)
                    End If
                Catch ex As Exception
                End Try
                Dim loginParameter = applyInfo.LoginParameter
                Dim issign = UserLoginByCode(loginParameter)
                If issign Then
                    '有加密锁的情况
                    IsYunLock = True
                    Return True
                Else
                    Return IsMemberAllottedTime()
                End If
            ElseIf SysAPIObj IsNot Nothing AndAlso IsYunLock Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Same decision as IsCheckLockAndMember without the message box or the IsYunLock shortcut:
    ''' hardware checks the product, a login elsewhere opens the dialog, and otherwise membership
    ''' time decides.
    ''' </summary>
    Private Function IsMemberSinglePointOrOverdue(ByVal specProduct As SpecialtyProductEnum) As Boolean
        If IsSinglLock() Then
            Return CheckSingleLock(specProduct)
        Else
            If IsOtherLogin() Then
                Return LoginAllUser(Nothing, Nothing)
            Else
                Return IsMemberAllottedTime()
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True directly when the service's IsAllSpecialtyOverdue value is True. Otherwise it
    ''' opens the purchase page modally and returns that value re-read afterwards. It returns False
    ''' with no token.
    ''' </summary>
    Private Function IsMemberAllottedTime() As Boolean
        If SysAPIObj Is Nothing OrElse Not SysAPIObj.IsTokenID Then Return False
        Dim lists As List(Of FENLALIO.Model.SpecialtyInfo) = SysAPIObj.GetSpecialtyList()
        Dim isAllSpecialtyOverdue As Boolean = SysAPIObj.IsAllSpecialtyOverdue(lists)
        If Not isAllSpecialtyOverdue Then
            Dim browserFrm As New FENLALIO.WebBrowserFrm(SysAPIObj.GetPayPageHttpsUrl, "购买会员版")
            browserFrm.ScriptErrorsSuppressed = True
            browserFrm.OrderUrl = SysAPIObj.GetMyPayOrderHttpsUrl
            browserFrm.FormBorderStyle = FormBorderStyle.FixedToolWindow
            browserFrm.ShowDialog()
            lists = SysAPIObj.GetSpecialtyList()
            isAllSpecialtyOverdue = SysAPIObj.IsAllSpecialtyOverdue(lists)
            Return isAllSpecialtyOverdue
        End If
        Return True
    End Function

    ''' <summary>
    ''' Probes the five product values in order (土建, 钢筋, 安装, 翻模, Ai翻模) and returns True at the first
    ''' one granted, so a lock granting only 翻模 answers on the fourth query. AZTXDogValue and
    ''' DLGJDogValue are not in this list. When CheckDogExist reports 0, LoginDefaulte runs first
    ''' and its result is ignored.
    ''' </summary>
    Private Function IsCheckSingleLockAll() As Boolean
        Dim singleDogValues = (New Integer() {TJDogValue, GJDogValue, AZDogValue, FMDogValue, AIFMDogValue})
        Dim isFirst As Boolean = True
        If CheckDogExist() = 0 Then
            LoginDefaulte()
        End If
        For Each value As Integer In singleDogValues
            ' OpenCommonMod is sent once, before the first query only.
            If isFirst Then
                OpenCommonMod()
                isFirst = False
            End If
            If CheckValidRegInfo(value) = 1 Then
                Return True
            End If
        Next
        Try
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Maps the requested product to its lock value. Enum members with no case leave the value at 0
    ''' and return False without querying the lock.
    ''' </summary>
    Friend Overridable Function CheckSingleLock(ByVal specProduct As SpecialtyProductEnum) As Boolean
        Dim isSuccess As Boolean = False
        Dim singleDogValue As Integer = 0
        Select Case specProduct
            Case SpecialtyProductEnum.土建
                singleDogValue = TJDogValue
            Case SpecialtyProductEnum.钢筋
                singleDogValue = GJDogValue
            Case SpecialtyProductEnum.安装
                singleDogValue = AZDogValue
            Case SpecialtyProductEnum.传统翻模
                singleDogValue = FMDogValue
            Case SpecialtyProductEnum.图形安装
                singleDogValue = AZTXDogValue
            Case SpecialtyProductEnum.智能翻模
                singleDogValue = AIFMDogValue
            Case Else
        End Select
        If singleDogValue = 0 Then Return False
        OpenCommonMod()
        Return CheckValidRegInfo(singleDogValue) = 1
    End Function
    ''' <summary>
    ''' Creates a CxDongle and calls its UpdateDongles. No other state in this class changes.
    ''' </summary>
    Public Overridable Sub updatedog()
        Dim dongle = New RaldaZa.Secure.CxDongle
        dongle.UpdateDongles()
    End Sub
    ''' <summary>
    ''' Early-bound cast of the service object, which throws if SysAPIObj is Nothing. With a token,
    ''' the result is True when the service returns ApplyInfo, and an exception counts as offline.
    ''' Without a token, the saved session from LoginDefaulte decides.
    ''' </summary>
    Friend Overridable Function IsOnLine() As Boolean
        Dim ucSysApi As FENLALIO.UcSysAPI = SysAPIObj
        Dim applyInfo As FENLALIO.Model.ApplyInfo = Nothing
        If ucSysApi.IsTokenID Then
            Try
                applyInfo = ucSysApi.GetBackUserApplyInfo(ucSysApi.TokenID)
            Catch ex As Exception
            End Try
        Else
            Return LoginDefaulte()
        End If
        Return (applyInfo IsNot Nothing)
    End Function

    ''' <summary>
    ''' Same login flow as LoginAllUser, but it reports a LoginInfoEnum value: 关闭登录 when the form
    ''' closes without a result, and 未过期 when the lock grants a product or the service reports a
    ''' usable specialty. Otherwise it shows a message and returns 已过期. No purchase page is shown
    ''' here.
    ''' </summary>
    Friend Overridable Function LoginAllUserResult(ByRef Names As String(), ByRef Values As String()) As LoginInfoEnum
        Dim loginResult = LoginInfoEnum.未知
        Dim ucsysAPI = _sysAPIObj
        Dim t As New FENLALIO.LoginForm(ucsysAPI)
        t.ShowDialog()
        '账号 土建 钢筋 安装 翻模
        ReDim Names(4)
        Names(0) = "账号"
        Names(1) = "BIM土建"
        Names(2) = "BIM钢筋"
        Names(3) = "BIM安装"
        Names(4) = "智能翻模"
        ReDim Values(4)
        Values(0) = "非账号"
        Values(1) = "0"
        Values(2) = "0"
        Values(3) = "0"
        Values(4) = "0"
        If Not t.IsResult Then
            loginResult = LoginInfoEnum.关闭登录
            Return loginResult
        End If
        Dim successInfo As String = ""
        Dim applyInfo = ucsysAPI.GetBackUserApplyInfo(ucsysAPI.TokenID)
        Dim loginParameter = applyInfo.LoginParameter
        IsYunLock = False
        LockUserLoginOut()
        Dim issign = UserLoginByCode(loginParameter)

        Values(0) = applyInfo.UserName
        If issign Then
            IsYunLock = True
            SetLockType(LockToolTypesEnum.云锁)
            Dim singleLockGPRODUCTName() As String = Nothing
            If CheckSingleDog() Then
                If singleLockGPRODUCTName Is Nothing Then
                    ReDim singleLockGPRODUCTName(0)
                Else
                    ReDim Preserve singleLockGPRODUCTName(singleLockGPRODUCTName.Length)
                End If
                singleLockGPRODUCTName(singleLockGPRODUCTName.Length - 1) = "BIM土建"
                Values(1) = "1"
            End If
            If CheckSingleDogGJ() Then
                If singleLockGPRODUCTName Is Nothing Then
                    ReDim singleLockGPRODUCTName(0)
                Else
                    ReDim Preserve singleLockGPRODUCTName(singleLockGPRODUCTName.Length)
                End If
                singleLockGPRODUCTName(singleLockGPRODUCTName.Length - 1) = "BIM钢筋"
                Values(2) = "1"
            End If
            If CheckSingleDogAZ() Then
                If singleLockGPRODUCTName Is Nothing Then
                    ReDim singleLockGPRODUCTName(0)
                Else
                    ReDim Preserve singleLockGPRODUCTName(singleLockGPRODUCTName.Length)
                End If
                singleLockGPRODUCTName(singleLockGPRODUCTName.Length - 1) = "BIM安装"
                Values(3) = "1"
            End If


            If CheckSingleDogAIFM() Then
                If singleLockGPRODUCTName Is Nothing Then
                    ReDim singleLockGPRODUCTName(0)
                Else
                    ReDim Preserve singleLockGPRODUCTName(singleLockGPRODUCTName.Length)
                End If
                singleLockGPRODUCTName(singleLockGPRODUCTName.Length - 1) = "智能翻模"
                Values(4) = "1"
            End If

            ''存在硬件锁
            If singleLockGPRODUCTName IsNot Nothing Then
                Dim tipForm As New tipDlg
                tipForm.SetTipInfo(singleLockGPRODUCTName)
                tipForm.ShowDialog()
                loginResult = LoginInfoEnum.未过期
                Return loginResult
            End If
        End If

        ' The member decision rests on IsHasUsableSpecialty, unlike LoginAllUser, which uses
        ' IsAllSpecialtyOverdue and the purchase page.
        Dim checkResult = ucsysAPI.IsHasUsableSpecialty()

        '有号，登录会员锁类型，调用原始的，土建，钢筋到期，其他的翻模过期的情况
        SetLockType(LockToolTypesEnum.会员账户锁)

        If Not checkResult Then
            loginResult = LoginInfoEnum.已过期
            MsgBox("用户账号不是授权账号", MsgBoxStyle.OkOnly, "提示")
            Return LoginInfoEnum.已过期
        Else
            Values(0) = applyInfo.UserName
            loginResult = LoginInfoEnum.未过期
            Return LoginInfoEnum.未过期
        End If

    End Function
End Class
