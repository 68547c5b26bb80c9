//******************************************************************
// 方法说明：管道分支器
//******************************************************************

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 管道分支器
    /// </summary>
    public class PipeBranch : CaliberBaseComponent
    {
        /// <summary>
        /// 构造函数
        /// 管道分支器
        /// </summary>
        public PipeBranch() : base(AzComponentType.管道分支器, 15.9)
        {
            // Built from Diameter after the base constructor has run, so the name shows whatever
            // value the base stored from 15.9.
            SetComponentName("管铜分支器 Φ" + Diameter.ToString());
            // Sets 空调冷媒水 through the inherited SystemType property.
            SystemType = AzSystemType.空调冷媒水;
        }
    }
}
