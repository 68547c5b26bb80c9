using System;
using System.ComponentModel;
using System.Globalization;

namespace RaldaZa.NetExtension.TypeConvert
{
    /// <summary>
    /// 布尔值转换器：在属性表中以“是”、“否”显示并选择布尔值。
    /// </summary>
    public class YesNoConvert : BooleanConverter
    {
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value is bool)
                return (bool)value ? "是" : "否";
            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            if (value is string)
            {
                string s = ((string)value).Trim();
                if (s == "是") return true;
                if (s == "否") return false;
            }
            return base.ConvertFrom(context, culture, value);
        }
    }

    /// <summary>
    /// 字符串列表转换器：属性表中以下拉列表提供构造时给定的字符串，也可输入其它值。
    /// </summary>
    public class StringListConvert : StringConverter
    {
        private readonly string[] _values;

        public StringListConvert(string[] values)
        {
            _values = values ?? new string[0];
        }

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            return new StandardValuesCollection(_values);
        }
    }

    /// <summary>
    /// 双精度数列表转换器：属性表中以下拉列表提供构造时给定的数值，也可输入其它数值。
    /// </summary>
    public class DoubleListConvert : DoubleConverter
    {
        private readonly double[] _values;

        public DoubleListConvert(double[] values)
        {
            _values = values ?? new double[0];
        }

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            return new StandardValuesCollection(_values);
        }
    }
}
