/*
 * Models an access hole as a point component with a width, a height and a quantity unit, and
 * converts them to and from a string dictionary. GetComponentProperty builds seven keys from the
 * current property values. InitComponentProperty reads the same keys back and skips any that are
 * absent. The two sizes are written straight into their fields from parsed text. The unit goes
 * through the MeasureUnit setter, so a blank unit throws during loading.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 表示检修口的类。
    /// </summary>
    public class AccessHole : PointComponent
    {
        #region 构造函数
        /// <summary>
        /// 检修口类的构造函数
        /// </summary>
        public AccessHole()
            : base(AzComponentType.检修口)
        {
            // The default system is 给水. InitComponentProperty replaces it with whatever the 系统类型
            // entry parses to.
            SystemType = AzSystemType.给水;
        }
        #endregion

        #region 构造尺寸
        /// <summary>
        /// Backing field for Width. Both size fields start at 300 mm.
        /// </summary>
        private UInt16 _width = 300;
        [Category("尺寸")]
        [DisplayName("高度(mm)")]
        [Description("检修口的高度，单位:mm")]
        public UInt16 Height
        {
            get
            {
                return _height;
            }
            set
            {
                if(value<0)
                {
                    return;
                }
                _height = value;
            }
        }

        private UInt16 _height = 300;
        [Category("尺寸")]
        [DisplayName("宽度(mm)")]
        [Description("检修口的宽度，单位:mm")]
        public UInt16 Width
        {
            get
            {
                return _width;
            }
            set
            {
                if (value < 0)
                {
                    return;
                }
                _width = value;
            }
        }
        #endregion

        #region 计量单位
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
                // Trimming happens before the empty check, so whitespace-only text counts as empty
                // and throws. A null value throws from Trim itself.
                value = value.Trim();
                if (String.IsNullOrEmpty(value))
                {
                    throw new Exception("构件工程量计量单位不能为空！");
                }
                _measureUnit = value;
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
            if (dicProperty.ContainsKey("构件名称"))
            {
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Enum.Parse throws if the text names no AzSystemType member, so loading stops
                // partway with the name already set.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }
            bool bAttribute;
            // 超高 is applied only when its text parses as a Boolean ("true" or "false" in any
            // case). Other text leaves SuperElevation unchanged.
            if (dicProperty.ContainsKey("超高") && Boolean.TryParse(dicProperty["超高"], out bAttribute))
            {
                SuperElevation = bAttribute;
            }
            if (dicProperty.ContainsKey("计量单位"))
            {
                // Goes through the MeasureUnit setter, so the loaded unit is trimmed, and an empty
                // one throws.
                MeasureUnit = dicProperty["计量单位"];
            }
            if (dicProperty.ContainsKey("宽度(mm)"))
            {
                // TryParse writes its out argument even on failure, so text such as "abc" or
                // "70000" sets _width to 0. The Width setter is bypassed.
                UInt16.TryParse(dicProperty["宽度(mm)"], out _width);
            }
            if (dicProperty.ContainsKey("高度(mm)"))
            {
                // Same rule as the width: unparsable text sets _height to 0.
                UInt16.TryParse(dicProperty["高度(mm)"], out _height);
            }
        }

        /// <summary>
        /// 获取构件属性字符串。
        /// </summary>
        /// <returns>构件属性字符串。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // The dictionary is built fresh rather than taken from base. The size keys read by
            // InitComponentProperty are included.
            Dictionary<string, string> dic = new Dictionary<string, string>()
            {
                {"构件名称", Name},
                {"构件类型", ComponentType.ToString()},
                {"系统类型", SystemType.ToString()},
                {"计量单位", MeasureUnit},
                {"超高",this.SuperElevation.ToString()},
                {"宽度(mm)", Width.ToString()},
                {"高度(mm)", Height.ToString()}
            };
            return dic;
        }
        #endregion
    }
}
