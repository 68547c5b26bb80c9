Imports Autodesk.Revit.DB
Imports BaseCptLib
Imports ComponentProper
Imports ComponentProper.CommonParamTools
Imports CPTCalc.SourceDataParms.RoundByClass
Imports CPTCalc.TemplateGraphics
Imports CPTCalc.TemplateGraphics.FoundationSZ
Imports CPTCalc.TemplateGraphics.PileLib
Imports CPTCalc.TemplateGraphics.TotalPaintArea
Imports DevExpress.Charts.Native
Imports DevExpress.XtraGrid.Columns
Imports Func
Imports LockClass
Imports ProjectXmlAndImge
Imports ReportCommonLib
Imports SqlDB
Imports SqlDbOperating
Imports TJReportData.CommonClass
Imports TJReportData.ConstDefination

Partial Public Class BaseGraphy

#Region "属性定义"


    ''' <summary>
    ''' 系数
    ''' </summary>
    ''' <remarks></remarks>
    Public Const PRECISION As Double = 0.001

    ''' <summary>
    ''' 柱间距
    ''' </summary>
    ''' <remarks></remarks>
    Public colGirderInterParam As Collection
    ''' <summary>
    ''' 按楼层计算时的楼层号
    ''' </summary>
    ''' <remarks></remarks>
    Public fno As Integer = 0


    ''' <summary>
    ''' 获取当前计算的构件
    ''' </summary>
    ''' <remarks></remarks>
    Public curEle As Element

    ''' <summary>
    ''' 做法参考系列表：每一个构件可能是由符合构件组成，一个符合构件可由多做法参考组成，一个做法参考可有一多当量客户参数组成；
    ''' </summary>
    ''' <remarks></remarks>
    Public curValue As New CptLib.CountRecClass

    '******************计算所需的数据*********************
    ''' <summary>'当前计算的构件类型
    ''' 存放 CADLib中的 GraphicsBlock7。PrimitiveType类型； 
    ''' 3.6以前用mdlBlock.PrimitiveType7 
    ''' </summary>
    ''' <remarks></remarks>
    Protected CurType As String

    '检索到的CAD图形
    Protected CurGraphy As CadLib.GraphicsBlock
    Protected CurRec As New CadLib.GraphyRec

    '构件的三维定位轴线
    Public ObjAxis As AxisClass

    Public floorParam As FloorParamClass

    ''' <summary>
    ''' 当前计算的构件计算结果集 属性、表达式、工程量、量纲
    ''' </summary>
    ''' <remarks></remarks>
    Public calcResult As Collection
    ''' <summary>
    ''' 当前计算的构件清单自定义属性结果集
    ''' </summary>
    Public calcZDYResult As Collection
    ''' <summary>
    ''' 当前计算的构件清单定额结果集
    ''' </summary>
    Public calcZDYQDResult As Collection
    ''' <summary>
    ''' 企业定额
    ''' </summary>
    Public calcEnterpriseResult As Collection

    ''' <summary>
    ''' 运行计算过程中出现的错误
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared LogRecond As Collection

    ''' <summary>
    ''' 保存计算过程中的错误信息
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared errInfo As String = ""


    ''' <summary>
    ''' 纸张类型：1.A4纸张，2.A3纸张，3.对应楼层纸张
    ''' </summary>
    Public PaperID As Integer


    ''' <summary>
    ''' 存放重复值
    ''' </summary>
    Public rePeatValue As New Collection

    ''' <summary>
    ''' 表饰窗是否按面积计算
    ''' </summary>
    Public isDecorateDoorWindowAmount As Boolean = True
    Public QDDEorZDY As Mode
    Public insCpt As String = ""
    ''' <summary>
    ''' 基础参数
    ''' </summary>
    Public Const COMPONENT_TYPE As String = "构件类型"
    ''' <summary>
    ''' 初始化全局面积系数
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub InitAreaNum()
        ' The query text is not written here; it is read from the system menu parameters.
        Dim sql As String = cpExp.sysInterface.GetSysMenuParamFBH(42162)
        Dim dr As DataSet = Nothing
        ' g_db is shared, so parameters left by an earlier query are cleared before this one runs.
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.QueryInterfacePara(sql, dr, "")
        ' Only the first cell of the first row is used. With no table or no rows this line throws,
        ' and the area factor is not set.
        WELSAVIOLockClass.InitArea(dr.Tables(0).Rows(0)(0).ToString())
    End Sub

    ''' <summary>
    ''' Creates the calculation class for a component type. The instance comes back through
    ''' cptclass, and the return value is the code from GetCPTClassByFno.
    ''' </summary>
    Public Shared Function GetCPTClass(ByVal className As String, ByRef cptclass As BaseGraphy) As Integer
        ' The instance the caller passed in is dropped before the lookup, so it is never handed on
        ' to GetCPTClassByFno.
        cptclass = Nothing
        Return GetCPTClassByFno(className, cptclass)
    End Function

#End Region
End Class
