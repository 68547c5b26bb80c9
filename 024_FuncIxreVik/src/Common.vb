Option Explicit On
Imports Autodesk.Revit.UI
Imports System.Drawing.Drawing2D
Imports CadLib
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
''' <summary>
''' Members are numbered implicitly from 0 in order, so inserting one renumbers every member
''' after it.
''' </summary>
Public Enum EnumButtonType
    TiQuZF '提取柱符号
    TiQuZL '提取柱轮廓
    TiQuGJ '提取标识
    TiQuBlock '提取块
    TiQuBZF '提取边缘线
    DelPoint '删除坐标
    DelOne
    DelAll
    DelUIAll
    DelAllPoint
    ZH '转换
    FormClose
    PickBox
    OnePickBox
    PickPoint
    Other
    Changemodel '窗体关闭：提交未提交的模型修改 (013)
    collectionBZ '提取标注 (013)
    FreeForm '窗体关闭：放开窗体 (069)
    ' the handler's actions under the names that 069's lane, parking and area forms raise
    CreateRevitParkFami = ZH '生成车位
    车道转化 = ZH
    CreateRevitParkFamibac = PickBox '框选生成车位
    提取车道 = TiQuZL
    ClearLayer = DelOne
    删除车道 = DelOne
    ClearLayerCol = DelAll
    清空车道 = DelAll
    Close = FormClose
    车道关闭 = FormClose
    ZDYCloss = FreeForm '绘制区域 (AreaDraw) closes; the last alias names the last member, so one added below follows it
    InspectList '核查列表 (069 InspectForm): the check list asks for its list again after a model change
    cut = FreeForm '区域分割 (069 LaneCut) closes
    AreaMerge = FreeForm '区域合并 (069 AreaMerge) closes
    Cache = FormClose '069 TableChangeForm closes with no conversion form linked: the handler saves the cache and lets it go
    CadChangeRevit = ZH '069 TableChangeForm: convert the table's rows
    TableAdd = OnePickBox '069 TableChangeForm: pick one more table area
    ButtonRoomName = TiQuZF '069 RoomChange: pick the layers of the room names
    RoomNameDel = DelOne '069 RoomChange: drop the chosen room-name layer
    RoomNameCler = DelAll '069 RoomChange: drop all room-name layers
    RoomChange = ZH '069 RoomChange: convert (一键转化)
    BomSupTransformation = PickBox '069 RoomChange: convert in picked boxes (补充转化)
    HideWall = FormClose '069 RoomChange closes: the drawing shown again, the cache saved, the form let go
    RoomNextNo = ZH '069 RoomConfirmation: name the rooms (下一步)
    GetPointMarkUp = PickPoint '069 RoomSupplementChange: convert at picked points
    GetBoxMarkUp = PickBox '069 RoomSupplementChange: convert in picked boxes
    提取水平管标注图层 = TiQuZF '069 PipeChangeFrm (水平管转化): pick the layers of the diameter labels
    提取水平管线图层 = TiQuZL '069 PipeChangeFrm: pick the layers of the pipe lines
    删除水平管标注图层 = DelOne '069 PipeChangeFrm: drop the chosen layer
    清空水平管标注图层 = DelAll '069 PipeChangeFrm: drop all layers of the list
    管线管件转化 = ZH '069 PipeChangeFrm: convert
    关闭 = FormClose '069 PipeChangeFrm closes
    提取标注 = TiQuZF '069 VerticaPipeChangeFrm (立管转化): pick the layers of the labels
    提取管线 = TiQuZL '069 VerticaPipeChangeFrm: pick the layers of the risers
    删除 = DelOne '069 VerticaPipeChangeFrm: drop the chosen layer
    清空 = DelAll '069 VerticaPipeChangeFrm: drop all layers of the list
    转化 = ZH '069 VerticaPipeChangeFrm: convert
    返回 = FormClose '069 VerticaPipeChangeFrm closes
    选择关联文件 = DelUIAll '069 VerticaPipeChangeFrm: the linked drawing is gone, both layer lists are emptied
    BZ = TiQuZF '069 BlockChangeMainForm (设备/附件/风口/开关照明转化): pick the layers of the labels
    ChangeFormClosed = FormClose '069 BlockChangeMainForm closes
    TQLayer = TiQuZL '069 RailingChangeForm (栏杆转化): pick the layers of the railings
    TQFLayer = TiQuZF '069 RailingChangeForm: pick the layers of the guide lines (辅助图层)
    CloseForm = FormClose '069 RailingChangeForm closes
    btnGetBZ = TiQuZF '069 CableTrayChangeForm (桥架转化): pick the layers of the labels
    btnGetGX = TiQuZL '069 CableTrayChangeForm: pick the layers of the tray lines
    btnDelDZBZ = DelOne '069 CableTrayChangeForm: drop the chosen layer
    btnDelALLBZ = DelAll '069 CableTrayChangeForm: drop all layers of the list
    btnSoildByArea = ZH '069 CableTrayChangeForm: convert (一键转化)
    getZF = TiQuZF '069 DuctChangeForm (风管转化): pick the layers of the labels
    getZL = TiQuZL '069 DuctChangeForm: pick the layers of the duct lines
    delSelectItem = DelOne '069 DuctChangeForm: drop the chosen layer
    delAllItem = DelAll '069 DuctChangeForm: drop all layers of the list
    ductChange = ZH '069 DuctChangeForm: convert (一键转化)
    EnumBtnGetZF = TiQuZF '069 AxisFrom (轴网转化): pick the layers of the axis signs
    EnumBtnGetZL = TiQuZL '069 AxisFrom: pick the layers of the axis lines
    EnumBtnControlListZF = DelOne '069 AxisFrom: drop the chosen layer
    EnumBtnControlListZFQX = DelAll '069 AxisFrom: drop all layers of the list
    EnumBtnAuto = ZH '069 AxisFrom: convert (一键转化)
    EnumBtnSelectBox = PickBox '069 AxisFrom: convert in picked boxes
    EnumBtnClose = FormClose '069 AxisFrom closes
    DeleteZF = DelOne '069 PavementChangeFrm (道面转化; its GetZF/GetZL are DuctChangeForm's getZF/getZL above): drop the chosen layer
    DeleteZFAll = DelAll '069 PavementChangeFrm: drop all layers of the list
    PavementChange = ZH '069 PavementChangeFrm: convert (一键转化)
    PavementSelectChange = PickBox '069 PavementChangeFrm: convert in picked boxes
    PointChange = PickPoint '069 PavementChangeFrm: convert at picked points
    PavementClose = FormClose '069 PavementChangeFrm closes
    ZFTQ = TiQuZF '069 ExpansionJointChangeFrm (分隔缝): pick the layers of the joints
    ZFDelete = DelOne '069 ExpansionJointChangeFrm: drop the chosen layer
    ZFClear = DelAll '069 ExpansionJointChangeFrm: drop all layers of the list
    ZFCHANGE = ZH '069 ExpansionJointChangeFrm: convert (一键转化)
    ZFPICKBOXCHANGE = PickBox '069 ExpansionJointChangeFrm: convert in picked boxes
    CHANGECLOSE = FormClose '069 ExpansionJointChangeFrm closes
    BaseTable = OnePickBox '069 DLJCTableChangeFrm (独立基础表转化): pick the table area
    BaseTableChange = ZH '069 DLJCTableChangeFrm: convert the table's rows
    CloseBaseTable = FormClose '069 DLJCTableChangeFrm closes with no DLJForm linked
    GIRDERNAMECHANGE_GETZF = TiQuZF '069 GirderNameChangeForm (梁名称转化): pick the layers of the beam labels
    GIRDERNAMECHANGE_DELZF = DelOne '069 GirderNameChangeForm: drop the chosen layer
    GIRDERNAMECHANGE_CHANGEZD = ZH '069 GirderNameChangeForm: make the beam types of the list (确定)
    GIRDERNAMECHANGE_CLOSE = FormClose '069 GirderNameChangeForm closes
    BtnGetZF = TiQuZF '069 SprayChangeFrm (喷淋转化): pick the layers of the labels
    BtnGetZL = TiQuZL '069 SprayChangeFrm: pick the layers of the sprinkler pipes
    BtnGetGJ = TiQuGJ '069 SprayChangeFrm: pick the layers of the sprinklers
    BtnDelZF = DelOne '069 SprayChangeFrm: drop the chosen layer (or start point)
    BtnDelZFAll = DelAll '069 SprayChangeFrm: drop all layers (or start points) of the list
    BtnDelAll = DelUIAll '069 SprayChangeFrm: the linked drawing is gone, both layer lists are emptied
    BtnChange = ZH '069 SprayChangeFrm: convert (一键转化)
    BtnGetSystemStartPoint = PickPoint '069 SprayChangeFrm: mark system start points at picked points
    BtnClose = FormClose '069 SprayChangeFrm closes
    GetWallLine = TiQuZL '069 WallSetForm (墙转化): pick the layers of the wall lines
    GetMCD = TiQuGJ '069 WallSetForm: pick the layers of the doors and windows (门窗洞)
    GetWallName = TiQuZF '069 WallSetForm: pick the layers of the wall labels
    DelZFCol = DelOne '069 WallSetForm: drop the chosen layer
    DelALLZFCol = DelAll '069 WallSetForm: drop all layers of the list
    ClickButtonChangZD = ZH '069 WallSetForm: convert (一键转化)
    PickBoxWall = PickBox '069 WallSetForm: convert in picked boxes
    UpDateDataState = FormClose '069 WallSetForm closes
    CRWS = ZH '069 WallDisConfirmation: make the walls of the chosen thicknesses
    ZF = TiQuZF '069 ZJForm (桩基转化): pick the layers of the pile labels
    ZL = TiQuZL '069 ZJForm: pick the layers of the pile outlines
    SignalDel = DelOne '069 ZJForm: drop the chosen layer
    AllDel = DelAll '069 ZJForm: drop all layers of the list
    AllChangeZJ = ZH '069 ZJForm: convert (一键转化)
    SelectChangZJ = PickBox '069 ZJForm: convert in picked boxes
    PointChangZJ = PickPoint '069 ZJForm: convert at picked points
    closeUI = FormClose '069 ZJForm closes
    delListBox = DelOne '069 GirderChangleForm (梁转化): drop the chosen layer
    delAllListBox = DelAll '069 GirderChangleForm: drop all layers of the list
    comparison = ZH '069 GirderChangleForm: convert (一键转化)
    SelectChange = PickBox '069 GirderChangleForm: convert in picked boxes
    WindowClose = FormClose '069 GirderChangleForm closes
    Button1 = TiQuZF '069 JCLForm (基础梁转化): pick the layers of the labels
    Button2 = TiQuZL '069 JCLForm: pick the layers of the beam lines
    Button7 = DelOne '069 JCLForm: drop the chosen layer
    Button8 = DelAll '069 JCLForm: drop all layers of the list
    Button11 = ZH '069 JCLForm: convert (一键转化)
    Button12 = FormClose '069 JCLForm closes
    Button13 = PickBox '069 JCLForm: convert in picked boxes
    按钮_提取柱标注图层 = TiQuZF '069 PoleForm (柱转化): pick the layers of the column labels
    按钮_提取柱边线图层 = TiQuZL '069 PoleForm: pick the layers of the column outlines
    按钮_删除提取图层 = DelOne '069 PoleForm: drop the chosen layer
    按钮_删除所有提取图层 = DelAll '069 PoleForm: drop all layers of the list
    按钮_一键转化柱 = ZH '069 PoleForm: convert (一键转化)
    按钮_框选转化柱 = PickBox '069 PoleForm: convert in picked boxes
    按钮_点选转化柱 = PickPoint '069 PoleForm: convert at picked points
    按钮_关闭转化柱 = FormClose '069 PoleForm closes
    GetBZ = TiQuZF '069 DLJForm (独立基础转化): pick the layers of the footing labels
    GetBX = TiQuZL '069 DLJForm: pick the layers of the footing outlines
    DelBzOne = DelOne '069 DLJForm: drop the chosen layer
    DelBzAll = DelAll '069 DLJForm: drop all layers of the list
    YJTaohui = ZH '069 DLJForm: convert (一键转化)
    BoxChangeModel = PickBox '069 DLJForm: convert in picked boxes
    DlgSinglePick = PickPoint '069 DLJForm: convert at picked points
    CloseDlg = FormClose '069 DLJForm closes
    ' (a new action added below these aliases needs an explicit value after InspectList's)
    getMCDSign = TiQuZF '069 ChangleMCDForm (门窗洞转化): pick the layers of the door/window labels
    getMCDLines = TiQuZL '069 ChangleMCDForm: pick the layers of the door/window outlines
    deleteOneLayer = DelOne '069 ChangleMCDForm: drop the chosen layer
    deleteAllLayer = DelAll '069 ChangleMCDForm: drop all layers of the list
    changeMCD = ZH '069 ChangleMCDForm: convert (一键转化)
    changeMCDBySelect = PickBox '069 ChangleMCDForm: convert in picked boxes
    closedFormUi = FormClose '069 ChangleMCDForm closes
End Enum

''' <summary>
''' Values are set explicitly, so new kinds should take numbers after 11 and leave existing ones
''' unchanged.
''' </summary>
Public Enum FormType
    PoleForm = 0
    GirderForm = 1
    AxisFrom = 2
    DLJForm = 3
    JCLForm = 4
    ZJForm = 5
    WallSetForm = 6
    GirderNameForm = 7
    TableForm = 8
    MCDForm = 9
    RoomForm = 10

    ParkingForm = 11
    ParkingChange = ParkingForm '069 ParkingChange
    车道 = 12 '069 LaneChange
    ZDY = 13 '069 AreaDraw
    FilledCut = 14 '069 LaneCut (14 and 15: chosen here, the next numbers after ZDY)
    AreaMerge = 15 '069 AreaMerge
    WallChange = WallSetForm '069 Command: wall conversion, and the parking, lane and area commands record it too
    ButtonForConcreteWallTable = TableForm '069 Command: the concrete wall table (ConcreteWallTableFrm)
    RoomSet = RoomForm '069 Command: room conversion (RoomChange)
    AxisChangeForm = AxisFrom '069 AxisChangeCmd: axis conversion (AxisFrom)
    DoorAndWindowForm = TableForm '069 the table commands: 独立基础表 (DLJCTableChangeFrm), door/window, beam and column tables (TableChangeForm)
    Wall = WallSetForm '069 WallSetForm (墙转化) records itself under this name
    PileChange = ZJForm '069 ZJChangeCmd (桩基转化)
    DoorChange = MCDForm '069 DoorChangeCmd: door/window conversion (ChangleMCDForm)
    MCD = MCDForm '069 ChangleMCDForm records itself again under this name when the table window hands back
    TABLE = TableForm '069 ChangleMCDForm: the table window (TableChangeForm) it opens
    GirderChange = GirderForm '069 GirderChangeCmd: beam conversion (GirderChangleForm)
    ModelChange = GirderForm '069 GirderChangleForm back from its beam table (SetCache)
    TableChange = TableForm '069 GirderChangleForm: its beam table (TableChangeForm)
    JCLCForm = JCLForm '069 JCLChangeCmd: foundation beam conversion (JCLForm)
    PoleChange = PoleForm '069 PoleChangeCmd: column conversion (PoleForm)
    柱表 = TableForm '069 PoleForm: the column table (TableChangeForm) opened from the column conversion
    空 = -1 '069 PoleForm takes the handler back from the column table: no window kind recorded (-1: chosen here)
    DLJCForm = DLJForm '069 DLJCChangeCmd: isolated foundation conversion (DLJForm)
    独立基础转化 = DLJForm '069 DLJForm records itself under this name when its table window closes
    独立基础转化表 = TableForm '069 DLJForm's table window (DLJCTableChangeFrm), opened from 识别基础表
End Enum

Public Structure AxesArcType
    Public Ori As PointDouble
    Public Radius As Double
    Public StartAng As Double
    Public EndAng As Double
    Public AxesNum As String
End Structure

Public Structure AxesLineType
    Public pt1 As PointDouble
    Public pt2 As PointDouble
    Public AxesNum As String
End Structure

Public Structure AxesArea
    '轴网类型 圆弧轴网或者其他轴网
    Public AxesType As Integer
    Public path As GraphicsPath
    Public UD As AxesLineType()
    Public LR As AxesLineType()
    Public Angle As AxesLineType()
    ''' <summary>
    ''' Length holds arc axes, while UD, LR and Angle hold straight lines.
    ''' </summary>
    Public Length As AxesArcType()
End Structure

''' <summary>
''' Copying this structure copies only references, so both copies share the same list boxes and
''' collections.
''' </summary>
Public Structure DelButton
    Public ListBox As ListBox
    Public objCol As VB.Collection
    Public ListBox2 As ListBox
    Public objCol2 As VB.Collection
    Public objDic As Dictionary(Of Autodesk.Revit.DB.ElementId, PointDouble)
End Structure

''' <summary>
''' A new LayerData has every collection set to Nothing until assigned.
''' </summary>
Public Structure LayerData
    Public ZFCol As VB.Collection
    Public ZLCol As VB.Collection
    Public GJCol As VB.Collection
    Public AllLayerCol As VB.Collection
    Public CADGroupCol As VB.Collection
End Structure

''' <summary>
''' RT_RealValue is 0, so an unset field of this type means the real value.
''' </summary>
Public Enum RoundTypeEnum
    RT_RealValue
    RT_Upward '向上取整
    RT_Upward_1 '向上取整0.5
    RT_Floor '向下取整
    RT_Floor_1 '向下取整0.5
    RT_4S5R '四舍五入
End Enum

Public Structure ZDYPapram
    Public Id As Integer
    Public IsX As Integer
    Public Value As Single
End Structure
