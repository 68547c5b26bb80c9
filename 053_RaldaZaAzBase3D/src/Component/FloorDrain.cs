//******************************************************************
// 方法说明：地漏构件类
//******************************************************************

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;

    /// <summary>
    /// 地漏构件类
    /// </summary>
    public class FloorDrain : CaliberBaseComponent
    {
        /// <summary>
        /// 构造函数
        /// 地漏
        /// </summary>
        public FloorDrain() : base(AzComponentType.地漏, 50)
        {
            // Sets 污水 through the SystemType property after the base constructor has been given
            // the component type and the value 50.
            SystemType = AzSystemType.污水;
        }
    }
}
