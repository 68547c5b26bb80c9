''' <summary>
''' Values are single bits; zero has no member, so a default value is neither mode.
''' </summary>
Public Enum PatternTypeEnum
    ''' <summary>
    ''' 清单模式
    ''' </summary>
    清单 = &H1
    ''' <summary>
    ''' 定额模式
    ''' </summary>
    定额 = &H2

End Enum
