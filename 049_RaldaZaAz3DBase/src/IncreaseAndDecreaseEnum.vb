''' <summary>
''' 加减项枚举类
''' </summary>
Public Enum IncreaseAndDecreaseEnum
	无加减项
	加侧接头 = 1
    加直管 = 2
    加弯头 = 4
    加大小头 = 8
	加三通 = 16
	加四通 = 32
	加阀门 = 64
	加设备 = 128
	加管道类 = 256
	加管帽 = 512
	加过渡件 = 1024
    加保温 = 2048
End Enum
