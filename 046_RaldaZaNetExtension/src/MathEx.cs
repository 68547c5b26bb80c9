/*
 * Static numeric helpers: a minimum and maximum over a list of doubles, rounding to a multiple,
 * foot and metric conversions, and lookup tables that turn comparison-operator text into
 * LogicOperatorType values and back. The operator tables are filled at type initialization and are
 * only read afterwards, so the three lookup methods are plain dictionary or set queries. Parsing
 * accepts several spellings for each operator, while the display table keeps one spelling per
 * type. Every display spelling is also a parse key, so displayed text parses back to the same
 * type.
 */
using System;
using System.Collections.Generic;

namespace RaldaZa.NetExtension
{
    /// <summary>
    /// 数学运算扩展
    /// </summary>
    public static class MathEx
    {
        #region 比较工具

        /// <summary>
        /// 返回一组数中的最小值。
        /// </summary>
        /// <param name="values">用于比较的一系列值。</param>
        public static double Min(params double[] values)
        {
            // An empty list gives 0 rather than an exception, and a NaN value never passes the
            // comparison, so it is skipped.
            if (values.Length == 0)
                return 0;

            double minValue = double.MaxValue;
            foreach (double value in values)
            {
                if (value < minValue)
                    minValue = value;
            }
            return minValue;
        }

        /// <summary>
        /// 返回一组数中的最大值。
        /// </summary>
        /// <param name="values">用于比较的一系列值。</param>
        public static double Max(params double[] values)
        {
            if (values.Length == 0)
                return 0;

            // double.MinValue is the most negative finite double, not the smallest positive one,
            // so any finite input replaces it.
            double maxValue = double.MinValue;
            foreach (double value in values)
            {
                if (value > maxValue)
                    maxValue = value;
            }
            return maxValue;
        }

        #endregion

        #region 数值调整

        /// <summary>
        /// 获取大于或等于value的最接近的multiple的整数倍的整数
        /// </summary>
        /// <param name="value">用于比较的值</param>
        /// <param name="multiple">将获取的整数值的倍数</param>
        /// <returns>返回大于或等于 value 的最接近的multiple的整数倍的数。</returns>
        public static double Ceiling(double value, double multiple)
        {
            // C# % keeps the sign of value, so a negative value gives a negative remainder that is
            // shifted into 0..multiple. For value -7 and multiple 5, the remainder -2 becomes 3
            // and the result is -7 - 3 + 5 = -5; for value 7 the result is 7 - 2 + 5 = 10.
            double remain = value % multiple;
            if (remain < 0)
                remain += multiple;

            // A multiple of 0 makes the remainder NaN, which fails both checks, so the result is
            // NaN.
            if (remain == 0)
                return value;

            return value - remain + multiple;
        }

        /// <summary>
        /// 获取小于或等于value的最接近的multiple的整数倍的整数
        /// </summary>
        /// <param name="value">用于比较的值</param>
        /// <param name="multiple">将获取的整数值的倍数</param>
        /// <returns>返回小于或等于 value 的最接近的multiple的整数倍的数。</returns>
        public static double Floor(double value, double multiple)
        {
            double remain = value % multiple;
            if (remain < 0)
                remain += multiple;

            if (remain == 0)
                return value;

            // The remainder rule matches Ceiling: -7 with multiple 5 gives -10, and 7 gives 5.
            return value - remain;
        }
        #endregion

        #region 逻辑运算

        /// <summary>
        /// Keys match exactly and case-sensitively, so only the three listed capitalizations of
        /// contain are recognized. Half-width, full-width, math-symbol and Chinese-word forms map
        /// to the same type, and the empty string maps to None.
        /// </summary>
        private static readonly Dictionary<string, LogicOperatorType> dicLogicOperator2 =
            new Dictionary<string, LogicOperatorType>()
            {
                { ">", LogicOperatorType.Greater },
                { "＞", LogicOperatorType.Greater },

                { ">=", LogicOperatorType.GreaterOrEqual },
                { "≥", LogicOperatorType.GreaterOrEqual },

                { "=", LogicOperatorType.Equal },
                { "＝", LogicOperatorType.Equal },

                { "!=", LogicOperatorType.NoEqual },
                { "<>", LogicOperatorType.NoEqual },
                { "≠", LogicOperatorType.NoEqual },

                { "<", LogicOperatorType.Less },
                { "＜", LogicOperatorType.Less },

                { "<=", LogicOperatorType.LessOrEqual },
                { "≤", LogicOperatorType.LessOrEqual },

                { "contain", LogicOperatorType.Contain },
                { "CONTAIN", LogicOperatorType.Contain },
                { "Contain", LogicOperatorType.Contain },
                { "包含", LogicOperatorType.Contain },

                { "!contain", LogicOperatorType.NoContain },
                { "!CONTAIN", LogicOperatorType.NoContain },
                { "!Contain", LogicOperatorType.NoContain },
                { "不包含", LogicOperatorType.NoContain },

                { "", LogicOperatorType.None },
            };

        /// <summary>
        /// Each type has one display spelling, and each spelling is also a key in the parse table
        /// above; None has no entry.
        /// </summary>
        private static readonly Dictionary<LogicOperatorType, string> dicLogicOperator1 =
            new Dictionary<LogicOperatorType, string>()
            {
                {LogicOperatorType.Greater,"＞" },
                {LogicOperatorType.GreaterOrEqual,"≥" },
                {LogicOperatorType.Equal,"＝" },
                {LogicOperatorType.NoEqual,"≠" },
                {LogicOperatorType.Less,"＜" },
                {LogicOperatorType.LessOrEqual,"≤" },
                {LogicOperatorType.Contain,"包含" },
                {LogicOperatorType.NoContain,"不包含" },
            };

        /// <summary>
        /// Only the six comparison types count as numeric; Contain, NoContain and None are left
        /// out.
        /// </summary>
        private static readonly HashSet<LogicOperatorType> hashNumericLogicOperatorType =
            new HashSet<LogicOperatorType>()
            {
                LogicOperatorType.Greater,
                LogicOperatorType.GreaterOrEqual,

                LogicOperatorType.Equal,
                LogicOperatorType.NoEqual,

                LogicOperatorType.Less,
                LogicOperatorType.LessOrEqual,
            };

        /// <summary>
        /// 获取逻辑运算类型
        /// </summary>
        /// <param name="logicOperator">逻辑运算符</param>
        /// <returns></returns>
        public static LogicOperatorType GetLogicOperatorType(string logicOperator)
        {
            LogicOperatorType oType = LogicOperatorType.None;
            // TryGetValue throws ArgumentNullException on a null key, so null operator text raises
            // that exception instead of giving None; any other unknown text gives None.
            bool bol = dicLogicOperator2.TryGetValue(logicOperator, out oType);

            return bol ? oType : LogicOperatorType.None;
        }

        /// <summary>
        /// 获取逻辑运算的显示文本
        /// </summary>
        /// <param name="operatorType">逻辑运算类型</param>
        /// <returns></returns>
        public static string GetLogicOperatorDisplayText(LogicOperatorType operatorType)
        {
            string text;
            if (dicLogicOperator1.TryGetValue(operatorType, out text))
                return text;
            // This is reached for None and for any value that is not in the table.
            return "";
        }

        /// <summary>
        /// 数字逻辑运算
        /// </summary>
        /// <param name="operatorType"></param>
        /// <returns></returns>
        public static bool IsNumLogicOperatorType(LogicOperatorType operatorType)
        {
            return hashNumericLogicOperatorType.Contains(operatorType);
        }

        #endregion

        #region 单位换算

        /// <summary>
        /// 米转换成英尺
        /// </summary>
        /// <param name="v"></param>
        /// <returns></returns>
        public static double MeterToFoot(double v)
        {
            // The conversion uses exactly 304.8 mm per foot: 1 m becomes 1000 / 304.8 ≈ 3.2808 ft.
            return v * 1000 / 304.8;
        }

        /// <summary>
        /// 毫米转换成英尺
        /// </summary>
        /// <param name="v"></param>
        /// <returns></returns>
        public static double MillimeterToFoot(double v)
        {
            return v / 304.8;
        }

        /// <summary>
        /// 英尺转换成米
        /// </summary>
        /// <param name="v"></param>
        /// <returns></returns>
        public static double FootToMeter(double v)
        {
            // This is the inverse of MeterToFoot: 10 ft is 3048 mm, which is 3.048 m.
            return v * 304.8 / 1000;
        }

        /// <summary>
        /// 英尺转换成毫米
        /// </summary>
        /// <param name="v"></param>
        /// <returns></returns>
        public static double FootToMillimeter(double v)
        {
            return v * 304.8;
        }

        #endregion

    }


}
