/*
 * Defines a generic line component with a quantity unit that defaults to m. Its property
 * dictionary holds name, component type, system type, unit and 超高. Saving builds that dictionary
 * new rather than extending the base one. Loading reads the same keys back one by one and leaves
 * untouched every property whose key is missing.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using RaldaZa.AzBase3D.Component;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 通用线状构件类。
    /// </summary>
    public class AzLineComponent : LineComponent
    {
        /// <summary>
        /// 安装该构件的安装工程量计量单位。
        /// </summary>
        string _measureUnit = "m";
        /// <summary>
        /// 获取或设置安装该构件的安装工程量计量单位。
        /// </summary>
        [Category("其它")]
        [DisplayName("计量单位")]
        [Description("指示安装通用线类型构件的计量单位。")]
        public string MeasureUnit
        {
            get
            {
                return _measureUnit;
            }
            set
            {
                // Trimming first means whitespace-only text is rejected as empty, and a null value
                // throws from Trim.
                value = value.Trim();
                if (String.IsNullOrEmpty(value))
                {
                    throw new Exception("构件工程量计量单位不能为空！");
                }
                _measureUnit = value;
            }
        }

        /// <summary>
        /// 构造函数。
        /// </summary>
        public AzLineComponent()
            : base(AzComponentType.线)
        {
        }

        /// <summary>
        /// 获取构件属性字符串。
        /// </summary>
        /// <returns>构件属性字符串。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Built fresh, so nothing from the base class's dictionary is carried into the result.
            Dictionary<string, string> dic = new Dictionary<string, string>()
            {
                {"构件名称", Name},
                {"构件类型", ComponentType.ToString()},
                {"系统类型", SystemType.ToString()},
                {"计量单位", MeasureUnit},
                {"超高",this.SuperElevation.ToString()}
            };
            return dic;
        }

        /// <summary>
        /// 从构件属性字符串中初始化构件属性。
        /// </summary>
        /// <param name="dicProperty">用于初始化构件属性的字符串。参见GetComponentProperty函数的返回值类型。</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            if (dicProperty.ContainsKey("构件名称"))
            {
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Unknown system text makes Enum.Parse throw, leaving the name already updated and
                // the later keys unread.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }
            if (dicProperty.ContainsKey("计量单位"))
            {
                // Written straight to the field, so loading skips the trimming and the empty check
                // that the MeasureUnit setter applies.
                _measureUnit = dicProperty["计量单位"];
            }
            bool bAttribute;
            // Non-Boolean text for 超高 is ignored, and the current value stays.
            if (dicProperty.ContainsKey("超高") && Boolean.TryParse(dicProperty["超高"], out bAttribute))
            {
                SuperElevation = bAttribute;
            }
        }
    }
}
