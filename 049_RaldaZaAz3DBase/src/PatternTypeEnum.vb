''' <summary>
''' 定额清单枚举
''' </summary>
''' <remarks></remarks>
Public Enum PatternTypeEnum
    清单 = 1
    定额 = 2
End Enum
