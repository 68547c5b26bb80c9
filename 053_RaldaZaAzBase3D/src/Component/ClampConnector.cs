//******************************************************************
// 方法说明：沟槽连接件
//******************************************************************
using System.ComponentModel;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 沟槽连接件构件类
    /// </summary>
    public class ClampConnector : PointComponent
    {
        /// <summary>
        /// 构件所属的系统类型。
        /// </summary>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get { return base.SystemType; }
            // Accepts every system type except those the lookup places in 电气工程. An electrical
            // value is ignored without error and the old value stays.
            set
            {
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) != AzSpecialityCategory.电气工程)
                    base.SystemType = value;
            }
        }

        /// <summary>
        /// 构造函数
        /// 沟槽连接件
        /// </summary>
        public ClampConnector() : base(AzComponentType.沟槽连接件)
        {
            // Writes base.SystemType directly, so the starting value 给水 is stored without passing
            // through this class's category filter.
            base.SystemType = AzSystemType.给水;
        }
    }
}
