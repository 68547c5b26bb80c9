''' <summary>
''' Members take implicit values 0 to 8 in declaration order, so inserting or reordering a member
''' changes the value of every member after it.
''' </summary>
Public Enum DataStorageType
    ''' <summary>
    ''' 构件批量替换历史记录
    ''' </summary>
    ElementReplaceResult
    ''' <summary>
    ''' 根据参数值批量替换构件结果
    ''' </summary>
    ElementReplaceByParamsResult
    ''' <summary>
    ''' 配置数据
    ''' </summary>
    ConfigData
    ''' <summary>
    ''' 地铁标准层标高
    ''' </summary>
    SubwayBaseInfo
    ''' <summary>
    ''' 线盒配线布置数据
    ''' </summary>
    ConduitLinesLayout
    ''' <summary>
    ''' MEP管道支吊架配置
    ''' </summary>
    MEPCurveSupportConfig
    ''' <summary>
    ''' 钢结构工程信息
    ''' </summary>
    StructuralSteelData
    ''' <summary>
    ''' 机械布线信息
    ''' </summary>
    MachineData
    ''' <summary>
    ''' 项目设置信息
    ''' </summary>
    ProjectSetting
End Enum
Public Enum DeleteHangerMode
    ''' <summary>
    ''' 支吊架删除模式
    ''' </summary>
    Hanger
    ''' <summary>
    ''' 管线删除模式
    ''' </summary>
    Pipeline
End Enum
''' <summary>
''' Values start at 1 with no zero member, so an unassigned TargetType holds 0 and matches no
''' member.
''' </summary>
Public Enum TargetType
    柱 = 1
    墙 = 2
    梁 = 3
    门窗 = 4
End Enum
