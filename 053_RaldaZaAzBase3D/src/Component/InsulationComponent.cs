//******************************************************************
// 方法说明：保温
//******************************************************************
using System;
using System.Collections.Generic;

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;
    using System.ComponentModel;

    /// <summary>
    /// 保温
    /// </summary>
    public class InsulationComponent : PointComponent
    {
        /// <summary>
        /// 构件名称
        /// </summary>
        [Category("通用")]
        [DisplayName("构件名称")]
        [Description("指示保温的名称的文本值。")]
        public override string Name
        {
            // The name is always the text of Type, so changing Type changes Name. The base class
            // still supplies the setter.
            get { return Type.ToString(); }
        }

        /// <summary>
        /// 类型
        /// </summary>
        /// <value>返回类型。</value>
        [Category("其它")]
        [DisplayName("类型")]
        [Description("指示保温类型。")]
        public InsulationType Type
        {
            // Default is set in the constructor to 风管保温, and InitComponentProperty can replace it.
            get; set;
        }

        /// <summary>
        /// 构造函数
        /// 保温
        /// </summary>
        public InsulationComponent() : base(AzComponentType.保温)
        {
            // Sets 未定义 through the SystemType property, which this class does not override.
            SystemType = AzSystemType.未定义;
            // Setting Type also fixes the name reported by the Name getter, here 风管保温.
            Type = InsulationType.风管保温;
        }

        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Builds a new five-key dictionary. 构件名称 and 类型 carry the same text, because Name
            // reads Type.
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
                // Goes through the inherited Name setter. The getter still returns Type, so the
                // loaded text does not show up as Name.
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Enum.Parse throws if the stored name is not an AzSystemType member.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }
            if (dicProperty.ContainsKey("类型"))
            {
                // Parsing Type here is what actually determines the reported name. An unknown name
                // makes Enum.Parse throw.
                Type = (InsulationType)Enum.Parse(typeof(InsulationType), dicProperty["类型"]);
            }
            // Applied only when the text is a valid bool; otherwise SuperElevation keeps its
            // current value.
            if (dicProperty.ContainsKey("超高") && bool.TryParse(dicProperty["超高"], out var blnResult))
            {
                SuperElevation = blnResult;
            }
        }
    }
}
