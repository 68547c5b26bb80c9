//******************************************************************
// 方法说明：管道连接件
//******************************************************************
using System;
using System.Collections.Generic;
using System.Linq;

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;
    using System.ComponentModel;
    using System.Text.RegularExpressions;

    /// <summary>
    /// 管道连接件构件类
    /// </summary>
    public class PipeConnector : PointComponent
    {
        /// <summary>
        /// 构件名称，即构件的属性名称标识。
        /// </summary>
        [Category("通用设置")]
        [Description("与构件关联的名称标识文本")]
        [DisplayName("构件名称")]
        public override string Name { 
            get => base.Name;
            set
            {
                // Trims first, so a null name throws a NullReferenceException. Base.Name must be
                // set before GetDiameters, which reads Name.
                value = value.Trim();
                base.Name = value;
                // Recomputes the diameter from the new name each time, overwriting any value set
                // through Diameter.
                var diameters = GetDiameters();
                if (diameters.Length > 0)
                {
                    // Keeps the largest size found, for example DN25x50 gives [25, 50] and a
                    // diameter of 50. A name with no digits gives 0.
                    _diameter = diameters[0];
                    foreach (var item in diameters)
                    {
                        if (item > _diameter)
                            _diameter = item;
                    }
                }
                else
                    _diameter = 0;
            }
        }

        /// <summary>
        /// 构件所属的系统类型。
        /// </summary>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get { return base.SystemType; }
            // Allows every system type except those GetSpecialityCategoryBySystem places in 电气工程,
            // which are ignored silently.
            set { if (ComponentMethod.GetSpecialityCategoryBySystem(value) != AzSpecialityCategory.电气工程) base.SystemType = value; }
        }

        /// <summary>
        /// 管径(mm)
        /// </summary>
        [Category("尺寸")]
        [DisplayName("管径(mm)")]
        [Description("指示管道连接件的管径，如果为异径连接件则取最大处的管径，单位：mm")]
        public double Diameter
        {
            get { return _diameter; }
            set
            {
                // Rounds to three decimals before the sign check, for example 15.12345 becomes
                // 15.123. The name is not updated to match.
                value = Math.Round(value, 3);
                // A negative diameter after rounding throws instead of being stored.
                if (value < 0)
                    throw new Exception("管道连接件管径值不能小于0！");
                _diameter = Math.Round(value, 3);
            }
        }
        /// <summary>
        /// 管径(mm)实际值
        /// </summary>
        private double _diameter = 15;

        /// <summary>
        /// 构造函数
        /// 管道连接件
        /// </summary>
        public PipeConnector() : base(AzComponentType.管道连接件)
        {
            // Writes the base property directly, so the starting 给水 value skips the electrical
            // check in the override.
            base.SystemType = AzSystemType.给水;
        }
        ///  <summary>
        ///  给同类型构件排序。
        ///  </summary>
        ///  <param name="other">要比较的另外一个构件。</param>
        /// <returns>返回一个排序结果值，如果为正数，则表示本构件大于传入的构件；如果为负数，则表示本构件小于传入的构件；如果为0，则表示两个构件相等。</returns>
        public override int CompareTo(AzComponent other)
        {
            // Name and size ordering applies only between components of the same ComponentType.
            // Other pairs use the base ordering.
            if (ComponentType == other.ComponentType)
            {
                // Matches each size run, such as 50 or 50x25.5, so that the names can be compared
                // as text without their numbers.
                Regex rx = new Regex(@"\d+(\.\d+)?([xX×*]\d+(\.\d+)?)*");
                var baseName = rx.Replace(Name, "");
                var otherBaseName = rx.Replace(other.Name, "");
                // Culture-sensitive string comparison of the names with sizes removed. For
                // example, 弯头 DN50 and 弯头 DN25 both become 弯头 DN and compare equal.
                var intResult = baseName.CompareTo(otherBaseName);
                if (intResult != 0)
                {
                    return intResult;
                }
                var dia1 = GetDiameters();
                // The cast assumes any component with the same ComponentType is a PipeConnector;
                // otherwise it throws InvalidCastException.
                var dia2 = ((PipeConnector)other).GetDiameters();
                // Sizes are compared element by element only when both names hold one or more
                // sizes. Otherwise the result of the text comparison, which is 0 at this point, is
                // returned.
                if (dia1.Length > 0 && dia2.Length > 0)
                {
                    // Sizes are compared pairwise over the shorter list. For 弯头 DN50 against 弯头
                    // DN25, 50 against 25 returns 1.
                    var count = Math.Min(dia1.Length, dia2.Length);
                    for (int i = 0; i < count; i++)
                    {
                        intResult = dia1[i].CompareTo(dia2[i]);
                        if (intResult != 0)
                            return intResult;
                    }
                    // When every shared position is equal, the longer size list ranks higher, so
                    // 50x25 sorts before 50x25x20.
                    if (dia1.Length > dia2.Length)
                        return 1;
                    else if (dia1.Length == dia2.Length)
                        return intResult;
                    else
                        return -1;
                }
                else
                    return intResult;
            }
            else
            {
                // Components of different types fall back to the base class ordering.
                return base.CompareTo(other);
            }
        }
        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dic = base.GetComponentProperty();
            // Dictionary.Add throws if the base dictionary already holds the 管径(mm) key.
            dic.Add("管径(mm)", Diameter.ToString());
            return dic;
        }
        /// <summary>
        /// 获取名称中的管径列表。
        /// </summary>
        public double[] GetDiameters()
        {
            // Only the first size run in the name is used. For example, 三通 DN50x25 matches 50x25.
            var mc = System.Text.RegularExpressions.Regex.Match(Name, @"(?<A>\d+(\.\d+)?([xX×*]\d+(\.\d+)?)*)");
            if (mc.Success)
            {
                // Splits on x, X, × or *, so 50x25 becomes the pieces 50 and 25.
                var arr = System.Text.RegularExpressions.Regex.Split(mc.Groups["A"].Value, @"[*xX×]");
                var values = new double[arr.Length];
                for (int i = 0; i < arr.Length; i++)
                {
                    // Each piece is digits with an optional decimal part, because the regex only
                    // matched that form.
                    values[i] = double.Parse(arr[i]);
                }
                return values;
            }
            else
                return new double[0];
        }
        /// <summary>
        /// 初始化构件属性。
        /// </summary>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // The base call runs first, and the stored 管径 value then replaces whatever _diameter
            // holds after that step.
            base.InitComponentProperty(dicProperty);
            if (dicProperty.ContainsKey("管径(mm)"))
            {
                // Writes the field directly, skipping the rounding and sign check. If the text
                // does not parse, TryParse sets _diameter to 0.
                double.TryParse(dicProperty["管径(mm)"], out _diameter);
            }
        }
    }
}
