/*
 * Describes a fan as a point component with an airflow rate in m³/h and a weight in tonnes,
 * limited to systems of the 空调风 speciality. Saving extends the base dictionary with 风量 and
 * 设备重量(t). Loading runs the base InitComponentProperty first and then applies name, system type,
 * both numbers and 超高 here. Both number setters reject negatives, but loading writes the fields
 * directly from parsed text.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using RaldaZa.NetExtension;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 表示风机的类。
    /// </summary>
    public class VentilationFan : PointComponent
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
                // Values from another speciality are ignored without an exception, and the current
                // system stays.
                if (ComponentMethod.GetSpecialityTypeBySystem(value) == AzSpecialityType.空调风)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 风机的风量，单位：m³/h。
        /// </summary>
        double _blowRate;
        /// <summary>
        /// 获取风机的风量。风量的单位：m³/h。
        /// </summary>
        [Category("其它")]
        [DisplayName("风量(m³/h)")]
        [Description("指示风机的风量值，单位：m³/h")]
        public double BlowRate
        {
            set
            {
                // Only negatives throw. A rate of 0 is accepted.
                if (value < 0)
                    throw new Exception("风机风量值必须为大于0的数值！");
                _blowRate = value;
            }
            get
            {
                return _blowRate;
            }
        }

        /// <summary>
        /// 风机的重量，单位：t。
        /// </summary>
        double _weight;
        /// <summary>
        /// 获取或设置风机的重量，单位：t。
        /// </summary>
        [Category("其它")]
        [DisplayName("设备重量(t)")]
        [Description("指示风机的重量值，单位：t")]
        public double Weight
        {
            set
            {
                // Negative weights throw, while 0 is allowed.
                if (value < 0)
                {
                    throw new Exception("风机设备重量不能小于0！");
                }
                _weight = value;
            }
            get
            {
                return _weight;
            }
        }

        /// <summary>
        /// 构造函数。创建一个风机对象。
        /// </summary>
        public VentilationFan()
            : base(AzComponentType.风机)
        {
            // Writes base.SystemType, so the default 排风 is set without the filter in the override.
            base.SystemType = AzSystemType.排风;
        }

        /// <summary>
        /// 获取构件属性字符串。
        /// </summary>
        /// <returns>构件属性字符串。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dictionary = base.GetComponentProperty();
            // The key is 风量, not the display name 风量(m³/h), and InitComponentProperty reads the
            // same key.
            dictionary.Add("风量", _blowRate.ToString());
            dictionary.Add("设备重量(t)", Weight.ToString());
            return dictionary;
        }

        /// <summary>
        /// 从构件属性字符串中初始化构件属性。
        /// </summary>
        /// <param name="dicProperty">用于初始化构件属性的字符串。参见GetComponentProperty函数的返回值类型。</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);

            string strValue;
            if (dicProperty.TryGetValue("构件名称", out strValue))
            {
                Name = strValue;
            }

            if (dicProperty.TryGetValue("系统类型", out strValue))
            {
                // EnumExtension.Parse comes from RaldaZa.NetExtension. Its result still passes
                // through the speciality filter in the SystemType setter.
                SystemType = EnumExtension.Parse<AzSystemType>(strValue);
            }

            if (dicProperty.TryGetValue("风量", out strValue))
            {
                // Unparsable text sets _blowRate to 0, because TryParse writes its out argument
                // either way. A parsed negative is stored as well, since the BlowRate setter is
                // bypassed.
                Double.TryParse(strValue, out _blowRate);
            }

            if (dicProperty.TryGetValue("设备重量(t)", out strValue))
            {
                // The same applies to weight: failed parsing gives 0, and the Weight setter's
                // negative check is skipped.
                Double.TryParse(strValue, out _weight);
            }

            bool bValue;
            // 超高 changes only when its text parses as a Boolean.
            if (dicProperty.TryGetValue("超高", out strValue) && Boolean.TryParse(strValue, out bValue))
            {
                SuperElevation = bValue;
            }
        }
    }
}
