Imports System.Windows.Controls
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports BaseControlLib
Imports CadLib
Imports CalcDataExchange.Command
Imports CommonLib
Imports ComponentLib
Imports DevExpress.XtraEditors.Controls
Imports GraphicsMathLib
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports ProjectXmlAndImge
Imports ReportCommonLib
Imports System.Windows

''' <summary>
''' None of these collections is created here, so each field is Nothing until a caller assigns a new
''' Collection. Adding to one before that raises NullReferenceException.
''' </summary>
Public Class PoleAreaInterElem

    '一些杆件集合   高铁大桥
    Public colInterMTJ As Collection    '木砖块
    Public colInterDLJC As Collection   '挡砾基础
    Public colInterZD As Collection     '桩帽
    Public colInterJSJ As Collection    '接深井
    Public colInterJCL As Collection    '基础砾
    Public colInterTXJC As Collection   '填下基础
    Public colInterSBJC As Collection   '上板基础
    Public colInterZM As Collection     '盖帽
    Public colInterYZZ As Collection    '圆柱负重面
    Public colInterYZL As Collection  '圆柱连系梁
    Public colInterYZQ As Collection    '圆柱墙
    Public colInterYZB As Collection    '圆柱板
    Public colInterYZYTB As Collection    '圆柱圆台面板
    Public colInterYZKTB As Collection    '圆柱圆台面板
    Public colInterYZLT As Collection   '圆柱梁台
    Public colInterPole As Collection   '桥墩
    ''' <summary>
    ''' This typed list is a separate field from colInterRFQPole. Filling one leaves the other
    ''' untouched, so code that reads both must fill both.
    ''' </summary>
    Public listInterRFQPole As List(Of PoleInfo) '泵房墩
    Public colInterRFQPole As Collection   '泵房墩
    Public colInterTWall As Collection  '桥台
    Public colInterGirder As Collection '盖梁
    ''' <summary>
    ''' This has the same pairing as the pier list above: listInterRFQGirder and colInterRFQGirder
    ''' are independent fields.
    ''' </summary>
    Public listInterRFQGirder As List(Of GirderInfo)
    Public colInterRFQGirder As Collection   '泵房盖梁

    Public colInterBoard As Collection  '桥墩墩底板下
    Public colInterStairsLanding As Collection  '踏步平台板
    Public colinterQwall As Collection  '墩侧墙
    Public colInterLJY As Collection  '梁间垫石
    Public colInterMCD As Collection    '墩侧墩


End Class
''' <summary>
''' Volume totals per member group. Doubles start at 0, so a group that was never measured reads the
''' same as one measured at zero volume.
''' </summary>
Public Class PoleVolInfo

    '一些杆件集合体积   高铁大桥
    '盖梁月牙梁
    Public InterXGVol As Double    '月牙梁
    Public InterMTJVol As Double    '木砖块
    Public InterDLJCVol As Double   '挡砾基础
    Public InterZDVol As Double     '桩帽
    Public InterJSJVol As Double    '接深井
    Public InterJCLVol As Double    '基础砾
    Public InterTXJCVol As Double   '填下基础
    Public InterSBJCVol As Double   '上板基础
    Public InterZMVol As Double     '盖帽
    Public InterPoleVol As Double   '桥墩
    Public InterQTPoleVol As Double '桥球头墩
    Public InterTWallVol As Double   '高铁桥台
    Public InterMCDVol As Double   '墩侧墩
    Public InterGirderVol As Double     '盖梁
    Public InterRFQGirderVol As Double '泵房盖梁
    Public InterBoardVol As Double  '高铁桥墩墩底板下
    Public InterQLVol As Double     '桥梁
    Public InterGLVol As Double     '盖梁
    Public InterYDVol As Double     '盖梁
    Public InterYZZVol As Double    '圆柱负重面
    Public InterYZLVol As Double  '圆柱连系梁
    Public InterYZQVol As Double    '圆柱墙
    Public InterYZNEQVol As Double ' 圆柱内凹圈
    Public InterYZBVol As Double    '圆柱板
    Public InterYZYTBVol As Double    '圆柱板
    Public InterYZKTBVol As Double    '圆柱板
    Public InterYZLTVol As Double   '圆柱承台梁
End Class
''' <summary>
''' Per-group totals like PoleVolInfo, with the same default of 0 for any group never filled.
''' </summary>
Public Class PoleModuleInfo

    '一些杆件集合模数   高铁大桥
    Public InterYZZModule As Double    '圆柱负重面
    Public InterYZLModule As Double  '圆柱连系梁
    '盖梁月牙梁
    Public InterXGModule As Double    '月牙梁
    Public InterYZQModule As Double    '圆柱墙
    Public InterYZNEQModule As Double ' 圆柱内凹圈
    Public InterYZBModule As Double    '圆柱板
    Public InterYZYTBModule As Double    '圆柱圆台面
    Public InterYZKTBModule As Double    ' 圆柱坑台面
    Public InterYZLTModule As Double   '圆柱承台梁
    '高铁大桥
    Public InterMTJModule As Double    '木砖块
    Public InterDLJCModule As Double   '挡砾基础
    Public InterZDModule As Double     '桩帽
    Public InterJSJModule As Double    '接深井
    Public InterJCLModule As Double    '基础砾
    Public InterTXJCModule As Double   '填下基础
    Public InterSBJCModule As Double   '上板基础
    Public InterZMModule As Double     '盖帽
    Public InterPoleModule As Double   '桥墩
    Public InterTWallModule As Double   '桥墩
    Public InterGirderModule As Double     '盖梁
    Public InterBoardModule As Double  '桥体踏步
    Public InterStairsLandingModule As Double  '踏步平台
    Public InterLJYModule As Double  '梁间顶石
    Public InterMCDModule As Double  '梁间顶石
    Public InterQWallModule As Double    '墩台墙
    Public InterRFQGirderModule As Double    '泵房盖梁
    Public InterRFQPoleModule As Double    '泵房墩


End Class
''' <summary>
''' Girder-side totals. The lower-case inter prefix is only spelling, since VB resolves names
''' without regard to case.
''' </summary>
Public Class GirderModuleInfo

    '一些杆件集合模数     先是盖梁细部
    Public interYZZModule As Double    '圆柱负重面
    Public interYZLModule As Double    '圆柱连系梁
    Public interYZQModule As Double
    Public interYZNEQModule As Double ' 圆柱内凹圈
    Public interYZBModule As Double
    Public interYZKTBModule As Double
    Public interYZYTBModule As Double
    Public interYZLTModule As Double
    Public interZMModule As Double     '盖帽
    Public interPoleModule As Double   '桥墩
    Public interHJDModule As Double   '桥墩
    Public interTWallModule As Double  '高铁桥台
    Public interGirderModule As Double     '盖梁
    Public interBoardModule As Double    '桥体踏步
    Public interTYTGModule As Double '拖曳梯构件
    Public interStairsModule As Double  '踏步
    Public interStairsLandingModule As Double '踏步平台板
    Public interYXModule As Double     '圆形
    Public interYPModule As Double     '圆盘
    Public interLJYModule As Double  '梁间顶石
    Public interMTJModule As Double    '木砖块
    Public interDLJCModule As Double   '挡砾基础
    Public interJSJModule As Double    '接深井
    Public interJCLModule As Double    '基础砾
    Public interTXJCModule As Double   '填下基础
    Public interSBJCModule As Double   '上板基础
    ''' <summary>
    ''' The pump-house fields here are spelled RFQF, while PoleModuleInfo uses RFQ. Copying totals
    ''' between the two classes needs an explicit field-by-field mapping.
    ''' </summary>
    Public interRFQFPoleModule As Double    '泵房墩
    Public interRFQFGirderModule As Double    '泵房盖梁

End Class
''' <summary>
''' As in PoleAreaInterElem, every collection starts as Nothing and must be created before use.
''' </summary>
Public Class GirderModuleInterElem


    '一些杆件集合   高铁大桥
    Public colInterZM As Collection     '盖帽
    Public colInterPole As Collection   '桥墩
    Public colInterHJD As Collection   '桥墩合角顿
    Public colInterTWall As Collection  '高铁桥台
    Public colInterGirder1 As Collection '盖梁
    Public colInterGirder2 As Collection  '踏步侧墙
    Public colInterBoard As Collection  '桥墩墩底板下
    Public colInterTYTG As Collection  '拖曳梯构件
    Public colInterStairs As Collection  '拖曳梯构件
    Public colInterStairsLanding As Collection  '踏步平台板

    Public colInterYX As Collection  '月牙
    Public colInterYP As Collection  '圆盘
    Public colInterYZZ As Collection    '圆柱负重面
    Public colInterYZL As Collection  '圆柱连系梁
    Public colInterYZQ As Collection    '圆柱墙
    Public colInterYZB As Collection    '圆柱板
    Public colInterYZYTB As Collection    '圆柱圆台面板
    Public colInterYZKTB As Collection    '圆柱圆台面板
    Public colInterYZLT As Collection   '圆柱梁台

    Public colInterLJY As Collection    '梁间垫石

    '收集高铁附属包含的一些杆件
    Public colInterMTJ As Collection    '木砖块
    Public colInterDLJC As Collection   '挡砾基础
    Public colInterJSJ As Collection    '接深井
    Public colInterJCL As Collection    '基础砾
    Public colInterTXJC As Collection   '填下基础
    Public colInterSBJC As Collection   '上板基础
    Public colInterRFQPole As Collection   '泵房墩
    Public colInterRFQGirder As Collection   '泵房盖梁


End Class
''' <summary>
''' Every total defaults to 0 until assigned.
''' </summary>
Public Class GirderVolInfo

    '一些杆件集合体积 
    Public interYZZVol As Double    '圆柱负重面
    Public interYZLVol As Double  '圆柱连系梁
    Public interYZQVol As Double    '圆柱墙
    Public InterYZNEQVol As Double ' 圆柱内凹圈
    Public interYZBVol As Double   '圆柱板
    Public interYZYTBVol As Double   '圆柱板
    Public interYZKTBVol As Double   '圆柱板
    Public interYZLTVol As Double   '圆柱承台梁
    Public interXGVol As Double    '月牙梁
    Public interZMVol As Double        '盖帽
    Public interPoleVol As Double   '桥墩
    Public interHJDVol As Double   '桥墩
    Public interTWallVol As Double    '高铁桥台
    Public interGirderVol As Double     '盖梁
    Public interBoardVol As Double    '桥体踏步
    Public interTYTGVol As Double '拖曳梯构件
    Public interMTJVol As Double    '木砖块
    Public interDLJCVol As Double   '挡砾基础
    Public interJSJVol As Double    '接深井
    Public interJCLVol As Double    '基础砾
    Public interTXJCVol As Double   '填下基础
    Public interSBJCVol As Double   '上板基础
    Public interRFQFPoleVol As Double    '泵房墩
    Public interRFQFGirderVol As Double    '泵房盖梁
End Class
''' <summary>
''' The collections start as Nothing. colHJDVol and colInterHJD are separate fields, so each must be
''' created and filled on its own.
''' </summary>
Public Class GirderVolInterELem


    '一些杆件集合   高铁大桥
    Public colInterYZZ As Collection    '圆柱负重面
    Public colInterYZL As Collection  '圆柱连系梁
    Public colInterYZQ As Collection    '圆柱墙
    Public colInterYZB As Collection   '圆柱板
    Public colInterYZYTB As Collection   '圆柱板
    Public colInterYZKTB As Collection   '圆柱板
    Public colInterYZLT As Collection   '圆柱承台梁
    Public colInterXG As Collection    '月牙梁
    Public colInterZM As Collection     '盖帽
    Public colInterPole As Collection   '桥墩
    Public colInterHJD As Collection   '桥墩
    Public colHJDVol As Collection   '合角顿

    Public colInterTWall As Collection    '高铁桥台
    Public colInterGirder As Collection '盖梁
    Public colInterBoard As Collection  '桥墩墩底板下
    Public colInterTYTG As Collection  '拖曳梯构件

    Public colInterMTJ As Collection    '木砖块
    Public colInterDLJC As Collection   '挡砾基础
    Public colInterJSJ As Collection    '接深井
    Public colInterJCL As Collection    '基础砾
    Public colInterTXJC As Collection   '填下基础
    Public colInterSBJC As Collection   '上板基础
    Public colInterRFQPole As Collection   '泵房墩
    Public colInterRFQGirder As Collection   '泵房盖梁
End Class


'3d标注变量
Public Class QM3DCheckIdClass
    ''' <summary>
    ''' Unlike the holders above, every collection here is created with the object, so ids can be
    ''' added at once. A reused instance keeps ids from earlier checks until they are cleared or the
    ''' collection is replaced.
    ''' </summary>
    Public colBoard As New Collection '桥梁木材 
    Public colQQ As New Collection
    Public colPoleSide As New Collection '墩侧墙
    Public colPole As New Collection
    Public colgirder As New Collection
    Public colLT As New Collection
    Public colTJX As New Collection
    Public colWall As New Collection
    Public colMCD As New Collection
    Public colTYTG As New Collection   '拖曳梯构件
    Public colYX As New Collection
    Public colYP As New Collection
    Public colStep As New Collection
    Public colRampway As New Collection
    Public colCT As New Collection
    Public colGL As New Collection
    Public colKTB As New Collection
End Class
