/*
 * Static string helpers, most of them for evaluating arithmetic and logical formulas held as text.
 * Several evaluators first strip spans enclosed in 【 】, may turn [ ] { } into ( ), and reject
 * numbers with no leading digit. They then hand the rest to one shared DataTable's Compute.
 * Logical text containing MAX or MIN goes to a shared CalcEngine, and some overloads go to a
 * shared FormalCount instead. Other helpers build formula text, escape regex characters, compute
 * an edit-distance similarity and a multiplicative hash, produce RTF escapes and format wiring
 * labels. All shared objects are static readonly fields created once when the type initializes.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using RaldaZa.NetExtension.CalcEngine;

namespace RaldaZa.NetExtension
{
    public static class StringOperate
    {
        /// <summary>
        /// 为计算公式添加括号
        /// </summary>
        /// <param name="sourceFormula">原公式</param>
        /// <returns>添加括号的公式(如果无需添加则返回原公式)</returns>
        public static string AddFormulaBracket(string sourceFormula)
        {
            // Marked spans are removed only for the tests below. The original text, marks
            // included, is what gets returned or wrapped. The pattern removes only innermost spans
            // in one pass, so "【a【b】c】" still leaves "【ac】".
            string testFormula = Regex.Replace(sourceFormula, "【[^【】]*】", "");
            // A plain number such as "12.5" or "12." needs no brackets.
            if (Regex.IsMatch(testFormula, @"^\d+(\.\d*)?$"))
            {
                return sourceFormula;
            }
            else if (!testFormula.Contains("+") && !testFormula.Contains("-"))
            {
                // Without any + or -, for example "2*3", the formula is returned unchanged.
                return sourceFormula;
            }
            else if (Regex.IsMatch(testFormula, @"^\([^\(\)]+\)[\*/]\d+(\.\d+)?"))
            {
                // A leading bracketed group times or divided by a number, such as "(1+2)*3", is
                // kept. The pattern is anchored only at the start, so "(1+2)*3+4" is kept as well.
                return sourceFormula;
            }
            else if (Regex.IsMatch(testFormula, @"^\d+(\.\d+)?[\*/]\([^\(\)]+\)"))
            {
                // Same for a leading number times a bracketed group, such as "2*(1+2)".
                return sourceFormula;
            }
            else if (testFormula.Contains("["))
            {
                // The bracket type steps up with the nesting already present: text with [ is
                // wrapped in { }, text with ( in [ ], and anything else in ( ). For example,
                // "1+(2*3)" becomes "[1+(2*3)]".
                return "{" + sourceFormula + "}";
            }
            else if (testFormula.Contains("("))
            {
                return "[" + sourceFormula + "]";
            }
            else { return "(" + sourceFormula + ")"; }
        }
        /// <summary>
        /// 逻辑表达式求解
        /// </summary>
        /// <param name="expression">逻辑表达式</param>
        /// <returns>表达式无法计算时返回false,表达式有效时返回计算结果</returns>
        public static bool CalcLogicExpression(string expression)
        {
            // Every exception is swallowed, so an invalid expression and a false one both give
            // false. Use the out overload to tell them apart.
            try
            {
                return CalcLogicalExpression(expression);
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// 逻辑表达式求解
        /// </summary>
        /// <param name="expression">逻辑表达式</param>
        /// <param name="result">表达式无法计算时返回false,表达式有效时返回计算结果</param>
        /// <returns>表达式求解是否成功</returns>       
        public static bool CalcLogicExpression(string expression, out bool result)
        {
            // The return value reports whether evaluation succeeded. result is false whenever it
            // did not.
            try
            {
                result = CalcLogicalExpression(expression);
                return true;
            }
            catch (Exception)
            {
                result = false;
                return false;
            }
        }
        /// <summary>
        /// Treats the text as an OR of AND groups. It splits on orOperator, splits each part on
        /// andOperator, and evaluates every piece separately with CalcLogicalExpression. The first
        /// group whose pieces are all true returns true. For example, "1&gt;2|3&gt;2&amp;4&gt;1"
        /// gives the groups "1&gt;2" (false) and "3&gt;2&amp;4&gt;1" (true), so the result is true.
        /// Splitting ignores parentheses. An exception from any piece makes the whole call return
        /// false.
        /// </summary>
        public static bool CalcSeriesLogicExpression(string expression, char andOperator = '&', char orOperator = '|')
        {
            try
            {     
                bool r = true;
                string[] strOrs = expression.Split(new char[] { orOperator });
                foreach (string orItem in strOrs)
                {
                    // r is reset per group, so a failure in an earlier group does not carry over.
                    r = true;
                    string[] strAnds = orItem.Split(new char[] { andOperator });
                    foreach (string andItem in strAnds)
                    {
                        // The first false piece ends the group, and r stays false so that group
                        // fails.
                        r= CalcLogicalExpression(andItem);
                        if (!r)
                            break;
                    }
                    if (r)
                        return true;
                }
                return false;
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// 简单字符串数学表达式求值
        /// </summary>
        /// <param name="calcFormula">字符串数学表达式</param>
        /// <returns>计算值，若表达式格式有误则返回0</returns>
        public static double CalcSimpleStrValue1(this string calcFormula)
        {
            // Null, empty and numbers like ".5" return 0 before Compute runs. An exception from
            // Compute or from the conversion also gives 0, so a 0 result cannot tell an error from
            // a true zero.
            if (string.IsNullOrEmpty(calcFormula) || ExistErrorNumric(calcFormula))
                return 0;

            try
            {
                // DataTable.Compute parses the text as a DataColumn expression with an empty
                // filter. The one static DataTable is shared by every caller.
                return Convert.ToDouble(calcDt.Compute(calcFormula, ""));
            }
            catch (Exception)
            {
                return 0;
            }
        }
        /// <summary>
        /// 简单字符串数学表达式求值
        /// </summary>
        /// <param name="calcFormula">字符串数学表达式</param>
        /// <param name="calcValue">计算值，若表达式格式有误则返回0</param>
        /// <returns>计算是否成功</returns>
        public static bool CalcSimpleStrValue1(this string calcFormula, ref double calcValue)
        {
            // Unlike the single-argument overload, null or empty input is not screened first.
            // calcValue is written only on success and is left unchanged on every false return.
            if (ExistErrorNumric(calcFormula))
                return false;

            try
            {
                calcValue = Convert.ToDouble(calcDt.Compute(calcFormula, ""));
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// 简单字符串数学表达式求值，排除公式中的绘图标记
        /// </summary>
        /// <param name="calcFormula">字符串数学表达式</param>
        /// <returns>计算值，若表达式格式有误则返回0</returns>
        public static double CalcSimpleStrValue3(this string calcFormula)
        {
            // Marks are removed first, so "2*3【x】" is evaluated as "2*3" and yields 6.
            return CalcSimpleStrValue1(Regex.Replace(calcFormula, @"【[^【】]*】", ""));
        }
        /// <summary>
        /// 简单字符串数学表达式求值，排除公式中的绘图标记
        /// </summary>
        /// <param name="calcFormula">字符串数学表达式</param>
        /// <param name="calcValue">计算值，若表达式格式有误则返回0</param>
        /// <returns>计算是否成功</returns>
        public static bool CalcSimpleStrValue3(this string calcFormula, ref double calcValue)
        {
            // The number check runs before marks are removed, so a ".5" inside a mark also fails.
            // Text that becomes empty after removal yields 0 and counts as success.
            if (ExistErrorNumric(calcFormula))
                return false;

            try
            {
                calcFormula = Regex.Replace(calcFormula, @"【[^【】]*】", "");
                if (calcFormula.Length == 0)
                    calcValue = 0;
                else
                    calcValue = Convert.ToDouble(calcDt.Compute(calcFormula, ""));
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// 简单字符串数学表达式求值，排除公式中的绘图标记
        /// </summary>
        /// <param name="calcFormula">字符串数学表达式</param>
        /// <param name="calcValue">计算值，若表达式格式有误则返回0</param>
        /// <param name="dicCalcParams">计算参数</param>
        /// <returns>计算是否成功</returns>
        public static bool CalcSimpleStrValue4(
            string calcFormula,
            ref double calcValue,
            Dictionary<string, string> dicCalcParams = null
            )
        {
            // The steps run in order: brackets are normalised, marks removed, parameter names
            // substituted, then numbers checked. Because the check comes after substitution,
            // parameter values are screened too.
            FormatBracket(ref calcFormula);

            calcFormula = Regex.Replace(calcFormula, @"【[^【】]*】", "");
            try
            {
                if (dicCalcParams != null)
                {
                    foreach (var item in dicCalcParams)
                    {
                        // This is plain text replacement in dictionary enumeration order, with no
                        // word boundaries. A key that occurs inside a longer name is replaced
                        // there as well, so the order of entries can change the result.
                        calcFormula = calcFormula.Replace(item.Key, item.Value);
                    }
                }

                if (ExistErrorNumric(calcFormula))
                {
                    return false;
                }
                else
                {
                    calcValue = Convert.ToDouble(calcDt.Compute(calcFormula, ""));
                    // An infinite result is reported as failure, with calcValue reset to 0.
                    if (double.IsInfinity(calcValue))
                    {
                        calcValue = 0;
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }
            }
            catch
            {
                // An exception sets calcValue to 0. The ExistErrorNumric rejection above leaves
                // calcValue unchanged.
                calcValue = 0;
                return false;
            }
        }
        /// <summary>
        /// 简单字符串数学表达式求值，排除公式中的绘图标记，将[]{}符号转换为()
        /// </summary>
        /// <param name="calcFormula">字符串数学表达式</param>
        /// <returns>计算值，若表达式格式有误则返回0</returns>
        public static double CalcSimpleStrValue5(string calcFormula)
        {
            // Marks are removed before brackets are mapped here, the reverse of
            // CalcSimpleStrValue6. Both orders give the same text because the mark pattern and the
            // bracket mapping touch different characters.
            calcFormula = Regex.Replace(calcFormula, @"【[^【】]*】", "");
            FormatBracket(ref calcFormula);
            return CalcSimpleStrValue1(calcFormula);
        }
        /// <summary>
        /// 简单字符串数学表达式求值，将[]{}符号转换为()
        /// </summary>
        /// <param name="calcFormula">字符串数学表达式</param>
        /// <param name="calcValue">计算值，若表达式格式有误则返回0</param>
        /// <returns>计算是否成功</returns>
        public static bool CalcSimpleStrValue5(string calcFormula, ref double calcValue)
        {
            // This overload maps brackets but does not remove 【】 marks before delegating.
            FormatBracket(ref calcFormula);
            return CalcSimpleStrValue1(calcFormula, ref calcValue);
        }
        /// <summary>
        /// 简单字符串数学表达式求值，排除公式中的绘图标记，将[]{}符号转换为()
        /// </summary>
        /// <param name="calcFormula">字符串数学表达式</param>
        /// <returns>计算值，若表达式格式有误则返回0</returns>
        public static double CalcSimpleStrValue6(string calcFormula)
        {
            FormatBracket(ref calcFormula);
            calcFormula = Regex.Replace(calcFormula, @"【[^【】]*】", "");
            return CalcSimpleStrValue1(calcFormula);
        }
        /// <summary>
        /// 简单字符串数学表达式求值，排除公式中的绘图标记
        /// </summary>
        /// <param name="calcFormula">字符串数学表达式</param>
        /// <param name="calcValue">计算值</param>
        /// <param name="errMsg">错误信息</param>
        /// <returns>计算是否成功</returns>
        public static bool CalcSimpleStrValue7(string calcFormula, ref double calcValue,ref string errMsg)
        {
            // Marks are removed and outer whitespace trimmed, then evaluation goes to the shared
            // FormalCount's CountStr. calcValue and errMsg are passed by reference, and CountStr's
            // result is returned as is.
            calcFormula = Regex.Replace(calcFormula, @"【[^【】]*】", "").Trim();
            if (calcCount.CountStr(calcFormula, ref calcValue, ref errMsg))
                return true;
            else
                return false;
        }
        /// <summary>
        /// 简单字符串数学表达式求值，排除【】中的公式计算
        /// </summary>
        /// <param name="calcFormula">字符串数学表达式</param>
        /// <param name="calcValue">计算值</param>
        /// <param name="errMsg">错误信息</param>
        /// <returns>计算是否成功</returns>
        public static bool CalcSimpleStrValueX(string calcFormula, ref double calcValue, ref string errMsg)
        {
            // Compares GetStr's results for "[" and "]". When they differ, errMsg is set and false
            // is returned without evaluating.
            if (calcCount.GetStr(calcFormula, "[") != calcCount.GetStr(calcFormula, "]"))
            {
                errMsg = "括号不匹配";
                return false;
            }
            else
            {
                // Scans the untouched copy and deletes each outermost 【...】 span, nested ones
                // included, from the working copy. startIndex holds how many characters have been
                // deleted so far, so subtracting it maps positions onto the shrinking text. For
                // example, in "2【a】*3【b】" the span at 1..3 is removed, leaving "2*3【b】" with
                // startIndex 3. The second span, at original positions 6..8, then maps to 3..5 and
                // is removed, giving "2*3".
                int leftBracketCount = 0;//左表达符号数量
                int startIndex = 0;
                int leftIndex=-1;
                int rightIndex=0;
                string sourceFormula = calcFormula;
                for (int i = 0; i <= sourceFormula.Length - 1; i++)
                {
                    if (sourceFormula.Substring(i, 1).Equals("【"))
                    {
                        leftBracketCount++;
                        if (leftBracketCount == 1)
                            leftIndex = i - startIndex;
                    }
                    if (sourceFormula.Substring(i, 1).Equals("】"))
                    {
                        leftBracketCount--;
                        rightIndex = i - startIndex;
                        // Only when the outermost mark closes is the whole span deleted. Inner 】
                        // characters just move rightIndex forward.
                        if (leftBracketCount == 0)
                        {
                            calcFormula = calcFormula.Remove(leftIndex, rightIndex - leftIndex+1);
                            startIndex += rightIndex - leftIndex+1;
                        }
                        
                    }

                }
                if (calcCount.CountStr(calcFormula, ref calcValue, ref errMsg))
                    return true;
                else
                    return false;
            }
        }
        /// <summary>
        /// 简单字符串数学表达式求值
        /// </summary>
        /// <param name="calcFormula">字符串数学表达式</param>
        /// <param name="calcValue">计算值</param>
        /// <returns>计算是否成功</returns>
        public static bool CalcSimpleStrValue7(string calcFormula, ref double calcValue)
        {
            // The error message from the three-argument overload is discarded.
            string errMsg = "";
            return CalcSimpleStrValue7(calcFormula, ref calcValue,ref errMsg);
        }
        /// <summary>
        /// 组合计算公式
        /// </summary>
        /// <param name="baseFormula">基础公式</param>
        /// <param name="times">叠料数</param>
        /// <param name="multiple">板套</param>
        /// <returns></returns>
        public static string CombineFormula(string baseFormula, int times, int multiple = 1)
        {
            // With one layer and one set, the base formula comes back unchanged and without
            // brackets.
            if (times == 1 && multiple == 1)
                return baseFormula;

            // Unlike the other mark patterns, this one needs at least one character between the
            // marks, so an empty 【】 stays in the test text.
            string removeMarkFormula = Regex.Replace(baseFormula, @"【([^【】])+】", "");
            string newformula;
            // A pure number–operator chain such as "2+3*4" is wrapped in ( ); the character class
            // also admits "|". Otherwise, a base formula (marks included) that holds ( is wrapped
            // in [ ]. Anything else, including a single number like "5", is left bare.
            if (Regex.IsMatch(removeMarkFormula, @"^\d+(\.\d+)?([\+|\-|\*|/]\d+(\.\d+)?)+$"))
            {
                newformula = "(" + baseFormula + ")";
            }
            else if (baseFormula.Contains("("))
            {
                newformula = "[" + baseFormula + "]";
            }
            else
            {
                newformula = baseFormula;
            }
            
            // The set factor comes first, followed by a fixed 【】 mark, then the layer factor. For
            // example, ("2+3", 2, 4) gives "(2+3)*4" plus the mark, then "*2". A count of 1 or
            // less adds no factor, but brackets may still have been added.
            if (multiple > 1)
                newformula += "*" + multiple.ToString() + "【套数】"; 
            if (times > 1)
                newformula += "*" + times.ToString();


            return newformula;
        }

        /// <summary>
        /// 逐字符比较
        /// </summary>
        /// <param name="thisString">目标字符串</param>
        /// <param name="otherString">参照字符串</param>
        /// <param name="keyword">关键词</param>
        /// <param name="numOnRight">数字是否在关键词右侧</param>
        /// <returns>-1→小于，0→等于，1→大于</returns>
        public static int CompareByCodePattern(string thisString, string otherString, string keyword, bool numOnRight)
        {
            // The keyword is regex-escaped, then a named digit group A is appended after it or
            // placed before it. The first match in each string is compared numerically. A missing
            // match counts as double.MinValue, so such strings sort below any matched one and
            // equal to each other. For example, keyword "L" with numOnRight: "L12" against "L9"
            // compares 12 with 9 and gives 1.
            string codePattern = TransferRegex(keyword);
            if (numOnRight)
                codePattern += @"(?<A>\d+)";
            else
                codePattern = @"(?<A>\d+)" + codePattern;

            double thisNum, otherNum;
            Match thisMatch = Regex.Match(thisString, codePattern);
            Match otherMatch = Regex.Match(otherString, codePattern);
            if (!thisMatch.Success || !double.TryParse(thisMatch.Groups["A"].Value, out thisNum))
                thisNum = double.MinValue;

            if (!otherMatch.Success || !double.TryParse(otherMatch.Groups["A"].Value, out otherNum))
                otherNum = double.MinValue;

            return thisNum.CompareTo(otherNum);
        }
        /// <summary>
        /// 将字符串转换为Rtf(支持中文)
        /// </summary>
        /// <param name="textString">源字符串</param>
        /// <returns>转换后的Rtf字符串</returns>
        public static string ConvertTextToRtf(string textString)
        {
            // Produces RTF-escaped text, not a full RTF document. Characters up to code 126 pass
            // through unchanged. Others are encoded with the GB2312 code page, and bytes are
            // written as \'hh in lower-case hex.
            if (string.IsNullOrEmpty(textString))
                return "";

            string rtfstring;
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            System.Text.Encoding objencGB2312 = System.Text.Encoding.GetEncoding("gb2312");

            rtfstring = "";
            foreach (char chr in textString)
            {
                string string_char = chr.ToString();
                int int_char = chr;
                if (int_char > 126)
                {
                    // sb is reused per character, so it must be cleared before the bytes of the
                    // next one are appended.
                    sb.Clear();
                    byte[] bytes = objencGB2312.GetBytes(string_char);
                    foreach (byte b in bytes)
                        sb.Append(string.Format("{0:X2}", b));
                    string_char = sb.ToString().ToLower();
                    // Each byte gives two hex digits. A single byte becomes one escape. Longer
                    // output keeps the first and last two digits, which for a two-byte character
                    // (bytes 0xB0 0xA1, say) gives \'b0\'a1.
                    if (string_char.Length == 1)
                        string_char = @"\'0" + string_char;
                    else if (string_char.Length == 2)
                        string_char = @"\'" + string_char;
                    else
                    {
                        string string1 = string_char.Substring(string_char.Length - 2, 2);
                        string_char = string_char.Substring(0, 2);
                        string_char = @"\'" + string_char + @"\'" + string1;
                    }
                }
                rtfstring += string_char;
            }
            return rtfstring;
        }
        /// <summary>
        /// Rtf转成文本
        /// </summary>
        /// <param name="rtfString">Rtf字符串</param>
        /// <returns>文本字符串</returns>
        public static string ConvertRtfToText(string rtfString)
        {
            // One static RichTextBox is shared by every call. Setting Rtf parses the markup and
            // Text returns the plain content; an invalid RTF string makes the setter throw, and
            // that is not caught here.
            rtfControl.Rtf = rtfString;
            return rtfControl.Text;
        }
        /// <summary>
        /// 是否包含某一Token
        /// </summary>
        /// <param name="input">输入的字符串</param>
        /// <param name="target">用于比较的字符串</param>
        /// <param name="caseSensitive">是否区分大小写</param>
        /// <returns></returns>
        public static bool Contais(string input, string target, bool caseSensitive)
        {
            // Case-insensitive mode upper-cases both strings with the current culture, then runs
            // the ordinal Contains.
            if (caseSensitive)
                return input.Contains(target);
            else
                return input.ToUpper().Contains(target.ToUpper());
        }


        /// <summary>
        /// Multiplies by 131 and adds each UTF-8 byte. For "AB": 0*131+65 = 65, then 65*131+66 =
        /// 8581. In an unchecked context, longer strings wrap around int and may turn negative.
        /// </summary>
        public static int GetBKDRHash(string sourceString)
        {
            int hash = 0;
            byte[] utf8 = System.Text.Encoding.UTF8.GetBytes(sourceString);
            foreach (var item in utf8)
            {
                hash = hash * 131 + item;
            }
            return hash;
        }
        /// <summary>
        /// 计算构件属性Hash
        /// </summary>
        /// <param name="dicProperty">构件属性</param>
        /// <returns>Hash值</returns>
        public static int GetComponentPropertyHash(Dictionary<string, string> dicProperty)
        {
            string plainTextString = "";
            foreach (var item in dicProperty)
            {
                // The result depends on the dictionary's enumeration order. An empty dictionary
                // leaves the string empty.
                plainTextString += (";" + item.Key + "=" + item.Value);
            }
            // The concatenated text, for example ";A=1;B=2" for two entries, is hashed with
            // GetBKDRHash.
            return GetBKDRHash(plainTextString);
        }
        /// <summary>
        /// 获取不含扩展名的文件路径
        /// </summary>
        /// <param name="fileName">完整文件路径</param>
        /// <returns>不含扩展名的文件路径</returns>
        public static string GetFilePathWithoutExtension(string fileName)
        {
            if (string.IsNullOrWhiteSpace(fileName))
                return "";

            // The directory is joined with a backslash, so "C:\a\b.txt" gives "C:\a\b". A bare
            // "b.txt" has an empty directory and gives "\b".
            return System.IO.Path.GetDirectoryName(fileName) + "\\" + System.IO.Path.GetFileNameWithoutExtension(fileName);
        }
        /// <summary>
        /// 统计字符串中字符个数
        /// </summary>
        /// <param name="sourceString">源字符串</param>
        /// <param name="targetChar">目标字符</param>
        /// <returns>匹配数</returns>
        public static int GetMatchCount(string sourceString, char targetChar)
        {
            int count = 0;
            foreach (var item in sourceString)
            {
                if (item == targetChar)
                    count++;
            }
            return count;
        }
        /// <summary>
        /// 比较两个字符串的相似度
        /// </summary>
        /// <param name="stringSorce">字符串源</param>
        /// <param name="stringTarget">字符串目标</param>
        /// <param name="isCaseSensitive">区分大小写</param>
        /// <returns>相似度</returns>
        public static double GetSimilarityValue(string stringSorce, string stringTarget, bool isCaseSensitive = true)
        {
            // The empty cases return a length, not a ratio. One empty side gives the other's
            // length, so ("", "abc") returns 3, while two empty strings give 0.
            if (string.IsNullOrEmpty(stringSorce))
            {
                if (string.IsNullOrEmpty(stringTarget))
                    return 0;
                else
                    return stringTarget.Length;
            }

            if (string.IsNullOrEmpty(stringTarget))
            {
                return stringSorce.Length;
            }


            if (!isCaseSensitive)
            {
                stringSorce = stringSorce.ToLower();
                stringTarget = stringTarget.ToLower();
            }

            // c[i,j] is the edit distance between the first i source characters and the first j
            // target characters. Row 0 and column 0 hold the pure insertion and deletion costs.
            int lenSource = stringSorce.Length;
            int lenTarget = stringTarget.Length;
            int[,] c = new int[lenSource + 1, lenTarget + 1];
            char chr;

            for (int i = 0; i <= lenSource; i++)
                c[i, 0] = i;

            for (int j = 0; j <= lenTarget; j++)
                c[0, j] = j;

            for (int i = 1; i <= lenSource; i++)
            {
                chr = stringSorce[i - 1];

                for (int j = 1; j <= lenTarget; j++)
                {
                    // Equal characters cost nothing. Otherwise one substitution, deletion or
                    // insertion is added to the cheapest neighbouring cell.
                    if (chr == stringTarget[j - 1])
                        c[i, j] = c[i - 1, j - 1];
                    else
                        c[i, j] = Math.Min(c[i - 1, j - 1], Math.Min(c[i - 1, j], c[i, j - 1])) + 1;
                }
            }

            // Similarity is (longer length − distance) / longer length, which falls in 0..1. For
            // "kitten" against "sitting", the distance is 3 and the longer length is 7, so the
            // result is 4/7 ≈ 0.571.
            if (lenSource > lenTarget)
                return (double)(lenSource - c[lenSource, lenTarget]) / lenSource;
            else
                return (double)(lenTarget - c[lenSource, lenTarget]) / lenTarget;
        }
        /// <summary>
        /// 生成叠数标注字符串
        /// </summary>
        /// <param name="wiringModel1">第一层线材牌号</param>
        /// <param name="wiringModel2">第二层线材牌号</param>
        /// <param name="wiringCount1">第一层线材根数</param>
        /// <param name="wiringCount2">第二层线材根数</param>
        /// <returns>叠数标注字符串</returns>
        public static string GetWiringMarkText(string wiringModel1, string wiringModel2, int wiringCount1, int wiringCount2)
        {
            // Each layer is formatted on its own and the two are joined with +. A model ending in
            // "-number" is split at its last hyphen and the count inserted, so ("AB-2.5", 3) gives
            // "AB-3*2.5". Otherwise a count of 1 keeps the model as is and larger counts prefix
            // "count*". A layer with a count of 0 or less, or an empty model, contributes nothing.
            string strWiringMark = "";
            string strWiringMark0 = "";
            Match m = null;

            if (wiringCount1 > 0 && !string.IsNullOrEmpty(wiringModel1))
            {
                m = Regex.Match(wiringModel1, @"(?<A>\S+)-(?<B>\d+(\.\d+)?)$");
                if (m.Success)
                {
                    strWiringMark = m.Groups["A"].Value + "-" + wiringCount1.ToString() + "*" + m.Groups["B"].Value;
                }
                else if (wiringCount1 == 1)
                {
                    strWiringMark = wiringModel1;
                }
                else
                {
                    strWiringMark = wiringCount1.ToString() + "*" + wiringModel1;
                }

            }
            if (wiringCount2 > 0 && !string.IsNullOrEmpty(wiringModel2))
            {
                m = Regex.Match(wiringModel2, @"(?<A>\S+)-(?<B>\d+(\.\d+)?)$");
                if (m.Success)
                {
                    strWiringMark0 = m.Groups["A"].Value + "-" + wiringCount2.ToString() + "*" + m.Groups["B"].Value;
                }
                else if (wiringCount2 == 1)
                {
                    strWiringMark0 = wiringModel2;
                }
                else
                {
                    strWiringMark0 = wiringCount2.ToString() + "*" + wiringModel2;
                }
            }

            // For example, layers "AB-3*2.5" and "2*CD" give "AB-3*2.5+2*CD". When both are empty
            // the result is "".
            if (!string.IsNullOrEmpty(strWiringMark) && !string.IsNullOrEmpty(strWiringMark0))
            {
                return strWiringMark + "+" + strWiringMark0;
            }
            else if (!string.IsNullOrEmpty(strWiringMark))
            {
                return strWiringMark;
            }
            else if (!string.IsNullOrEmpty(strWiringMark0))
            {
                return strWiringMark0;
            }
            else
            {
                return "";
            }
        }
        /// <summary>
        /// 是否为数学运算符
        /// </summary>
        /// <param name="sourceString"></param>
        /// <returns></returns>
        public static bool IsMathOperator(string sourceString)
        {
            // Upper-casing lets "max" or "Min" match the MAX and MIN entries. Only single tokens
            // match, so "2+" is false.
            return hashOperator.Contains(sourceString.ToUpper());
        }
        /// <summary>
        /// 非模糊字符串匹配
        /// </summary>
        /// <param name="sourceString">源字符串</param>
        /// <param name="matchString">匹配模式(若匹配多个字符串,各匹配字符串用|进行分隔;若匹配条件中含多个字符,各字符用;进行分隔)</param>
        /// <returns>是否成功存在匹配内容</returns>
        public static bool IsMatch(string sourceString, string matchString)
        {
            // "|" separates alternatives and ";" separates terms that must all occur. The pattern
            // "ab;cd|ef" matches any text holding "ef", or holding both "ab" and "cd". Matching is
            // ordinal and case-sensitive. An empty term, such as one left by a trailing ";", makes
            // its alternative fail.
            if (string.IsNullOrEmpty(matchString))
            {
                return false;
            }
            else
            {
                string[] likeString = matchString.Split(new char[] { '|' });
                foreach (var item in likeString)
                {
                    bool r = true;
                    string[] matchStrings = item.Split(new char[] { ';' });
                    foreach (var item2 in matchStrings)
                    {
                        if (!sourceString.Contains(item2) || string.IsNullOrEmpty(item2))
                        {
                            r = false;
                            break;
                        }
                    }
                    if (r)//所有关键词都包含在原字符串中
                    {
                        return true;
                    }
                }
                return false;
            }
        }
        /// <summary>
        /// 模糊字符串匹配
        /// </summary>
        /// <param name="sourceString">源字符串</param>
        /// <param name="matchString">匹配模式(若匹配多个字符串,各匹配字符串用|进行分隔;若匹配条件中含多个字符,各字符用;进行分隔)</param>
        /// <returns>是否成功存在匹配内容</returns>
        public static bool IsMatch2(string sourceString, string matchString)
        {
            // Uses the same | and ; structure as IsMatch, but each term is a regular expression
            // searched anywhere in the text. Metacharacters are therefore active, an empty term
            // matches anything, and an invalid pattern throws.
            string[] likeString = matchString.Split(new char[] { '|' });
            foreach (var item in likeString)
            {
                bool r = true;
                string[] matchStrings = item.Split(new char[] { ';' });
                foreach (var item2 in matchStrings)
                {
                    if (!Regex.IsMatch(sourceString, item2))
                     {
                         r = false;
                         break;
                     }
                }
                if (r)//所有关键词都包含在原字符串中
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// 判定是否为数字
        /// </summary>
        /// <param name="value">源字符串</param>
        /// <returns>数字有效性</returns>
        public static bool IsNumeric(this string value)
        {
            // Accepts an optional leading minus and an optional fraction with at least one digit.
            // "-3.5" passes, while "3.", ".5" and "+3" do not.
            return Regex.IsMatch(value, @"^-?\d+(\.\d+)?$");
        }
        /// <summary>
        /// 判断字符串是否可作为合法的文件名
        /// </summary>
        /// <param name="fileName">字符串源</param>
        /// <returns>是否可作为合法的文件名</returns>
        public static bool IsValidFileName(string fileName)
        {
            // Only the nine characters in invalidFileNameChars are rejected. Anything else,
            // including an empty string, passes.
            foreach (char item in invalidFileNameChars)
            {
                if (fileName.Contains(item.ToString()))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// 替换字符串中第一个匹配项
        /// </summary>
        /// <param name="sourceString">源字符串</param>
        /// <param name="oldString">原字符</param>
        /// <param name="newString">替换字符</param>
        /// <returns></returns>
        public static string ReplaceFirstMatch(this string sourceString, string oldString, string newString)
        {
            // An empty oldString returns the source unchanged. IndexOf(string) compares using the
            // current culture, not ordinally.
            if (string.IsNullOrEmpty(oldString))
            {
                return sourceString;
            }
            int indx = sourceString.IndexOf(oldString);
            if (indx < 0)
            {
                return sourceString;
            }
            else if (indx == 0)
            {
                return newString + sourceString.Substring(indx + oldString.Length);
            }
            else
            {
                return sourceString.Substring(0, indx) + newString + sourceString.Substring(indx + oldString.Length);
            }
        }

        /// <summary>
        /// 针对一个字母对应数字的字符串进行拆分
        /// </summary>
        /// <param name="strSource">带拆分的字符串</param>
        /// <returns>拆分数据(Key字母,Value对应数字)</returns>
        public static KeyValuePair<string, int> SplitLetterNum(string strSource)
        {
            // Accepts letters then digits, or digits then letters, with at most one separator that
            // is neither a letter nor a digit. "A-12" and "12A" both give ("A", 12). Any other
            // shape returns the default pair, with a null key and 0. Digits beyond the int range
            // make Convert.ToInt32 throw.
            strSource = strSource.Trim();
            if (Regex.IsMatch(strSource, @"^[A-Za-z]+[^A-Za-z\d]{0,1}\d+$"))//字母在前,数字在后
            {
                Match m = Regex.Match(strSource, @"^(?<A>[A-Za-z]+)[^A-Za-z\d]{0,1}(?<B>\d+)$");
                return new KeyValuePair<string, int>(m.Groups["A"].Value, Convert.ToInt32(m.Groups["B"].Value));
            }
            else if (Regex.IsMatch(strSource, @"^\d+[^A-Za-z\d]{0,1}[A-Za-z]+$"))//数字在前,字母在后
            {
                Match m = Regex.Match(strSource, @"^(?<A>\d+)[^A-Za-z\d]{0,1}(?<B>[A-Za-z]+)$");
                return new KeyValuePair<string, int>(m.Groups["B"].Value, Convert.ToInt32(m.Groups["A"].Value));
            }
            else
            {
                return new KeyValuePair<string, int>();
            }
        }
        /// <summary>
        /// 特殊字符转义为正则表达式
        /// </summary>
        /// <param name="sourceString">原字符串</param>
        /// <returns>转义字符串</returns>
        public static string TransferRegex(string sourceString)
        {
            // Only characters in hashRgxChar get a backslash; all others pass through unchanged.
            // Empty input returns null because newString starts as null and the loop never runs.
            string newString = null;
            char[] chrs = sourceString.ToCharArray();
            foreach (char item in chrs)
            {
                if (hashRgxChar.Contains(item))
                {
                    newString += @"\" + item.ToString();
                }
                else
                {
                    newString += item.ToString();
                }
            }
            return newString;
        }
        #region========================================私有辅助方法======================================

        /// <summary>
        /// 逻辑表达式求解
        /// </summary>
        /// <param name="expression">逻辑表达式</param>
        /// <returns>表达式计算结果</returns>
        private static bool CalcLogicalExpression(string expression)
        {
            // The whole expression is upper-cased, including any quoted text in it. Text
            // containing MAX or MIN goes to the shared CalcEngine, and everything else to
            // DataTable.Compute. Convert.ToBoolean then turns a numeric result into true when it
            // is non-zero, and throws for values it cannot convert.
            expression = expression.ToUpper();
            if (expression.Contains("MAX") || expression.Contains("MIN"))
                return Convert.ToBoolean(calcEngine.Evaluate(expression));
            else
                return Convert.ToBoolean(calcDt.Compute(expression, ""));
        }
        /// <summary>
        /// 格式化括号表达式
        /// </summary>
        /// <param name="calcFormula">原表达式</param>
        private static void FormatBracket(ref string calcFormula)
        {
            // For example, "{[1+2]*3}" becomes "((1+2)*3)".
            calcFormula = Regex.Replace(calcFormula, @"[\[\{]", "(");
            calcFormula = Regex.Replace(calcFormula, @"[\]\}]", ")");
        }
        /// <summary>
        /// 是否包含错误数字
        /// </summary>
        /// <param name="calcFormula"></param>
        /// <returns></returns>
        private static bool ExistErrorNumric(string calcFormula)
        {
            // Rejects a decimal point preceded by a non-digit, as in "2*.5" or "(.5)". The second
            // test covers a leading ".5", which the first misses because no character comes before
            // it.
            if (Regex.IsMatch(calcFormula, @"\D\.\d+"))//.32*5
                return true;

            if (Regex.IsMatch(calcFormula, @"^\.\d+"))//.44
                return true;

            return false;
        }
        #endregion
        /// <summary>
        /// This DataTable is used only as an expression evaluator for Compute; no columns or rows
        /// are added to it.
        /// </summary>
        private static readonly DataTable calcDt = new DataTable();
        private static readonly FormalCount calcCount = new FormalCount();
        private static readonly CalcEngine.CalcEngine calcEngine = new CalcEngine.CalcEngine();
        /// <summary>
        /// Never shown on screen. It exists only to convert RTF into plain text in
        /// ConvertRtfToText.
        /// </summary>
        private static readonly RichTextBox rtfControl = new RichTextBox();
        private static readonly char[] invalidFileNameChars = new char[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|' };
        private static readonly HashSet<char> hashRgxChar = new HashSet<char>() { '*', '\\', '[', ']', '(', ')', '^', '$', '+', '?', '.', '|' };
        /// <summary>
        /// Entries are upper-case because IsMathOperator upper-cases its input before the lookup.
        /// </summary>
        private static readonly HashSet<string> hashOperator = new HashSet<string>() { "+", "-", "*", "/", "^", "(", ")", "MAX", "MIN" };
    }
}
