''' <summary>
''' Contract for one licence backend. UserLogin returns a Tuple whose first item is success and
''' whose second is the granted key codes. IsCheckMajorCalculate returns a count for the given
''' specialty and area, paired with a message string.
''' </summary>
Public Interface IBaseLockBLL

    ''' <summary>
    ''' 判断云锁登录结果是否为已经登录(内部锁名称从单例模式从锁到账户有数据返回真，否则假)
    ''' </summary>
    Function IsOnLine() As Boolean

    ''' <summary>
    ''' 云锁外部登录锁
    ''' </summary>
    Function UserLoginOut(Optional isDeleToken As Boolean = False) As Boolean

    ''' <summary>
    ''' 从单例模式取锁到账户的数据，如果有数据说明处于登录信息检查是有结果的，返回真，否则假
    ''' </summary>
    Function LoginDefaulte() As Boolean

    ''' <summary>
    ''' 云锁外部用户登录，成功返回(bool, string)真和有权限编码key数组
    ''' </summary>
    Function UserLogin(ParamArray params() As Object) As Tuple(Of Boolean, String)

    ''' <summary>
    ''' 查看账户和锁处于到期状态(isHintMsg是否提示消息)
    ''' </summary>
    Function UserIsOverdue(isHintMsg As Boolean) As Boolean

    ''' <summary>
    ''' 获取账户专业权限
    ''' </summary>
    Function PermissionMajorType() As Dictionary(Of String, String)

    ''' <summary>
    ''' 获取账户信息
    ''' </summary>
    ''' <returns>mun; msg</returns>
    Function GetUserInfo() As Tuple(Of Object, String)

    ''' <summary>
    ''' 判断账号是否有指定专业(specProduct专业编码)
    ''' </summary>
    Function IsCheckMajor(specProduct As SpecialtyProductEnum) As Tuple(Of Boolean, String)

    ''' <summary>
    ''' 判断账号是否有指定专业并为其限制次数计算(specProduct专业编码) areaName限制地区名称
    ''' </summary>
    ''' <returns>Integer数量; String消息</returns>
    Function IsCheckMajorCalculate(specProduct As SpecialtyProductEnum, areaName As String) As Tuple(Of Integer, String)

    ''' <summary>
    ''' 当前锁是否为过期结果
    ''' </summary>
    Property IsCurrentEnd As Boolean
End Interface
