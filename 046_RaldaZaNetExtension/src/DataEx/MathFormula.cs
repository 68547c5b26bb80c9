/*
 * Holds a formula string with the symbols allowed in it; each MathSymbol records a symbol's name,
 * description and unit factor. Setting Formula replaces every known symbol name with 1 and asks
 * StringOperate.CalcSimpleStrValue3 whether the result computes. If it does not, the setter throws
 * and the old formula stays. The constructor stores its formula without that check, and SetSymbols
 * lets a derived class swap the symbol set.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Collections.ObjectModel;

namespace RaldaZa.NetExtension.DataEx
{
    /// <summary>
    /// 数学公式
    /// </summary>
    public class MathFormula
    {
        /// <summary>
        /// Live read-only view of lisSymbol, so changes made by SetSymbols show through it.
        /// </summary>
        readonly ReadOnlyCollection<MathSymbol> _symbolsItem;
        /// <summary>
        /// 数学公式中的运算符给定程序的对象
        /// </summary>
        [Browsable(false)]
        public ReadOnlyCollection<MathSymbol> SymbolItem { get { return _symbolsItem; } }

        readonly List<MathSymbol> lisSymbol = new List<MathSymbol>(0);

        string _formula = "";
        /// <summary>
        /// 公式内容
        /// </summary>
        [DisplayName("公式")]
        public string Formula
        {
            get { return _formula; }
            set
            {
                // Trim throws on null, so null is not taken as empty.
                value = value.Trim();
                if (value.Length == 0)
                {
                    _formula = "";
                }
                else if (SymbolItem == null)
                {
                    _formula = value;
                }
                else
                {
                    string t = value;
                    // Sorts a copy, so SymbolItem keeps its own order.
                    List<MathSymbol> ordered = new List<MathSymbol>(SymbolItem);
                    ordered.Sort((x, y) => y.Name.Length.CompareTo(x.Name.Length));
                    foreach (MathSymbol ms in ordered)
                    {
                        // Replacement runs from the longest name down, so a name that is part of
                        // another name cannot break the longer one first.
                        t = t.Replace(ms.Name, "1");
                    }

                    // Example with symbols "a" and "ab": "ab*2+a" becomes "1*2+a", then "1*2+1",
                    // which is checked; an unknown symbol such as "c" stays in the text and makes
                    // the check fail.
                    double vv = 0;
                    if (StringOperate.CalcSimpleStrValue3(t, ref vv))
                    {
                        _formula = value;
                    }
                    else
                    {
                        throw new Exception("计算公式有误，检查是否存在未定义的符号或不合法的运算符组合！");
                    }
                }
            }
        }

        #region 构造函数

        /// <summary>
        /// 实例化
        /// </summary>
        /// <param name="symbols">校准模块中的符号集合</param>
        /// <param name="formula">初始化的公式表达式</param>
        public MathFormula(MathSymbol[] symbols, string formula = "")
        {
            // Not checked against the symbols, unlike the Formula setter; a null formula throws
            // from Trim.
            _formula = formula.Trim();

            // The view wraps the list itself, so it shows the symbols added next.
            _symbolsItem = lisSymbol.AsReadOnly();
            if (symbols != null)
            {
                lisSymbol.Capacity = symbols.Length;
                lisSymbol.AddRange(symbols);
            }
        }

        #endregion 构造函数

        /// <summary>
        /// 返回当前实例的文本表示
        /// </summary>
        public override string ToString()
        {
            return "MathFormula:" + _formula;
        }

        /// <summary>
        /// 重新指定符号集合
        /// </summary>
        protected void SetSymbols(MathSymbol[] symbols)
        {
            // The current formula is not rechecked against the new symbols.
            lisSymbol.Clear();
            if (symbols == null)
            {
                // With null the list stays empty and its spare storage is released.
                lisSymbol.TrimExcess();
            }
            else
            {
                lisSymbol.Capacity = symbols.Length;
                lisSymbol.AddRange(symbols);
            }
        }
    }
    /// <summary>
    /// 数学公式中的一个符号
    /// </summary>
    public class MathSymbol
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="name">符号名称</param>
        /// <param name="factor">符号对应含义下的物理量的标准单位换算系数。
        /// 如：浓度含义下的符号“ug”对应的物理量“公斤kg”
        /// -1kg=1000000000ug所以 factor = 1/1000000000</param>
        public MathSymbol(string name, double factor)
        {
            if (string.IsNullOrWhiteSpace(name))
            {
                throw new Exception("构造函数参数“name”不能为空！");
            }
            else if (!(factor > 0))
            {
                // !(factor > 0) also rejects NaN, since every comparison with NaN is false.
                throw new Exception("构造函数参数“factor”必须为大于0的数值！");
            }

            // The name is stored untrimmed, so Formula replacement matches it exactly as given.
            _name = name;
            _factor = factor;
        }

        readonly string _name = "";
        readonly double _factor = 1;

        /// <summary>
        /// 符号名称
        /// </summary>
        [Description("公式符号文本值")]
        public string Name { get { return _name; } }
        /// <summary>
        /// 符号描述
        /// </summary>
        [Description("公式符号含义描述")]
        public string Description { get; set; }
        /// <summary>
        /// 系数
        /// </summary>
        [Description("当前符号进行运算时，与标准计量单位进行换算的系数")]
        public double Factor { get { return _factor; } }


        /// <summary>
        /// 返回当前<see cref="MathSymbol"/>实例的字符串表示
        /// </summary>
        public override string ToString()
        {
            // Example: name "ug", description "mass" and factor 0.5 give "[ug,mass,0.5]"; a null
            // description leaves that slot empty.
            return "[" + Name + "," + Description + "," + Factor + "]";
        }
    }
}
