/*
 * Turns an expression string into a tree of Expression nodes and evaluates that tree. Parse resets
 * the shared cursor state, and GetToken scans one token at a time into _token. A chain of
 * recursive-descent methods, one per precedence level, each calls the next higher level for its
 * operands and wraps the results in BinaryExpression, UnaryExpression or FunctionExpression nodes.
 * Identifiers are accepted only as names in a function table filled by RegisterFunction, which the
 * constructor seeds with MAX and MIN.
 */
namespace RaldaZa.NetExtension.CalcEngine
{
    using System.Collections.Generic;

    /// <summary>
    /// Functions receive their arguments as Expression nodes in source order. The argument count
    /// has already been checked against the registered range at parse time.
    /// </summary>
    public delegate object CalcEngineFunction(List<Expression> parms);

    public interface IValueObject
    {
        object GetValue();
    }

    // 令牌ID
    internal enum TKID
    {
        // comparison operators
        GT,     // >
        LT,     // <
        GE,     // >=
        LE,     // <=
        EQ,     // ==
        NE,     // !=
        // arithmetic operators
        ADD,    // +
        SUB,    // -
        MUL,    // *
        DIV,    // /
        DIVINT, // \
        MOD,    // %
        POWER,  // ^
        // grouping
        OPEN,   // (
        CLOSE,  // )
        // others
        END,    // string terminator
        COMMA,  // ,
        /// <summary>
        /// A lone '.' not followed by a digit becomes PERIOD. No parse method consumes it, so any
        /// expression producing it fails.
        /// </summary>
        PERIOD, // .
        // tokens that require extra parameters
        ATOM    // atom ( operand, literal, identifier, function )
    }

    // 令牌类型
    internal enum TKTYPE
    {
        /// <summary>
        /// Parse methods branch on the type rather than the ID, so each level takes every operator
        /// of its type: COMPARE covers all six comparisons, and MULDIV covers *, /, \ and %.
        /// </summary>
        COMPARE,    // comparison operator
        ADDSUB,     // addition/subtraction operator
        MULDIV,     // multiplication/division operator
        POWER,      // power operator
        GROUP,      // start/end group
        LITERAL,    // numeric or string literal
        IDENTIFIER  // identifier (variables and functions)
    }
}

namespace RaldaZa.NetExtension.CalcEngine
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Text;

    /// <summary>
    /// 表达式计算引擎：解析并计算含比较运算、四则运算、整除、取余、乘方、括号及函数（MAX、MIN）的表达式。
    /// 比较运算的结果为bool，算术运算的结果为double，字符串常量（'…'或"…"）按字符串比较。
    /// </summary>
    public class CalcEngine
    {
        // 函数定义（参数个数范围与实现）
        class FunctionDefinition
        {
            /// <summary>
            /// Inclusive bounds on the argument count; int.MaxValue means no upper limit.
            /// </summary>
            public int ParmMin;
            public int ParmMax;
            public CalcEngineFunction Function;
        }

        /// <summary>
        /// Keys ignore case, so max(1,2) and MAX(1,2) find the same entry. Registering an existing
        /// name replaces it.
        /// </summary>
        readonly Dictionary<string, FunctionDefinition> functions = new Dictionary<string, FunctionDefinition>(StringComparer.OrdinalIgnoreCase);

        // 解析状态
        string _expr;
        /// <summary>
        /// Read position in _expr; GetToken advances it past each token and the whitespace before
        /// it.
        /// </summary>
        int _ptr;
        /// <summary>
        /// One-token lookahead: each parse method inspects _token and calls GetToken to consume it.
        /// Parse resets these fields, so one instance handles one parse at a time.
        /// </summary>
        Token _token;

        public CalcEngine()
        {
            // MAX and MIN need at least one argument, so MAX() is rejected at parse time because 0
            // is below ParmMin. Each argument is cast to double and folded, so MAX(3, 7, 5) gives
            // 7.
            RegisterFunction("MAX", 1, int.MaxValue, parms =>
            {
                double r = (double)parms[0];
                for (int i = 1; i < parms.Count; i++)
                    r = Math.Max(r, (double)parms[i]);
                return r;
            });
            RegisterFunction("MIN", 1, int.MaxValue, parms =>
            {
                double r = (double)parms[0];
                for (int i = 1; i < parms.Count; i++)
                    r = Math.Min(r, (double)parms[i]);
                return r;
            });
        }

        /// <summary>
        /// 计算表达式的值
        /// </summary>
        /// <param name="expression">表达式</param>
        /// <returns>计算结果（double、bool或string）</returns>
        public object Evaluate(string expression)
        {
            // Each call reparses the string; no tree is kept between calls.
            return Parse(expression).Evaluate();
        }

        /// <summary>
        /// 注册函数（函数名不区分大小写）
        /// </summary>
        internal void RegisterFunction(string functionName, int parmMin, int parmMax, CalcEngineFunction fn)
        {
            functions[functionName] = new FunctionDefinition { ParmMin = parmMin, ParmMax = parmMax, Function = fn };
        }

        /// <summary>
        /// 将表达式解析为表达式树
        /// </summary>
        internal Expression Parse(string expression)
        {
            // Null, empty or all-blank input is rejected before the scanner runs.
            if (string.IsNullOrWhiteSpace(expression))
                throw new Exception("计算式为空");

            _expr = expression;
            _ptr = 0;
            // Loads the first token before the descent, since every parse method starts by looking
            // at _token.
            GetToken();
            Expression x = ParseCompare();
            // Parsing stops at the first token no level can use. Anything left over means two
            // operands met without an operator, so '2 3' fails here, pointing at '3'.
            if (_token.ID != TKID.END)
                throw new Exception("计算式在“" + _expr.Substring(_token.Position) + "”处缺少运算符");
            return x;
        }

        #region 语法分析（按优先级由低到高：比较、加减、乘除、单目正负、乘方、原子）
        /// <summary>
        /// Comparisons are left-associative: 1 &lt; 2 == 3 builds EQ(LT(1, 2), 3).
        /// </summary>
        Expression ParseCompare()
        {
            Expression x = ParseAddSub();
            while (_token.Type == TKTYPE.COMPARE)
            {
                TKID id = _token.ID;
                GetToken();
                x = new BinaryExpression(id, x, ParseAddSub());
            }
            return x;
        }

        /// <summary>
        /// Left to right: '8 - 3 - 2' builds SUB(SUB(8, 3), 2).
        /// </summary>
        Expression ParseAddSub()
        {
            Expression x = ParseMulDiv();
            while (_token.Type == TKTYPE.ADDSUB)
            {
                TKID id = _token.ID;
                GetToken();
                x = new BinaryExpression(id, x, ParseMulDiv());
            }
            return x;
        }

        /// <summary>
        /// *, /, \ and % share one level and group left to right, so 8 / 4 * 2 builds MUL(DIV(8,
        /// 4), 2).
        /// </summary>
        Expression ParseMulDiv()
        {
            Expression x = ParseUnary();
            while (_token.Type == TKTYPE.MULDIV)
            {
                TKID id = _token.ID;
                GetToken();
                x = new BinaryExpression(id, x, ParseUnary());
            }
            return x;
        }

        /// <summary>
        /// Signs sit below power, so -2^2 is the negation of 2^2. Signs may repeat, as in --3, and
        /// each one wraps another UnaryExpression.
        /// </summary>
        Expression ParseUnary()
        {
            if (_token.ID == TKID.ADD || _token.ID == TKID.SUB)
            {
                TKID id = _token.ID;
                GetToken();
                return new UnaryExpression(id, ParseUnary());
            }
            return ParsePower();
        }

        Expression ParsePower()
        {
            Expression x = ParseAtom();
            // Only one '^' is taken here. A chain continues through the right operand, which goes
            // back through ParseUnary, so 2^-1 is accepted as well.
            if (_token.ID == TKID.POWER)
            {
                GetToken();
                // 乘方为右结合：2^3^2 = 2^9
                x = new BinaryExpression(TKID.POWER, x, ParseUnary());
            }
            return x;
        }

        Expression ParseAtom()
        {
            Expression x;
            switch (_token.Type)
            {
                case TKTYPE.LITERAL:
                    // Literal tokens already carry their parsed value, a double or a string.
                    x = new Expression(_token.Value);
                    GetToken();
                    return x;

                case TKTYPE.IDENTIFIER:
                    string name = (string)_token.Value;
                    FunctionDefinition fn;
                    // A bare name such as x, or any unregistered name, fails here before its
                    // parentheses are read.
                    if (!functions.TryGetValue(name, out fn))
                        throw new Exception("未定义的函数“" + name + "”");
                    GetToken();
                    if (_token.ID != TKID.OPEN)
                        throw new Exception("函数“" + name + "”后缺少左括号");
                    GetToken();
                    List<Expression> parms = new List<Expression>();
                    // An immediate ')' gives an empty argument list, which the count check below
                    // then judges.
                    if (_token.ID != TKID.CLOSE)
                    {
                        while (true)
                        {
                            // Each argument is a full expression, including comparisons and nested
                            // calls.
                            parms.Add(ParseCompare());
                            if (_token.ID != TKID.COMMA) break;
                            GetToken();
                        }
                    }
                    if (_token.ID != TKID.CLOSE)
                        throw new Exception("函数“" + name + "”缺少右括号");
                    GetToken();
                    // The count is checked only after the closing parenthesis. So MIN() reports a
                    // wrong argument count, while MIN(1 reports a missing right parenthesis.
                    if (parms.Count < fn.ParmMin || parms.Count > fn.ParmMax)
                        throw new Exception("函数“" + name + "”的参数个数不正确");
                    return new FunctionExpression(fn.Function, parms);

                case TKTYPE.GROUP:
                    if (_token.ID == TKID.OPEN)
                    {
                        GetToken();
                        // Bracketed content restarts at the comparison level, so a comparison can
                        // sit inside a larger expression.
                        x = ParseCompare();
                        if (_token.ID != TKID.CLOSE)
                            throw new Exception("括号不匹配");
                        GetToken();
                        return x;
                    }
                    break;
            }
            // Reaching here means the current token cannot start an operand. END gives the
            // incomplete message; anything else, such as ')', ',' or '*' in '2 + * 3', names the
            // remaining text.
            if (_token.ID == TKID.END)
                throw new Exception("计算式不完整，末尾缺少运算数");
            throw new Exception("计算式在“" + _expr.Substring(_token.Position) + "”处缺少运算数");
        }
        #endregion

        #region 词法分析
        void GetToken()
        {
            // Skipping blanks first makes start the token's first real character, so error
            // positions point at it.
            while (_ptr < _expr.Length && char.IsWhiteSpace(_expr[_ptr]))
                _ptr++;

            int start = _ptr;
            if (_ptr >= _expr.Length)
            {
                // At the end of input every further call returns END again.
                _token = new Token(TKID.END, TKTYPE.GROUP, null, start);
                return;
            }

            char c = _expr[_ptr];
            // One character of lookahead ('\0' past the end) decides two-character operators and
            // whether '.' starts a number.
            char next = _ptr + 1 < _expr.Length ? _expr[_ptr + 1] : '\0';

            // 数字
            if (char.IsDigit(c) || (c == '.' && char.IsDigit(next)))
            {
                while (_ptr < _expr.Length && char.IsDigit(_expr[_ptr])) _ptr++;
                // Numbers are digits with at most one '.' fraction part and no exponent or sign.
                // So '.5' and '3.25' are single literals, while '1.5.2' scans as 1.5 followed by
                // .2 and then fails in Parse for a missing operator.
                if (_ptr < _expr.Length && _expr[_ptr] == '.')
                {
                    _ptr++;
                    while (_ptr < _expr.Length && char.IsDigit(_expr[_ptr])) _ptr++;
                }
                // The invariant culture fixes '.' as the decimal point whatever the thread culture
                // is.
                double d = double.Parse(_expr.Substring(start, _ptr - start), NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture);
                _token = new Token(TKID.ATOM, TKTYPE.LITERAL, d, start);
                return;
            }

            // 字符串常量
            if (c == '\'' || c == '"')
            {
                StringBuilder sb = new StringBuilder();
                // Skips the opening quote. Only the same quote character closes the literal, so
                // "it's" keeps its apostrophe.
                _ptr++;
                while (true)
                {
                    // Running off the end before a closing quote throws rather than returning a
                    // partial string.
                    if (_ptr >= _expr.Length)
                        throw new Exception("字符串常量缺少结束引号");
                    if (_expr[_ptr] == c)
                    {
                        // 连续两个引号表示引号本身
                        if (_ptr + 1 < _expr.Length && _expr[_ptr + 1] == c)
                        {
                            // For example, 'a''b' yields a'b, and scanning resumes after both
                            // quotes.
                            sb.Append(c);
                            _ptr += 2;
                            continue;
                        }
                        _ptr++;
                        break;
                    }
                    sb.Append(_expr[_ptr]);
                    _ptr++;
                }
                _token = new Token(TKID.ATOM, TKTYPE.LITERAL, sb.ToString(), start);
                return;
            }

            // 标识符（函数名）
            if (char.IsLetter(c) || c == '_')
            {
                // Names start with a letter or '_' and may then contain digits, '_' and '.'. So
                // 'a.b' is one identifier and matches only a function registered under that exact
                // dotted name.
                while (_ptr < _expr.Length && (char.IsLetterOrDigit(_expr[_ptr]) || _expr[_ptr] == '_' || _expr[_ptr] == '.'))
                    _ptr++;
                _token = new Token(TKID.ATOM, TKTYPE.IDENTIFIER, _expr.Substring(start, _ptr - start), start);
                return;
            }

            // 运算符（两个字符的优先）
            _ptr++;
            // _ptr has already moved past the first character; two-character operators advance it
            // once more.
            switch (c)
            {
                case '>':
                    if (next == '=') { _ptr++; _token = new Token(TKID.GE, TKTYPE.COMPARE, null, start); }
                    else _token = new Token(TKID.GT, TKTYPE.COMPARE, null, start);
                    return;
                case '<':
                    // Besides plain '<', this accepts '<=' and '<>', which means not equal.
                    if (next == '=') { _ptr++; _token = new Token(TKID.LE, TKTYPE.COMPARE, null, start); }
                    else if (next == '>') { _ptr++; _token = new Token(TKID.NE, TKTYPE.COMPARE, null, start); }
                    else _token = new Token(TKID.LT, TKTYPE.COMPARE, null, start);
                    return;
                case '=':
                    // “==”与DataTable表达式的“=”同为相等
                    if (next == '=') _ptr++;
                    _token = new Token(TKID.EQ, TKTYPE.COMPARE, null, start);
                    return;
                // A '!' not followed by '=' breaks out to the unrecognised-character error.
                case '!':
                    if (next == '=')
                    {
                        _ptr++;
                        _token = new Token(TKID.NE, TKTYPE.COMPARE, null, start);
                        return;
                    }
                    break;
                case '+': _token = new Token(TKID.ADD, TKTYPE.ADDSUB, null, start); return;
                case '-': _token = new Token(TKID.SUB, TKTYPE.ADDSUB, null, start); return;
                case '*': _token = new Token(TKID.MUL, TKTYPE.MULDIV, null, start); return;
                case '/': _token = new Token(TKID.DIV, TKTYPE.MULDIV, null, start); return;
                case '\\': _token = new Token(TKID.DIVINT, TKTYPE.MULDIV, null, start); return;
                case '%': _token = new Token(TKID.MOD, TKTYPE.MULDIV, null, start); return;
                case '^': _token = new Token(TKID.POWER, TKTYPE.POWER, null, start); return;
                case '(': _token = new Token(TKID.OPEN, TKTYPE.GROUP, null, start); return;
                case ')': _token = new Token(TKID.CLOSE, TKTYPE.GROUP, null, start); return;
                case ',': _token = new Token(TKID.COMMA, TKTYPE.GROUP, null, start); return;
                // A '.' reaching here is never followed by a digit, since that case became a
                // number above.
                case '.': _token = new Token(TKID.PERIOD, TKTYPE.GROUP, null, start); return;
            }
            // Any other character, such as '&' or '$', is rejected.
            throw new Exception("计算式中含有无法识别的字符“" + c + "”");
        }
        #endregion
    }
}
