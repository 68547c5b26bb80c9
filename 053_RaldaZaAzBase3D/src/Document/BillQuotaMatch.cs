/*
 * Holds one rule for matching building components to bill or quota items. The rule has a component
 * type, a normalized keyword string, a list of logic conditions on component properties, and the
 * IDs of the items it points to. IsMatch tests either a live component, by putting its property
 * values into each condition, or a summary group, by checking that each condition contains the
 * group's condition on the same operand. Conditions pass through ValidateCondition before they are
 * added or edited. CompareTo, Conflict and Sort order or compare rules by their fields and lists.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Collections.ObjectModel;

using RaldaZa.AzBase3D.Component;
using RaldaZa.AzBase3D.Properties;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.Document
{
    /// <summary>
    /// 定额匹配数据类
    /// </summary>
    public class BillQuotaMatch : IComparable<BillQuotaMatch>, NetExtension.IDeepClone<BillQuotaMatch>
    {
        /// <summary>
        /// Backing list of linked item IDs. AddItemId keeps it free of duplicates, and CompareTo
        /// compares its order position by position.
        /// </summary>
        private readonly List<int> lisItemId;
        private readonly AzComponentType _componentType;
        /// <summary>
        /// Backing list of conditions. Each entry is built with a validation delegate bound to this
        /// instance, so later edits to it are checked against this list.
        /// </summary>
        private readonly List<LogicExpression> lisCondition;

        /// <summary>
        /// Read-only views created once over the two backing lists, so callers see every later add,
        /// remove or sort but cannot change the lists themselves.
        /// </summary>
        private readonly ReadOnlyCollection<int> _itemIds;
        private readonly ReadOnlyCollection<LogicExpression> _conditionItem;

        /// <summary>
        /// Second sort key after the component type in CompareTo; only code in this assembly can
        /// set it.
        /// </summary>
        private int _orderId;
        private string _keyword;

        /// <summary>
        /// 构件类型
        /// </summary>
        public AzComponentType ComponentType
        {
            get { return _componentType; }
        }

        /// <summary>
        /// 匹配关键词
        /// </summary>
        /// <remarks>可用“;”分隔多个关键字，仅包含全部关键字的构件才匹配</remarks>
        public string Keyword
        {
            get { return _keyword; }
            set
            {
                // Cleared first so that a null or blank value leaves an empty keyword instead of
                // the previous one.
                _keyword = "";

                if (string.IsNullOrWhiteSpace(value))
                {
                    return;
                }

                // Full-width semicolons count as the ASCII separator, so both input styles
                // normalize to the same text.
                value = value.Trim().Replace('；', ';');

                // '|' splits the value into groups and ';' splits each group into keywords; empty
                // pieces at either level are dropped. Example: "a；;b||c" becomes "a;;b||c", splits
                // into "a;;b", "" and "c", and is stored as "a;b|c".
                string[] kws = value.Split(new char[] { '|' });

                foreach (string kw in kws)
                {
                    if (string.IsNullOrWhiteSpace(kw))
                    {
                        continue;
                    }

                    string kwTemp = "";

                    string[] bkws = kw.Trim().Split(new char[] { ';' });

                    foreach (string bkw in bkws)
                    {
                        if (!string.IsNullOrWhiteSpace(bkw))
                        {
                            // Pieces are joined with a leading ';' that Substring(1) strips below.
                            // A piece keeps any spaces around it, because only the whole group was
                            // trimmed.
                            kwTemp += ";" + bkw;
                        }
                    }

                    if (kwTemp.Length > 0)
                    {
                        if (_keyword.Length > 0) _keyword += "|" + kwTemp.Substring(1);
                        else _keyword = kwTemp.Substring(1);
                    }
                }
            }
        }

        /// <summary>
        /// 定额匹配条件
        /// </summary>
        public ReadOnlyCollection<LogicExpression> ConditionItem
        {
            get { return _conditionItem; }
        }

        /// <summary>
        /// 检索匹配的ID列表
        /// </summary>
        public ReadOnlyCollection<int> ItemIds
        {
            get { return _itemIds; }
        }

        /// <summary>
        /// 排序ID
        /// </summary>
        public int OrderId
        {
            get { return _orderId; }
            internal set { _orderId = value; }
        }

        /// <summary>
        /// 构造函数
        /// </summary>
        public BillQuotaMatch(AzComponentType componentType)
        {
            // Every rule needs a concrete component type, because condition validation looks up
            // property types by it.
            if (componentType == AzComponentType.未定义) throw new Exception("构造函数参数“componentType”值不能为“AzComponentType.未定义”！");

            _keyword = "";

            _componentType = componentType;
            lisItemId = new List<int>();
            lisCondition = new List<LogicExpression>();

            _itemIds = new ReadOnlyCollection<int>(lisItemId);
            _conditionItem = new ReadOnlyCollection<LogicExpression>(lisCondition);
        }

        /// <summary>
        /// 添加匹配条件(其中右操作数不能为公式)
        /// </summary>
        /// <param name="leftOperand">左操作数</param>
        /// <param name="operatorType">运算符</param>
        /// <param name="rightOperand">右操作数</param>
        /// <returns>新添加的匹配条件</returns>
        public LogicExpression AddCondition(string leftOperand, NetExtension.LogicOperatorType operatorType, string rightOperand)
        {
            string errMsg;

            LogicExpression newCondition = new LogicExpression(leftOperand, operatorType, rightOperand, new LogicExpression.Validate(ValidateCondition));
            // The exact-repeat check runs before ValidateCondition because that overload returns
            // false with an empty message for a contained condition; here the message can name it.
            if (lisCondition.Contains(newCondition)) throw new Exception(string.Format("条件匹配列表已存在条件“{0}”！", newCondition.ToString()));

            // Rejects a condition that is equal to, or per LogicExpression.IsConflict conflicts
            // with, an existing one on the same left operand; the message comes from that check.
            if (!ValidateCondition(newCondition, out errMsg)) throw new Exception(errMsg);

            lisCondition.Add(newCondition);

            return newCondition;
        }

        /// <summary>
        /// 添加项目ID
        /// </summary>
        /// <param name="itemId">项目ID</param>
        public void AddItemId(int itemId)
        {
            // Duplicates are ignored silently, so each ID appears at most once and ReplaceItemId
            // can stop at the first hit.
            if (!lisItemId.Contains(itemId))
            {
                lisItemId.Add(itemId);
            }
        }

        /// <summary>
        /// 判断两个定额匹配数据是否存在冲突
        /// </summary>
        /// <param name="other">要比较的定额匹配数据</param>
        /// <returns>是否存在冲突</returns>
        /// <remarks>判断是否为重复数据，不考虑匹配次序和ID对应关系</remarks>
        public bool Conflict(BillQuotaMatch other)
        {
            // Compared by reference: a rule never conflicts with itself.
            if (this == other)
            {
                return false;
            }

            if (_componentType != other._componentType)
            {
                return false;
            }

            if (_keyword != other._keyword)
            {
                return false;
            }

            // Rules conflict only when type, keyword and the set of conditions all match; OrderId
            // and item IDs are not compared.
            if (lisCondition.Count != other.lisCondition.Count)
            {
                return false;
            }

            // Both lists are sorted in place so that the same conditions in a different order line
            // up index by index. This also reorders the other rule's list, which changes what its
            // ConditionItem and CompareTo see.
            lisCondition.Sort();
            other.lisCondition.Sort();

            for (int i = 0; i < lisCondition.Count; i++)
            {
                if (!lisCondition[i].Equals(other.lisCondition[i]))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// 替换项目ID
        /// </summary>
        /// <param name="oldItemId">原始ID</param>
        /// <param name="newItemId">目标ID</param>
        public bool ReplaceItemId(int oldItemId, int newItemId)
        {
            // Replaces in place so the ID keeps its position, which CompareTo's
            // position-by-position comparison depends on; returns false when oldItemId is not
            // linked.
            for (int i = 0; i < lisItemId.Count; i++)
            {
                if (lisItemId[i] != oldItemId)
                {
                    continue;
                }

                lisItemId[i] = newItemId;

                return true;
            }

            return false;
        }

        /// <summary>
        /// 用来比较定额匹配数据
        /// </summary>
        /// <param name="other">目标比较数据</param>
        /// <returns>小于 0 当前对象小于other；等于 0 当前对象等于other；大于 0 当前对象大于other。</returns>
        public int CompareTo(BillQuotaMatch other)
        {
            // Order is component type, then OrderId, then keyword, then conditions, then item IDs;
            // the first non-zero step decides.
            int result = _componentType.CompareTo(other._componentType);
            if (result == 0)
            {
                result = _orderId.CompareTo(other._orderId);
            }

            if (result == 0)
            {
                // A rule with keywords sorts before one without, and a longer keyword sorts first.
                // Equal lengths fall back to string comparison. Example: "abc" against "ab" gives
                // 2.CompareTo(3) = -1, so "abc" comes first.
                if (_keyword.Length == 0 && other._keyword.Length > 0) result = 1;
                else if (_keyword.Length > 0 && other._keyword.Length == 0) result = -1;
                else if (_keyword.Length == other._keyword.Length) result = _keyword.CompareTo(other._keyword);
                else result = other._keyword.Length.CompareTo(_keyword.Length);
            }

            if (result != 0)
            {
                return result;
            }

            //表达式条件按顺序比较
            if (lisCondition.Count > 0 && other.lisCondition.Count > 0)
            {
                // Only the shared prefix is compared, so lists that agree up to the shorter length
                // fall through to the item IDs even if their counts differ. When exactly one rule
                // has conditions, that rule sorts first.
                int cnt = Math.Min(lisCondition.Count, other.lisCondition.Count);
                for (int i = 0; i < cnt; i++)
                {
                    result = lisCondition[i].CompareTo(other.lisCondition[i]);
                    if (result != 0)
                    {
                        break;
                    }
                }
            }
            else if (lisCondition.Count > 0)
            {
                result = -1;
            }
            else if (other.lisCondition.Count > 0)
            {
                result = 1;
            }

            if (result != 0)
            {
                return result;
            }

            //定额编码按顺序比较
            if (lisItemId.Count > 0 && other.lisItemId.Count > 0)
            {
                // Item IDs use the same scheme: a rule with IDs sorts before one without, and
                // equal prefixes return 0.
                int cnt = Math.Min(lisItemId.Count, other.lisItemId.Count);
                for (int i = 0; i < cnt; i++)
                {
                    result = lisItemId[i].CompareTo(other.lisItemId[i]);
                    if (result != 0)
                    {
                        break;
                    }
                }
            }
            else if (lisItemId.Count > 0)
            {
                result = -1;
            }
            else if (other.lisItemId.Count > 0)
            {
                result = 1;
            }

            return result;
        }

        #region NetExtension.IDeepClone<BillQuotaMatch> 成员

        /// <summary>
        /// 深度克隆当前定额匹配数据的拷贝
        /// </summary>
        /// <returns>新的定额匹配数据对象</returns>
        public BillQuotaMatch DeepClone()
        {
            // The clone starts with empty lists from the constructor, which are filled below; the
            // type was already accepted when this instance was built.
            BillQuotaMatch newData = new BillQuotaMatch(_componentType);

            newData._keyword = _keyword;
            newData.lisItemId.AddRange(lisItemId);
            newData._orderId = _orderId;

            foreach (LogicExpression condition in lisCondition)
            {
                // Each condition is rebuilt from its parts, not shared, and its validator is bound
                // to the clone. Edits to a cloned condition are therefore checked against the
                // clone's list and do not touch this instance's condition objects.
                LogicExpression newCondition = new LogicExpression(condition.LeftOperand, condition.OperatorType, condition.RightOperand, new LogicExpression.Validate(newData.ValidateCondition));
                newData.lisCondition.Add(newCondition);
            }

            return newData;
        }

        #endregion

        /// <summary>
        /// 检查指定的构件是否合乎匹配项
        /// </summary>
        /// <param name="component">要匹配的构件</param>
        /// <returns>构件是否合乎匹配项</returns>
        public bool IsMatch(AzComponent component)
        {
            // When keywords are set, the component name must pass StringOperate.IsMatch against
            // the stored ';' and '|' string before any condition is checked.
            if (!string.IsNullOrEmpty(_keyword))
            {
                if (!NetExtension.StringOperate.IsMatch(component.Name, _keyword))
                {
                    return false;
                }
            }

            // With no conditions, the keyword check alone decides.
            if (lisCondition.Count == 0)
            {
                return true;
            }

            // Maps property names to values from the component. The map also gets the speciality
            // type and, for components that implement the interfaces, section perimeter and area
            // rounded to three decimals, so conditions can refer to these like properties.
            Dictionary<string, string> dicProperty = component.GetComponentProperty();

            dicProperty.Add("专业类型", component.SpecialityType.ToString());

            if (component is IGetSectionPerimeter)
            {
                IGetSectionPerimeter perimeter = (IGetSectionPerimeter)component;
                dicProperty.Add("截面周长(mm)", Math.Round(perimeter.GetSectionPerimeter(), 3).ToString());
            }

            if (component is IGetSectionArea)
            {
                IGetSectionArea section = (IGetSectionArea)component;
                dicProperty.Add("截面面积(㎜²)", Math.Round(section.GetSectionArea(), 3).ToString());
            }

            foreach (LogicExpression condition in lisCondition)
            {
                string leftOperand = condition.LeftOperand;

                // For each property reference in the left operand, the first and last characters
                // are stripped to get the name; a match such as "[长度]" gives "长度". Every
                // occurrence is replaced by the value text, and an unknown property makes the rule
                // fail.
                MatchCollection mc = AzRegex.RgxPropertyFormat.Matches(condition.LeftOperand);

                foreach (Match m in mc)
                {
                    string propertyName = m.Value.Substring(1, m.Value.Length - 2);

                    string propertyValue;
                    if (!dicProperty.TryGetValue(propertyName, out propertyValue))
                    {
                        return false;
                    }

                    leftOperand = leftOperand.Replace(m.Value, propertyValue);

                }

                // The substituted text goes to CalculateValue. Every condition must be true, so
                // the first false one ends the match.
                if (!condition.CalculateValue(leftOperand))
                {
                    return false;
                }

            }

            return true;
        }

        /// <summary>
        /// 判断构件实体数注汇总分组是否匹配项
        /// </summary>
        /// <param name="sumConditionData">构件实体数注汇总分组</param>
        /// <returns>是否匹配</returns>
        public bool IsMatch(SumConditionMatch sumConditionData)
        {
            if (!string.IsNullOrEmpty(_keyword))
            {
                // Summary groups are matched by their display name instead of a component name.
                string displayName = sumConditionData.GetDisplayName();

                if (!NetExtension.StringOperate.IsMatch(displayName, _keyword))
                {
                    return false;
                }
            }

            if (lisCondition.Count == 0)
            {
                return true;
            }

            // The group's conditions are indexed by left operand. Only the first condition for
            // each operand is used for matching; later ones on the same operand go into
            // othCondition.
            List<LogicExpression> othCondition = new List<LogicExpression>();
            Dictionary<string, LogicExpression> lisSumCondition = new Dictionary<string, LogicExpression>(sumConditionData.ConditionItem.Count);

            foreach (LogicExpression condition in sumConditionData.ConditionItem)
            {
                if (lisSumCondition.ContainsKey(condition.LeftOperand))
                    othCondition.Add(condition);
                else
                    lisSumCondition.Add(condition.LeftOperand, condition);
            }

            foreach (LogicExpression condition in lisCondition)
            {
                LogicExpression otherCondition;

                // Each of this rule's conditions needs a group condition on the same left operand
                // that it contains, per LogicExpression.Contains. A missing operand or a failed
                // containment ends the match.
                if (!lisSumCondition.TryGetValue(condition.LeftOperand, out otherCondition))
                {
                    return false;
                }

                if (!condition.Contains(otherCondition))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// 判断构件是否匹配项
        /// </summary>
        /// <param name="component">构件信息</param>
        /// <param name="matchFunc">用以执行匹配的函数，第一个参数为构件，第二个参数为当前构件匹配定额，返回值表示是否匹配</param>
        /// <returns>构件是否匹配</returns>
        public bool IsMatch(AzComponent component, Func<AzComponent, BillQuotaMatch, bool> matchFunc)
        {
            // Lets the caller supply the whole matching rule; this instance is passed as the
            // second argument.
            return matchFunc(component, this);
        }

        /// <summary>
        /// 移除匹配条件
        /// </summary>
        /// <param name="condition">要移除的匹配条件对象</param>
        /// <returns>是否成功移除</returns>
        public bool RemoveCondition(NetExtension.DataEx.LogicExpression condition)
        {
            // Returns false when the condition is not in this rule's list.
            return lisCondition.Remove(condition);
        }

        /// <summary>
        /// 移除项目ID
        /// </summary>
        /// <param name="itemId">要移除的项目ID</param>
        /// <returns>是否成功移除</returns>
        public bool RemoveItemId(int itemId)
        {
            // Returns false when the ID is not linked to this rule.
            return lisItemId.Remove(itemId);
        }

        /// <summary>
        /// 验证是否存在条件冲突
        /// </summary>
        /// <param name="conditionData">要验证的条件数据</param>
        /// <param name="errMsg">错误信息</param>
        /// <returns>是否有效（不存在冲突）</returns>
        public bool ValidateCondition(NetExtension.DataEx.LogicExpression conditionData, out string errMsg)
        {
            // This overload checks a finished expression only against existing conditions, not
            // against property types.
            errMsg = "";

            // An expression already in the list returns false with an empty message.
            if (lisCondition.Contains(conditionData))
            {
                return false;
            }

            // Only conditions on the same left operand can repeat or conflict, so the others are
            // skipped.
            foreach (LogicExpression existsCondition in lisCondition)
            {
                if (conditionData.LeftOperand != existsCondition.LeftOperand)
                {
                    continue;
                }

                if (existsCondition.Equals(conditionData))
                {
                    errMsg = string.Format("已存在条件“{0}”", existsCondition.ToString());

                    return false;
                }

                if (existsCondition.IsConflict(conditionData, out errMsg))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// 验证左操作数是否为有效属性表达式，右操作数是否为有效数值
        /// </summary>
        /// <param name="caller">调用者实体对象（验证冲突时跳过该对象）</param>
        /// <param name="leftOperand">左操作数，可能是属性表达式</param>
        /// <param name="operatorType">运算符</param>
        /// <param name="rightOperand">右操作数</param>
        /// <param name="errMsg">错误信息</param>
        /// <returns>是否有效验证</returns>
        public bool ValidateCondition(object caller, string leftOperand, NetExtension.LogicOperatorType operatorType, string rightOperand, out string errMsg)
        {
            #region 验证条件表达式
            // First checks the left operand as a property expression for this component type. A
            // non-empty errMsg from any check in this region makes the condition invalid.
            if (ComponentMethod.ValidatePropertyExpression(_componentType, leftOperand, out errMsg))
            {
                // A left operand that is exactly one bracketed name, with no brackets inside, is a
                // plain property whose value type limits the operator and right operand. Anything
                // else is treated as a formula with a numeric result.
                if (Regex.IsMatch(leftOperand, @"^\[[^\[\]]+\]$"))
                {
                    string property_name = leftOperand.Trim(new char[] { '[', ']' });

                    Type ValueType;
                    ComponentPropertyValueType valueType = ComponentMethod.GetComponentPropertyType(_componentType, property_name, out ValueType);
                    // Text and enum properties may not use the four ordering operators.
                    if (valueType == ComponentPropertyValueType.String || valueType == ComponentPropertyValueType.Enum)
                    {
                        switch (operatorType)
                        {
                            case NetExtension.LogicOperatorType.LessOrEqual:
                            case NetExtension.LogicOperatorType.Less:
                            case NetExtension.LogicOperatorType.Greater:
                            case NetExtension.LogicOperatorType.GreaterOrEqual:
                                errMsg = string.Format("属性“{0}”为字符型属性，不支持“{1}”类型的运算符！"
                                    , property_name, NetExtension.MathEx.GetLogicOperatorDisplayText(operatorType));
                                break;
                        }
                    }
                    else if (valueType == ComponentPropertyValueType.Numeric)
                    {
                        // Numeric properties need a numeric right operand and an operator that
                        // MathEx accepts as numeric.
                        if (!NetExtension.StringOperate.IsNumeric(rightOperand))
                        {
                            errMsg = string.Format("属性“{0}”为数值型属性，所以右操作数必须为数值！", property_name);
                        }
                        else if (!NetExtension.MathEx.IsNumLogicOperatorType(operatorType))
                        {
                            errMsg = string.Format("属性“{0}”为数值型属性，不支持“{1}”类型的运算符！", property_name, NetExtension.MathEx.GetLogicOperatorDisplayText(operatorType));
                        }
                    }
                    else if (valueType == ComponentPropertyValueType.Boolean)
                    {
                        // Boolean right operands must equal the text of true.ToString() or
                        // false.ToString(), that is "True" or "False", and only equal or not-equal
                        // is allowed.
                        if (rightOperand != true.ToString() && rightOperand != false.ToString())
                        {
                            errMsg = string.Format("属性“{0}”为布尔型属性，所以右操作数必须为“{1}”或“{2}”！", property_name, true.ToString(), false.ToString());
                        }
                        else if (operatorType != NetExtension.LogicOperatorType.Equal
                            && operatorType != NetExtension.LogicOperatorType.NoEqual)
                        {
                            errMsg = string.Format("属性“{0}”为布尔型属性，所以运算符必须为“＝”或“≠”！", property_name);
                        }
                    }
                }
                else if (!NetExtension.StringOperate.IsNumeric(rightOperand))
                {
                    errMsg = string.Format("表达式“{0}”计算结果为数值型属性，所以右操作数必须为数值！", leftOperand);
                }
            }

            if (errMsg.Length > 0)
            {
                return false;
            }
            #endregion

            #region 验证与已存在的匹配条件是否存在冲突
            // The caller is skipped so that an expression being edited is not compared with
            // itself. Otherwise the same equal and conflict checks as the other overload apply,
            // using the proposed parts instead of an expression object.
            foreach (LogicExpression condition in lisCondition)
            {
                if (caller == condition || leftOperand != condition.LeftOperand)
                {
                    continue;
                }

                if (condition.Equals(leftOperand, operatorType, rightOperand))
                {
                    errMsg = string.Format("已存在条件“{0}”", condition.ToString());
                    return false;
                }

                if (condition.IsConflict(leftOperand, operatorType, rightOperand, out errMsg))
                {
                    return false;
                }
            }
            #endregion

            return true;
        }
        #region internal
        /// <summary>
        /// 重新排序
        /// </summary>
        internal void Sort()
        {
            // Puts conditions and IDs into their natural order, which fixes the result of
            // CompareTo's position-by-position comparison.
            lisCondition.Sort();

            lisItemId.Sort();
        }
        #endregion
    }
}
