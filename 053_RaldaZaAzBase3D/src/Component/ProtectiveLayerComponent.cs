//******************************************************************
// 方法说明：保护层
//******************************************************************
using System;
using System.Collections.Generic;

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;
    using System.ComponentModel;

    /// <summary>
    /// 保护层
    /// </summary>
    public class ProtectiveLayerComponent : PointComponent
    {
        /// <summary>
        /// 构件名称
        /// </summary>
        [Category("通用")]
        [DisplayName("构件名称")]
        [Description("指示保护层的名称的文本值。")]
        public override string Name
        {
            // Returns Type as text, so the shown name always follows Type. The setter is the one
            // inherited from the base.
            get { return Type.ToString(); }
        }

        /// <summary>
        /// 类型
        /// </summary>
        /// <value>返回类型。</value>
        [Category("其它")]
        [DisplayName("类型")]
        [Description("指示保护层类型。")]
        public ProtectiveLayerType Type
        {
            // Set to 通用 by the constructor and changeable through InitComponentProperty.
            get; set;
        }

        /// <summary>
        /// 构造函数
        /// 保护层
        /// </summary>
        public ProtectiveLayerComponent() : base(AzComponentType.保护层)
        {
            // Sets 未定义 through the SystemType property, which has no category filter in this
            // class.
            SystemType = AzSystemType.未定义;
            // Also fixes the initial name to 通用, because Name reads Type.
            Type = ProtectiveLayerType.通用;
        }

        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Returns a new five-key dictionary, with the same text under 构件名称 and 类型.
            Dictionary<string, string> dicResult = new Dictionary<string, string>
            {
                {"构件名称", Name },
                {"构件类型", ComponentType.ToString() },
                {"系统类型", SystemType.ToString() },
                {"类型", Type.ToString() },
                {"超高", SuperElevation.ToString() },
            };
            return dicResult;
        }
        /// <summary>
        /// 初始化构件属性。
        /// </summary>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            if (dicProperty.ContainsKey("构件名称"))
            {
                // Passes through the inherited setter, but the reported Name is still derived from
                // Type.
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Enum.Parse throws on a name that is not an AzSystemType member.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }
            if (dicProperty.ContainsKey("类型"))
            {
                // This entry decides the reported name. An unknown ProtectiveLayerType name makes
                // Enum.Parse throw.
                Type = (ProtectiveLayerType)Enum.Parse(typeof(ProtectiveLayerType), dicProperty["类型"]);
            }
            if (dicProperty.ContainsKey("超高") && bool.TryParse(dicProperty["超高"], out var blnResult))
            {
                // Applied only if the text is a valid bool; otherwise SuperElevation stays as it
                // was.
                SuperElevation = blnResult;
            }
        }
    }
}
