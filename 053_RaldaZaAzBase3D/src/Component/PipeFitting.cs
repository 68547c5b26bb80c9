//******************************************************************
// 方法说明：管道配件
//******************************************************************

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;
    using System.ComponentModel;

    /// <summary>
    /// 管道配件
    /// </summary>
    public class PipeFitting : CaliberBaseComponent
    {
        /// <summary>
        /// Passes the component type and the value 15 to the base constructor.
        /// </summary>
        public PipeFitting() : base(AzComponentType.管道配件, 15)
        {
            // Gives the starting name 连接件 DN15 and sets 给水 through the inherited SystemType
            // property.
            SetComponentName("连接件 DN15");
            SystemType = AzSystemType.给水;
        }
    }
}
