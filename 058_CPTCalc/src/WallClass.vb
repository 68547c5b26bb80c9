' Holds the instance state of a class derived from BaoWenDecorateBase: integer heights, shape
' flags, area and volume totals, and many component collections, plus one shared integer, MFno.
Imports Autodesk.Revit.DB
Imports System.Data.SQLite
Imports CPTCalc.DrawCadForWall
Imports CPTCalc.ModelComponent
Imports System.Math
Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Because it is Shared, the class holds one value starting at 201 rather than each instance
    ''' holding its own, so a change made through any instance is seen by all.
    ''' </summary>
    Public Shared MFno As Integer = 201
    ''' <summary>
    ''' ply and height have no initializer, so they start at 0, the same value the fields below set
    ''' explicitly.
    ''' </summary>
    Dim ply As Integer
    Dim height As Integer
    Dim upheight As Integer = 0
    Dim downHeight As Integer = 0

    Dim zcDownHeight As Integer = 0
    Dim zcUpHeight As Integer = 0
    Dim zcHeight As Integer = 0

    Dim zcUpHeightQD As Integer = 0
    Dim zcHeightQD As Integer = 0
    ''' <summary>
    ''' 是否为斜墙
    ''' </summary>
    ''' <remarks></remarks>
    Dim isSlopeWall As Boolean = False


    ''' <summary>
    ''' Every Collection here starts as Nothing, so each must be assigned before Add, Count or Item
    ''' is called on it; otherwise a NullReferenceException is raised. A VB Collection is untyped
    ''' and 1-based.
    ''' </summary>
    Dim colXG As Collection = Nothing
    Dim colZD As Collection = Nothing
    Dim colZM As Collection = Nothing

    Dim colYZZ As Collection = Nothing
    Dim colYZL As Collection = Nothing
    Dim colYZQ As Collection = Nothing
    Dim colYZNEQ As Collection = Nothing
    Dim colYZB As Collection = Nothing
    Dim colYZYTB As Collection = Nothing
    Dim colYZKTB As Collection = Nothing
    Dim colYZLT As Collection = Nothing

    Dim colKPole As Collection = Nothing
    Dim colGPole As Collection = Nothing
    Dim colQPole As Collection = Nothing
    Dim colPole As Collection = Nothing
    Dim colKQPole As Collection = Nothing
    Dim colFloor As Collection = Nothing
    Dim colWall As Collection = Nothing '直线墙
    Dim colTwall As Collection = Nothing '弧墙
    Dim colQwall As Collection = Nothing
    Dim colJBQ As Collection = Nothing '异型墙集合
    Dim colGirder As Collection = Nothing '框梁
    Dim colCT As Collection = Nothing
    Dim colQFGC As Collection = Nothing
    Dim colQL As Collection = Nothing
    Dim colFL As Collection = Nothing
    Dim colGL As Collection = Nothing
    Dim colLB As Collection = Nothing
    Dim colLB1 As Collection = Nothing
    Dim colLB2 As Collection = Nothing
    Dim colHJD As Collection = Nothing
    Dim colMCD As Collection = Nothing
    Dim colMC As Collection = Nothing
    Dim colHole As Collection = Nothing
    Dim colDTJB As Collection = Nothing
    Dim colMtj As Collection = Nothing
    Dim colDLJC As Collection = Nothing
    Dim colJSJ As Collection = Nothing
    Dim colJCL As Collection = Nothing
    Dim colTXJC As Collection = Nothing
    Dim colSBJC As Collection = Nothing
    Dim colTYTG As Collection = Nothing
    Dim colWQM As Collection = Nothing
    Dim colMQ As Collection = Nothing
    Dim colYX As Collection = Nothing
    Dim colLJY As Collection = Nothing
    Dim colBJY As Collection = Nothing
    Dim colStairsLanding As Collection = Nothing
    Dim colStairs As Collection = Nothing '楼梯


    Dim colSubVolPole As Collection = Nothing '投影扣体构造柱
    'EX_WallClass.vb用到
    '人防墙 柱 梁 用于算量
    Dim colRFQPole As List(Of PoleInfo) = Nothing
    ''' <summary>
    ''' Unlike the Collection fields, this list and colRFQPole are typed and 0-based, and they also
    ''' start as Nothing.
    ''' </summary>
    Dim colRFQGirder As List(Of GirderInfo) = Nothing
    ''' <summary>
    ''' isRectWall and IsNotLineCpt have no initializer, so both start False.
    ''' </summary>
    Dim isRectWall As Boolean
    ''' <summary>
    ''' 是否为非直线墙
    ''' </summary>
    ''' <remarks></remarks>
    Dim IsNotLineCpt As Boolean
    ''' <summary>
    ''' Both totals start at 0.0 until they are assigned.
    ''' </summary>
    Dim polygonWallArea As Double '任意墙面积
    Dim polygonWallVol As Double '任意墙体积
    ''' <summary>
    ''' XYZ is a Revit class, so WallNurmal starts as Nothing rather than as a zero vector.
    ''' </summary>
    Dim WallNurmal As XYZ
    Dim isWallAmountByHeight As Boolean = False

End Class
