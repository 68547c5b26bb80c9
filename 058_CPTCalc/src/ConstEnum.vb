''' <summary>
''' Invalid is 0, so an unassigned field reads as Invalid.
''' </summary>
Public Enum MYCType
    Invalid = 0
    SingleSide = 1 '单侧
    Slotted = 2 '对槽
    L = 3 'L口
    T = 4 'T口
    Cross = 5 '双侧
End Enum
Public Enum AreaType
    Invalid = 0
    矩形 = 1
    圆形 = 2
    异形 = 3
End Enum
Public Enum CharacteristicSource
    Parameter = 0    '参数
    Extended = 1     '扩展
End Enum
''' <summary>
''' Has no 0 member, so an unassigned value is neither TJ nor Rebar.
''' </summary>
Public Enum ResultMode
    TJ = 1 '统计
    Rebar = 2 '配筋
End Enum
