''' <summary>
''' 自动连接的方式
''' </summary>
Public Enum SelectChangeType
    当前构件 = 1
    当前系统 = 2
    框选范围 = 3
    所有构件 = 4
    族类型 = 5
End Enum
