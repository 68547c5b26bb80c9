''' <summary>
''' 属性名称、特殊字符串等常量。
''' (The first commit lacks this class; BaseProperty uses it. Written from those callers: the property names are the
''' enum members' own names (callers write them with ToString); the shape texts are those that
''' PipeElemCommonClass.DuctIsRectangularOrCircularOrOval gives for the same property.)
''' </summary>
Public NotInheritable Class AppConst

    ''' <summary>构件属性名称</summary>
    Public Enum PropertyEnum
        Revit参数_连接件分类
        分类名称
        厚度
        圆风管
        宽度
        尺寸
        序号
        投影周长
        断面形状
        断面积
        构件类型名
        桥架系统
        测量长度
        管件
        管内径
        管壁厚
        管径
        管材
        管道压力
        管道管件
        表面积
        软风管
        连接方式
        高度
    End Enum

    ''' <summary>读取的Revit参数名称</summary>
    Public NotInheritable Class BuiltInPara
        Public Const 流量 As String = "流量"
    End Class

    ''' <summary>特殊字符串</summary>
    Public NotInheritable Class SpecialString
        ''' <summary>毫米单位后缀(计算前从尺寸文本中删去)</summary>
        Public Const 毫米 As String = "mm"
        ''' <summary>未取得值时填写的默认值标记</summary>
        Public Const 默认值 As String = "默认值"
        Public Const Rectangular As String = "矩形"
        Public Const Round As String = "圆形"
        Public Const Oval As String = "椭圆形"
    End Class
End Class
