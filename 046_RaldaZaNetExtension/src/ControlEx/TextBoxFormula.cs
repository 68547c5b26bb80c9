/*
 * Provides a TextBox for arithmetic formulas that filters keystrokes, inserts bracket pairs,
 * checks the text on every change and evaluates it on request. Checking and evaluating both strip
 * "【...】" remarks with a regex and pass the rest to a shared FormalCount's CountStr. CountStr
 * reports success as its return value and gives the value and an error message through ref
 * parameters. The Allow* and OnlySimpleOperator properties decide which keys OnKeyPress accepts
 * and whether a negative result counts as valid. Invalid text turns red and shows the message
 * through an ErrorProvider.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using System.Text.RegularExpressions;

namespace RaldaZa.NetExtension.ControlEx
{
    /// <summary>
    /// 计算式编辑框控件。
    /// </summary>
    public class TextBoxFormula : TextBox
    {
        /// <summary>
        /// 构造函数。
        /// </summary>
        public TextBoxFormula()
        {
            AllowNegative = true;
            AllowDecimal = true;
        }

        #region 功能方法
        /// <summary>
        /// 获取计算式计算后的数值。
        /// </summary>
        /// <returns>计算式计算后的数值，如果计算失败或计算式的值不符合“允许负数”则返回Double.NaN。</returns>
        public double GetFormulaValue()
        {
            string errMsg = "";
            double res = 0;

            // Blank text yields NaN without calling the evaluator.
            if (string.IsNullOrWhiteSpace(Text))
                return Double.NaN;

            // The regex removes every 【...】 span that contains no nested brackets, so "3*【长】4" is
            // evaluated as "3*4". Remarks are stripped whatever the value of AllowRemark.
            if (formulaEvaluate.CountStr(Regex.Replace(Text, @"【[^【】]*】", ""), ref res, ref errMsg))
            {
                // When negatives are disallowed, a result below 0 becomes NaN.
                return ((AllowNegative == false) && (res < 0)) ? Double.NaN : res;
            }
            else
            {
                return Double.NaN;
            }
        }
        #endregion

        #region 自定属性
        /// <summary>
        /// 指示计算式中是否允许输入小数位。
        /// </summary>
        [Description("指示计算式中是否允许输入小数位。")]
        [DefaultValue(true)]
        public bool AllowDecimal { get; set; }
        /// <summary>
        /// 指示输入的计算式的计算值能否为负值。
        /// </summary>
        [Description("指示输入的计算式的计算值能否为负值。")]
        [DefaultValue(true)]
        public bool AllowNegative { get; set; }
        /// <summary>
        /// 指示计算式中是否允许输入“【XX】”类型的备注。
        /// </summary>
        [Description("指示计算式中是否允许输入“【XX】”类型的备注。")]
        [DefaultValue(false)]
        public bool AllowRemark { get; set; }
        /// <summary>
        /// 是否只允许输入简单的运算符，即运算符仅支持“+”、“-”、“*”、“/”、“(”、“)”。
        /// </summary>
        [Description("是否只允许输入简单的运算符，即运算符仅支持“+”、“-”、“*”、“/”、“(”、“)”。")]
        [DefaultValue(false)]
        public bool OnlySimpleOperator { get; set; }

        /// <summary>
        /// 始终允许输入的简单的运算符表。
        /// </summary>
        static readonly HashSet<char> hashSimpleOperator = new HashSet<char>(new[] { '+', '-', '*', '/', '(', ')' });
        /// <summary>
        /// 指示“OnlySimpleOperator属性”为“假”时允许输入的扩展的运算符表。
        /// </summary>
        static readonly HashSet<char> hashExtendOperator = new HashSet<char>(new[] { '^', '[', ']', '{', '}' });
        /// <summary>
        /// 指示控件的计算式文本值。
        /// </summary>
        [Description("指示控件的计算式文本值。")]
        public string Formula
        {
            get
            {
                string errMsg = null;
                // Invalid text reads as an empty string.
                if (IsFormulaValid(Text, out errMsg))
                    return Text;
                else
                    return "";
            }
            set
            {
                // The value must not be null because of Trim. An invalid formula is ignored and
                // Text keeps its old content.
                value = value.Trim();

                string errMsg = null;
                if (IsFormulaValid(value, out errMsg))
                {
                    Text = value;
                }
            }
        }
        #endregion

        #region 变量
        /// <summary>
        /// 验证并计算计算式是否正确。
        /// </summary>
        static readonly FormalCount formulaEvaluate = new FormalCount();

        /// <summary>
        /// 输入验证错误提示。
        /// </summary>
        ErrorProvider errText = new ErrorProvider();
        #endregion

        #region 重写方法
        protected override void OnKeyDown(KeyEventArgs e)
        {
            // F11 replaces the selection with "()" and puts the caret between the brackets, so
            // "2*" becomes "2*()" with the caret before ")". F12 does the same with "【】", but only
            // when AllowRemark is true.
            if (e.KeyCode == Keys.F11)
            {
                SelectedText = "()";
                SelectionStart -= 1; //重新设置光标位置
            }
            else if (AllowRemark && e.KeyCode == Keys.F12)
            {
                SelectedText = "【】";
                SelectionStart -= 1; //重新设置光标位置
            }

            base.OnKeyDown(e);
        }

        /// <summary>
        /// 键盘值的处理。
        /// </summary>
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            // Spaces are always rejected.
            if (e.KeyChar == ' ') //忽略掉空格
            {
                e.Handled = true;
            }
            else if (e.KeyChar == '.')
            {
                // A dot is blocked only when AllowDecimal is false; otherwise the base TextBox
                // inserts it.
                if (!AllowDecimal) e.Handled = true;
            }
            else if (
                (Regex.IsMatch(e.KeyChar.ToString(), @"\d") || Convert.ToInt32(e.KeyChar) == 8) ||  //数字和按下的 删除键
                (
                (hashSimpleOperator.Contains(e.KeyChar)) ||
                ((OnlySimpleOperator == false) && hashExtendOperator.Contains(e.KeyChar))
                )
                )
            {
                // Digits, backspace (code 8), the simple operators and, unless OnlySimpleOperator
                // is set, the extended ones reach here. An opening bracket is replaced by its
                // pair, and any other accepted key is left unhandled so the TextBox inserts it.
                switch (e.KeyChar)
                {
                    case '(':
                        {
                            SelectedText = "()";
                            SelectionStart -= 1; //重新设置光标位置
                            e.Handled = true;
                            break;
                        }
                    case '[':
                        {
                            SelectedText = "[]";
                            SelectionStart -= 1; //重新设置光标位置
                            e.Handled = true;
                            break;
                        }
                    case '{':
                        {
                            SelectedText = "{}";
                            SelectionStart -= 1; //重新设置光标位置
                            e.Handled = true;
                            break;
                        }
                    case '【':
                        {
                            SelectedText = "【】";
                            SelectionStart -= 1; //重新设置光标位置
                            e.Handled = true;
                            break;
                        }
                }
            }
            else
            {
                // Any other printable key, including a letter, is blocked unless AllowRemark is
                // true. Control characters such as Ctrl+C always pass.
                if (!AllowRemark && !char.IsControl(e.KeyChar)) e.Handled = true;
            }

            base.OnKeyPress(e);
        }

        /// <summary>
        /// 验证输入是否正确。
        /// </summary>
        protected override void OnTextChanged(EventArgs e)
        {
            // Empty text clears the error icon but leaves ForeColor as it was.
            if (Text.Length == 0)
            {
                errText.Clear();
            }
            else
            {
                string errMsg = null;
                if (IsFormulaValid(Text, out errMsg))
                {
                    errText.Clear();
                    ForeColor = SystemColors.WindowText;
                }
                else
                {
                    // The error icon shows errMsg next to the box, and the text turns red until it
                    // becomes valid again.
                    errText.SetError(this, errMsg);
                    ForeColor = Color.Red;
                }
            }

            base.OnTextChanged(e);
        }
        #endregion

        #region 验证方法
        /// <summary>
        /// 验证计算式是否符合条件。
        /// </summary>
        /// <param name="formula">要验证的计算式。</param>
        /// <param name="errMsg">不符合条件的错误提示。</param>
        /// <returns>是否符合条件。</returns>
        bool IsFormulaValid(string formula, out string errMsg)
        {
            double value = 0;
            errMsg = null;

            //验证
            if (String.IsNullOrWhiteSpace(formula))
            {
                errMsg = "计算式为空！";
                return false;
            }
            else if (formulaEvaluate.CountStr(Regex.Replace(formula, @"【[^【】]*】", ""), ref value, ref errMsg) == true)
            {
                //不允许负数
                if ((AllowNegative == false) && !(value >= 0))
                {
                    // The test !(value >= 0) also rejects NaN results when negatives are
                    // disallowed.
                    errMsg = "计算式的计算值必须大于等于0！";
                    return false;
                }

                return true;
            }
            else
            {
                // This fallback message is used when the evaluator fails without setting errMsg.
                if (String.IsNullOrEmpty(errMsg))
                {
                    errMsg = "计算式输入不正确！";
                }

                return false;
            }
        }
        #endregion
    }
}
