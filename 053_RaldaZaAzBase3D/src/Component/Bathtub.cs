//******************************************************************
// 方法说明：浴缸
//******************************************************************

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;
    using System.ComponentModel;

    /// <summary>
    /// 浴缸
    /// </summary>
    public class Bathtub : PointComponent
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
            // Values outside the plumbing category are dropped without any error, so SystemType
            // keeps its previous value. The constructor sets no system type here, so the starting
            // value is whatever the base class gives.
            set
            {
                // The category comes from ComponentMethod.GetSpecialityCategoryBySystem, and only
                // a result of 水暖工程 lets the value through to the base property.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.水暖工程)
                    base.SystemType = value;
            }
        }

        /// <summary>
        /// 构造函数
        /// 浴缸
        /// </summary>
        public Bathtub() : base(AzComponentType.浴缸)
        {
        }
    }
}
