''' <summary>
''' 加减项枚举
''' </summary>
Public Enum IncreaseAndDecreaseEnum
    ''' <summary>
    ''' 无加减项
    ''' </summary>
    无加减项 = 0
    ''' <summary>
    ''' 加侧接头
    ''' </summary>
    加侧接头 = 1
    ''' <summary>
    ''' 加直管
    ''' </summary>
    加直管 = 2
    ''' <summary>
    ''' 加弯头
    ''' </summary>
    加弯头 = 4
    ''' <summary>
    ''' 加大小头
    ''' </summary>
    加大小头 = 8
    ''' <summary>
    ''' 加三通
    ''' </summary>
    加三通 = 16
    ''' <summary>
    ''' 加四通
    ''' </summary>
    加四通 = 32
    ''' <summary>
    ''' 加阀门
    ''' </summary>
    加阀门 = 64
    ''' <summary>
    ''' 加设备
    ''' </summary>
    加设备 = 128
    ''' <summary>
    ''' 加管道类
    ''' </summary>
    加管道类 = 256
    ''' <summary>
    ''' 加管帽
    ''' </summary>
    加管帽 = 512
    ''' <summary>
    ''' 加过渡件
    ''' </summary>
    加过渡件 = 1024
End Enum
