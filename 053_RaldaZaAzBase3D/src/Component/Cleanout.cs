//******************************************************************
// 方法说明：清扫口
//******************************************************************

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;

    /// <summary>
    /// 清扫口构件类
    /// </summary>
    public class Cleanout : CaliberBaseComponent
    {
        /// <summary>
        /// 构造函数
        /// 清扫口
        /// </summary>
        public Cleanout() : base(AzComponentType.清扫口, 100)
        {
            // Assigns 污水 through the SystemType property after the base constructor has received
            // the component type and the value 100.
            SystemType = AzSystemType.污水;
        }
    }
}
