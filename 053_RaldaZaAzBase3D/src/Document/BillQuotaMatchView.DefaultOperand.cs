using System;
using System.Text.RegularExpressions;
using RaldaZa.NetExtension;

namespace RaldaZa.AzBase3D.Document
{
    public partial class BillQuotaMatchView
    {
        /// <summary>
        /// 依据左操作数（属性表达式）的值类型获取默认的运算符与右操作数：
        /// 布尔属性为“＝ False”，枚举属性为“＝ 第一个枚举值”，字符属性为“＝ 空”，数值为“＝ 0”。
        /// </summary>
        /// <param name="leftOperand">左操作数</param>
        /// <param name="operatorType">默认运算符</param>
        /// <returns>默认右操作数</returns>
        private object GetRightOperandDefaultValue(string leftOperand, out LogicOperatorType operatorType)
        {
            operatorType = LogicOperatorType.Equal;
            ComponentPropertyValueType valueType = ComponentMethod.GetPropertyExpressionValueType(ComponentType, leftOperand);
            switch (valueType)
            {
                case ComponentPropertyValueType.Boolean:
                    return false;
                case ComponentPropertyValueType.String:
                    return "";
                case ComponentPropertyValueType.Enum:
                    if (Regex.IsMatch(leftOperand, @"^\[[^\[\]]+\]$"))
                    {
                        Type propertyType;
                        ComponentMethod.GetComponentPropertyType(ComponentType, leftOperand.Trim('[', ']'), out propertyType);
                        Array values = Enum.GetValues(propertyType);
                        if (values.Length > 0) return values.GetValue(0);
                    }
                    return "";
                default:
                    return 0;
            }
        }
    }
}
