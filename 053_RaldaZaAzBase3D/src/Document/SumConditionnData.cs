/*
 * Holds the sum conditions of one component type and uses them to group components. Conditions are
 * stored twice: in a sorted flat list exposed read-only as Item, and in a dictionary grouping them
 * by left-operand formula. AddConditionWithoutCheck and RemoveCondition keep these two in step.
 * Match checks a component against the groups: within a group the first passing condition is
 * enough, and every group whose properties the component has must pass. Properties neither covered
 * by a condition nor excluded become equality conditions of the returned SumConditionMatch.
 * GetDisplayName fills the DisplayNameFormat template with a component's property values.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;
using System.Collections.ObjectModel;
using RaldaZa.AzBase3D.BaseData;

namespace RaldaZa.AzBase3D.Document
{
    /// <summary>
    /// 构件统计条件数据类
    /// </summary>
    public class SumConditionnData
    {
        #region 字段
        /// <summary>
        /// Property names left out of the equality conditions that Match builds from the remaining
        /// properties; the names "构件类型" and "构件名称" have extra effects in Match.
        /// </summary>
        private readonly HashSet<string> _excludeProperties = new HashSet<string>();
        /// <summary>
        /// All conditions, re-sorted after every insert; they are the same objects as those in
        /// dicCondition.
        /// </summary>
        private readonly List<LogicExpression> lisCondition = new List<LogicExpression>();
        /// <summary>
        /// Key is a condition's LeftOperand text exactly as given, so formulas differing only in
        /// spacing form separate groups. A group's list is removed as soon as it becomes empty.
        /// </summary>
        private readonly Dictionary<string, List<LogicExpression>> dicCondition = new Dictionary<string, List<LogicExpression>>();
        /// <summary>
        /// Read-only wrapper over lisCondition, created in the constructor; it shows later
        /// additions and removals rather than a snapshot.
        /// </summary>
        private readonly ReadOnlyCollection<LogicExpression> _item;
        private string _displayNameFormat = "";
        private readonly AzComponentType _componentType = AzComponentType.未定义;
        public AzComponentType ComponentType
        {
            get
            {
                return _componentType;
            }
        }
        /// <summary>
        /// 统计明细“构件名称”列构成格式
        /// </summary>
        public string DisplayNameFormat
        {
            get
            {
                return _displayNameFormat;
            }
            set
            {
                // Blank or whitespace-only input is stored as "", which the callers treat as no
                // format.
                if (string.IsNullOrWhiteSpace(value))
                {
                    _displayNameFormat = "";
                }
                else
                {
                    value = value.Trim();
                    // Names are checked against the property dictionary of a newly created
                    // component of this type.
                    var dicProperty = ComponentMethod.CreateComponent(_componentType).GetComponentProperty();
                    // Each square-bracket token must enclose exactly one property name with no
                    // nested brackets or braces, e.g. "X[宽度(mm)]" checks "宽度(mm)".
                    MatchCollection matches = Regex.Matches(value, @"\[[^\[\]\{\}]+\]");
                    foreach (Match match in matches)
                    {
                        string strProperty = match.Value.Trim('[', ']');
                        if (!dicProperty.ContainsKey(strProperty))
                        {
                            throw new Exception(string.Format("“{0}”构件不存在名为“{1}”的属性！", _componentType.ToString(), strProperty));
                        }
                    }
                    // Inside each brace group, every match of AzRegex.RgxPropertyName must be a
                    // property name. All checks run before the assignment, so a rejected value
                    // leaves the old format in place.
                    MatchCollection matchesProperty = Regex.Matches(value, @"\{[^\[\]\{\}]+\}");
                    foreach (Match match in matchesProperty)
                    {
                        matches = AzRegex.RgxPropertyName.Matches(match.Value);
                        foreach (Match match2 in matches)
                        {
                            if (!dicProperty.ContainsKey(match2.Value))
                            {
                                throw new Exception(string.Format("“{0}”构件不存在名为“{1}”的属性！", _componentType.ToString(), match2.Value));
                            }
                        }
                    }
                    _displayNameFormat = value;
                }
            }
        }
        /// <summary>
        /// 被排除的构件属性
        /// </summary>
        public HashSet<string> ExcludeProperties
        {
            get
            {
                return _excludeProperties;
            }
        }
        /// <summary>
        /// 构件统计条件列表
        /// </summary>
        public ReadOnlyCollection<LogicExpression> Item
        {
            get
            {
                return _item;
            }
        }
        #endregion

        #region 构造函数
        public SumConditionnData(AzComponentType componentType)
        {
            // 未定义 is refused, so every instance is tied to a real component type; the property
            // lookups in DisplayNameFormat, AddCondition and Match need one.
            if (componentType == AzComponentType.未定义)
            {
                throw new Exception("构造函数参数“componentType”不能为“AzComponentType.未定义”！");
            }
            _componentType = componentType;
            _item = new ReadOnlyCollection<LogicExpression>(lisCondition);
        }
        #endregion

        #region 公有方法
        /// <summary>
        /// 添加新的构件统计条件
        /// </summary>
        /// <param name="condition"></param>
        public void AddCondition(LogicExpression condition)
        {
            // Validates before anything is stored. It rejects an equal condition, a left operand
            // without property symbols and a formula that cannot be evaluated.
            if (lisCondition.Contains(condition)) throw new Exception("当前列表中已存在该条件！");
            List<string> propertySymbols = GetPropertySymbols(condition.LeftOperand);
            // The left operand must contain at least one letter run: "100" fails, while "L*2"
            // passes.
            if (propertySymbols.Count == 0) throw new Exception("方法参数“condition.LeftOperand”属性为常数表达式，无法充当条件运算左操作数！");
            string formula = condition.LeftOperand;
            var dicProperty = ComponentMethod.CreateComponent(_componentType).GetComponentProperty();
            // Symbols come longest first, so for "LW+L" the symbol "LW" is replaced before "L" and
            // is not broken by the shorter one. Each symbol that is not a math operator maps
            // through BaseConfig to a full property name, and that name's value in a default
            // component's dictionary replaces it, giving a concrete test formula.
            foreach (string propertySymbol in propertySymbols)
            {
                if (StringOperate.IsMathOperator(propertySymbol)) continue;
                string strPropertyName = dicProperty[BaseConfig.GetPropertyNameByAbbreviation(propertySymbol)];
                formula = formula.Replace(propertySymbol, strPropertyName);
            }
            string strLogicFormula = condition.GetLogicFormula(formula);
            bool blnResult = false;
            // Only whether the formula can be evaluated matters; its true or false outcome is
            // ignored.
            if (!StringOperate.CalcLogicExpression(strLogicFormula, out blnResult))
            {
                throw new Exception(string.Format("无法添加给定的条件，因为经运算测试的表达式“{0}”无法运算！", strLogicFormula));
            }
            // Stores the condition in both views; false means its group already holds an equal
            // condition.
            if (!AddConditionWithoutCheck(condition))
            {
                throw new Exception(string.Format("当前类型的构件已存在条件“{0}”！", condition.ToString()));
            }
        }
        /// <summary>
        /// 删除所有统计条件和附加统计项
        /// </summary>
        public void Clear()
        {
            // Resets everything except the component type, leaving an empty instance.
            _displayNameFormat = "";
            _excludeProperties.Clear();
            lisCondition.Clear();
            dicCondition.Clear();
        }
        /// <summary>
        /// 获取统计明细表“构件名称”列显示的字符串
        /// </summary>
        /// <param name="componentObj"></param>
        /// <returns></returns>
        public string GetDisplayName(Component.AzComponent componentObj)
        {
            // A component of another type, or an empty format, yields "".
            if (componentObj.ComponentType != _componentType
                || string.IsNullOrEmpty(_displayNameFormat))
            {
                return "";
            }
            string strNameFormat = _displayNameFormat;
            // The working copy has the AzRegex.RgxConditionFormat parts removed, while property
            // tokens are still taken from the full format below; replacing a token that sat inside
            // a removed part finds nothing.
            strNameFormat = AzRegex.RgxConditionFormat.Replace(strNameFormat, "");
            var dicComponentProperty = componentObj.GetComponentProperty();
            // For 风管 only the size properties that fit the cross-section stay: rectangular ducts
            // drop the nominal diameter, other shapes drop width and height. Match does the same
            // pruning.
            if (componentObj.ComponentType == AzComponentType.风管)
            {
                var air = (Component.AirDuct)componentObj;
                if (air.CrossSectionType == AirDuctCrossSectionType.矩形)
                {
                    dicComponentProperty.Remove("公称直径(mm)");
                }
                else
                {
                    dicComponentProperty.Remove("宽度(mm)");
                    dicComponentProperty.Remove("高度(mm)");
                }
            }
            MatchCollection matchesProperty = AzRegex.RgxPropertyFormat.Matches(_displayNameFormat);
            foreach (Match match in matchesProperty)
            {
                string tempVal;
                // The first and last characters of a token are its delimiters, so "[宽度(mm)]" gives
                // "宽度(mm)".
                string strPropertyName = match.Value.Substring(1, match.Value.Length - 2);
                // A property the component lacks leaves tempVal null, and string.Replace with a
                // null replacement deletes the token, so it vanishes from the name.
                dicComponentProperty.TryGetValue(strPropertyName, out tempVal);
                strNameFormat = strNameFormat.Replace(match.Value, tempVal);
            }
            return strNameFormat;
        }

        /// <summary>
        /// 用构件统计条件匹配给定的构件，返回匹配结果对象；不匹配返回null
        /// </summary>
        /// <param name="componentData"></param>
        /// <returns></returns>
        public SumConditionMatch Match(Component.AzComponent componentData)
        {
            // A component of another type is treated like one that fails a condition.
            if (_componentType != componentData.ComponentType) return null;
            var dicComponentProperty = componentData.GetComponentProperty();
            if (componentData.ComponentType == AzComponentType.风管)
            {
                var air = (Component.AirDuct)componentData;
                if (air.CrossSectionType == AirDuctCrossSectionType.矩形)
                {
                    dicComponentProperty.Remove("公称直径(mm)");
                }
                else
                {
                    dicComponentProperty.Remove("宽度(mm)");
                    dicComponentProperty.Remove("高度(mm)");
                }
            }
            string strPropertyValue = "";
            // When "构件类型" is excluded, the result carries 未定义 instead of this type. setSupportName
            // collects the property names already covered by conditions; these are left out of the
            // equality conditions added at the end.
            var componentConfig = BaseConfig.GetComponentConfig(_componentType);
            //用来返回的匹配结果对象
            SumConditionMatch result = new SumConditionMatch(_excludeProperties.Contains("构件类型") ? AzComponentType.未定义 : _componentType, _displayNameFormat);
            //计算当前构件支持用来进行比较的构件名称
            var setSupportName = new HashSet<string>();
            //逐个属性比较值，并存储附加的统计项
            foreach (KeyValuePair<string, List<LogicExpression>> keyValue in dicCondition)
            {
                bool blnResult = true;
                string strOriFormula = keyValue.Key;//子表达式源公式
                string strLogicFormula = keyValue.Key;
                // strOriFormula gets property values substituted for evaluation, while
                // strLogicFormula gets "[name]" so that the result records the condition by
                // property name; key "L" with L naming property P of value 300 gives "300" and
                // "[P]".
                var propertiesSymbols = GetPropertySymbols(strOriFormula);
                foreach (string propertySymbol in propertiesSymbols)
                {
                    // Letter runs that StringOperate classes as math operators stay in the formula
                    // unchanged.
                    if (StringOperate.IsMathOperator(propertySymbol)) continue;
                    string strPropertyName = BaseConfig.GetPropertyNameByAbbreviation(propertySymbol);
                    // If the component lacks a property the group uses, the group is skipped
                    // rather than failed, so the component can still match.
                    if (!dicComponentProperty.TryGetValue(strPropertyName, out strPropertyValue))
                    {
                        blnResult = false;
                        break;
                    }
                    strLogicFormula = strLogicFormula.Replace(propertySymbol, "[" + strPropertyName + "]");
                    strOriFormula = strOriFormula.Replace(propertySymbol, strPropertyValue);
                    setSupportName.Add(strPropertyName);
                    // Using a property that takes part in the display name also marks "构件名称" as
                    // covered.
                    if (componentConfig.IsDisplayProperty(strPropertyName))
                    {
                        setSupportName.Add("构件名称");
                    }
                }
                if (!blnResult) continue;
                //不考虑优先级的情况，逐个条件测试，若测试通过，则认为与当前构件匹配已成功
                foreach (LogicExpression express in keyValue.Value)
                {
                    // Group conditions are tried in their sorted order. The first one that
                    // evaluates true is added to the result in its "[name]" form and ends the
                    // loop, so a group passes if any of its conditions does.
                    string formula = express.GetLogicFormula(strOriFormula);
                    if (StringOperate.CalcLogicExpression(formula, out blnResult) && blnResult)
                    {
                        result.AddCondition(new LogicExpression(strLogicFormula, express.OperatorType, express.RightOperand));
                        break;
                    }
                }
                // blnResult holds the outcome of the last evaluation; false means no condition of
                // this group passed, and the whole component is rejected, so every tested group
                // must pass.
                if (!blnResult)
                {
                    return null;
                }
            }
            // If "构件名称" is neither excluded nor covered, excluding any display property also
            // counts it as covered, so the name is not compared as a whole while one of its parts
            // is ignored.
            if (!_excludeProperties.Contains("构件名称") && !setSupportName.Contains("构件名称"))
            {
                foreach (var strExcludeProperty in _excludeProperties)
                {
                    if (!componentConfig.IsDisplayProperty(strExcludeProperty)) continue;
                    setSupportName.Add("构件名称");
                    break;
                }
            }
            // Each remaining property becomes an Equal condition on its value, so two components
            // give equal condition sets only if they agree on all of those properties; with a
            // condition on one property A and nothing excluded, properties B and C each add "[B]"
            // and "[C]" equality tests.
            foreach (var item in dicComponentProperty)
            {
                if (_excludeProperties.Contains(item.Key)) continue;
                if (setSupportName.Contains(item.Key)) continue;
                result.AddCondition(new LogicExpression("[" + item.Key + "]", LogicOperatorType.Equal, item.Value));
            }
            return result;
        }
        /// <summary>
        /// 删除统计条件
        /// </summary>
        /// <param name="condition"></param>
        /// <returns></returns>
        public bool RemoveCondition(LogicExpression condition)
        {
            // The initial list is replaced by TryGetValue. The condition leaves both views, and
            // its group is deleted once empty, so no empty list stays in dicCondition.
            List<LogicExpression> lisTemp = new List<LogicExpression>();
            if (dicCondition.TryGetValue(condition.LeftOperand, out lisTemp))
            {
                if (lisTemp.Remove(condition))
                {
                    lisCondition.Remove(condition);
                    if (lisTemp.Count == 0)
                    {
                        dicCondition.Remove(condition.LeftOperand);
                    }
                    return true;
                }
            }
            return false;
        }

        public override string ToString()
        {
            // Counts of conditions and excluded properties, e.g. "[2,1]".
            return "[" + lisCondition.Count.ToString() + "," + _excludeProperties.Count.ToString() + "]";
        }

        #endregion

        #region 内部方法
        /// <summary>
        /// 不检查冲突，不做参数合法性检查，返回结果表示是否成功添加
        /// </summary>
        /// <param name="condition"></param>
        /// <returns></returns>
        internal bool AddConditionWithoutCheck(LogicExpression condition)
        {
            // Equal conditions are looked for only within the group of the same LeftOperand. Both
            // the group and the flat list are re-sorted on each insert, which sets the order Match
            // tries conditions in and WriteToXml writes them in.
            List<LogicExpression> lisTemp = null;
            if (dicCondition.TryGetValue(condition.LeftOperand, out lisTemp))
            {
                if (lisTemp.Contains(condition))
                {
                    return false;
                }
                lisTemp.Add(condition);
                lisTemp.Sort();
            }
            else
            {
                lisTemp = new List<LogicExpression>();
                lisTemp.Add(condition);
                dicCondition.Add(condition.LeftOperand, lisTemp);
            }
            lisCondition.Add(condition);
            lisCondition.Sort();
            return true;
        }
        private bool IsCollideWithExistCondition(LogicExpression newCondition, ref string errMsg)
        {
            if (lisCondition.Count == 0) return false;
            foreach (var oldCondition in lisCondition)
            {
                if (oldCondition.LeftOperand != newCondition.LeftOperand) continue;
                //说明左操作数相同
                string strMsg = string.Format("已添加的条件“{0}”与新条件“{1}”", oldCondition.ToString(), newCondition.ToString());
                switch (oldCondition.OperatorType)
                {
                    case LogicOperatorType.Equal:
                    case LogicOperatorType.NoEqual:
                    case LogicOperatorType.NonNumericRange:
                        errMsg = strMsg + "逻辑计算结果不存在交集！";
                        return true;
                    case LogicOperatorType.Less:
                    case LogicOperatorType.Greater:
                        switch (newCondition.OperatorType)
                        {
                            case LogicOperatorType.Equal:
                            case LogicOperatorType.Less:
                            case LogicOperatorType.Greater:
                            case LogicOperatorType.NoEqual:
                            case LogicOperatorType.NonNumericRange:
                                errMsg = strMsg + "相互包含或者计算结果不存在交集！";
                                return true;
                            case LogicOperatorType.GreaterOrEqual:
                            case LogicOperatorType.LessOrEqual:
                                if (Convert.ToDouble(oldCondition.RightOperand) > Convert.ToDouble(newCondition.RightOperand))
                                {
                                    errMsg = strMsg + "计算结果不存在交集！";
                                    return true;
                                }
                                break;
                            default:
                                break;
                        }
                        break;
                    case LogicOperatorType.GreaterOrEqual:
                    case LogicOperatorType.LessOrEqual:
                        switch (newCondition.OperatorType)
                        {
                            case LogicOperatorType.GreaterOrEqual:
                            case LogicOperatorType.LessOrEqual:
                            case LogicOperatorType.Equal:
                            case LogicOperatorType.NoEqual:
                            case LogicOperatorType.NonNumericRange:
                                errMsg = strMsg + "相互包含或者计算结果不存在交集！";
                                return true;
                            case LogicOperatorType.Greater:
                            case LogicOperatorType.Less:
                                if (Convert.ToDouble(oldCondition.RightOperand) > Convert.ToDouble(newCondition.RightOperand))
                                {
                                    errMsg = strMsg + "计算结果不存在交集！";
                                    return true;
                                }
                                break;
                            default:
                                break;
                        }
                        break;
                    default:
                        break;
                }
            }
            return false;
        }
        /// <summary>
        /// Returns every run of ASCII letters in the formula, e.g. "2*ab+c" gives "ab" and "c";
        /// digits, Chinese text and operator signs are not symbols. The list is sorted longest
        /// first so that the callers' string.Replace never substitutes a short symbol inside a
        /// longer one.
        /// </summary>
        private List<string> GetPropertySymbols(string formula)
        {
            var matches = rgxSymbol.Matches(formula);
            var lisResult = new List<string>(matches.Count);
            foreach (Match match in matches)
            {
                lisResult.Add(match.Value);
            }
            // 按照从长到短排序
            lisResult.Sort(delegate (string x, string y)
            {
                return y.Length.CompareTo(x.Length);
            });
            return lisResult;
        }
        /// <summary>
        /// Matches runs of ASCII letters only; the instance is shared by all objects.
        /// </summary>
        private static readonly Regex rgxSymbol = new Regex(@"[a-zA-Z]+");

        #endregion


    }
}
