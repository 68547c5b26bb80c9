Imports Autodesk.Revit.DB
Partial Public Class BaseGraphy





    Public Enum Mode
        QDDE '求默认
        ZDYQD '自定义求顶
        ZDYDE 'DE自定义
        Enterprise
    End Enum

End Class
Public Class PoleInfo
    Public id As Integer
    Public solid As Solid
    Public areaObj As CADLib.GraphicsBlock
    Public areaType As String '柱类别
    Public height As Double '用于存新添加的构件，GraphicsLib库所在项目找不到原始构件，则预先存入高度供后续获取
    Public upHeight As Double
    Public downHeight As Double
    Public xs As Double '混凝土等级
End Class
''' <summary>
''' Beam record: each formwork part keeps its faces alongside a length and an area.
''' </summary>
Public Class GirderInfo

    Public id As Integer
    Public solid As Solid
    '模板
    Public mouldFace As List(Of Face)
    Public mouldlen As Double
    Public mouldArea As Double
    '底面模板
    Public bottomFace As Face
    Public bottomLen As Double
    Public bottomArea As Double
    '侧面模板
    Public sideArea As Double
    Public lineObj As CADLib.GraphicsBlock
    Public areaObj As CADLib.GraphicsBlock
    '----------------
    Public height As Double '用于存新添加的构件，GraphicsLib库所在项目找不到原始构件，则预先存入高度供后续获取
    Public width As Double
    Public length As Double
    Public upHeight As Double
    Public downHeight As Double
    Public xs As Double '混凝土等级
    '侧面模板
    Public leftPf As PlanarFace
    Public leftSideArea As Double
    Public rightPf As PlanarFace
    Public rightSideArea As Double
    Public DTFace As List(Of Face)
    Public DtArea As Double
    Public IsCantilevelred As Boolean '是否是挑梁的
    Public IsRect As Boolean '是用于存是否是矩形的
    Public sideLine As CADLib.GraphicsBlock()
    Public dtLine As CADLib.GraphicsBlock() '倒T梁线数组

    Public isSubTwall As Boolean '是否是剪力墙中的次梁
    Public colInterTwall1 As Collection '存储次梁与混凝土墙的交点
    Public colInterTwall2 As Collection
    Public isSubGirder As Boolean
    Public colInterGirder1 As Collection '存储次梁与主梁的交点
    Public colInterGirder2 As Collection
    ''' <summary>
    ''' VB Collection: items are read from index 1, in the order listed below, beam 1 first and then
    ''' beam 2.
    ''' </summary>
    Public colParallelGirderParam As Collection '相同宽度主梁(梁2与梁1为相同宽度主梁)--复合主梁
    '参数说明 计算方向 y/x方向
    '梁1-id 梁1-xs 梁1-中心线-x0 梁1-中心线-y0 梁1-宽度 梁1-高度 梁1-长度 梁1-上标高 梁1-下标高 梁1-y/x(主梁x/y向长度)
    '梁2-id 梁2-xs 梁2-中心线-x0 梁2-中心线-y0 梁2-宽度 梁2-高度 梁2-长度 梁2-上标高 梁2-下标高 梁2-y/x(主梁x/y向长度)
End Class
