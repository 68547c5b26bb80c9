/*
 * Describes a plenum chamber as a point component with width, height and thickness in millimetres,
 * restricted to systems of the 空调风 speciality. Saving takes the base dictionary and adds the three
 * size keys. Loading runs the base InitComponentProperty first and then reapplies name, system
 * type, sizes and 超高 here. The size setters throw on 0. Loading keeps the same rule by skipping
 * zero or unparsable values instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 表示静压箱的类。
    /// </summary>
    public class PlenumChamber : PointComponent
    {
        /// <summary>
        /// 获取或设置构件隶属的系统类型。
        /// </summary>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Values of another speciality are dropped without error, so the system type stays
                // as it was.
                if (ComponentMethod.GetSpecialityTypeBySystem(value) == AzSpecialityType.空调风)
                {
                    base.SystemType = value;
                }
            }
        }
        /// <summary>
        /// 构造函数。创建一个静压箱对象。
        /// </summary>
        public PlenumChamber()
            : base(AzComponentType.静压箱)
        {
            // Writing base.SystemType skips the override's speciality filter and sets 送风 directly.
            base.SystemType = AzSystemType.送风;
        }

        /// <summary>
        /// 获取构件属性字符串。
        /// </summary>
        /// <returns>构件属性字符串。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dictionary = base.GetComponentProperty();
            // Dictionary.Add throws ArgumentException on an existing key, so these three keys must
            // not already come from the base dictionary.
            dictionary.Add("宽度(mm)", Width.ToString());
            dictionary.Add("高度(mm)", Height.ToString());
            dictionary.Add("厚度(mm)", Thickness.ToString());
            return dictionary;
        }

        [Category("尺寸")]
        [DisplayName("宽度(mm)")]
        [Description("指示静压箱宽度尺寸，单位：mm")]
        /// <summary>
        /// 获取或设置静压箱宽度。
        /// </summary>
        public UInt16 Width
        {
            get
            {
                return _width;
            }
            set
            {
                // UInt16 cannot be negative, so 0 is the only value rejected. Values from 1 to
                // 65535 are accepted.
                if (value == 0)
                {
                    throw new Exception("静压箱宽度值必须为大于0的整数。");
                }
                _width = value;
            }
        }

        /// <summary>
        /// The defaults are width 500, height 700 and thickness 200 mm.
        /// </summary>
        private UInt16 _width = 500;

        [Category("尺寸")]
        [DisplayName("高度(mm)")]
        [Description("指示静压箱高度尺寸，单位：mm")]
        /// <summary>
        /// 获取或设置静压箱高度。
        /// </summary>
        public UInt16 Height
        {
            get
            {
                return _height;
            }
            set
            {
                // The same rule as the width applies: only 0 throws.
                if (value == 0)
                {
                    throw new Exception("静压箱高度值必须为大于0的整数。");
                }
                _height = value;
            }
        }

        private UInt16 _height = 700;

        [Category("尺寸")]
        [DisplayName("厚度(mm)")]
        [Description("指示静压箱厚度尺寸，单位：mm")]
        /// <summary>
        /// 获取或设置静压箱厚度。
        /// </summary>
        public UInt16 Thickness
        {
            get
            {
                return _thickness;
            }
            set
            {
                // Zero is the only rejected thickness, matching the other two sizes.
                if (value == 0)
                {
                    throw new Exception("静压箱厚度值必须为大于0的整数。");
                }
                _thickness = value;
            }
        }

        private UInt16 _thickness = 200;

        /// <summary>
        /// 从构件属性字符串中初始化构件属性。
        /// </summary>
        /// <param name="dicProperty">用于初始化构件属性的字符串。参见GetComponentProperty函数的返回值类型。</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);

            if (dicProperty.ContainsKey("构件名称"))
            {
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Enum.Parse throws on unknown text. A known value outside 空调风 is silently ignored
                // by the setter.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }

            UInt16 uSize;
            if (dicProperty.ContainsKey("宽度(mm)"))
            {
                // Parsing goes into a local first, and only a nonzero value reaches the field.
                // Text that fails to parse, is out of range or is 0 keeps the current value.
                if (UInt16.TryParse(dicProperty["宽度(mm)"], out uSize) && uSize != 0)
                {
                    _width = uSize;
                }
            }

            if (dicProperty.ContainsKey("高度(mm)"))
            {
                if (UInt16.TryParse(dicProperty["高度(mm)"], out uSize) && uSize != 0)
                {
                    _height = uSize;
                }
            }

            if (dicProperty.ContainsKey("厚度(mm)"))
            {
                if (UInt16.TryParse(dicProperty["厚度(mm)"], out uSize) && uSize != 0)
                {
                    _thickness = uSize;
                }
            }

            bool bAttribute;
            // Text that is not a Boolean leaves SuperElevation unchanged.
            if (dicProperty.ContainsKey("超高") && Boolean.TryParse(dicProperty["超高"], out bAttribute))
            {
                SuperElevation = bAttribute;
            }
        }
    }
}
