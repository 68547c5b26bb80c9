/*
 * Formatter that string.Format can take as its provider: GetFormat returns itself only when asked
 * for ICustomFormatter, and Format renders LogicOperatorType values through
 * MathEx.GetLogicOperatorDisplayText while any other argument uses its own ToString, ignoring the
 * format string.
 */
namespace RaldaZa.NetExtension.FormatEx
{
    using System;

    /// <summary>逻辑运算符的格式化类
    /// </summary>
    public class LogicOperatorFormat :
    IFormatProvider,
    ICustomFormatter
    {
            #region IFormatProvider Members

        public object GetFormat(Type formatType)
        {
            if (formatType == typeof(ICustomFormatter))
                return this;
            else
                return null;
        }

            #endregion

            #region ICustomFormatter Members

        public string Format(string format, object arg, IFormatProvider formatProvider)
        {
            return arg is LogicOperatorType
                    ? MathEx.GetLogicOperatorDisplayText((LogicOperatorType)arg)
                    : arg.ToString();
        }

            #endregion
    }
}
