//******************************************************************
// 方法说明：刷漆
//******************************************************************
using System;
using System.Collections.Generic;

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;
    using System.ComponentModel;

    /// <summary>
    /// 刷漆
    /// </summary>
    public class PaintComponent : PointComponent
    {
        /// <summary>
        /// 构件名称
        /// </summary>
        [Category("通用")]
        [DisplayName("构件名称")]
        [Description("指示刷漆的名称的文本值。")]
        public override string Name
        {
            // Always returns the text of Type, so the visible name tracks Type. The setter comes
            // from the base class.
            get { return Type.ToString(); }
        }

        /// <summary>
        /// 类型
        /// </summary>
        /// <value>返回类型。</value>
        [Category("其它")]
        [DisplayName("类型")]
        [Description("指示刷漆类型。")]
        public PaintType Type
        {
            // Initialised to 管道刷漆 by the constructor and replaceable through
            // InitComponentProperty.
            get; set;
        }

        /// <summary>
        /// 构造函数
        /// 刷漆
        /// </summary>
        public PaintComponent() : base(AzComponentType.刷漆)
        {
            // Uses the SystemType property as inherited, since this class adds no category filter.
            SystemType = AzSystemType.未定义;
            // Because Name reads Type, this assignment also makes the initial name 管道刷漆.
            Type = PaintType.管道刷漆;
        }

        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Returns a fresh five-key dictionary in which 构件名称 and 类型 hold identical text.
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
                // Stored through the base setter, but the overridden getter still reports Type, so
                // this value is not what Name returns.
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Enum.Parse throws on a system type name it does not recognise.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }
            if (dicProperty.ContainsKey("类型"))
            {
                // This is the entry that changes the reported name. A name outside PaintType makes
                // Enum.Parse throw.
                Type = (PaintType)Enum.Parse(typeof(PaintType), dicProperty["类型"]);
            }
            if (dicProperty.ContainsKey("超高") && bool.TryParse(dicProperty["超高"], out var blnResult))
            {
                // Skipped when the text does not parse as a bool.
                SuperElevation = blnResult;
            }
        }
    }
}
