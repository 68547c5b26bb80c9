/*
 * Holds an ordered list of valve deduction formulas, each tied to a valve type, a cross-section
 * type and an optional condition, and computes the deduction for an air duct valve. Calculate
 * walks the list in order and looks only at entries whose ValveType equals the valve's. It stops
 * at the first 圆形 or 矩形 entry that fits the valve's diameter and whose condition holds, and
 * otherwise falls back to the last passing 通用 entry it saw. A condition is checked by replacing
 * property names in it with the valve's values and evaluating the result with & and | as
 * operators. Because this is a list, several entries may share a valve and cross-section type, so
 * their order in the XML decides which one is used.
 */
using System;
using System.ComponentModel;
using System.Xml;
using System.Xml.Serialization;
using RaldaZa.AzBase3D;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 风管阀门扣减计算公式
    /// </summary>
    public class AirDuctValveDeductDataB : CalcFormulaParam
    {
        /// <summary>
        /// 扣减计算条件
        /// </summary>
        [DisplayName("扣减计算条件")]
        [Browsable(false)]
        public string Condition
        {
            get { return this._condition; }
            // Stored trimmed, so a whitespace-only condition counts as none: Calculate skips it
            // and WriteXmlNode leaves the attribute out.
            set { this._condition = value.Trim(); }
        }

        /// <summary>
        /// 风管截面类型
        /// </summary>
        [DisplayName("风管截面类型")]
        [Browsable(false)]
        public AirDuctCrossSectionType CrossSectionType
        {
            // Fixed at construction. Calculate switches on it to decide whether the entry applies
            // to round valves, to rectangular valves, or serves as the fallback.
            get { return this._crossSecionType; }
        }

        /// <summary>
        /// 扣减计算公式的阀门类型
        /// </summary>
        [DisplayName("扣减参数的阀门类型")]
        [Browsable(true)]
        public string ValveType
        {
            get { return this._valveType; }
            set
            {
                // A blank type is refused because Calculate selects entries by comparing this
                // string exactly with the valve's ValveType.
                if (string.IsNullOrWhiteSpace(value))
                    throw new Exception("阀门类型不能为空！");
                this._valveType = value.Trim();
            }
        }

        /// <summary>
        /// 计算条件
        /// </summary>
        private string _condition = "";

        /// <summary>
        /// 风管阀门类型
        /// </summary>
        private string _valveType = "蝶阀";

        /// <summary>
        /// 风管截面类型
        /// </summary>
        private readonly AirDuctCrossSectionType _crossSecionType = AirDuctCrossSectionType.矩形;

        /// <summary>
        /// 指定截面类型对象构造类的新实例
        /// </summary>
        /// <param name="crossSectionType">风管截面类型对象</param>
        /// <param name="valveType">风管阀门类型</param>
        public AirDuctValveDeductDataB(AirDuctCrossSectionType crossSectionType, string valveType)
            : base(null, "")
        {
            // Checked before Trim is called below, so a null value gives this message rather than
            // a null reference error.
            if (string.IsNullOrWhiteSpace(valveType))
                throw new Exception("构造函数参数“valveType”不能为空！");
            this._crossSecionType = crossSectionType;
            this.ValveType = valveType.Trim();
        }

        /// <summary>
        /// 返回该实例对象的计算公式字符串和风管阀门类型
        /// </summary>
        /// <returns>该实例对象的计算公式字符串和风管阀门类型</returns>
        public override string ToString()
        {
            // For example, valve type 蝶阀 with formula 0.5 gives "蝶阀:0.5".
            return this._valveType + ":" + base.Formula;
        }
    }

    /// <summary>
    /// 风管阀门扣减计算公式管理类
    /// </summary>
    public class AirDuctValveDeductManagerB : ListConvertParamManager<AirDuctValveDeductDataB>
    {
        /// <summary>
        /// 构造默认的风管阀门扣减计算公式管理类
        /// </summary>
        public AirDuctValveDeductManagerB()
            : base("风管阀门扣减", "B")
        { }

        /// <summary>
        /// 方法重写 : 计算指定的风管阀门构件的计算工程量
        /// </summary>
        /// <param name="componentObj">用于计算的构件对象</param>
        /// <param name="quantity">基准工程量</param>
        /// <returns>当前构件的计算工程量对象</returns>
        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            if (componentObj.ComponentType != AzComponentType.风管阀门)
                return null;
            AirDuctValve airValve = componentObj as AirDuctValve;
            // The same property dictionary feeds both the condition text and the formula symbols.
            var componentProperty = airValve.GetComponentProperty();

            //从小到大尝试寻找一个公式进行计算，直到找到公式或公式都找不到为止
            AirDuctValveDeductDataB formulaData = null;
            // Fallback 通用 entry, where a later passing 通用 entry replaces an earlier one.
            AirDuctValveDeductDataB normalData = null;
            foreach (AirDuctValveDeductDataB data in this.Item)
            {
                //只考虑阀门类型相同的
                if (data.ValveType != airValve.ValveType)
                    continue;
                // Snapshot so that a 通用 entry whose condition fails can be undone without losing
                // the fallback found before it.
                AirDuctValveDeductDataB prevNormalData = normalData;

                //寻找对应的风管阀门截面类型数据
                switch (data.CrossSectionType)
                {
                    case AirDuctCrossSectionType.通用:
                        normalData = data;
                        break;
                    case AirDuctCrossSectionType.圆形:
                        // Round entries apply only to valves with a non-zero Diameter. Here
                        // continue moves to the next entry and skips the condition test.
                        if (airValve.Diameter == 0)
                            continue;
                        formulaData = data;
                        break;
                    case AirDuctCrossSectionType.矩形:
                        // Rectangular entries apply only when Diameter is not positive, the
                        // reverse of the round case.
                        if (airValve.Diameter > 0)
                            continue;
                        formulaData = data;
                        break;
                }
                //找到条件匹配的公式就记录并回退
                if (!string.IsNullOrEmpty(data.Condition))
                {
                    // A failed condition skips this entry and undoes what was set from it above.
                    string newCondition = data.Condition;
                    //按字典中的属性替换得到形如“【直径】>200&(【宽度】+【深度】)<800”的字符串
                    foreach (var kv in componentProperty)
                        newCondition = newCondition.Replace(kv.Key, kv.Value);

                    //调用逻辑表达式计算引擎计算
                    if (!StringOperate.CalcSeriesLogicExpression(newCondition, '&', '|'))
                    {
                        // formulaData was null when this entry started, since the loop breaks once
                        // it is set, so clearing it removes only what this entry set.
                        formulaData = null;
                        normalData = prevNormalData;
                        continue;
                    }
                }
                // Only a round or rectangular match ends the scan, while a 通用 match keeps looking
                // for a specific one. Example: with entries 通用, 矩形 with a failing condition, and
                // 矩形 without a condition, a valve with Diameter 0 gets the third entry. Without
                // that third entry it would get the 通用 one.
                if (null != formulaData)
                    break;
            }

            //如果没有找到匹配的公式就使用通用公式
            if (null == formulaData)
                formulaData = normalData;
            // No entry matched this valve type, or every condition failed.
            if (null == formulaData)
                return null;

            KeyValuePairEx<string, double> temp = null;
            //判断公式是否直接可计算：如果整个公式是数值，那么就直接可计算！
            if (StringOperate.IsNumeric(formulaData.Formula))
            {
                // A formula that is a plain number is used as is, with the number as both text and
                // value.
                temp = new KeyValuePairEx<string, double>(formulaData.Formula, double.Parse(formulaData.Formula));

            }
            else
            {
                //计算！将符号字符转换成相应的数值字符
                string propertyValue = "";
                string formulaParam = formulaData.Formula.ToUpper();
                // Each symbol is replaced by its property value times its factor, rounded to three
                // places, and a symbol without a matching property stays as text.
                foreach (var symbol in formulaData.SymbolItem)
                {
                    if (!componentProperty.TryGetValue(symbol.Description, out propertyValue))
                        continue;
                    formulaParam = formulaParam.Replace(symbol.Name.ToUpper(), Math.Round(double.Parse(propertyValue) * symbol.Factor, 3).ToString());
                }
                //计算结果
                double calcResult = 0;
                //获取当前计算公式参数对象的计算公式字符串
                if (formulaParam.CalcSimpleStrValue3(ref calcResult))
                {
                    temp = new KeyValuePairEx<string, double>(formulaParam, calcResult);
                }
            }
            // Null when the substituted formula cannot be evaluated.
            return temp;
        }
        /// <summary>
        /// 方法重写 : 从指定的Xml节点中读取对象的数据
        /// </summary>
        /// <param name="nodeXml">Xml节点</param>
        /// <exception cref="Exception">当参数为null,则引发异常</exception>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            // The base reads its part of the node first, and entries are then rebuilt from the
            // children.
            base.ReadXmlNode(nodeXml);

            string tempValveType = "";
            AirDuctCrossSectionType tempType = AirDuctCrossSectionType.通用;
            foreach (XmlElement dataNode in nodeXml.ChildNodes)
            {
                //根据风管截面类型节点获取风管截面类型,如果不存在则跳出
                if (!Enum.TryParse<AirDuctCrossSectionType>(dataNode.GetAttribute("CrossSection"), out tempType))
                    continue;
                // GetAttribute returns an empty string for a missing attribute, so children
                // without ValveType are skipped before the constructor could reject them.
                tempValveType = dataNode.GetAttribute("ValveType");
                if (0 == tempValveType.Length)
                    continue;

                //创建风管阀门计算参数对象并读取数据
                var newData = new AirDuctValveDeductDataB(tempType , tempValveType);
                // A missing Condition attribute yields an empty string, which makes the entry
                // unconditional. It is set before the entry reads the rest of its node.
                newData.Condition = dataNode.GetAttribute("Condition");
                newData.ReadXmlNode(dataNode);
                // Appended in file order with no duplicate check, and that order is what Calculate
                // scans.
                this.Add(newData);
            }
        }

        /// <summary>
        /// 把数据写到指定的Xml节点中
        /// </summary>
        /// <param name="nodeParent">Xml节点</param>
        /// <param name="paramName">Xml节点名称</param>
        /// <returns>一个Xml节点对象</returns>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            XmlElement formulaNode = base.WriteXmlNode(nodeParent, paramName);
            foreach (var item in this.Item)
            {
                // Each entry writes itself as a Formula child, and the attributes added next are
                // what ReadXmlNode needs to rebuild it.
                var temp = item.WriteXmlNode(formulaNode, "Formula");
                temp.SetAttribute("CrossSection", item.CrossSectionType.ToString());
                temp.SetAttribute("ValveType", item.ValveType);
                // An unconditional entry gets no Condition attribute, which reads back as an empty
                // condition.
                if (item.Condition.Length > 0)
                {
                    temp.SetAttribute("Condition", item.Condition);
                }
            }
            return formulaNode;
        }

        /// <summary>
        /// 方法重写 : 获取当前类的一个新实例
        /// </summary>
        /// <returns>当前类的一个新实例</returns>
        protected override ICalcParam GetInstance()
        {
            // Returns an empty manager with the default name and code.
            return new AirDuctValveDeductManagerB();
        }
    }
}
