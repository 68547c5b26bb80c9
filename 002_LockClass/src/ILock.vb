''' <summary>
''' Contract that each lock type implements. LoockToolTyp reports which LockToolTypesEnum it serves.
''' SysAPIObj is typed Object, so callers must cast it to the lock's own API before calling its
''' specialty extensions. LoginAllUser takes Names and Values ByRef, so an implementation may
''' replace either array the caller passed in. DeleteTokenID and SaveTokenID act on the token on
''' their own.
''' </summary>
Public Interface ILock
    ''' <summary>
    ''' 锁工具类型
    ''' </summary>
    ReadOnly Property LoockToolTyp() As LockToolTypesEnum


    ''' <summary>
    ''' 锁适配API对象，通过此对象调用锁专属扩展专业方法
    ''' </summary>
    ReadOnly Property SysAPIObj() As Object

    ''' <summary>
    ''' 是否有登录TokenID
    ''' </summary>
    ReadOnly Property IsTokenID() As Boolean

    ''' <summary>
    ''' 初始化地区
    ''' </summary>
    Sub InitArea(area As String)

    ''' <summary>
    ''' 锁退出事件
    ''' </summary>
    Event LockExitingEvent(sender As Object)

    ''' <summary>
    ''' 狗初始锁
    ''' </summary>
    Sub Initdog()

    ''' <summary>
    ''' 被发现用户是否为过期用户
    ''' </summary>
    Function UserIsOverdue(isMsg As Boolean) As Boolean

    ''' <summary>
    ''' 做被发现用户是否为登录失败,没有初始过数据为失败情况
    ''' </summary>
    Function LoginDefaulte() As Boolean

    ''' <summary>
    ''' 设置锁类型
    ''' </summary>
    Sub SetLockType(t As LockToolTypesEnum)

    ''' <summary>
    ''' 单独删除TokenID
    ''' </summary>
    Sub DeleteTokenID()

    ''' <summary>
    ''' 保存TokenID
    ''' </summary>
    Sub SaveTokenID()

    ''' <summary>
    ''' 获取账号信息模型
    ''' </summary>
    Function GetApplyInfo() As FENLALIO.Model.ApplyInfo

    ''' <summary>
    ''' 单独锁用户登出
    ''' </summary>
    Function UserLoginOut(Optional isDeleTaken As Boolean = False) As Boolean

    ''' <summary>
    ''' 锁全部用户登录
    ''' </summary>
    Function LoginAllUser(ByRef Names As String(), ByRef Values As String()) As Boolean

    ''' <summary>
    ''' 检察锁是否有账户有指定专业
    ''' </summary>
    Function IsCheckLockAndMember(specProduct As SpecialtyProductEnum) As Boolean

    ''' <summary>
    ''' 云锁是否为已登录结果(内部锁名称从单例模式从锁到账户有数据返回真，否则假)
    ''' </summary>
    Function IsOnLine() As Boolean
End Interface

''' <summary>
''' Checks for older hardware keys. Boolean members report pass or fail. Integer members return a
''' code, and CaclPCCheckDog returns 0 once the key has expired.
''' </summary>
Public Interface IOldLock
    ''' <summary>
    ''' 检查版本是否有效
    ''' </summary>
    Function CheckVersions() As Boolean

    ''' <summary>
    ''' CAD内置命令时用于检查工具锁
    ''' </summary>
    Function CheckDog() As Boolean

    ''' <summary>
    ''' 天正狗
    ''' </summary>
    Function CaclTJCheckDog() As Integer

    ''' <summary>
    ''' 检查单机单结构版或绑定结果
    ''' </summary>
    Function CheckSingleDogPC() As Boolean

    ''' <summary>
    ''' 检查PC版的锁到期时间code 0 则已到期
    ''' </summary>
    Function CaclPCCheckDog() As Integer

    ''' <summary>
    ''' 检查翻模版锁
    ''' </summary>
    Function FMCheckDog() As Boolean

    ''' <summary>
    ''' 检查翻模版锁
    ''' </summary>
    Function AIFMLoginCheckDog() As Integer


    ''' <summary>
    ''' 计算单结构版加密狗授权是否有效
    ''' </summary>
    Function CaclGJCheckDog() As Integer


    ''' <summary>
    ''' 检查单结构版加密狗授权是否有效
    ''' </summary>
    Function GJCheckDog() As Boolean


    ''' <summary>
    ''' 安装，设备加密狗查检
    ''' </summary>
    Function AZCheckDog() As Boolean


    ''' <summary>
    ''' 检查新能源加密狗授权是否有效
    ''' </summary>
    Function CheckXNYDog() As Boolean
End Interface
