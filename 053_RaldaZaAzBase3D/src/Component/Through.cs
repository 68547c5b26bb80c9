/*
 * Models a groove (刨沟) as a line component whose name and nominal diameter are kept in step.
 * Setting Name parses a diameter out of the text with AzRegex.RgxGrooveName and stores it. Setting
 * Diameter rewrites the matching number inside the name. Saving writes six keys including
 * 公称直径(mm). Loading writes the name and the diameter fields separately, so the two agree only if
 * the saved dictionary did. ModifyBySystem applies the base update and then, for an
 * ElectricProjectSystem, copies its PipeDiameter through the Diameter setter.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.ComponentModel;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 表示刨沟的类。
    /// </summary>
    public class Through : LineComponent
    {
        #region 变量

        /// <summary>
        /// The default 16 matches the DN16 in the constructor's default name, which the Diameter
        /// setter searches for when it rewrites the name.
        /// </summary>
        double _diameter = 16;
        string _measureUnit = "m";

        #endregion

        #region 构造函数
        /// <summary>
        /// 构造函数。创建一个Through 对象。
        /// </summary>
        public Through()
            : base(AzComponentType.沟槽)
        {
            // Writing base.Name skips the regex parsing in the overridden setter. _diameter
            // already holds 16 to match.
            base.Name = "刨沟(砖结构) DN16";
            SystemType = AzSystemType.消防;
        }
        #endregion

        #region 公共属性
        /// <summary>
        /// 获取或设置构件的名称。
        /// </summary>
        [Category("通用设置")]
        [Description("与构件关联的名称标识文本"), DisplayName("构件名称")]
        public override string Name
        {
            get
            {
                return base.Name;
            }
            set
            {
                value = value.Trim();
                // The pattern must match and supply a group named A. Its text is parsed as a
                // double, and Double.Parse throws if it is not a number.
                Match match = AzRegex.RgxGrooveName.Match(value);
                if (match.Success)
                {
                    // Example: a group A of "16" gives a diameter of 16. The value is rounded to 4
                    // decimals before the positive check.
                    var dblDiameter = Math.Round(Double.Parse(match.Groups["A"].Value), 4);
                    if (dblDiameter > 0)
                    {
                        _diameter = dblDiameter;
                        // The name is stored only after a positive diameter is found, so a
                        // rejected name leaves both name and diameter unchanged.
                        base.Name = value;
                    }
                    else
                    {
                        throw new Exception("刨沟管径值必须为大于0的数值！");
                    }
                }
                else
                {
                    throw new Exception("无法从刨沟构件名称中识别处管径尺寸，刨沟名称格式如：刨沟(混凝土墙) DN16、砖墙刨沟18！");
                }
            }
        }

        /// <summary>
        /// 获取或设置刨沟的公称直径。
        /// </summary>
        [Category("尺寸")]
        [Description("刨沟截面公称直径,单位:mm"), DisplayName("公称直径(mm)")]
        public double Diameter
        {
            get { return _diameter; }
            set
            {
                // Example: with the name 刨沟(砖结构) DN16 and diameter 16, setting 20 replaces the
                // last "16" in the name, giving 刨沟(砖结构) DN20. The input is rounded to 4 decimals
                // first, so 20.123456 becomes 20.1235.
                value = Math.Round(value, 4);
                if (value > 0)
                {
                    //名称中有管径字符串与原来的匹配时，修改名称字符串中管径字符串，确保名称与管径尺寸一致
                    int nSubscript = base.Name.LastIndexOf(_diameter.ToString());

                    // When the old diameter text does not occur in the name, only the diameter
                    // changes, and the name keeps its old number.
                    if (nSubscript >= 0)
                    {
                        base.Name = base.Name.Substring(0, nSubscript) + value.ToString() + base.Name.Substring(nSubscript + _diameter.ToString().Length);
                    }

                    // The field is updated after the name, because the search above needs the old
                    // diameter text.
                    _diameter = value;
                }
                else
                {
                    throw new Exception("刨沟管径值不能小于0！");
                }
            }
        }

        /// <summary>
        /// 与构件对象安装成本相关的属性。
        /// </summary>
        [Category("其它")]
        [DisplayName("计量单位")]
        [Description("指示安装通用体类型构件的计量单位。")]
        public string MeasureUnit
        {
            get { return _measureUnit; }
            set
            {
                value = value.Trim();
                if (String.IsNullOrEmpty(value))
                {
                    throw new Exception("构件工程量计量单位不能为空！");
                }
                _measureUnit = value;
            }
        }

        #endregion

        #region 公开函数

        /// <summary>
        /// 获取构件属性字符串。
        /// </summary>
        /// <returns>构件属性字符串。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dic = new Dictionary<string, string>()
            {
                {"构件名称", Name},
                {"构件类型", ComponentType.ToString()},
                {"系统类型", SystemType.ToString()},
                {"公称直径(mm)", _diameter.ToString()},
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
            string strValue;

            //构件名称
            if (dicProperty.TryGetValue("构件名称", out strValue))
            {
                // Writing base.Name bypasses the regex, so the name is stored as given and no
                // diameter is derived from it. The diameter comes only from the 公称直径(mm) key.
                base.Name = strValue;
            }

            //系统类型
            if (dicProperty.TryGetValue("系统类型", out strValue))
            {
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), strValue);
            }

            //公称直径
            if (dicProperty.TryGetValue("公称直径(mm)", out strValue))
            {
                // Double.TryParse writes its out argument even on failure, so unparsable text sets
                // _diameter to 0. No positive check or name update runs.
                Double.TryParse(strValue, out _diameter);
            }

            //计量单位
            if (dicProperty.TryGetValue("计量单位", out strValue))
            {
                // The setter trims the unit and throws on empty text.
                MeasureUnit = strValue;
            }

            bool bValue;
            //超高
            if (dicProperty.TryGetValue("超高", out strValue) && Boolean.TryParse(strValue, out bValue))
            {
                SuperElevation = bValue;
            }
        }

        /// <summary>
        /// 从构件对应的系统中初始化构件信息。
        /// </summary>
        /// <param name="systemData">构件应的系统。</param>
        public override bool ModifyBySystem(AzSystemBase systemData)
        {

            // If the base update fails, the diameter is left untouched and false is returned.
            if (!base.ModifyBySystem(systemData))
            {
                return false;
            }

            ElectricProjectSystem electricSystem = systemData as ElectricProjectSystem;
            if (electricSystem == null)
            {
                // A system of any other type returns false, even though the base update has
                // already been applied.
                return false;
            }
            // Goes through the Diameter setter, so the value is rounded, a non-positive value
            // throws, and the diameter in the name is rewritten.
            Diameter = electricSystem.PipeDiameter;
            return true;
        }

        #endregion
    }
}
