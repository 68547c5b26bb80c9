/*
 * Represents one condition of the form left operator right, such as "x > 5", and evaluates,
 * compares, combines and renders it. Each property set runs the instance's validator on the
 * proposed combination before storing it. The first constructor checks its arguments with
 * DefaultValidate and keeps it; the second takes a caller's validator. CalculateValue may first
 * evaluate the left operand as a formula, through a shared DataTable or the MAX/MIN helper, and
 * then applies the operator. Contains and IsConflict reason about the value ranges that conditions
 * on numeric right operands describe, and GetLogicFormula turns the condition into Where-clause
 * text for a given field name.
 */
using System;
using System.Linq;
using System.Data;

namespace RaldaZa.NetExtension.DataEx
{
    /// <summary>
    /// 逻辑判断结构数据
    /// </summary>
    public class LogicExpression : IComparable<LogicExpression>, IEquatable<LogicExpression>, IDeepClone<LogicExpression>
    {
        /// <summary>
        /// 验证逻辑表达式的操作数和运算符的合法性
        /// </summary>
        /// <param name="caller">验证逻辑参数的调用者，如：传入的其他类型的实例对象</param>
        /// <param name="leftOperand">左操作数</param>
        /// <param name="operatorType">运算符</param>
        /// <param name="rightOperand">右操作数</param>
        /// <param name="errMsg">验证失败时返回错误信息</param>
        /// <returns>验证结果</returns>
        public delegate bool Validate(object caller, string leftOperand, LogicOperatorType operatorType, string rightOperand, out string errMsg);

        /// <summary>
        /// Called with this instance as caller by all three property setters; set once in a
        /// constructor.
        /// </summary>
        readonly Validate validator;

        string _leftOperand = "";
        string _rightOperand = "";
        LogicOperatorType _operatorType = LogicOperatorType.None;
        /// <summary>
        /// 左操作数
        /// </summary>
        public string LeftOperand
        {
            get { return _leftOperand; }
            set
            {
                string errMsg;
                // The value is validated as given and stored trimmed; a null value throws from
                // Trim.
                if (!validator(this, value, _operatorType, _rightOperand, out errMsg))
                    throw new Exception(errMsg);

                _leftOperand = value.Trim();
            }
        }
        /// <summary>
        /// 运算符（逻辑运算符的枚举）
        /// </summary>
        public LogicOperatorType OperatorType
        {
            get { return _operatorType; }
            set
            {
                string errMsg;
                // The new operator is checked together with the current operands, so changing only
                // the operator can fail, for example to Greater while the right operand is not
                // numeric under DefaultValidate.
                if (validator(this, _leftOperand, value, _rightOperand, out errMsg))
                    _operatorType = value;
                else
                    throw new Exception(errMsg);
            }
        }
        /// <summary>
        /// 右操作数
        /// </summary>
        public string RightOperand
        {
            get { return _rightOperand; }
            set
            {
                // Trimming comes before validation here, so the validator sees exactly what will
                // be stored.
                value = value.Trim();

                string errMsg;
                if (validator(this, _leftOperand, _operatorType, value, out errMsg))
                    _rightOperand = value;
                else
                    throw new Exception(errMsg);
            }
        }

        #region 构造函数

        /// <summary>
        /// 实例化
        /// </summary>
        /// <param name="leftOperand">左操作数</param>
        /// <param name="operateType">运算符</param>
        /// <param name="rightOperand">右操作数</param>
        public LogicExpression(string leftOperand, LogicOperatorType operateType, string rightOperand)
        {
            string errMsg;
            // The arguments are checked before any field is set, so a failed check throws before
            // anything is stored.
            if (!DefaultValidate(this, leftOperand, operateType, rightOperand, out errMsg))
                throw new Exception(errMsg);

            _leftOperand = leftOperand.Trim();
            _operatorType = operateType;
            _rightOperand = rightOperand.Trim();

            // DefaultValidate is kept so that later property sets use the same rules.
            validator = DefaultValidate;
        }
        /// <summary>
        /// 实例化
        /// </summary>
        /// <param name="leftOperand">左操作数</param>
        /// <param name="operateType">运算符</param>
        /// <param name="rightOperand">右操作数</param>
        /// <param name="validator">验证器</param>
        public LogicExpression(string leftOperand, LogicOperatorType operateType, string rightOperand, Validate validator)
        {
            // The given validator is not run on these initial operands; it only guards later
            // property sets.
            if (validator == null) throw new Exception("构造函数参数“validator”不能为null！");

            _leftOperand = leftOperand.Trim();
            _operatorType = operateType;
            _rightOperand = rightOperand.Trim();

            this.validator = validator;
        }

        #endregion 构造函数

        /// <summary>
        /// One DataTable shared by all instances, used only for its Compute expression evaluator.
        /// </summary>
        static readonly DataTable calcDt = new DataTable();
        /// <summary>
        /// 计算当前逻辑表达式的值
        /// </summary>
        public bool CalculateValue()
        {
            // Uses the stored operands; the overload below swaps in another left operand, such as
            // a measured value.
            return CalculateValue(_leftOperand, _operatorType, _rightOperand);
        }
        /// <summary>
        /// 用指定左操作数替换表达式中的左操作数并计算表达式的值
        /// </summary>
        /// <param name="leftOperand">用于替换当前表达式中的左操作数的值</param>
        public bool CalculateValue(string leftOperand)
        {
            return CalculateValue(leftOperand, _operatorType, _rightOperand);
        }
        /// <summary>
        /// 比较当前表达式与指定表达式的大小
        /// </summary>
        public int CompareTo(LogicExpression other)
        {
            // Ordering: left operand as text first, then right operand, then operator.
            int r = _leftOperand.CompareTo(other._leftOperand);
            if (r == 0)
            {
                double leftValue, rightValue;
                // Right operands compare as numbers when both parse, so "x < 9" sorts before "x <
                // 10", where text order would put "10" first.
                if (double.TryParse(_rightOperand, out leftValue) && double.TryParse(other._rightOperand, out rightValue))
                    r = leftValue.CompareTo(rightValue);
                else
                    r = _rightOperand.CompareTo(other._rightOperand);

                // Operator order follows the enum's underlying values.
                if (r == 0)
                    r = _operatorType.CompareTo(other._operatorType);
            }

            return r;
        }
        /// <summary>
        /// 判断当前表达式是否包含指定表达式定义的结果集
        /// </summary>
        public bool Contains(LogicExpression other)
        {
            // LogicExpression does not redefine ==, so this is an identity check.
            if (this == other)
            {
                return true;
            }
            else if (_leftOperand != other._leftOperand)
            {
                // Conditions on different left operands never contain each other.
                return false;
            }
            else if (_operatorType == other._operatorType && _rightOperand == other._rightOperand)
            {
                return true;
            }
            else
            {
                // The right operands are parsed as doubles; a non-numeric value gives false.
                // Example: "x < 10" contains "x < 5" because 5 < 10.
                int c;
                switch (_operatorType)
                {
                    // c is the other right operand compared with this one; "x < 10" contains "x =
                    // 9.5" (c < 0) but not "x <= 10" (c = 0).
                    case LogicOperatorType.Less:
                        return (other._operatorType == LogicOperatorType.Less || other._operatorType == LogicOperatorType.LessOrEqual || other._operatorType == LogicOperatorType.Equal)
                            && TryCompareNumbers(other._rightOperand, _rightOperand, out c) && c < 0;
                    // For "x <= 5", both "x = 5" and "x < 5" are contained, since c is 0 there.
                    case LogicOperatorType.LessOrEqual:
                        return (other._operatorType == LogicOperatorType.Less || other._operatorType == LogicOperatorType.LessOrEqual || other._operatorType == LogicOperatorType.Equal)
                            && TryCompareNumbers(other._rightOperand, _rightOperand, out c) && c <= 0;
                    // "x > 3" contains "x >= 4" because 4 compares greater than 3.
                    case LogicOperatorType.Greater:
                        return (other._operatorType == LogicOperatorType.Greater || other._operatorType == LogicOperatorType.GreaterOrEqual || other._operatorType == LogicOperatorType.Equal)
                            && TryCompareNumbers(other._rightOperand, _rightOperand, out c) && c > 0;
                    case LogicOperatorType.GreaterOrEqual:
                        return (other._operatorType == LogicOperatorType.Greater || other._operatorType == LogicOperatorType.GreaterOrEqual || other._operatorType == LogicOperatorType.Equal)
                            && TryCompareNumbers(other._rightOperand, _rightOperand, out c) && c >= 0;
                    case LogicOperatorType.Contain:
                        // For Contain, a longer required substring narrows the set: "x contains
                        // ab" includes "x contains abc" because "ab" is in "abc", so this
                        // checks the other operand contains this one.
                        return (other._operatorType == LogicOperatorType.Contain || other._operatorType == LogicOperatorType.Equal)
                            && other._rightOperand.Contains(_rightOperand);
                    // "x != 3" contains "x = 4"; an Equal on the same value, or any other
                    // operator, is not contained.
                    case LogicOperatorType.NoEqual:
                        return other._operatorType == LogicOperatorType.Equal ? _rightOperand != other._rightOperand : false;
                    // Equal, NoContain and other operators on this side give false here; they
                    // contain only an identical condition, caught above.
                    default:
                        return false;
                }
            }
        }
        /// <summary>
        /// 获取当前实例的深拷贝副本
        /// </summary>
        public LogicExpression DeepClone()
        {
            // Goes through the four-argument constructor, so the clone shares the same validator
            // delegate and skips initial validation.
            return new LogicExpression(_leftOperand, _operatorType, _rightOperand, validator);
        }
        /// <summary>
        /// 将在内存中的用于逻辑筛选数据的逻辑表达式转换为数据库中用于筛选数据的的“Where表达式”
        /// </summary>
        /// <param name="leftOperandWithoutSymbol">数据库中某张表中的字段名（不带任何修饰符号）</param>
        public string GetLogicFormula(string leftOperandWithoutSymbol)
        {
            // An empty field name or an empty right operand gives an empty string, meaning no
            // filter.
            if (string.IsNullOrEmpty(leftOperandWithoutSymbol) || string.IsNullOrEmpty(_rightOperand))
                return "";

            // Example with field "Age": Greater and "18" give "Age>18"; Contain and "ab" give
            // "'Age' Like '%ab%'".
            switch (OperatorType)
            {
                case LogicOperatorType.Greater:
                    return leftOperandWithoutSymbol + ">" + _rightOperand;
                case LogicOperatorType.GreaterOrEqual:
                    return leftOperandWithoutSymbol + ">=" + _rightOperand;
                case LogicOperatorType.Equal:
                    // Numeric right operands are written bare; text ones are quoted with each '
                    // doubled, so O'Neil is written as 'O''Neil'.
                    if (StringOperate.IsNumeric(_rightOperand))
                    {//数值
                        return leftOperandWithoutSymbol + "=" + _rightOperand;
                    }
                    else
                    {//字符串
                        return "'" + leftOperandWithoutSymbol + "'='" + _rightOperand.Replace("'", "''") + "'";
                    }
                case LogicOperatorType.NoEqual:
                    return StringOperate.IsNumeric(_rightOperand) ? leftOperandWithoutSymbol + "<>" + _rightOperand : "'" + leftOperandWithoutSymbol + "'<>'" + _rightOperand.Replace("'", "''") + "'";
                case LogicOperatorType.Less:
                    return leftOperandWithoutSymbol + "<" + _rightOperand;
                case LogicOperatorType.LessOrEqual:
                    return leftOperandWithoutSymbol + "<=" + _rightOperand;
                case LogicOperatorType.Contain:
                    return "'" + leftOperandWithoutSymbol + "' Like '%" + _rightOperand.Replace("'", "''") + "%'";
                case LogicOperatorType.NoContain:
                    return "'" + leftOperandWithoutSymbol + "' Not Like '%" + _rightOperand.Replace("'", "''") + "%'";
                default:
                    return "";
            }
        }
        /// <summary>
        /// 确定指定的<see cref="Object"/>是否等于当前<see cref="LogicExpression"/>
        /// </summary>
        public override bool Equals(object obj)
        {
            LogicExpression other = obj as LogicExpression;

            // Null and objects that are not a LogicExpression are never equal.
            return other != null && Equals(other);
        }
        /// <summary>
        /// 确定指定的<see cref="LogicExpression"/>是否等于当前<see cref="LogicExpression"/>
        /// </summary>
        public bool Equals(LogicExpression other)
        {
            if (other == null)
            {
                return false;
            }
            else if (base.Equals(other))
            {
                // base.Equals here is object.Equals, so the same instance matches at once without
                // comparing fields.
                return true;
            }

            return Equals(other._leftOperand, other._operatorType, other._rightOperand);
        }
        /// <summary>
        /// 确定指定的左操作数、操作符和右操作数是否等于当前<see cref="LogicExpression"/>
        /// </summary>
        public bool Equals(string leftOperand, LogicOperatorType operatorType, string rightOperand)
        {
            // Exact, case-sensitive comparison against the stored trimmed operands, so untrimmed
            // arguments will not match.
            return _leftOperand == leftOperand && _operatorType == operatorType && _rightOperand == rightOperand;
        }
        /// <summary>
        /// 返回当前<see cref="LogicExpression"/> 的哈希代码
        /// </summary>
        public override int GetHashCode()
        {
            // Hashes the text form; equal fields give equal text, so equal expressions get equal
            // hash codes.
            return StringOperate.GetBKDRHash(this.ToString());
        }
        /// <summary>
        /// 判断指定表达式是否与当前表达式的结果集存在交集
        /// </summary>
        public bool IsConflict(string leftOperand, LogicOperatorType operatorType, string rightOperand, out string errMsg)
        {
            // Rules by this operator: Equal conflicts with any Equal or ordering operator. An
            // upper bound conflicts with Equal or another upper bound, and with a lower bound that
            // leaves no gap; lower bounds mirror this. The passed left operand only appears in the
            // message and is not compared.
            errMsg = "";

            switch (OperatorType)
            {
                case LogicOperatorType.Equal:
                    if (operatorType == LogicOperatorType.Equal
                        || operatorType == LogicOperatorType.Less
                        || operatorType == LogicOperatorType.LessOrEqual
                        || operatorType == LogicOperatorType.Greater
                        || operatorType == LogicOperatorType.GreaterOrEqual
                        )
                    {
                        errMsg = "已存在条件“" + this.ToString() + "”，“＝”运算符不能与“＝”、“＜”、“≤”、“＞”、“≥”运算符共用！";

                        return true;
                    }

                    break;
                case LogicOperatorType.Less:
                    if (operatorType == LogicOperatorType.Equal
                        || operatorType == LogicOperatorType.Less
                        || operatorType == LogicOperatorType.LessOrEqual
                        )
                    {
                        errMsg = "已存在条件“" + this.ToString() + "”，“＜”运算符不能与“＝”、“＜”、“≤”运算符共用！";

                        return true;
                    }
                    else if ((operatorType == LogicOperatorType.Greater || operatorType == LogicOperatorType.GreaterOrEqual)
                        && (Convert.ToDouble(rightOperand) >= Convert.ToDouble(RightOperand))
                        )
                    {
                        errMsg = "已存在条件“" + this.ToString() + "”与条件“" + ToString(leftOperand, operatorType, rightOperand) + "”不存在交集！";

                        return true;
                    }

                    break;
                case LogicOperatorType.LessOrEqual:
                    if (operatorType == LogicOperatorType.Equal
                        || operatorType == LogicOperatorType.Less
                        || operatorType == LogicOperatorType.LessOrEqual
                        )
                    {
                        errMsg = "已存在条件“" + this.ToString() + "”，“≤”运算符不能与“＝”、“＜”、“≤”运算符共用！";

                        return true;
                    }
                    else if ((operatorType == LogicOperatorType.Greater || operatorType == LogicOperatorType.GreaterOrEqual)
                        && (Convert.ToDouble(rightOperand) > Convert.ToDouble(RightOperand) || (operatorType == LogicOperatorType.Greater && Convert.ToDouble(rightOperand) >= Convert.ToDouble(RightOperand)))
                        )
                    {
                        // Example: "x <= 5" with "x >= 5" is allowed since 5 fits both, but "x <=
                        // 5" with "x > 5" conflicts.
                        errMsg = "已存在条件“" + this.ToString() + "”与条件“" + ToString(leftOperand, operatorType, rightOperand) + "”不存在交集！";

                        return true;
                    }

                    break;
                case LogicOperatorType.Greater:
                    if (operatorType == LogicOperatorType.Equal
                        || operatorType == LogicOperatorType.Greater
                        || operatorType == LogicOperatorType.GreaterOrEqual
                        )
                    {
                        errMsg = "已存在条件“" + this.ToString() + "”，“＞”运算符不能与“＝”、“＞”、“≥”运算符共用！";

                        return true;
                    }
                    else if ((operatorType == LogicOperatorType.Less || operatorType == LogicOperatorType.LessOrEqual)
                        && (Convert.ToDouble(rightOperand) <= Convert.ToDouble(RightOperand))
                        )
                    {
                        // Example: "x > 5" conflicts with "x < 5" or "x <= 5"; with "x < 6" it
                        // does not.
                        errMsg = "已存在条件“" + this.ToString() + "”与条件“" + ToString(leftOperand, operatorType, rightOperand) + "”不存在交集！";

                        return true;
                    }

                    break;
                case LogicOperatorType.GreaterOrEqual:
                    if (operatorType == LogicOperatorType.Equal
                        || operatorType == LogicOperatorType.Greater
                        || operatorType == LogicOperatorType.GreaterOrEqual
                        )
                    {
                        errMsg = "已存在条件“" + this.ToString() + "”，“≥”运算符不能与“＝”、“＞”、“≥”运算符共用！";

                        return true;
                    }
                    else if ((operatorType == LogicOperatorType.Less || operatorType == LogicOperatorType.LessOrEqual)
                        && (Convert.ToDouble(rightOperand) < Convert.ToDouble(RightOperand) || (operatorType == LogicOperatorType.Less && Convert.ToDouble(rightOperand) <= Convert.ToDouble(RightOperand)))
                        )
                    {
                        // Example: "x >= 5" with "x <= 5" is allowed, but with "x < 5" it
                        // conflicts.
                        errMsg = "已存在条件“" + this.ToString() + "”与条件“" + ToString(leftOperand, operatorType, rightOperand) + "”不存在交集！";

                        return true;
                    }

                    break;
            }

            // Other operators on this side, such as NoEqual or Contain, reach here and never
            // conflict.
            return false;
        }
        /// <summary>
        /// 判断指定表达式是否与当前表达式的结果集存在交集
        /// </summary>
        /// <param name="otherCondition">指定表达式</param>
        /// <param name="errMsg">存在冲突时返回错误信息</param>
        public bool IsConflict(LogicExpression otherCondition, out string errMsg)
        {
            // Passes the other condition's fields to the string overload.
            return IsConflict(otherCondition._leftOperand, otherCondition._operatorType, otherCondition._rightOperand, out errMsg);
        }
        /// <summary>
        /// 返回当前<see cref="LogicExpression"/>实例的字符串表示
        /// </summary>
        public override string ToString()
        {
            return ToString(_leftOperand, _operatorType, _rightOperand);
        }
        /// <summary>
        /// 返回表示当前<see cref="LogicExpression"/>的字符串
        /// </summary>
        /// <param name="leftOperand">替换当前表达式中的左操作数</param>
        public string ToString(string leftOperand)
        {
            // Keeps this operator and right operand: "x > 5" with "y" gives the text for "y > 5".
            return ToString(leftOperand, _operatorType, _rightOperand);
        }

        #region 静态成员

        /// <summary>
        /// Compares two numeric strings; returns false when either does not parse.
        /// </summary>
        static bool TryCompareNumbers(string a, string b, out int result)
        {
            double x, y;
            result = 0;
            // Both strings must parse; result stays 0 when this returns false, so callers check
            // the return before reading it.
            if (!double.TryParse(a, out x) || !double.TryParse(b, out y)) return false;

            result = x.CompareTo(y);
            return true;
        }

        /// <summary>
        /// 计算特征极值公式
        /// </summary>
        static double CalculateExtremalFormula(string formula)
        {
            // Expects "MAX(a,b,...)" or "MIN(...)" with at least five characters; the first three
            // choose the function, case ignored, and the text after the fourth character, minus
            // the last, is split on commas.
            string op = formula.Substring(0, 3).ToUpper();
            // Example: "MAX(3,7,x)" has length 10, so Substring(4, 5) gives "3,7,x".
            string[] values = formula.Substring(4, formula.Length - 5).Split(',');

            double value = 0;
            if (op == "MAX")
            {
                double r = double.MinValue;
                foreach (string v in values)
                {
                    // Parts that do not parse, such as "x", are skipped, so "MAX(3,7,x)" gives 7;
                    // if none parse the result stays double.MinValue.
                    if (!double.TryParse(v, out value)) continue;

                    if (r < value) r = value;
                }

                return r;
            }
            else//MIN
            {
                // Any prefix other than MAX lands here; with no parseable part the result stays
                // double.MaxValue.
                double r = double.MaxValue;
                foreach (string v in values)
                {
                    if (!double.TryParse(v, out value)) continue;

                    if (r > value) r = value;
                }

                return r;
            }
        }
        /// <summary>
        /// 计算指定条件的逻辑值
        /// </summary>
        /// <param name="leftOperand">左操作数，可以是数值或Date/Time类型的格式化字符串</param>
        /// <param name="operatorType">逻辑运算符类型</param>
        /// <param name="rightOperand">右操作数，可以是数值或Date/Time类型的格式化字符串</param>
        public static bool CalculateValue(string leftOperand, LogicOperatorType operatorType, string rightOperand)
        {
            // The left operand is evaluated first only when MathEx counts the operator as numeric
            // and the right operand is numeric; otherwise both are used as given.
            if (MathEx.IsNumLogicOperatorType(operatorType) && StringOperate.IsNumeric(rightOperand))
            {//等比较运算符号两边的操作数的类型不一定相同，如左操作数可能是datetime类型，此时datetime类型不能直接转换为double类型，需要用 compute 计算
                if (leftOperand.Length > 3)
                {
                    string prefix = leftOperand.Substring(0, 3).ToUpper();
                    if (prefix == "MAX" || prefix == "MIN")
                    {//最大最小特征极值公式
                        // Example: "max(2,9)" passes the prefix test after ToUpper and becomes
                        // "9".
                        leftOperand = CalculateExtremalFormula(leftOperand).ToString();
                    }
                    else
                    {
                        // Other left operands go through DataTable.Compute: "2+3" evaluates to 5
                        // and is kept as "5"; text that Compute cannot read throws.
                        leftOperand = Convert.ToDouble(calcDt.Compute(leftOperand, "")).ToString();
                    }
                }
                else
                {
                    // Short operands such as "12" or "1+2" take the Compute path too, since the
                    // prefix test needs more than three characters.
                    leftOperand = Convert.ToDouble(calcDt.Compute(leftOperand, "")).ToString();
                }
            }

            switch (operatorType)
            {
                case LogicOperatorType.Equal:
                    // Equal and NoEqual compare text exactly, so an evaluated "5" does not equal
                    // "5.0".
                    return leftOperand == rightOperand;
                case LogicOperatorType.NoEqual:
                    return leftOperand != rightOperand;
                case LogicOperatorType.Less:
                    return Convert.ToDouble(leftOperand) < Convert.ToDouble(rightOperand);
                case LogicOperatorType.LessOrEqual:
                    return Convert.ToDouble(leftOperand) <= Convert.ToDouble(rightOperand);
                case LogicOperatorType.Greater:
                    return Convert.ToDouble(leftOperand) > Convert.ToDouble(rightOperand);
                case LogicOperatorType.GreaterOrEqual:
                    return Convert.ToDouble(leftOperand) >= Convert.ToDouble(rightOperand);
                case LogicOperatorType.Contain:
                    // string.Contains is an ordinal, case-sensitive substring test.
                    return leftOperand.Contains(rightOperand);
                case LogicOperatorType.NoContain:
                    return !leftOperand.Contains(rightOperand);
                default:
                    return false;
            }
        }
        /// <summary>
        /// 验证逻辑表达式的操作数和运算符的合法性
        /// </summary>
        /// <param name="caller">验证逻辑参数的调用者，如：传入的其他类型的实例对象</param>
        /// <param name="leftOperand">左操作数</param>
        /// <param name="operatorType">运算符</param>
        /// <param name="rightOperand">右操作数</param>
        /// <param name="errMsg">验证失败时返回错误信息</param>
        /// <returns>验证结果</returns>
        public static bool DefaultValidate(object caller, string leftOperand, LogicOperatorType operatorType, string rightOperand, out string errMsg)
        {
            errMsg = "";
            // The caller argument is not used. Checks run in order and the first failure sets the
            // message; numeric operators other than Equal and NoEqual need a numeric right
            // operand, while Equal and NoEqual also accept text.
            if (string.IsNullOrWhiteSpace(leftOperand))
                errMsg = "逻辑表达式的左操作数不能为空！";
            else if (operatorType == LogicOperatorType.None)
                errMsg = "逻辑表达式的运算符不能为“LogicOperatorType.None”！";
            else if (MathEx.IsNumLogicOperatorType(operatorType)
                && (operatorType != LogicOperatorType.Equal && operatorType != LogicOperatorType.NoEqual)
                && !StringOperate.IsNumeric(rightOperand)
                )
                errMsg = string.Format("“{0}”运算符的右操作数必须为数值！", operatorType);

            // Valid exactly when no message was set.
            return errMsg.Length == 0;
        }
        /// <summary>
        /// 返回表示指定左操作数、操作符和右操作数的字符串
        /// </summary>
        /// <param name="leftOperand">左表达式名称</param>
        /// <param name="operatorType">逻辑运算符类型</param>
        /// <param name="rightOperand">右操作数值</param>
        public static string ToString(string leftOperand, LogicOperatorType operatorType, string rightOperand)
        {
            // A missing left operand, or an operator with no display text, yields a message string
            // in place of the expression.
            if (string.IsNullOrEmpty(leftOperand)) return "左操作数缺失！";

            string logicSymbol = MathEx.GetLogicOperatorDisplayText(operatorType);
            if (string.IsNullOrEmpty(logicSymbol)) return "逻辑操作符未指定！";

            // The parts are joined with single spaces, so "x", Greater and "5" give "x > 5" if
            // Greater's display text is ">".
            return leftOperand + " " + logicSymbol + " " + rightOperand;
        }


        #endregion 静态成员
    }
}
