//******************************************************************
// 方法说明：雨水斗构件类
//******************************************************************

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;

    /// <summary>
    /// 雨水斗
    /// </summary>
    public class RoofDrain : CaliberBaseComponent
    {
        /// <summary>
        /// 构造函数
        /// 雨水斗
        /// </summary>
        public RoofDrain() : base(AzComponentType.雨水斗, 50)
        {
            // Assigns the name through the Name property rather than SetComponentName, giving 雨水斗
            // Φ50 to match the 50 passed to the base.
            Name = "雨水斗 Φ50";
            // Sets 雨水 through the inherited SystemType property.
            SystemType = AzSystemType.雨水;
        }
    }
}
