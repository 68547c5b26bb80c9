/*
 * Declares the enums shared across the library for component groups and types, specialities,
 * system types, calculation parameters and file options. Several narrower enums reuse the
 * numbering of the broad ones: ElectricalSpeciality and HVACSpeciality match AzSpecialityType, and
 * ElectricalSystem and HVACSystem match AzSystemType, so a value keeps its name when cast between
 * them. Most enums are byte-backed and implicitly numbered, so inserting a member shifts every
 * later value.
 */
using System;
using System.Windows.Forms;
using RaldaZa.AzBase3D;
using RaldaZa.AzBase3D.BaseData;

namespace RaldaZa.AzBase3D
{
    /// <summary>构件分组类型。</summary>
    public enum AzComponentGroup : byte
    {
        /// <summary>
        /// Implicit values run from 0 for 未定义 to 14 for 换算构件.
        /// </summary>
        未定义,
        管线,
        电气设备,
        电气附件,
        消防报警设备,
        防雷接地设备,
        厨卫设备,
        采暖设备,
        消防水卫,
        给排水点,
        管道附件,
        通风设备,
        风管附件,
        通用构件,
        换算构件
    }

    /// <summary>
    /// 桥架、配管截面类型。
    /// </summary>
    public enum CrossSectionSizType : byte
    {
        通用,
        公称直径,
        直径,
        外径,
        宽度,
        高度,
        长边,
        周长
    }

    public enum AzSumConvertItem : sbyte
    {
        /// <summary>
        /// 未定义 is 0 implicitly, and every other item is negative, from -1 down to -9, which is why
        /// the backing type is signed.
        /// </summary>
        未定义,
        桥架支吊架 = -1,
        配管支吊架 = -2,
        管道刷漆 = -3,
        管道保温 = -4,
        管道支吊架 = -5,
        风管保温 = -6,
        风管支吊架 = -7,
        风管表面积 = -8,
        风管保护层 = -9
    }

    /// <summary>构件类型。</summary>
    public enum AzComponentType : short
    {
        /// <summary>
        /// The negative values (-1, -2, -4 and -5) sit apart from ordinary component types, which
        /// start at 1. Numbers after 77 are sparse, and the short backing type leaves room above
        /// 255.
        /// </summary>
        刷漆 = -1,
        保温 = -2,
        表面积 = -4,
        保护层 = -5,
        未定义 = 0,
        配线 = 1,
        配管 = 2,
        桥架 = 3,
        普通配线 = 4,
        配线配管 = 5,
        金属软管 = 6,
        避雷网 = 7,
        均压环 = 8,
        接地母线 = 9,
        避雷引下线 = 10,
        防雷接地线 = 11,
        风管 = 12,
        冷媒管 = 13,
        风机盘管 = 14,
        管道 = 15,
        开关 = 16,
        插座 = 17,
        灯具 = 18,
        配电箱 = 19,
        设备仪表 = 20,
        套管 = 21,
        接线盒 = 22,
        电缆头 = 23,
        报警设备 = 24,
        控制模块 = 25,
        避雷针 = 26,
        接地极 = 27,
        焊接点 = 28,
        等电位箱 = 29,
        等电位连接 = 30,
        接地跨接线 = 31,
        避雷网接地测试点 = 32,
        厨具 = 33,
        小便器 = 34,
        大便器 = 35,
        盥洗盆 = 36,
        淋浴器 = 37,
        散热器 = 38,
        水泵 = 39,
        水箱 = 40,
        灭火器 = 41,
        喷淋头 = 42,
        消火栓 = 43,
        水表 = 44,
        地漏 = 45,
        水龙头 = 46,
        清扫口 = 47,
        污水井 = 48,
        管道阀门 = 49,
        管道配件 = 50,
        管道套管 = 51,
        仪表装置 = 52,
        沟槽连接件 = 53,
        管道连接件 = 54,
        风机 = 55,
        风口 = 56,
        风帽 = 57,
        风罩 = 58,
        静压箱 = 59,
        消声器 = 60,
        空调机组 = 61,
        空调设备 = 62,
        风管阀门 = 63,
        风管法兰 = 64,
        风管软接头 = 65,
        点 = 66,
        线 = 67,
        面 = 68,
        体 = 69,
        刨沟 = 70,
        接线端子 = 71,
        管道分支器 = 72,
        雨水斗 = 73,
        接线箱 = 74,
        风管堵板 = 75,
        风管连接件 = 76,
        金属软管配线 = 77,
        支吊架 = 90,
        母线 = 100,
        配电柜 = 108,
        保护接地 = 109,
        避雷器 = 110,
        浴缸 = 115,
        电气配件 = 126,
        风管配件 = 138,
        地热盘管 = 153,
        沟槽 = 155,
        洞口 = 156,
        检修口 = 157,
        电缆沟 = 174,
        法兰 = 175
    }

    /// <summary>系统专业分类。</summary>
    public enum AzSpecialityCategory : byte
    {
        未定义,
        电气工程,
        水暖工程,
        通风空调,
        // 061's PipeSystemModel: the category a Revit system row holds until its speciality is matched; no speciality
        // maps to it.
        MEP
    }

    /// <summary>系统专业类型。</summary>
    public enum AzSpecialityType : byte
    {
        未定义,
        强电,
        弱电,
        采暖,
        燃气,
        消防,
        给排水,
        空调风,
        空调水,
        自定义构件
    }

    /// <summary>系统类型。</summary>
    public enum AzSystemType : byte
    {
        /// <summary>
        /// 未定义 is 0, and 动力 through 其他 take 1 to 13, matching ElectricalSystem.
        /// </summary>
        未定义,
        动力,
        备用,
        变配电,
        照明插座,
        防雷接地,
        电话,
        电视,
        网络,
        监控,
        门禁,
        广播,
        消防报警,
        其他,
        采暖蒸汽,
        采暖回水,
        采暖供水,
        采暖热水回水,
        采暖热水供水,
        热力一次回水管,
        热力一次供水管,
        燃气管,
        消防,
        喷淋,
        给水,
        废水,
        污水,
        循环,
        雨水,
        泵房,
        冷凝水,
        /// <summary>
        /// 送风 is 31, and 送风 through 空调冷冻水 take 31 to 56, the same numbers HVACSystem gives them;
        /// inserting a member earlier in this enum would break that match.
        /// </summary>
        送风,
        新风,
        回风,
        排风,
        排烟,
        风烟,
        除尘,
        加压,
        净化,
        循环风,
        送补风,
        厨房排烟,
        消防排烟,
        排风排烟,
        加压送风,
        人防排风,
        人防送风,
        事故通风,
        补水,
        蒸汽,
        自来水,
        软化水,
        空调冷凝水,
        空调冷媒水,
        空调冷却水,
        空调冷冻水,
        /// <summary>
        /// 应急照明 is 57, so the system codes below run from 58 for SJG to 100 for PFZD.
        /// </summary>
        应急照明,
        // System codes that ComponentMethod's default-material table names. No speciality maps them.
        SJG,
        XSJ,
        XFJ,
        S,
        F,
        Z,
        QT,
        L,
        LXG,
        JRG,
        SG,
        LHG,
        LXP,
        JRP,
        LHP,
        YJG,
        YJGQD,
        FYGJ,
        FYGJQD,
        WJJ,
        WJJQD,
        SJJ,
        SJJQD,
        FYJ,
        FYJQD,
        PYJ,
        PYJQD,
        SNJ,
        SNJQD,
        FFJ,
        FFJQD,
        BFJ,
        BFJQD,
        CFJ,
        CFJQD,
        LNG,
        LKSJ,
        LKSJQD,
        SKSJ,
        SKSJQD,
        XKSJ,
        BFZD,
        PFZD
    }

    /// <summary>强弱电分类。</summary>
    public enum ElectricalSpeciality : byte
    {
        /// <summary>
        /// Starts at 1 to match 强电 and 弱电 in AzSpecialityType; 0 names no member here, so
        /// default(ElectricalSpeciality) is unnamed.
        /// </summary>
        强电 = 1,
        弱电
    }

    /// <summary>电气系统类型。</summary>
    public enum ElectricalSystem : byte
    {
        /// <summary>
        /// Setting 动力 = 1 lines the rest up with AzSystemType, ending at 其他 = 13.
        /// </summary>
        动力 = 1,
        备用,
        变配电,
        照明插座,
        防雷接地,
        电话,
        电视,
        网络,
        监控,
        门禁,
        广播,
        消防报警,
        其他
    }

    /// <summary>暖通空调系统专业类型。</summary>
    public enum HVACSpeciality : byte
    {
        /// <summary>
        /// 空调风 = 7 and 空调水 = 8, the same values they have in AzSpecialityType.
        /// </summary>
        空调风 = 7,
        空调水
    }

    /// <summary>暖通空调系统类型。</summary>
    public enum HVACSystem : byte
    {
        /// <summary>
        /// Starting at 31 keeps each member equal to its AzSystemType value, up to 空调冷冻水 = 56.
        /// </summary>
        送风 = 31,
        新风,
        回风,
        排风,
        排烟,
        风烟,
        除尘,
        加压,
        净化,
        循环风,
        送补风,
        厨房排烟,
        消防排烟,
        排风排烟,
        加压送风,
        人防排风,
        人防送风,
        事故通风,
        补水,
        蒸汽,
        自来水,
        软化水,
        空调冷凝水,
        空调冷媒水,
        空调冷却水,
        空调冷冻水
    }

    /// <summary>计算参考规则。</summary>
    public enum BillMeasure : byte
    {
        GB50856_2013 = 0
    }

    /// <summary>计算参考规则调用方式。</summary>
    public enum BillQuotaCallType : byte
    {
        Add, Insert, Replace
    }

    /// <summary>估算参数类型。</summary>
    public enum CalculateParameterType : byte
    {
        桥架支架 = 0,
        配管管径,
        配管支架,
        配管刷漆,
        金属软管长度类别,
        管道连接,
        管道管径,
        管道支架,
        管道保温,
        管道刷漆,
        管道保护层,
        管道保温厚度,
        喷淋管径,
        冷媒管径,
        风管支架,
        风管支架刷漆,
        风管保温,
        风管刷漆,
        风管保护层,
        风管阀门扣减,
        风管厚度
    }

    /// <summary>暖通管道类型。</summary>
    public enum ConduitType : byte
    {
        通用 = 0,
        横管,
        立管,
        干管,
        气管,
        液管,
        立支管,
        托吊
    }

    /// <summary>系统构件属性类型。</summary>
    public enum ComponentPropertyValueType : byte
    {
        /// <summary>
        /// Unknow is 0, so an unset value of this type reads as Unknow.
        /// </summary>
        Unknow, String, Numeric, Boolean, Enum, Point
    }

    /// <summary>风管类型。</summary>
    public enum AirDuctType : byte
    {
        普通风管,
        柔性风管
    }

    /// <summary>风管截面类型。</summary>
    public enum AirDuctCrossSectionType : byte
    {
        通用, 圆形, 矩形
    }

    /// <summary>风管压力等级。</summary>
    public enum AirDuctPressureLevel : int
    {
        /// <summary>
        /// This enum is backed by int, with 微压 as 0 through 除尘 as 4.
        /// </summary>
        微压, 低压, 中压, 高压, 除尘
    }

    /// <summary>套管类型。</summary>
    public enum CasingPipeType : byte
    {
        普通, 刚性, 柔性
    }

    /// <summary>计算项目类型。</summary>
    public enum ComputationalItemType : byte
    {
        未知, 净长度, 长度, 管道保温材料长度, 管道表面积, 风管表面积, 风管保护层面积, 个数
    }

    /// <summary>等电位连接带面积/m。</summary>
    public enum EqualizingRingUnit : byte
    {
        /// <summary>
        /// Starts at 1, so 0 is not a named unit.
        /// </summary>
        米 = 1, 平方米
    }

    /// <summary>文件版本。</summary>
    public enum ExcelFileVersion : byte
    {
        Excel2003_xls, Excel2007_xlsx
    }
}
