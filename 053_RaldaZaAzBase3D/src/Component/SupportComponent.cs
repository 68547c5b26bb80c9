//******************************************************************
// 方法说明：支吊架
//******************************************************************
using System;
using System.Collections.Generic;

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;
    using System.ComponentModel;

    /// <summary>
    /// 支吊架
    /// </summary>
    public class SupportComponent : PointComponent
    {
        /// <summary>
        /// 构件名称
        /// </summary>
        [Category("通用")]
        [DisplayName("构件名称")]
        [Description("指示支吊架的名称的文本值。")]
        public override string Name
        {
            // Returns Type as text, so the visible name always equals Type. Assignments go to the
            // inherited setter.
            get { return Type.ToString(); }
        }

        /// <summary>
        /// 类型
        /// </summary>
        /// <value>返回支吊架的类型。</value>
        [Category("其它")]
        [DisplayName("类型")]
        [Description("指示支吊架类型。")]
        public SupportType Type
        {
            // Starts as 桥架支吊架 from the constructor and can be replaced by InitComponentProperty.
            get; set;
        }

        /// <summary>
        /// 构造函数
        /// 支吊架
        /// </summary>
        public SupportComponent() : base(AzComponentType.支吊架)
        {
            // Setting Type first also fixes the initial name, 桥架支吊架.
            Type = SupportType.桥架支吊架;
            // Sets 未定义 through the SystemType property as inherited.
            SystemType = AzSystemType.未定义;
        }

        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Returns a fresh five-key dictionary, with identical text under 构件名称 and 类型.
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
                // Stored through the inherited setter. Name still reports Type, so only the 类型
                // entry changes the shown name.
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Enum.Parse throws on an unknown system type name.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }
            if (dicProperty.ContainsKey("类型"))
            {
                // An unknown SupportType name makes Enum.Parse throw; a valid one changes both
                // Type and Name.
                Type = (SupportType)Enum.Parse(typeof(SupportType), dicProperty["类型"]);
            }
            if (dicProperty.ContainsKey("超高") && bool.TryParse(dicProperty["超高"], out var blnResult))
            {
                // Applied only when the text parses as a bool.
                SuperElevation = blnResult;
            }
        }
    }
}
