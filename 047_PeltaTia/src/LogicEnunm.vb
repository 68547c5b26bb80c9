''' <summary>
''' Filter comparison rule; Equal is 0, so an unset rule compares for equality.
''' </summary>
Public Enum LogicEnunm
    Equal

    NotEqual
    ''' <summary>
    ''' 包含
    ''' </summary>
    Contains
    NotContains

End Enum
