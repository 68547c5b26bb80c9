Imports BaseControlLib.AeEntity
Imports EwDraw
Imports BaseControlLib.BaseControl
Partial Public Class StairClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Shared, not constant: one value for all stairs, and any assignment changes it everywhere.
    ''' </summary>
    Public Shared MFno As Integer = 404 '楼梯模型编号

    ''' <summary>
    ''' Each collection starts as Nothing and must be created before use.
    ''' </summary>
    Dim colWall As Collection = Nothing '墙
    Dim colTWall As Collection = Nothing '填充墙
    Dim colZM As Collection = Nothing '砖模
    Dim colPole As Collection = Nothing '柱
    Dim colKPole As Collection = Nothing '扣
    Dim colQPole As Collection = Nothing '暗柱
    Dim colMCD As Collection = Nothing '梯梁
    Dim colGirder As Collection = Nothing '梁
    Dim colKJL As Collection = Nothing '抗剪力
    Dim colDLL As Collection = Nothing '地梁
    Dim colCL As Collection = Nothing '柱帽
    Dim colLL As Collection = Nothing '圈梁
    Dim colFloor As Collection = Nothing '楼板
    Dim colStair As Collection = Nothing '楼梯
End Class
