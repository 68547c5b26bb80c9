''' <summary>
''' 基础本体属性(族实例的基本属性)的名称。
''' (The first commit lacks this class; BaseProperty compares property names with these constants. Each text is the
''' constant's own name.)
''' </summary>
Public NotInheritable Class 基础本体
    Public Const 半径 As String = "半径"
    Public Const 圆形 As String = "圆形"
    Public Const 安装标高 As String = "安装标高"
    Public Const 安装高度 As String = "安装高度"
    Public Const 宽度尺寸 As String = "宽度尺寸"
    Public Const 尺寸标注 As String = "尺寸标注"
    Public Const 平面尺寸 As String = "平面尺寸"
    Public Const 截面形状 As String = "截面形状"
    Public Const 所在楼层 As String = "所在楼层"
    Public Const 方形 As String = "方形"
    Public Const 族名称 As String = "族名称"
    Public Const 族类型 As String = "族类型"
    Public Const 族类型标记 As String = "族类型标记"
    Public Const 楼层 As String = "楼层"
    Public Const 注释 As String = "注释"
    Public Const 直径 As String = "直径"
    Public Const 类型 As String = "类型"
    Public Const 系统类型 As String = "系统类型"
    Public Const 终点标高 As String = "终点标高"
    Public Const 终点高度 As String = "终点高度"
    Public Const 起点标高 As String = "起点标高"
    Public Const 起点高度 As String = "起点高度"
End Class
