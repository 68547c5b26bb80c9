namespace RaldaZa.NetExtension.CalcEngine
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;

    /// <summary>
    /// 令牌：词法分析的结果
    /// </summary>
    internal class Token
    {
        public readonly TKID ID;
        public readonly TKTYPE Type;
        public readonly object Value;
        /// <summary>令牌在表达式中的起始位置</summary>
        public readonly int Position;

        public Token(TKID id, TKTYPE type, object value, int position)
        {
            ID = id;
            Type = type;
            Value = value;
            Position = position;
        }
    }

    /// <summary>
    /// 表达式树的节点；本类表示常量（数值或字符串），派生类表示运算与函数调用。
    /// </summary>
    public class Expression
    {
        readonly object _value;

        internal Expression(object value)
        {
            _value = value;
        }

        /// <summary>
        /// 计算节点的值
        /// </summary>
        public virtual object Evaluate()
        {
            return _value;
        }

        /// <summary>
        /// 取节点的数值（字符串按数字解析，bool为1或0）
        /// </summary>
        public static explicit operator double(Expression x)
        {
            return ToDouble(x.Evaluate());
        }

        internal static double ToDouble(object v)
        {
            if (v is double) return (double)v;
            if (v is bool) return (bool)v ? 1 : 0;
            double d;
            if (v is string && double.TryParse((string)v, NumberStyles.Float, CultureInfo.InvariantCulture, out d))
                return d;
            throw new Exception("“" + v + "”不是有效的数值");
        }
    }

    /// <summary>
    /// 单目运算（正负号）
    /// </summary>
    internal class UnaryExpression : Expression
    {
        readonly TKID _id;
        readonly Expression _expr;

        public UnaryExpression(TKID id, Expression expr) : base(null)
        {
            _id = id;
            _expr = expr;
        }

        public override object Evaluate()
        {
            double v = (double)_expr;
            return _id == TKID.SUB ? -v : v;
        }
    }

    /// <summary>
    /// 双目运算（比较运算与算术运算）
    /// </summary>
    internal class BinaryExpression : Expression
    {
        readonly TKID _id;
        readonly Expression _lft;
        readonly Expression _rgt;

        public BinaryExpression(TKID id, Expression lft, Expression rgt) : base(null)
        {
            _id = id;
            _lft = lft;
            _rgt = rgt;
        }

        public override object Evaluate()
        {
            switch (_id)
            {
                case TKID.GT: return Compare() > 0;
                case TKID.LT: return Compare() < 0;
                case TKID.GE: return Compare() >= 0;
                case TKID.LE: return Compare() <= 0;
                case TKID.EQ: return Compare() == 0;
                case TKID.NE: return Compare() != 0;
            }

            double l = (double)_lft;
            double r = (double)_rgt;
            switch (_id)
            {
                case TKID.ADD: return l + r;
                case TKID.SUB: return l - r;
                case TKID.MUL: return l * r;
                case TKID.DIV:
                    if (r == 0) throw new DivideByZeroException("除数不能为零");
                    return l / r;
                case TKID.DIVINT:
                    if (r == 0) throw new DivideByZeroException("除数不能为零");
                    return Math.Truncate(l / r);
                case TKID.MOD:
                    if (r == 0) throw new DivideByZeroException("除数不能为零");
                    return l % r;
                case TKID.POWER: return Math.Pow(l, r);
            }
            throw new Exception("无效的运算符");
        }

        // 两边都是数值时按数值比较，否则按字符串比较
        int Compare()
        {
            object l = _lft.Evaluate();
            object r = _rgt.Evaluate();
            if (l is string || r is string)
            {
                double dl, dr;
                if (!(l is string) || !(r is string))
                {
                    if (double.TryParse(Convert.ToString(l, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out dl) &&
                        double.TryParse(Convert.ToString(r, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out dr))
                        return dl.CompareTo(dr);
                }
                return string.CompareOrdinal(Convert.ToString(l, CultureInfo.InvariantCulture), Convert.ToString(r, CultureInfo.InvariantCulture));
            }
            return ToDouble(l).CompareTo(ToDouble(r));
        }
    }

    /// <summary>
    /// 函数调用
    /// </summary>
    internal class FunctionExpression : Expression
    {
        readonly CalcEngineFunction _fn;
        readonly List<Expression> _parms;

        public FunctionExpression(CalcEngineFunction fn, List<Expression> parms) : base(null)
        {
            _fn = fn;
            _parms = parms;
        }

        public override object Evaluate()
        {
            return _fn(_parms);
        }
    }
}
