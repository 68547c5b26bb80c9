''' <summary>
''' 属性结果枚举
''' </summary>
Public Enum SpecialtyProductEnum
    未知
    土建
    钢筋
    安装
    传统翻模
    图形安装
    智能翻模
    对量工具
    正向设计
    一体化设计
    ''' <summary>
    ''' The unnumbered members run from 0 to 10, so BIMPC is 10. The later products use fixed values
    ''' starting at 21.
    ''' </summary>
    BIMPC
    BIM工匠土建 = 21
    BIM工匠安装 = 22
    BIM工匠桥梁 = 23
    BIM工匠机场 = 24
    BIM工匠图纸管理 = 25
    BIM速算 = 31
    BIM钢筋大师 = 41
    BIM钢筋下料 = 42
    ' The products that the commands of the other parts check as well. As with every product, an
    ' entry of UrlConfig.xml's Authorize (by this name) gives its module code, and the lock decides.
    RevitGJ = 101
    建筑 = 102
    建筑模块 = 103
    结施 = 104
    幕墙 = 105
    暖通 = 106
    机场 = 107
    拆分与识别 = 108
    Family = 109
    ACPT = 110
    IxreVik = 111
    PT_IxreVik = 112
    BBZS = 113
    EHV = 114
    ZHuYeByBuilding = 115
    ZDBH = 116
    StructureColumn = 117
    StructuralColumns = 118
    PipeTrench = 119
    Support = 120
    LiangJian = 121
    Bridge = 122
    AssemblyNumber = 123
End Enum





''' <summary>
''' 锁工具类型 （不支持混锁，字典使用token锁数据分离）
''' </summary>
Public Enum LockToolTypesEnum
    未知
    硬件锁
    云锁
    会员账户锁
    教学平台
    三局WEBAPI
End Enum

''' <summary>
''' 登录信息结果
''' </summary>
Public Enum LoginInfoEnum
    未知
    关闭登录
    登录成功
    登录失败
    云锁验证登录失败
    用户已在线
    已过期
    未过期
End Enum



''' <summary>
''' Values are fixed IDs, not positions, so keep them unchanged when adding or reordering areas.
''' </summary>
Friend Enum AreaEnum
    'KEY	ID
    福建 = 70590
    宁夏 = 70950
    陕西 = 70910
    北京 = 70010
    湖南 = 70730
    天津 = 70022
    广西 = 70770
    重庆 = 70023
    河北 = 70310
    吉林 = 70430
    内蒙古 = 70470
    上海 = 70021
    山西 = 70350
    辽宁 = 70024
    黑龙江 = 70450
    江苏 = 70025
    浙江 = 70570
    安徽 = 70550
    江西 = 70790
    山东 = 70530
    河南 = 70370
    湖北 = 70027
    广东 = 70020
    海南 = 70890
    四川 = 70028
    贵州 = 70850
    云南 = 70870
    甘肃 = 70930
    青海 = 70971
    新疆 = 70990
    西藏 = 70891
End Enum
