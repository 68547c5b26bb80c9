''' <summary>
''' 配件类型
''' </summary>
Public Enum AccessoriesType
    其它
    侧接头 = 1
    直管 = 2
    弯头 = 4
    大小头 = 8
    三通 = 16
    四通 = 32
    阀门 = 64
    设备 = 128
    管道类 = 256
    管帽 = 512
    过渡件 = 1024
    大小头和弯头 = 弯头 Or 大小头
    大小头和直管 = 直管 Or 大小头
    大小头和三通 = 三通 Or 大小头
    大小头和四通 = 四通 Or 大小头
    大小头和阀门 = 阀门 Or 大小头
    大小头和设备 = 设备 Or 大小头
End Enum

''' <summary>
''' 附加连接线的连线类型
''' </summary>
Public Enum FGPJYLEnum
    按中线
    按交线
    按大头
    按小头
End Enum
