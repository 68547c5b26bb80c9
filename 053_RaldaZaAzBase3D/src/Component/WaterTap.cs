//******************************************************************
// 方法说明：水龙头构件类
//******************************************************************

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;

    /// <summary>
    /// 水龙头
    /// </summary>
    public class WaterTap : CaliberBaseComponent
    {
        /// <summary>
        /// 构造函数
        /// 水龙头
        /// </summary>
        public WaterTap() : base(AzComponentType.水龙头, 25)
        {
            // Sets 给水 through the SystemType property after the base constructor receives the
            // component type and the value 25.
            SystemType = AzSystemType.给水;
        }
    }
}
