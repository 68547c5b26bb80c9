using System;
using System.Collections.Generic;

namespace RaldaZa.NetExtension
{
    /// <summary>
    /// 计算式求值：支持 + - * / \ % ^、三种括号（()、[]、{}）、MAX、MIN，
    /// 以及 Math.Abs、parDbSqrt、parDbSin、parDbTan（正弦、正切按角度计算），函数名不区分大小写。
    /// </summary>
    public class FormalCount
    {
        readonly CalcEngine.CalcEngine engine = new CalcEngine.CalcEngine();

        public FormalCount()
        {
            engine.RegisterFunction("MATH.ABS", 1, 1, parms => Math.Abs((double)parms[0]));
            engine.RegisterFunction("PARDBSQRT", 1, 1, parms => Math.Sqrt((double)parms[0]));
            engine.RegisterFunction("PARDBSIN", 1, 1, parms => Math.Sin((double)parms[0] * Math.PI / 180));
            engine.RegisterFunction("PARDBTAN", 1, 1, parms => Math.Tan((double)parms[0] * Math.PI / 180));
        }

        /// <summary>
        /// 计算计算式的值
        /// </summary>
        /// <param name="formula">计算式</param>
        /// <param name="value">计算值（计算失败时保持不变）</param>
        /// <param name="errMsg">计算失败时的错误信息</param>
        /// <returns>计算是否成功</returns>
        public bool CountStr(string formula, ref double value, ref string errMsg)
        {
            if (string.IsNullOrWhiteSpace(formula))
            {
                errMsg = "计算式为空";
                return false;
            }

            // 括号须成对且次序正确
            Stack<char> brackets = new Stack<char>();
            foreach (char c in formula)
            {
                if (c == '(' || c == '[' || c == '{')
                {
                    brackets.Push(c);
                }
                else if (c == ')' || c == ']' || c == '}')
                {
                    char open = c == ')' ? '(' : (c == ']' ? '[' : '{');
                    if (brackets.Count == 0 || brackets.Pop() != open)
                    {
                        errMsg = "括号不匹配";
                        return false;
                    }
                }
                else if (!(char.IsLetterOrDigit(c) || char.IsWhiteSpace(c) || "+-*/\\%^.,_".IndexOf(c) >= 0))
                {
                    errMsg = "计算式中含有非法字符“" + c + "”";
                    return false;
                }
            }
            if (brackets.Count > 0)
            {
                errMsg = "括号不匹配";
                return false;
            }

            string calcFormula = formula.Replace('[', '(').Replace('{', '(').Replace(']', ')').Replace('}', ')');
            double result;
            try
            {
                result = Convert.ToDouble(engine.Evaluate(calcFormula));
            }
            catch (Exception ex)
            {
                errMsg = ex.Message;
                return false;
            }
            if (double.IsNaN(result) || double.IsInfinity(result))
            {
                errMsg = "计算结果不是有效的数值";
                return false;
            }

            value = result;
            return true;
        }

        /// <summary>
        /// 统计字符串中子串出现的次数
        /// </summary>
        /// <param name="text">源字符串</param>
        /// <param name="sub">子串</param>
        /// <returns>出现次数</returns>
        public int GetStr(string text, string sub)
        {
            if (string.IsNullOrEmpty(text) || string.IsNullOrEmpty(sub))
                return 0;

            int count = 0;
            int index = text.IndexOf(sub, StringComparison.Ordinal);
            while (index >= 0)
            {
                count++;
                index = text.IndexOf(sub, index + sub.Length, StringComparison.Ordinal);
            }
            return count;
        }
    }
}
