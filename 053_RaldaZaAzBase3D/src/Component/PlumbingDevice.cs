//******************************************************************
// 方法说明：仪表装置
//******************************************************************

namespace RaldaZa.AzBase3D.Component
{
    using RaldaZa.NetExtension;
    using System.ComponentModel;

    /// <summary>
    /// 仪表装置
    /// </summary>
    public class PlumbingDevice : CaliberBaseComponent
    {
        /// <summary>
        /// 构造函数
        /// 仪表装置
        /// </summary>
        public PlumbingDevice() : base(AzComponentType.仪表装置, 15)
        {
            // Sets 给水 through the SystemType property after the base constructor receives the
            // component type and the value 15.
            SystemType = AzSystemType.给水;
        }
    }
}
