using System.ComponentModel;

namespace FENLALIO.Model
{
    /// <summary>
    /// 专业类型
    /// </summary>
    public enum SpecialtyType
    {
        /// <summary>
        /// 土建
        /// </summary>
        [Description("土建")]
        TJ = 100021,
        /// <summary>
        /// 钢筋
        /// </summary>
        [Description("钢筋")]
        GJ = 100022,
        /// <summary>
        /// 防腐
        /// </summary>
        [Description("防腐")]
        FM = 100023,
        /// <summary>
        /// 室外给排水
        /// </summary>
        [Description("室外给排水")]
        SWAZ = 100024,
        /// <summary>
        /// 电气
        /// </summary>
        [Description("电气")]
        EWAZ = 100025,
        /// <summary>
        /// GBIM土建工艺
        /// </summary>
        [Description("GBIM土建工艺")]
        BIMIxrevik_TJ = 201021,
        /// <summary>
        /// Members are identified by their explicit numbers, not their declaration order, so
        /// reordering is harmless. Changing a number changes which member an int casts to.
        /// Description holds the display text.
        /// </summary>
        [Description("GBIM安装工艺")]
        BIMIxrevik_AZ = 201022,
        [Description("GBIM桥梁工艺")]
        BIMIxrevik_QL = 201023,
        [Description("GBIM机场跑道")]
        BIMIxrevik_JC = 201024,
        [Description("GBIM投资管理")]
        BIMIxrevik_TZGL = 201025,

        /// <summary>
        /// Each group keeps its own number range: 1000xx, 2010xx, 2020xx and 2030xx.
        /// </summary>
        [Description("GBIM速算")]
        BIMSuSuan = 202001,
        [Description("GBIM钢筋-独立基础")]
        BIMGangJin_DS = 203001,
        [Description("GBIM钢筋-线路")]
        BIMGangJin_XL = 203002,

        /// <summary>
        /// The names that the account checks (LockClass) give the same codes. 安装 and 图形安装 are
        /// taken as the two installation codes.
        /// </summary>
        土建 = TJ,
        钢筋 = GJ,
        传统翻模 = FM,
        安装 = SWAZ,
        图形安装 = EWAZ,
        BIM工匠土建 = BIMIxrevik_TJ,
        BIM工匠安装 = BIMIxrevik_AZ,
        BIM工匠桥梁 = BIMIxrevik_QL,
        BIM工匠机场 = BIMIxrevik_JC,
        BIM工匠图纸管理 = BIMIxrevik_TZGL,
        BIM速算 = BIMSuSuan,
        BIM钢筋大师 = BIMGangJin_DS,
        BIM钢筋下料 = BIMGangJin_XL,
    }
}
