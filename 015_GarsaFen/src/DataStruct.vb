Imports System.Windows
Imports Autodesk.Revit.DB
Imports CadLib
Imports ComponentFunctionLib
Imports RevitDevHelper
Imports VB = Microsoft.VisualBasic

''' <summary>
''' CreateModeCS starts at 0, so a default CreateModeCS value is SelectLine.
''' </summary>
Public Enum CreateModeCS
    SelectLine = 0
    Orthogonal
    RadialAndArc
End Enum
Public Enum BubbleLocation
    StartPoint = 0
    EndPoint
End Enum
'所有类型绘制
Public Enum DrawType
    '页面手动绘制  ConstructProduce  0
    Manual = 0
    ManualRoof
    '页面单面屋顶 拾取房间生成
    PickRoom
    PickColumn
    '页面单面楼板 拾取柱子生成
    PickFloor
    PickFace
    PickBeam
    '自动绘制   ConstructProduceAuto 1
    ''' <summary>
    ''' 自动-承插型盘扣式支模架
    ''' </summary>
    ''' <remarks></remarks>
    PickFbBase
    ''' <summary>
    ''' The values follow declaration order from Manual = 0, so Auto is 8. Inserting a member
    ''' renumbers every later one, which changes any value stored or compared as an integer.
    ''' </summary>
    Auto
    ForLevels
    ''' <summary>
    ''' 面积布置-自动
    ''' </summary>
    ''' <remarks></remarks>
    SelElems_AutoFloor
    ''' <summary>
    ''' CAD识别-自动
    ''' </summary>
    ''' <remarks></remarks>
    CadAuto
    PickPoint_AutoFloor
    ForLevelAndType
    ' the loop (闭合) and inner-roof (内屋面) drawing of the finishes, which Decorate tests for
    [Loop]
    内屋面
End Enum
Public Enum EnumResultEvent
    Find = 0
    Delete
End Enum
''' <summary>
''' 关于-YES Or NO 不再提示后的事件处理
''' </summary>
''' <remarks></remarks>
Public Enum EnumResultEvent_ESH
    ChangeTab = 0
    ShowHide
    Colsed
    Refresh
End Enum
Public Enum EnumChangeType
    Add = 0
    Delete
    ChangePropertyName
    ChangeDefaultValue
    ChangeClassName
End Enum
Public Enum ConnectionMode
    ''' <summary>
    ''' No value is assigned, so TopEqual is 0 and None is 3. A default ConnectionMode is
    ''' therefore TopEqual, not None.
    ''' </summary>
    TopEqual
    UnEqual
    BottomEqual
    None
End Enum
Public Structure PropertyValue
    Public PName As String
    Public PValue As String
End Structure
Public Structure GroupData
    ''' <summary>
    ''' The fields are lists, so copying this structure shares the same lists rather than
    ''' duplicating them.
    ''' </summary>
    Public GroupIds As List(Of ElementId)
    Public HostElems As List(Of Element)
    Public GJClassName As String
    Public HostElemPDatas As List(Of HostElemPData)
End Structure
Public Structure HostElemPData
    Public PName As String
    Public PValue As String
End Structure
Public Structure BoundaryGraphyHeight
    ''' <summary>
    ''' 最高边界面的Z值
    ''' </summary>
    ''' <remarks></remarks>
    Public topestZvalue As Double
    ''' <summary>
    ''' 最低边界面的Z值
    ''' </summary>
    ''' <remarks></remarks>
    Public lowestZvalue As Double
    Public topestGraphy As GraphicsBlock
    Public lowestGraphy As GraphicsBlock
    Public count As Integer
End Structure
''' <summary>
''' 楼板开洞数据
''' </summary>
''' <remarks></remarks>
Friend Structure OpeningData
    ''' <summary>
    ''' In a structure, Dim fields are Public. Because the structure is Friend, they are
    ''' reachable only within this assembly.
    ''' </summary>
    Dim TypeId As ElementId
    Dim ClassName As String
    Dim Point As XYZ
End Structure
Public Structure OpeningFloorData
    Dim Floor As Floor
    Dim OCurveArrArr As CurveArrArray
End Structure
Public Structure ChangePropertyData
    Public ClassName As String
    Public OldClassName As String
    Public PName As String
    Public POldName As String
    ''' <summary>
    ''' 更改默认值时，旧值
    ''' </summary>
    ''' <remarks></remarks>
    Public DefaultValue As String
End Structure
Public Structure ElemPropertys
    Public ElemId As ElementId
    ''' <summary>
    ''' VB.Collection indexes from 1, not 0.
    ''' </summary>
    Public PValues As VB.Collection
End Structure
