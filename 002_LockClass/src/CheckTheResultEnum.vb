''' <summary>
''' Four named check outcomes, numbered 0 to 3 in declaration order.
''' </summary>
Public Enum CheckTheResultEnum
    正式版
    学习版
    无锁无账号
    不同省份
End Enum
