''' <summary>
''' 点线公共类: the connection windows (桥架连接, 绘制立管, …) import both PeltaTia and RaldaZa.AzRevitBase.Common, which
''' each hold a PointLineClass; they call the members of the latter (011), the fuller one. This name in 012's own
''' namespace, which comes before the imported ones, points them at it.
''' </summary>
Friend NotInheritable Class PointLineClass
    Inherits RaldaZa.AzRevitBase.Common.PointLineClass
End Class
