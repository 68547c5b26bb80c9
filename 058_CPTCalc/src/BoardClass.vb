' Declares the state held by a BaseGraphy-derived board class: two shared Integer sequence
' numbers, Integer height values that start at zero, two Double thickness values, and many
' Collection and typed List fields that all start as Nothing until assigned.
Imports System.Math

Partial Public Class BoardClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Shared, so a single value is seen by every BoardClass instance, and a change made through
    ''' one instance affects all of them.
    ''' </summary>
    Public Shared MFno As Integer = 401   '密肋序号
    Public Shared KDMFno As Integer = 403   '空调密肋序号
    ''' <summary>
    ''' No initializer, so Ply and boardPly start at the Double default of 0.0.
    ''' </summary>
    Private Ply As Double
    Private UpHeight As Integer = 0
    Private DownHeight As Integer = 0
    Private zcDownHeight As Integer = 0
    Private zcUpHeight As Integer = 0
    Private zcHeight As Integer = 0
    Private zcUpHeightQD As Integer = 0
    Private zcHeightQD As Integer = 0
    Private boardPly As Double
    ''' <summary>
    ''' Every Collection here starts as Nothing, so reading one before it is assigned throws a
    ''' NullReferenceException.
    ''' </summary>
    Private colYZZ As Collection = Nothing
    Private colYZL As Collection = Nothing
    Private colYZQ As Collection = Nothing
    Private colYZNEQ As Collection = Nothing
    Private colYZB As Collection = Nothing
    Private colYZYTB As Collection = Nothing
    Private colYZKTB As Collection = Nothing
    Private colYZLT As Collection = Nothing
    Private colPole As Collection = Nothing   ' 板柱 
    Private colFloor As Collection = Nothing   ' 集合楼板
    Private colCrossBoard1 As Collection = Nothing   '集合叠合板类型1 
    Private colCrossBoard2 As Collection = Nothing    '集合叠合板类型2 
    Private colTwall As Collection = Nothing   ' 填充墙
    Private colLGirder As Collection = Nothing   ' L形梁
    Private colHJD As Collection = Nothing
    Private colGirder As Collection = Nothing     ' 普通梁 
    Private colCGirder As Collection = Nothing  '砖墙圈梁
    Private colKGirder As Collection = Nothing  '型钢梁
    Private colDGirder As Collection = Nothing  ' 加强梁
    Private colKPole As Collection = Nothing
    Private colQPole As Collection = Nothing
    Private colLJY As Collection = Nothing
    Private colBJY As Collection = Nothing
    Private colJSJ As Collection = Nothing      '集水井
    Private colDG As Collection = Nothing
    Private colZM As Collection = Nothing      '砖墙
    Private colXG As Collection = Nothing
    Private colZD As Collection = Nothing
    Private colMTJ As Collection = Nothing
    Private colDLJC As Collection = Nothing
    Private colTXJC As Collection = Nothing
    Private colSBJC As Collection = Nothing
    Private colJCL As Collection = Nothing      '基础梁
    Private colSlabEdge1 As Collection = Nothing
    Private colSlabEdge2 As Collection = Nothing
    Private colSlabEdge3 As Collection = Nothing
    ''' <summary>
    ''' These two are typed lists, so their items are read as PoleInfo or GirderInfo without a cast.
    ''' </summary>
    Private colRFQPole As List(Of PoleInfo) = Nothing  '洞口的板柱
    Private colRFQGirder As List(Of GirderInfo) = Nothing  '洞口的梁
    ''' <summary>
    ''' Starts as False until set otherwise.
    ''' </summary>
    Private isBoardAmountByHeight As Boolean = False
End Class
