//******************************************************************
// 方法说明：污水井构件类
//******************************************************************

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;

    /// <summary>
    /// 污水井构件类
    /// </summary>
    public class SewageWell : CaliberBaseComponent
    {
        /// <summary>
        /// 构造函数
        /// 污水井
        /// </summary>
        public SewageWell() : base(AzComponentType.污水井, 200)
        {
            // Assigns 污水井 Φ200 through the Name property, matching the 200 given to the base
            // constructor.
            Name = "污水井 Φ200";
            // Sets 污水 through the SystemType property, which this class does not override.
            SystemType = AzSystemType.污水;
        }
    }
}
