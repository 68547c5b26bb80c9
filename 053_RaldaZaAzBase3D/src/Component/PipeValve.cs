//******************************************************************
// 方法说明：管道阀门
//******************************************************************

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;

    /// <summary>
    /// 管道阀门
    /// </summary>
    public class PipeValve : CaliberBaseComponent
    {
        /// <summary>
        /// 构造函数
        /// 管道阀门
        /// </summary>
        public PipeValve() : base(AzComponentType.管道阀门, 50)
        {
            // Gives the starting name 阀门 DN50, which matches the 50 passed to the base
            // constructor.
            SetComponentName("阀门 DN50");
            // Sets 给水 through the SystemType property, which this class does not override.
            SystemType = AzSystemType.给水;
        }
    }
}
