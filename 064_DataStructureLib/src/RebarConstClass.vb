''' <summary>
''' Collects shared constants. These include three integer codes (1 to 3), short uppercase keys,
''' Chinese text labels and grade strings. Each grade constant packs several letters separated by
''' semicolons, for example "C;CF;D". ZSteel and JMSizes are Shared arrays built once from other
''' constants through ToUpper, so matching against them needs uppercase input. Several names share a
''' value: LGJZS equals GJZS, and RebarJoinSetupFile, RebarLjSetupFile and RebarProjectLjszParam
''' hold the same text. CTJBHB equals JMHB, so JMSizes contains "JMHB" twice.
''' </summary>
Public Class RebarConstClass
    Public Const InsProperty As Integer = 1
    Public Const LayProperty As Integer = 2
    Public Const ProjProperty As Integer = 3

    Public Const ZJ As String = "ZJ"
    Public Const ZXGJ As String = "LINK1_ZXGJ"
    Public Const BHC As String = "BHC"
    Public Const TQD As String = "砼强度"
    Public Const MGDJGroup As String = "锚固搭接"
    Public Const MGGroup As String = "锚固"
    Public Const DJGroup As String = "搭接"
    Public Const GJ As String = "GJ"
    Public Const HXGJ As String = "HXQPJ"
    Public Const HXQZS As String = "HXQZS"
    Public Const GJZS As String = "GJZS"
    Public Const KZDJ As String = "KZDJ"
    Public Const HYSZ As String = "HYSZ"
    Public Const SGGC As String = "SGGC"

    Public Const JJ As String = "LINK1_JJ"
    Public Const BCGJ As String = "LINK1_BCGJ"
    Public Const HCGJ As String = "LINK1_HCGJ"
    Public Shared ZSteel As String() = New String() {ZXGJ.ToUpper,
                                                    BCGJ.ToUpper,
                                                    HCGJ.ToUpper}

    Public Const JMBB As String = "JMBB"
    Public Const JMHB As String = "JMHB"
    Public Const LEIBIE As String = "LEIBIE"
    Public Const JSSZ As String = "JSSZ"
    Public Const JDSZ As String = "JDSZ"
    Public Const GJLJSZ As String = "GJLJSZ"
    Public Const GLPJFS As String = "PJFS"
    Public Const LGJZS As String = "GJZS"

    Public Const BH As String = "BH"
    Public Const QHD As String = "QHD"
    Public Const CTJBWB As String = "JMWB"
    Public Const CTJBHB As String = "JMHB"
    Public Const CTJBLB As String = "JMLB"
    Public Const HJLB As String = "HJLB"

    Public Shared JMSizes As String() = New String() {JMBB.ToUpper,
                                                    JMHB.ToUpper,
                                                    ZJ.ToUpper,
                                                    CTJBWB.ToUpper,
                                                    CTJBHB.ToUpper,
                                                    CTJBLB.ToUpper,
                                                    BH.ToUpper,
                                                    QHD.ToUpper}


    Public Const ALevel As String = "A"
    Public Const BLevel As String = "B;BF"
    Public Const CLevel As String = "C;CF;D"
    Public Const DLevel As String = "E;EF"

    Public Const JSJGBLSXW As String = "JSJGBLXSW"

    Public Const RebarParameterFileName As String = "钢筋格式检测配置"
    Public Const RebarParameterFile As String = "钢筋参数检测配置"

    Public Const CaclSetParameterFile As String = "输入参数格式检测配置"

    '通用参数配置
    Public Const RebarProjectParam As String = "钢筋参数"

    '钢筋工程基本属性
    Public Const RebarProjectBaseFile As String = "钢筋工程基本属性"

    '钢筋构造
    Public Const RebarStructureFile As String = "钢筋构造"

    '钢筋规范
    Public Const RebarStandardFile As String = "钢筋规范"

    Public Const RebarLayerPlyFile As String = "保护层厚度"

    Public Const RebarDCCDFile As String = "定尺长度"
    Public Const RebarWGCDFile As String = "弯钩长度"
    Public Const RebarWGZJZFile As String = "弯钩增加值表一"

    '弯曲调整值
    Public Const BarSetting_BendingTableOne As String = "弯曲调整值"
    Public Const BarSetting_BendingTableTwo As String = "弯曲调整值二"

    Public Const RebarDJLlFile As String = "搭接Ll表格"
    Public Const RebarJBMGCDlabFile As String = "基本锚固长度lab表格"
    Public Const RebarMGSZlabeFile As String = "锚固设置labe表格"
    Public Const RebarMGlaFile As String = "锚固la表格"
    Public Const RebarMGSZlaEFile As String = "锚固设置laE表格"

    Public Const RebarJoinSetupFile As String = "连接设置"
    Public Const RebarLjSetupFile As String = "连接设置"
    Public Const RebarProportionFile As String = "钢筋比重"
    Public Const RebarCalcProcision As String = "计算精度"
    Public Const RebarTypeFile As String = "钢筋种类"
    Public Const RebarBaseAnchorFile As String = "基本锚固设置"
    Public Const RebarAnchorAndJoinFile As String = "锚固搭接系数"
    Public Const RebarNodeCatalogFile As String = "节点目录"
    Public Const RebarBridgeFk As String = "梁跨"

    '结构构件界面钢筋排数设置
    Public Const WallRebarNumFile As String = "剪力墙钢筋排数"
    '工程连接设置
    Public Const RebarProjectLjszParam As String = "连接设置"
    '工程楼梯钢筋值设置
    Public Const RebarProjectLTRebarParam As String = "楼梯钢筋值设置"
    Public Const RebarProjectQTRebarParam As String = "其他钢筋值设置"
    '单根钢筋样式
    Public Const RebarDGParam As String = "单根钢筋样式"

    '节点设置
    Public Const RebarNodeSetFiles As String = "节点设置"
    '计算设置
    Public Const RebarCalcSetFiles As String = "计算设置"

    '变量说明
    Public Const RebarBlsm As String = "变量说明"

    '钢筋定义
    Public Const RT_Upward As String = "向上取整"
    Public Const RT_Floor As String = "向下取整"

    Public Const Z As String = "柱"
    Public Const L As String = "梁"
    '独立基础
    Public Const DLJC As String = "独立基础"
    Public Const MTJC As String = "满堂基础"
    Public Const TXJC As String = "条形基础"
    Public Const JCL As String = "基础梁"
    Public Const JLQ As String = "剪力墙"
    '顶层 底层
    Public Const TTPEDIC As String = "底层"
    Public Const TTPEDINGC As String = "顶层"
    Public Const TTPEZJ As String = "中间"
    Public Const TTPEDC As String = "单层"

    Public Const JGPMT As String = "结构平面图"
    '建筑
    Public Const JZPMT As String = "建筑平面图"
    '柱网
    Public Const ZWPMT As String = "柱网平面图"
    '报表
    Public Const RebarReportFile As String = "报表"
    Public Const RebarReportViewFile As String = "视图设置"

    Public Const DefaultSetup As String = "按默认设置"
    Public Const OwnSetup As String = "按设定设置"

    Public Const JDJCOne As String = "柱纵筋伸入基础底部弯折(一)"
    Public Const JDJCTwo As String = "柱纵筋伸入基础底部弯折(二)"
    Public Const JDJCThree As String = "柱纵筋伸入基础中部弯折(三)"
    Public Const JDJCFour As String = "柱纵筋伸入基础中部弯折(四)"

    Public Const VerifyIntName As String = "正整数"
    Public Const VerifyRebarName As String = "纵筋"
    Public Const VerifyAddHoopName As String = "附加箍筋"
    Public Const VerifyHoopName As String = "箍筋"

End Class
