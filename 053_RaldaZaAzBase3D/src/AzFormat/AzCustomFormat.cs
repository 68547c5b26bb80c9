/*
 * Supplies five custom formatters that plug into string.Format through IFormatProvider. Each
 * GetFormat hands back the object itself when asked for an ICustomFormatter and null otherwise,
 * and the framework then calls its Format once per argument. One formatter rewrites runs of Latin
 * letters inside a string by asking BaseData.BaseConfig for a full property name. The other four
 * blank out a neutral value: a factor of 1, a quantity or reserve of 0, or a wiring count of 0.
 * None of them reads the format string, and all but the first act only when the provider passed in
 * is an instance of their own class.
 */
using System;
using System.Text.RegularExpressions;

namespace RaldaZa.AzBase3D.AzFormat
{
    /// <summary>缩写属性名格式化类型</summary>
    public class AbbreviationPropertyNameFormat : IFormatProvider, ICustomFormatter
    {
        /// <summary>
        /// Matches each maximal run of ASCII letters only, so digits, operators, spaces and
        /// non-Latin characters such as Chinese text separate runs and are never rewritten; the
        /// static instance is built once and shared by every formatter object.
        /// </summary>
        private static readonly Regex rgxAbbreviation =
            new Regex("[a-zA-Z]+");

        /// <summary>返回此参数 ICustomFormatter 接口的实例。</summary>
        /// <param name="formatType">要返回的格式类型。</param>
        /// <returns>返回实现 ICustomFormatter 的对象该对象提供对自定义格式的支持。</returns>
        public object GetFormat(Type formatType)
        {
            if (formatType == typeof(ICustomFormatter)) return this;
            else return null;
        }

        /// <summary>将构件属性名的缩写替换为完整形式</summary>
        /// <param name="format">格式化字符串。</param>
        /// <param name="arg">参数</param>
        /// <param name="formatProvider">IFormatProvider对象</param>
        /// <returns>格式化自定义字符串</returns>
        public string Format(string format, object arg,
            IFormatProvider formatProvider)
        {
            // Only string arguments are rewritten; numbers and any other objects fall through to
            // their plain ToString text.
            if (arg is string)
            {
                string strArg = arg.ToString();
                // All match positions are computed up front on the original text, before any
                // replacement changes the length of the string.
                MatchCollection matches = rgxAbbreviation.Matches(strArg);
                if (matches.Count > 0)
                {
                    // offset is the total length change from earlier replacements and is added to
                    // each later Index so it points into the edited string. Example: in "ab+cd",
                    // if "ab" maps to a 6-character name, offset becomes 4 and "cd", found at
                    // original index 3, is edited at index 7.
                    int offset = 0;
                    foreach (Match match in matches)
                    {
                        string newPropName =
                            BaseData.BaseConfig.GetPropertyNameByAbbreviation(match.Value);
                        // A null or empty lookup result means the run is not a known abbreviation,
                        // so it stays as written and offset is left unchanged.
                        if (!string.IsNullOrEmpty(newPropName))
                        {
                            // Only the matched letter run at its own position is replaced.
                            strArg =
                                strArg.Remove(match.Index + offset, match.Length)
                                    .Insert(match.Index + offset, newPropName);
                            offset += newPropName.Length - match.Length;
                        }
                    }
                    return strArg;
                }
            }
            // Reached for non-string arguments and for strings that contain no letter run at all.
            return arg.ToString();
        }
    }

    /// <summary>比例格式化类型</summary>
    public class FactorFormat : IFormatProvider, ICustomFormatter
    {
        /// <summary>返回此参数 ICustomFormatter 接口的实例。</summary>
        /// <param name="formatType">要返回的格式类型。</param>
        /// <returns>返回实现 ICustomFormatter 的对象该对象提供对自定义格式的支持。</returns>
        public object GetFormat(Type formatType)
        {
            if (formatType == typeof(ICustomFormatter))
            {
                return this;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// 格式化比例，比例为1时返回空字符串
        /// </summary>
        /// <param name="format1">格式化字符串。</param>
        /// <param name="arg">参数</param>
        /// <param name="formatProvider">IFormatProvider对象</param>
        /// <returns>格式化自定义字符串</returns>
        public string Format(string format1, object arg,
                              IFormatProvider formatProvider)
        {
            // With any other provider, or none, the value is passed through as its plain ToString
            // text.
            if (formatProvider == null || !(formatProvider is FactorFormat))
            {
                return arg.ToString();
            }
            string strValue = arg.ToString();
            double number;
            // Any text that parses as a double equal to 1 counts, so "1", "1.0" and "1.00" all
            // become empty; parsing uses the current culture, and text that fails to parse is
            // returned as is.
            if (double.TryParse(strValue, out number) && number == 1)
                return "";
            return strValue;
        }
    }

    /// <summary>工程量格式化类型</summary>
    public class QuantityFormat : IFormatProvider, ICustomFormatter
    {
        /// <summary>返回此参数 ICustomFormatter 接口的实例。</summary>
        /// <param name="formatType">要返回的格式类型。</param>
        /// <returns>返回实现 ICustomFormatter 的对象该对象提供对自定义格式的支持。</returns>
        public object GetFormat(Type formatType)
        {
            if (formatType == typeof(ICustomFormatter))
            {
                return this;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// 格式化工程量，工程量为0时返回空字符串
        /// </summary>
        /// <param name="format1">格式化字符串。</param>
        /// <param name="arg">参数</param>
        /// <param name="formatProvider">IFormatProvider对象</param>
        /// <returns>格式化自定义字符串</returns>
        public string Format(string format1, object arg,
                              IFormatProvider formatProvider)
        {
            if (formatProvider == null || !(formatProvider is QuantityFormat))
            {
                return arg.ToString();
            }

            if (Convert.ToDouble(arg) == 0)
            {
                return "";
            }
            else
                return arg.ToString();
        }

    }

    /// <summary>预留格式化类型</summary>
    public class ReserveFormat : IFormatProvider, ICustomFormatter
    {
        /// <summary>返回此参数 ICustomFormatter 接口的实例。</summary>
        /// <param name="formatType">要返回的格式类型。</param>
        /// <returns>返回实现 ICustomFormatter 的对象该对象提供对自定义格式的支持。</returns>
        public object GetFormat(Type formatType)
        {
            if (formatType == typeof(ICustomFormatter))
            {
                return this;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// 格式化预留值，预留值为0时返回空字符串
        /// </summary>
        /// <param name="format1">格式化字符串。</param>
        /// <param name="arg">参数</param>
        /// <param name="formatProvider">IFormatProvider对象</param>
        /// <returns>格式化自定义字符串</returns>
        public string Format(string format1, object arg,
                              IFormatProvider formatProvider)
        {
            if (formatProvider == null || !(formatProvider is ReserveFormat))
            {
                return arg.ToString();
            }

            // Same rule as QuantityFormat: exactly 0 gives an empty string, anything else gives
            // its ToString text, and arg must be convertible to double.
            if (Convert.ToDouble(arg) == 0)
            {
                return "";
            }
            else
                return arg.ToString();
        }

    }

    /// <summary>导线根数格式化类型</summary>
    public class WiringCoutFormat : IFormatProvider, ICustomFormatter
    {
        /// <summary>返回此参数 ICustomFormatter 接口的实例。</summary>
        /// <param name="formatType">要返回的格式类型。</param>
        /// <returns>返回实现 ICustomFormatter 的对象该对象提供对自定义格式的支持。</returns>
        public object GetFormat(Type formatType)
        {
            if (formatType == typeof(ICustomFormatter))
            {
                return this;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// 格式化导线根数
        /// </summary>
        /// <param name="format1">格式化字符串。</param>
        /// <param name="arg">参数</param>
        /// <param name="formatProvider">IFormatProvider对象</param>
        /// <returns>格式化自定义字符串</returns>
        public string Format(string format1, object arg,
                              IFormatProvider formatProvider)
        {
            if (formatProvider == null || !(formatProvider is WiringCoutFormat))
            {
                return arg.ToString();
            }

            byte wiringCount;
            string strWiringCount = arg.ToString();
            // Only whole numbers from 0 to 255 parse as a byte, so "0" blanks out, while "0.0" or
            // "300" fail to parse and are returned unchanged.
            if (byte.TryParse(strWiringCount, out wiringCount) && wiringCount == 0)
            {
                return "";
            }
            return strWiringCount;
        }

    }
}
