//******************************************************************
// 方法说明：表面积
//******************************************************************
using System;
using System.Collections.Generic;

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;
    using System.ComponentModel;

    /// <summary>
    /// 表面积
    /// </summary>
    public class SuperficialAreaComponent : PointComponent
    {
        /// <summary>
        /// 构件名称
        /// </summary>
        [Category("通用")]
        [DisplayName("构件名称")]
        [Description("指示表面积的名称的文本值。")]
        public override string Name
        {
            // Returns the text of Type, so the name cannot differ from Type. The setter is
            // inherited from the base.
            get { return Type.ToString(); }
        }

        /// <summary>
        /// 类型
        /// </summary>
        /// <value>返回类型。</value>
        [Category("其它")]
        [DisplayName("类型")]
        [Description("指示表面积类型。")]
        public SuperficialAreaType Type
        {
            // Given 通用 in the constructor and replaceable through InitComponentProperty.
            get; set;
        }

        /// <summary>
        /// 构造函数
        /// 表面积
        /// </summary>
        public SuperficialAreaComponent() : base(AzComponentType.表面积)
        {
            // Type is set before SystemType, and it also fixes the initial name 通用.
            Type = SuperficialAreaType.通用;
            // Sets 未定义 through the inherited SystemType property.
            SystemType = AzSystemType.未定义;
        }

        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Builds a new five-key dictionary, in which 构件名称 and 类型 hold the same text.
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
                // Uses the base setter, while the getter keeps reporting Type, so this text is not
                // what Name returns.
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Enum.Parse throws if the stored text does not name an AzSystemType member.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }
            if (dicProperty.ContainsKey("类型"))
            {
                // Determines the reported name. Text outside SuperficialAreaType makes Enum.Parse
                // throw.
                Type = (SuperficialAreaType)Enum.Parse(typeof(SuperficialAreaType), dicProperty["类型"]);
            }
            if (dicProperty.ContainsKey("超高") && bool.TryParse(dicProperty["超高"], out var blnResult))
            {
                // Ignored when bool.TryParse rejects the text.
                SuperElevation = blnResult;
            }
        }
    }
}
