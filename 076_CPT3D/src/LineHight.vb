''' <summary>
''' 存放线的起点终点高度（通过起点终点高度计算出坡度线的方向及坡度参数）
''' </summary>
Public Structure LineHight
    ''' <summary>
    ''' 起点
    ''' </summary>
    Dim pt0 As CadLib.PointDouble
    ''' <summary>
    ''' 起点上边界高度
    ''' </summary>
    Dim uphight0 As Double
    ''' <summary>
    ''' 起点下边界高度
    ''' </summary>
    Dim downhight0 As Double
    ''' <summary>
    ''' 终点
    ''' </summary>
    Dim pt1 As CadLib.PointDouble
    ''' <summary>
    ''' 终点上边界高度
    ''' </summary>
    Dim uphight1 As Double
    ''' <summary>
    ''' 终点下边界高度
    ''' </summary>
    Dim downhight1 As Double
End Structure
