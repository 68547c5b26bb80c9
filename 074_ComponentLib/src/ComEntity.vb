' Declares the plain data records and the command-code enumeration shared across the component
' library, with no methods of its own, so there is no call order to keep. The structures group
' geometry such as points, angles and radii with the CadLib drawing objects they describe and with
' fno/fid integer pairs, and several nest one another: ArcGirder and Girder each embed an Lbz,
' which itself embeds a ComText. Being structures, they are copied on assignment, but their array,
' Collection and ArrayList fields are references, so a copy still shares those contents with the
' original. ComponentType numbers the commands in bands of one hundred per component kind.
Imports CadLib
Public Structure Zb
    Dim zlineObj As GraphicsBlock
    ''' <summary>
    ''' Arrays declared with () and no bounds start as Nothing, so callers must ReDim them before
    ''' indexing or reading their length.
    ''' </summary>
    Dim lines() As LineShape
End Structure
''' <summary>
''' Copying an Lbz duplicates its scalar fields and its embedded ComText, but Lines, widths and
''' higths remain shared arrays between the copy and the original.
''' </summary>
Public Structure Lbz
    Dim id As Integer
    Dim width As Integer
    Dim higth As Integer
    Dim name As String
    Dim classname As String
    Dim num As Integer
    Dim Lines() As GirderLineShape
    Dim minlen As Double
    Dim isOnlyName As Boolean
    Dim widths() As Integer
    Dim higths() As Integer
    Dim distanceLen As Double
    Dim comtext As ComText
End Structure

''' <summary>
''' Stores the segment's endpoints and angle as plain values alongside lineObj, so the geometry can
''' be read from the structure itself.
''' </summary>
Public Structure GirderLineShape
    Dim id As Integer
    Dim Pt1 As PointDouble
    Dim pt2 As PointDouble
    Dim Angle As Double
    Dim lineObj As PolyLineBlock
End Structure
Public Structure GirderArcShape
    Dim id As Integer
    Dim OriginPt As PointDouble
    Dim Radius As Double
    Dim StartAngle As Double
    Dim EndAngle As Double
    Dim arcobj As ArcBlock
End Structure
''' <summary>
''' col is a Visual Basic Collection, which is indexed from 1, not 0.
''' </summary>
Public Structure GroupLe
    Dim col As Collection
    Dim spt As PointDouble
    Dim ept As PointDouble
End Structure
Public Structure ArcGirder
    Dim lbz As Lbz
    Dim originpt As PointDouble
    Dim radius As Double
    Dim startang As Double
    Dim endAng As Double
    Dim bn As Boolean
End Structure
Public Structure Girder
    Dim lbz As Lbz
    Dim llist0 As ArrayList
    Dim llist1 As ArrayList
    Dim bn As Boolean
End Structure
''' <summary>
''' All four members are Collections, so a freshly declared XLKValues holds Nothing in each until a
''' New Collection is assigned.
''' </summary>
Public Structure XLKValues
    Dim minValue As Collection
    Dim maxValue As Collection
    Dim Grider As Collection
    Dim id As Collection
End Structure
''' <summary>
''' 文本注记块
''' </summary>
Public Structure ComText
    Dim fno As Integer
    Dim fid As Integer
    Dim str As String
    Dim MBR As MBRVar
    ''' <summary>
    ''' angle is an Integer here while the other shapes store angles as Double, so any angle
    ''' assigned to it keeps only whole units.
    ''' </summary>
    Dim angle As Integer
    Dim pt As PointDouble
    Dim mbrpt As PointDouble
    Dim textObj As TextObjectBlock
End Structure
''' <summary>
''' 自定义参数、参数编号、参数类型、参数默认值
''' </summary>
Public Structure ZDYPapram
    Dim Id As Integer
    Dim IsX As Integer
    Dim Value As Single
End Structure
Public Structure zftext
    Dim zfno As Integer
    Dim zfid As Integer
    Dim zfpt As PointDouble
    Dim mbrzpt As PointDouble
    Dim zfstr As String
End Structure

Public Structure zfSign
    Dim zftext As zftext
    Dim origpt As PointDouble
    Dim r As Double
    Dim lines() As PointDouble
End Structure
Public Structure text
    Dim fno As Integer
    Dim fid As Integer
    Dim tstr As String
    Dim type As String
    Dim obj As UnionBlock
End Structure

Public Structure line
    Dim fno As Integer
    Dim fid As Integer
    Dim linept0 As PointDouble
    Dim linept1 As PointDouble
    ''' <summary>
    ''' count is a separate field, and nothing in this file keeps it equal to the length of zfsign.
    ''' </summary>
    Dim zfsign() As zfSign
    Dim count As Integer
End Structure



Public Structure Arcline
    Dim fno As Integer
    Dim fid As Integer
    Dim OriginPt As PointDouble
    Dim Radius As Double
    Dim StartAngle As Double
    Dim EndAngle As Double
    ''' <summary>
    ''' As in line, count here is independent of the zfsign array's length.
    ''' </summary>
    Dim zfsign() As zfSign
    Dim count As Integer
End Structure
Public Structure gjfnofid
    Dim fno As Integer
    Dim fid As Integer
End Structure
Public Structure wallLine
    Dim linecol As Collection
    Dim width As Integer
    Dim len As Double
End Structure

Public Structure CheckText
    Dim fid As Integer
    Dim fno As Integer
    Dim str As String
End Structure
Public Structure ArcShape
    Dim OriginPt As PointDouble
    Dim Radius As Double
    Dim StartAngle As Double
    Dim EndAngle As Double
End Structure
Public Structure pole
    Dim zBzStr As ComText
    Dim zlineObj As GraphicsBlock
    Dim minlen As Double
    Dim lines() As LineShape
End Structure
Public Structure Wall
    Dim pt0 As PointDouble
    Dim pt1 As PointDouble
    Dim width As Integer
End Structure
Public Structure WallArc
    Dim radius As Double    '半径:
    Dim originpt As PointDouble  '圆心:
    Dim startAng As Double   '起始角度:
    Dim EndAng As Double   '终止角度:
    Dim width As Integer   '墙宽:
End Structure
Public Structure TypePaperID
    Dim AXpaperID As Integer
    Dim PolepaperID As Integer
    Dim GirederpaperID As Integer
    Dim WALLpaperID As Integer
    Dim JCpaperID As Integer
End Structure
Public Structure POLEMSG
    Dim wallFids() As Integer
    Dim cenPointDouble As PointDouble
    Dim flagIts As Integer
    Dim itsPS() As PointDouble
    Dim arcFlag As Boolean
End Structure
Public Structure POLECRET
    Dim poleAgl As Single
    Dim poleOre As PointDouble
    Dim polePS() As PointDouble
    Dim poleType As Integer
    Dim poleIts As Integer
    Dim arcFlag As Boolean
End Structure
Public Structure LineArc
    Dim Type As Integer
    Dim Angle As Integer
    Dim IST As Boolean
    Dim IssPt As Boolean
End Structure
Public Structure LineShape
    Dim Pt1 As PointDouble
    Dim pt2 As PointDouble
    Dim Angle As Double
End Structure
Public Structure WallChangleNeed
    Dim layernamecol As Collection
    Dim layerfnocol As Collection
    Dim type As String
    Dim widecol As Collection
    Dim mcdNameCol As Collection
    Dim mcdFnoCol As Collection
End Structure
Public Structure GraphyInfo '城建附注  图源信息
    Dim Len As Double
    Dim Ang As Double
    Dim pt1 As PointDouble
    Dim pt2 As PointDouble
End Structure
Public Structure SingleGJCount
    Dim id As String
    Dim parentId As String
    Dim propert As String
    Dim countitem As String
    Dim qd_no As String
    Dim qd_na As String
    Dim dw As String
    Dim formula As String
    ''' <summary>
    ''' result and formula are strings, so any quantity held here must be converted to a number
    ''' before arithmetic.
    ''' </summary>
    Dim result As String
End Structure
Public Structure row
    Dim name As String
    Dim size As String
    Dim type As String
    Dim pts As PointDouble
End Structure
''' <summary>
''' Carries the SingleGJCount fields plus name, address, cptClass and an fno/fid pair.
''' </summary>
Public Structure GJCount
    Dim id As String
    Dim parentId As String
    Dim name As String
    Dim address As String '地名
    Dim countitem As String '位置
    Dim propert As String '属性
    Dim qd_no As String
    Dim qd_na As String
    Dim dw As String
    Dim result As String
    Dim formula As String
    Dim cptClass As String
    Dim fno As Integer
    Dim fid As Integer
End Structure
''' <summary>
''' pointx and pointy are Integers, so coordinates stored here lose any fractional part, unlike the
''' PointDouble fields elsewhere.
''' </summary>
Public Structure AXES
    Dim axesid As Integer
    Dim axestype As Integer
    Dim axeslabel As String
    Dim axesorder As String
    Dim angle As Single
    Dim eddy As Single
    Dim radius As Integer
    Dim axessnap As String
    Dim pointtype As Integer
    Dim pointx As Integer
    Dim pointy As Integer
End Structure

Public Structure GWFID
    Dim dfid As Integer
    Dim wfid As Integer
End Structure
''' <summary>
''' Members without an explicit value take the previous value plus one, so each band's first member
''' sets its base: Axes = 1 makes AxesExtenLine 12, and Pole = 100 makes DrawZ 101 through
''' AutoPoleSet 107.
''' </summary>
Public Enum ComponentType
    None = 0

    Axes = 1
    AxesDraw
    AxesMove
    AxesDelete
    AxesCombin
    AxesLineAdd
    AxesLineDel
    AxesLineMove
    AxesLineRotate
    AxesRename
    AxesLock
    AxesExtenLine


    Pole = 100
    DrawZ
    EddySet
    OffSet
    CreatePole
    AutoLayPole
    ManyOffSet
    AutoPoleSet

    Wall = 200
    DrawWall
    CreateWall
    WallOff
    WallCopy
    ArcWall
    ArcWallThree
    DTJB
    WallExTend
    CopyDTJB

    ''' <summary>
    ''' The girder band runs from 300 up to GirderKD at 325, staying below Board at 400.
    ''' </summary>
    Girder = 300
    DrawGirder
    LabLoopGirder
    LabReverseGirder
    LabCrossGirder
    DrawArcGirder
    DrawArcLoopGirder
    DrawArcReverseGirder
    DrawArcCrossGirder
    OffGirder
    DrawArcGirder1
    CreateGirder
    AutoGirder
    DrawCT
    CTLay
    GirderLay
    DrawReverseGirder
    BreakGirder
    UnionGirder
    SetTipGirder
    GirderSize
    GirderExtend
    WallPole
    AutoLoopGirder
    GirderBreakEdit
    GirderKD

    Board = 400
    StyleBoard
    ''' <summary>
    ''' Stairs = 403 leaves 402 unassigned, so SetBoard becomes 404, ArcBoard 405 and OffBoard 406;
    ''' BoardWD = 408 then skips 407, giving BoardQG 409 and UnionBoard 410.
    ''' </summary>
    Stairs = 403
    SetBoard
    ArcBoard
    OffBoard
    BoardWD = 408
    BoardQG
    UnionBoard

    Door = 500
    LabMCD
    MidLabMCD
    LayConnerPC

    Decorate = 600
    RoomDeco
    OutWallDeco
    ''' <summary>
    ''' The explicit values in this band skip codes: 603, 607, 608, 615 and 622 are unassigned, and
    ''' CreateBW = 623 makes OutWallBW 625.
    ''' </summary>
    LabPoleDeco = 604
    FloorGroundDeco
    CeilingDeco
    AutoCreateWM = 609
    WMDeco
    WMQJ
    TipHomeHight
    DrawDeco
    GirderDeco
    IntWallDeco = 616
    TipCeiling
    TJXDeco
    TBWC
    GirderBW
    PoleBW
    CreateBW = 623
    OutWallFS
    OutWallBW

    Other = 700
    WQJSJ
    JZMJ
    FGJZMJ
    JZMJXS
    PZCD
    JSJXS
    lbqhjd
    KTB
    MGSS
    YX


    Base = 800
    DrawTTJ
    DJCT
    MTJ
    JCL
    ArcMTJ
    BaseOffJCL
    DJCTOff
    DJCTEddy
    OffMTJ
    BreakJCL
    DBFS
    CBFS
    SKFS
    UnionMTJ
    QGMTJ
    dbhjd
    JKKW
    JKQG
    JKHB
    JSJ
    JSJEddy
    JCLSize
    TipMTJ

    ''' <summary>
    ''' ChangeName through ComDQ take 901 to 904.
    ''' </summary>
    delete = 900
    ChangeName
    ComHeight
    ComReBoard
    ComDQ

    Assistanc = 1000
    ''' <summary>
    ''' SizeLen = 905 resumes right after ComDQ, so the members from SizeLen to CKGJSX run 905 to
    ''' 933 inside the 900 band, while Assistanc alone holds 1000.
    ''' </summary>
    SizeLen = 905
    CPTFind
    SCPTCal
    ZDYArea
    ComSizeChangeClass
    CPTMoveByAxes
    MoveCPT
    Area3D
    WallCloseLine
    JX
    AreaCopy
    zqsjd
    SomeCPTsCal
    AreaCollation
    AreaCopy1
    SingleDel
    GraphyOver
    ChangGirderColor
    ComReMTJH
    LineCPTBreak
    LineCPTUnion
    ZQszqd
    Rotate
    TQDTZ
    gjCalc
    DDTZ
    DJCADLay
    YCXS
    CKGJSX

    Test = 10000

    ''' <summary>
    ''' CAD = 1001 follows Assistanc directly, so PoleChangle through MCDChangle take 1002 to 1007.
    ''' </summary>
    CAD = 1001
    PoleChangle
    AxisChangle
    DLJChangle
    JCLChangle
    GirderChangle
    MCDChangle

    CAD3D = 2000
    CAD2D
    CAD3DRotate
    EscToCAD2D

    ''' <summary>
    ''' These codes count down from 99 to 94, above AxesExtenLine at 12 and below Pole at 100, so
    ''' they share no value with any other member.
    ''' </summary>
    TCNO = 99
    TFCNO = 98
    ACNO = 97
    AFCNO = 96
    SizeFno = 95
    sizeFFno = 94
End Enum
