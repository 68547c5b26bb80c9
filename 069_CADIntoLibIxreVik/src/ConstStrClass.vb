''' <summary>
''' Holds shared constants: strings naming beam, opening, column, pile and isolated-footing element
''' types, the PoleTypes, GirderTypes and MCDTypes name arrays, and integer codes grouped in
''' thousands by element kind. MCD_NO_WALL, MCD_NO_TYPE and MCD_NO_GRAPH are defined from SUC_MCD as
''' 5001, 5002 and 5003, so changing SUC_MCD shifts all three. BeamSizeToDimLineLen is a standalone
''' numeric setting.
''' </summary>
Public Class ConstStrClass
    Public Const CX_JCL As String = "CX基础梁"
    Public Const CX_JXL As String = "CX矩形梁"
    Public Const CX_C As String = "CX窗"
    Public Const CX_M As String = "CX门"
    Public Const CX_D As String = "CX洞"
    Public Const CX_MLC As String = "CX门连窗"

    Public Const CX_JXPole As String = "CX矩形柱"
    Public Const CX_GZPole As String = "CX构造柱"
    Public Const CX_YXPole As String = "CX异形柱"
    Public Const CX_YPole As String = "CX圆柱"
    Public Const CX_DLJC As String = "独立基础-矩形"
    '矩形桩
    Public Const CX_JXZJ As String = "矩形桩"
    Public Const CX_YZJ As String = "CX圆桩"
    ''坡型
    Public Const CX_DLJCPX As String = "CX独基坡型"
    ''一阶
    Public Const CX_DLJC1 As String = "CX独基一阶"
    ''二阶
    Public Const CX_DLJC2 As String = "CX独基二阶"
    ''三阶
    Public Const CX_DLJC3 As String = "CX独基三阶"
    ''倒棱台
    Public Const CX_DLJCDLT As String = "CX独基倒棱台"
    Public Shared PoleTypes As String() = {"框架柱", "构造柱", "墙柱"}
    Public Shared GirderTypes As String() = {"框架梁", "连梁", "基础梁", "独立梁", "次梁"}
    Public Shared MCDTypes As String() = {"门连窗", "门", "窗", "洞"}
    Public Const SucPole As Integer = 1000
    Public Const SucGirder As Integer = 2000
    Public Const SucDLJC As Integer = 3000    'DLJC 独立基础
    Public Const SucJCL As Integer = 4000
    Public Const SUC_MCD As Integer = 5000
    Public Const MCD_NO_WALL As Integer = SUC_MCD + 1
    Public Const MCD_NO_TYPE As Integer = SUC_MCD + 2
    Public Const MCD_NO_GRAPH As Integer = SUC_MCD + 3
    Public Const SucWall As Integer = 6000
    Public Const BeamSizeToDimLineLen As Double = 150

End Class
