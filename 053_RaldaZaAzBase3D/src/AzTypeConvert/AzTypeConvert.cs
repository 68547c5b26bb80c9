/*
 * Holds the TypeConverter classes that property attributes use to offer and parse values. Most
 * classes only hand a fixed array of strings or doubles to a StringListConvert or
 * DoubleListConvert base constructor, and HvacSystemMaterialList alone swaps its list at run time
 * by the edited object's speciality. AzInstallHeightConvert turns metre text or "H" into a stored
 * height and back. AzSpecialityConvert and AzSystemConvert parse enum names and build their choice
 * lists by reading the speciality of the edited object through reflection, then asking
 * ComponentMethod for the matching values. When several objects are edited together,
 * context.Instance is an array of them, which each list-building method handles on its own.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.TypeConvert;

namespace RaldaZa.AzBase3D.AzTypeConvert
{
    /// <summary>避雷针安装位置列表。</summary>
    public class ArresterLoactionList : StringListConvert
    {
        /// <summary>构造函数。</summary>
        public ArresterLoactionList() : base(new string[] {
            "烟囱上", "平屋面上", "墙上", "金属容器顶上", "金属容器壁上", "构筑物上" })
        { }
    }

    /// <summary>套管位置列表。</summary>
    public class CasingPipeLocationList : StringListConvert
    {
        /// <summary>构造函数。</summary>
        public CasingPipeLocationList() : base(new string[] { "穿墙", "穿梁", "穿楼板" })
        { }
    }

    /// <summary>设备安装方式列表。</summary>
    public class DeviceInstallTypeList : StringListConvert
    {
        /// <summary>构造函数。</summary>
        public DeviceInstallTypeList() : base(new string[] { "明装", "暗装" })
        { }
    }

    /// <summary>风机盘管安装方式列表。</summary>
    public class FanCoilInstallTypeList : StringListConvert
    {
        /// <summary>构造函数。</summary>
        public FanCoilInstallTypeList() : base(new string[] { "吊顶", "壁挂", "落地", "卡式嵌入" })
        { }
    }

    /// <summary>避雷引下线敷设方式列表。</summary>
    public class GroundDownLeadLayTypeList : StringListConvert
    {
        /// <summary>构造函数。</summary>
        public GroundDownLeadLayTypeList() : base(new string[] { "沿建筑物", "沿建筑主筋", "沿金属构件" })
        { }
    }

    /// <summary>消火栓位置列表。</summary>
    public class HydrantLocationList : StringListConvert
    {
        /// <summary>构造函数。</summary>
        public HydrantLocationList() : base(new string[] { "室内", "室外地上", "室外地下" })
        { }
    }

    /// <summary>灯具安装方式列表。</summary>
    public class LampInstallTypeList : StringListConvert
    {
        /// <summary>构造函数。</summary>
        public LampInstallTypeList() : base(new string[] { "吸顶", "壁装", "吊链", "吊管" })
        { }
    }

    /// <summary>管道位置列表。</summary>
    public class PipeLocationList : StringListConvert
    {
        /// <summary>构造函数。</summary>
        public PipeLocationList() : base(new string[] { "室内", "室外" })
        { }
    }

    /// <summary>避雷网敷设方式列表。</summary>
    public class ThunderNetworkLayTypeList : StringListConvert
    {
        /// <summary>构造函数。</summary>
        public ThunderNetworkLayTypeList() : base(new string[] { "沿折板", "沿混凝土块" })
        { }
    }

    /// <summary>配线位置列表。</summary>
    public class WiringLocationList : StringListConvert
    {
        /// <summary>构造函数。</summary>
        public WiringLocationList() : base(new string[] { "室内", "室外", "竖井" })
        { }
    }

    /// <summary>转换器。</summary>
    public class ElectricSlackFactorConvert : DoubleListConvert
    {
        /// <summary>构造函数。</summary>
        public ElectricSlackFactorConvert() : base(new double[] { 1.025, 1.039 })
        { }
    }

    /// <summary>安装高度转换器。</summary>
    public class AzInstallHeightConvert : TypeConverter
    {
        #region 成员
        /// <summary>重写转换器，由字符串转换为双精度浮点型。</summary>
        /// <param name="context">上下文信息。</param>
        /// <param name="sourceType">要转换的原取值类型。</param>
        /// <returns>若能转换为字符串则返回True，否则返回False。</returns>
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            // Only string input is added here; the base converter decides for every other source
            // type.
            if (sourceType == typeof(string)) return true;
            return base.CanConvertFrom(context, sourceType);
        }

        /// <summary>将指定值转换为安装高度（单位：mm）。</summary>
        /// <param name="context">上下文信息。</param>
        /// <param name="culture">文化信息。</param>
        /// <param name="value">要转换的值。</param>
        /// <returns>返回转换的安装高度。</returns>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            // Input is metres given as text and is stored as millimetres; "H" in either case is a
            // marker rather than a number.
            if (value is string)
            {
                string temp = value.ToString();
                if (temp == "H" || temp == "h")
                {
                    // -1.0 is the stored marker for "H"; ConvertTo turns any value whose text is
                    // "-1" back into "H".
                    return -1.0;
                }
                if (temp.IsNumeric())
                {
                    // Example: "2.5" gives 2500.0. double.Parse here uses the current thread
                    // culture, not the culture argument.
                    return double.Parse(temp) * 1000;
                }
                else
                    throw new Exception("无法将字符串“" + temp + "”转换为安装高度！");
            }
            else
                throw new Exception("未定义类型“" + value.GetType().ToString() + "”到“" +
                    typeof(AzSystemType).ToString() + "”的转换器！");
        }

        /// <summary>重写转换器，由双精度浮点型转换为字符串。</summary>
        /// <param name="context">上下文信息。</param>
        /// <param name="destinationType">要转换的目标类型。</param>
        /// <returns>若能转换为字符串则返回True，否则返回False。</returns>
        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            if (destinationType == typeof(double))
            {
                return true;
            }
            return base.CanConvertTo(context, destinationType);
        }

        /// <summary>将指定值转换为确定值，该值用于确定当前值是否为该属性的默认值。</summary>
        /// <param name="context">提供格式化上下文。</param>
        /// <param name="culture">当前区域设置信息。</param>
        /// <param name="value">要转换的值。</param>
        /// <param name="destinationType">要转换的目标类型。</param>
        /// <returns>一个对象，表示converted的值。</returns>
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            // Display path: value is the stored millimetre number and the result is metres as
            // text; a null value or a non-string target goes to the base converter.
            if (destinationType == typeof(string) && value != null)
            {
                string strInstallHeight = value.ToString();
                if (strInstallHeight == "-1")
                {
                    return "H";
                }
                else
                {
                    double number;
                    // Example: 2500 becomes "2.5" and 1234 becomes "1.234"; rounding to 3 decimals
                    // of a metre keeps whole millimetres. Text that does not parse falls back to
                    // the base conversion.
                    if (double.TryParse(strInstallHeight, out number))
                        return Math.Round(number / 1000, 3).ToString();
                    else
                        return base.ConvertTo(context, culture, value, destinationType);
                }
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }
        #endregion
    }

    /// <summary>专业类型转换器。</summary>
    public class AzSpecialityConvert : TypeConverter
    {
        #region 成员
        /// <summary>重写转换器，由字符串转换为专业类型。</summary>
        /// <param name="context">上下文信息。</param>
        /// <param name="sourceType">要转换的原取值类型。</param>
        /// <returns>若能转换为专业类型则返回True，否则返回False。</returns>
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            if (sourceType == typeof(string)) return true;
            return base.CanConvertFrom(context, sourceType);
        }

        /// <summary>将指定值转换为专业类型。</summary>
        /// <param name="context">上下文信息。</param>
        /// <param name="culture">文化信息。</param>
        /// <param name="value">要转换的值。</param>
        /// <returns>返回转换的专业类型。</returns>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            // Enum.Parse accepts a member name, matched case-sensitively, or a numeric string, and
            // throws ArgumentException for unknown text; a value that is already an
            // AzSpecialityType is returned as is.
            if (value is string)
                return (AzSpecialityType)Enum.Parse(typeof(AzSpecialityType), value.ToString());
            else if (value is AzSpecialityType)
                return value;
            else
                throw new Exception("未定义类型“" + value.GetType().ToString() + "”到“" +
                    typeof(AzSpecialityType).ToString() + "”的转换器！");
        }

        /// <summary>返回该类型所支持的标准值的集合。</summary>
        /// <param name="context">提供格式化上下文。</param>
        /// <returns>一个 System.ComponentModel.TypeConverter.StandardValuesCollection，
        /// 它包含从给定上下文所获取的标准值的集合；如果给定的上下文不提供相关值列表，
        /// 则返回 null。 </returns>
        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            AzSpecialityType value;
            AzSpecialityCategory category;
            // When several objects are selected, only the first object's SpecialityType decides
            // the list. Otherwise the current value is read through reflection from a public Value
            // property on the runtime type of the context object itself, so that type must expose
            // one.
            if (context.Instance is Array)
            {
                object o = ((Array)context.Instance).GetValue(0);
                value = (AzSpecialityType)o.GetType().
                    GetProperty("SpecialityType").GetValue(o, null);
            }
            else
                value = (AzSpecialityType)context.GetType().
                    GetProperty("Value").GetValue(context, null);
            // The list offered is whatever ComponentMethod returns for the category of the current
            // speciality; an undefined category instead offers every speciality type that
            // ComponentMethod lists.
            category = ComponentMethod.GetSpecialityCategoryByType(value);
            if (category == AzSpecialityCategory.未定义)
            {
                return new StandardValuesCollection(
                    ComponentMethod.GetSpecialityTypes());
            }
            else
            {
                AzSpecialityType[] values =
                     ComponentMethod.GetSpecialityTypesByCategory(category);
                return new StandardValuesCollection(values);
            }
        }

        /// <summary>若返回 true，则 System.ComponentModel.TypeConverter.GetStandardValues()
        /// 方法应返回可能值的穷举列表。 若返回 false，则 TypeConverter 将仅被用作建议值。 </summary>
        /// <param name="context">提供格式化上下文。</param>
        /// <returns>如果系列标准值通过 System.ComponentModel.TypeConverter.StandardValuesCollection
        /// 进行独占式使用，则为 true；如果将该集合看作建议列表，则为 false。</returns>
        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            // True makes the standard values exhaustive, so the property grid accepts only listed
            // values rather than free text.
            return true;
        }

        /// <summary>返回 true，指示此对象支持可从给定上下文选择的有限的一组标准值。</summary>
        /// <param name="context">提供格式化上下文。</param>
        /// <returns>如果 System.ComponentModel.TypeConverter.GetStandardValues() 方法应调用 true，
        /// 则为 false；否则为 true。</returns>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }
        #endregion
    }

    /// <summary>系统类型转换器。</summary>
    public class AzSystemConvert : TypeConverter
    {
        #region 成员
        /// <summary>重写转换器，由字符串转换为系统。</summary>
        /// <param name="context">上下文信息。</param>
        /// <param name="sourceType">要转换的原取值类型。</param>
        /// <returns>若能转换为系统则返回True，否则返回False。</returns>
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            if (sourceType == typeof(string)) return true;
            return base.CanConvertFrom(context, sourceType);
        }

        /// <summary>将指定值转换为系统类型。</summary>
        /// <param name="context">上下文信息。</param>
        /// <param name="culture">文化信息。</param>
        /// <param name="value">要转换的值。</param>
        /// <returns>返回转换的系统类型。</returns>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            if (value is string)
            {
                // Same parsing rules as AzSpecialityConvert: a case-sensitive name or a numeric
                // string is accepted, and unknown text throws.
                return (AzSystemType)Enum.Parse(typeof(AzSystemType), value.ToString());
            }
            else if (value is AzSystemType)
            {
                return value;
            }
            else
                throw new Exception("未定义类型“" + value.GetType().ToString() + "”到“" +
                    typeof(AzSystemType).ToString() + "”的转换器！");
        }

        /// <summary>返回该类型所支持的标准值的集合。</summary>
        /// <param name="context">提供格式化上下文。</param>
        /// <returns>一个 System.ComponentModel.TypeConverter.StandardValuesCollection，
        /// 它包含从给定上下文所获取的标准值的集合；如果给定的上下文不提供相关值列表，
        /// 则返回 null。 </returns>
        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            AzSpecialityType spe;
            // With several objects selected, their speciality is used only if every object shares
            // it. Example: one 给排水 object and one 消防 object give 未定义.
            if (context.Instance is Array)
            {
                var beContext = (Array)context.Instance;
                var obj = beContext.GetValue(0);
                var value = AzSpecialityType.未定义;
                spe = (AzSpecialityType)obj.GetType().
                    GetProperty("SpecialityType").GetValue(obj, null);
                // The loop walks the whole array, including the first object already read, and
                // stops at the first mismatch.
                foreach (var item in beContext)
                {
                    value = (AzSpecialityType)item.GetType().
                        GetProperty("SpecialityType").GetValue(item, null);
                    if (value != spe)
                        { spe = AzSpecialityType.未定义; break; }
                }
            }
            else
                spe = (AzSpecialityType)context.Instance.GetType().
                    GetProperty("SpecialityType").GetValue(context.Instance, null);
            // 未定义, whether it comes from a mixed selection or is genuinely unset, passes null as
            // the value collection, so no system type is offered; otherwise the choices are the
            // system types ComponentMethod returns for that speciality.
            if (spe == AzSpecialityType.未定义)
                return new StandardValuesCollection(null);
            else
            {
                AzSystemType[] values = ComponentMethod.GetSystemTypes(spe);
                return new StandardValuesCollection(values);
            }
        }

        /// <summary>若返回 true，则 System.ComponentModel.TypeConverter.GetStandardValues()
        /// 方法应返回可能值的穷举列表。 若返回 false，则 TypeConverter 将仅被用作建议值。 </summary>
        /// <param name="context">提供格式化上下文。</param>
        /// <returns>如果系列标准值通过 System.ComponentModel.TypeConverter.StandardValuesCollection
        /// 进行独占式使用，则为 true；如果将该集合看作建议列表，则为 false。</returns>
        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            return true;
        }

        /// <summary>返回 true，指示此对象支持可从给定上下文选择的有限的一组标准值。</summary>
        /// <param name="context">提供格式化上下文。</param>
        /// <returns>如果 System.ComponentModel.TypeConverter.GetStandardValues() 方法应调用 true，
        /// 则为 false；否则为 true。</returns>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }
        #endregion
    }

    /// <summary>材质列表。</summary>
    public class AirDuctMaterialList : StringListConvert
    {
        /// <summary>构造函数。</summary>
        public AirDuctMaterialList() : base(new string[] {
                  "镀锌钢板", "铝板", "不锈钢", "有机玻璃", "无机玻璃", "硬聚氯乙烯" })
        { }
    }

    /// <summary>风管阀门类型列表。</summary>
    public class AirDuctValveTypeList : StringListConvert
    {
        /// <summary>构造函数。</summary>
        public AirDuctValveTypeList() : base(new string[] { "蝶阀", "防火阀", "调节阀", "止回阀", "插板阀" })
        { }
    }

    /// <summary>材质列表。</summary>
    public class HvacSystemMaterialList : AirDuctMaterialList
    {
        /// <summary>在派生类中被重写时，用于返回该类型所支持的标准值的集合。</summary>
        /// <param name="context">提供格式化上下文。</param>
        /// <returns>一个 System.ComponentModel.TypeConverter.StandardValuesCollection，
        /// 它包含从给定上下文所获取的标准值的集合。</returns>
        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // When several objects are selected, only the first object's speciality is checked.
            object instance = context.Instance is Array ? ((Array)context.Instance).GetValue(0) : context.Instance;
            AzSpecialityType specType = (AzSpecialityType)instance.
                GetType().GetProperty("SpecialityType").GetValue(instance, null);
            // 空调水 systems get this fixed pipe material list, and every other speciality falls back
            // to the air-duct materials passed to the base constructor.
            if (specType == AzSpecialityType.空调水)
            {
                return new StandardValuesCollection(new string[] { "镀锌钢管", "钢管", "PVC-U", "铜管" });
            }
            return base.GetStandardValues(context);
        }
    }

    /// <summary>材质列表。</summary>
    public class GeneralPipeMaterialList : StringListConvert
    {
        /// <summary>构造函数。</summary>
        public GeneralPipeMaterialList() : base(new string[] { "钢塑管", "铸铁管", "PPR", "PVC-U", "镀锌钢管", "钢管", "无缝钢管" })
        { }
    }
}
