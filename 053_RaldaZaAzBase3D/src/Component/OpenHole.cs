/*
 * Represents an opening as a point component with a cross-section shape and a quantity unit,
 * defaulting to a round section, the 消防 system and the unit 个. GetComponentProperty writes five
 * keys, and InitComponentProperty reads four of them back. The cross-section type appears in
 * neither, so a reloaded object has the round default unless it is set through the property.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 表示洞口的类。
    /// </summary>
    public class OpenHole : PointComponent
    {
        #region 构造函数
        /// <summary>
        /// 洞口类的构造函数
        /// </summary>
        public OpenHole()
            : base(AzComponentType.洞口)
        {
            // The default system 消防 can be replaced by the 系统类型 entry during loading.
            SystemType = AzSystemType.消防;
        }
        #endregion

        #region 洞口截面类型
        /// <summary>
        /// The setter below stores any value without checks.
        /// </summary>
        private OpenHoleCrossSectionType _openHoleCrossSectionType=OpenHoleCrossSectionType.圆形;
        /// <summary>
        /// 获取或设置洞口截面类型。
        /// </summary>
        public OpenHoleCrossSectionType OpenHoleCrossSectionType
        {
            get
            {
                return _openHoleCrossSectionType;
            }
            set
            {
                _openHoleCrossSectionType = value;
            }
        }
        #endregion

        #region 函数
        /// <summary>
        /// 从构件属性字符串中初始化构件属性。
        /// </summary>
        /// <param name="dicProperty">用于初始化构件属性的字符串。参见GetComponentProperty函数的返回值类型。</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // Base is not called, so only the name, system type, 超高 and 计量单位 are restored.
            if (dicProperty.ContainsKey("构件名称"))
            {
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Unknown text makes Enum.Parse throw, leaving the name already set and 超高 and the
                // unit unread.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }

            bool bAttribute;
            if (dicProperty.ContainsKey("超高") && Boolean.TryParse(dicProperty["超高"], out bAttribute))
            {
                SuperElevation = bAttribute;
            }
            if (dicProperty.ContainsKey("计量单位"))
            {
                // Goes through the setter, so the loaded unit is trimmed, and empty or
                // whitespace-only text throws.
                MeasureUnit = dicProperty["计量单位"];
            }
        }

        private string _measureUnit = "个";
        [Category("其它")]
        [DisplayName("计量单位")]
        [Description("指示安装通用体类型构件的计量单位。")]
        public string MeasureUnit
        {
            get
            {
                return _measureUnit;
            }
            set
            {
                // Trimming before the check makes whitespace-only text count as empty.
                value = value.Trim();
                if (String.IsNullOrEmpty(value))
                {
                    throw new Exception("构件工程量计量单位不能为空！");
                }
                _measureUnit = value;
            }
        }
        /// <summary>
        /// 获取构件属性字符串。
        /// </summary>
        /// <returns>构件属性字符串。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Built new rather than taken from the base class, so only these five entries are
            // returned.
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
        #endregion
    }
}
