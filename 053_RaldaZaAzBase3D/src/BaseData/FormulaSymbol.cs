/*
 * Plain data holder for one formula symbol: its text, a description, and the factor that converts
 * the symbol's value to the standard unit. The Description attributes carry display text for each
 * property.
 */
using System.ComponentModel;

namespace RaldaZa.AzBase3D.BaseData
{
    /// <summary>
    /// 计算参数中的运算符号
    /// </summary>
    public class FormulaSymbol
    {
        /// <summary>
        /// 公式符号文本值
        /// </summary>
        [Description("公式符号文本值")]
        public string Name { get; set; }

        /// <summary>
        /// 公式符号含义描述
        /// </summary>
        [Description("公式符号含义描述")]
        public string Description { get; set; }

        /// <summary>
        /// 当前符号进行运算时，与标准计量单位进行换算的系数
        /// </summary>
        [Description("当前符号进行运算时，与标准计量单位进行换算的系数")]
        public double Factor { get; set; }

        public FormulaSymbol()
        {

        }
    }
}
