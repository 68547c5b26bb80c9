/*
 * Keeps one protective-layer formula per air duct cross-section type and evaluates it for air duct
 * components. Calculate takes the entry for the duct's own cross-section, or the 通用 entry when
 * that one is absent. It replaces each formula symbol with the matching component property times
 * the symbol's factor, then replaces L with the base quantity and evaluates the text, returning
 * the substituted formula with its value. CrossSectionType is the dictionary key throughout, and
 * Add, Insert and Remove all pass it to the base. WriteXmlNode stores each entry as a
 * ProtectiveLayer child with a CrossSection attribute, which ReadXmlNode parses to rebuild the
 * key.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Xml;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 风管保护层计算公式
    /// </summary>
    public class AirDuctProtectiveLayerDataB : CalcFormulaParam
    {
        /// <summary>
        /// 风管截面类型
        /// </summary>
        public AirDuctCrossSectionType CrossSectionType
        {
            // There is no setter, because the manager passes this value as the dictionary key in
            // Add, Insert and Remove, so it stays what the constructor received.
            get { return this._crossSectionType; }
        }

        /// <summary>
        /// 风管截面类型
        /// </summary>
        private readonly AirDuctCrossSectionType _crossSectionType = AirDuctCrossSectionType.通用;

        /// <summary>
        /// 指定截面类型和计算公式符号数组构造类的新实例
        /// </summary>
        /// <param name="crossSectionType">风管截面类型</param>
        /// <param name="symbols">计算公式中的符号数组</param>
        public AirDuctProtectiveLayerDataB(AirDuctCrossSectionType crossSectionType, MathSymbol[] symbols)
            : base(symbols, "")
        {
            // ReadXmlNode builds entries with null symbols and then lets each entry read its own
            // XML node.
            this._crossSectionType = crossSectionType;
        }
    }

    /// <summary>
    /// 风管保护层计算公式管理类
    /// </summary>
    public class AirDuctProtectiveLayerManagerB : DictionaryConvertParamManager<AirDuctCrossSectionType, AirDuctProtectiveLayerDataB>
    {
        /// <summary>
        /// 构造默认的风管保护层计算公式管理类
        /// </summary>
        public AirDuctProtectiveLayerManagerB()
            : base("风管保护层", "B")
        { }

        /// <summary>
        /// 如果不存在当前风管截面类型的计算公式参数对象,就加入指定的计算公式参数对象,否则不加入并返回 false
        /// </summary>
        /// <param name="data">计算公式参数对象</param>
        /// <returns>如果成功加入计算公式参数对象返回 true 否则返回 false</returns>
        public override bool Add(AirDuctProtectiveLayerDataB data)
        {
            // 判断要加入的计算公式参数对象是否存在

            return Add(data.CrossSectionType, data);
        }
        /// <summary>
        /// 方法重写 : 计算指定的风管构件的计算工程量
        /// </summary>
        /// <param name="componentData">用于计算的构件对象</param>
        /// <param name="quantity">基准工程量</param>
        /// <returns>当前构件的计算工程量对象</returns>
        public override KeyValuePairEx<string, double> Calculate(AzComponent componentData, double quantity)
        {
            //检测构件类型
            if (componentData.ComponentType != AzComponentType.风管)
                return null;
            //获取风管构件
            var airDuct = componentData as AirDuct;
            //获取截面类型指定的工程量计算参数对象
            var airDuctProtectiveLayerData = GetData(airDuct.CrossSectionType) ?? GetData(AirDuctCrossSectionType.通用);
            // Neither the duct's cross-section nor 通用 has an entry, so no quantity is produced.
            if (null == airDuctProtectiveLayerData)
                return null;
            //获取风管构件的属性数值字典
            var componentPropertys = airDuct.GetComponentProperty();
            //计算值
            string propertyValue = "";
            //获取用于计算的公式字符串
            string formulaParam = airDuctProtectiveLayerData.Formula.ToUpper();
            // Formula and symbol names are both upper-cased, so matching ignores case. For
            // example, a symbol A with factor 0.001 and a property value of 500 turns "(A+B)*2*L"
            // into "(0.5+B)*2*L". A symbol whose description is not a property key stays as text
            // for the evaluator.
            foreach (var symbol in airDuctProtectiveLayerData.SymbolItem)
            {
                //尝试根据符号的描述获取相应的属性字符串,如果不能成功获取,就跳过替换符号字符
                if (!componentPropertys.TryGetValue(symbol.Description, out propertyValue))
                    continue;
                //使用获取到的属性值乘以系数后替换原来的符号字符串
                formulaParam = formulaParam.Replace(symbol.Name.ToUpper(), Math.Round(Convert.ToDouble(propertyValue) * symbol.Factor, 3).ToString());
            }
            // Runs after the symbol pass. In the example above, with B replaced by 0.3 and a base
            // quantity of 12, the text becomes "(0.5+0.3)*2*12", which evaluates to 19.2.
            formulaParam = formulaParam.Replace("L", quantity.ToString());
            //计算结果
            double calcResult = 0;
            //获取当前计算公式参数对象的计算公式字符串
            if (formulaParam.CalcSimpleStrValue3(ref calcResult))
                return new KeyValuePairEx<string, double>(formulaParam, calcResult);
            else
                return null;
        }

        /// <summary>
        /// 方法重写 : 当前截面类型对象集中含有指定的当前对象时,加入指定的计算公式参数对象,否则不加入并返回 false
        /// </summary>
        /// <param name="curData">要加入到指定的对象定位对象</param>
        /// <param name="newData">要加入的计算公式参数对象</param>
        /// <param name="isAfter">判断是否加入到定位对象之后</param>
        /// <returns>成功加入返回 true 失败返回 false</returns>
        public override bool Insert(AirDuctProtectiveLayerDataB curData, AirDuctProtectiveLayerDataB newData, bool isAfter = false)
        {
            // The new entry's own cross-section type becomes its key, and curData only marks the
            // position.
            return base.Insert(curData, newData.CrossSectionType, newData, isAfter);
        }
        /// <summary>
        /// 方法重写 : 从指定的Xml节点中读取对象的数据
        /// </summary>
        /// <param name="nodeXml">Xml节点</param>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            // The base reads its own part of the node before the per-type children are parsed.
            base.ReadXmlNode(nodeXml);

            AirDuctCrossSectionType tempType = AirDuctCrossSectionType.通用;
            foreach (XmlElement dataNode in nodeXml.ChildNodes)
            {
                //根据风管截面类型节点获取风管截面类型,如果不存在则跳出
                if (!Enum.TryParse<AirDuctCrossSectionType>(dataNode.GetAttribute("CrossSection"), out tempType))
                    continue;
                // The first child for a cross-section type wins, and later children with the same
                // type or a type already held are ignored.
                if (Contains(tempType))
                    continue;
                //创建风管计算参数对象并读取数据
                var newData = new AirDuctProtectiveLayerDataB(tempType, null);
                newData.ReadXmlNode(dataNode);
                // Keyed by the cross-section type parsed from the CrossSection attribute, which
                // the constructor stored.
                Add(newData);
            }

        }
        /// <summary>
        /// 方法重写 : 如果含有当前计算公式对象则移除,否则不移除并返回 false
        /// </summary>
        /// <param name="data">要移除的计算公式对象</param>
        /// <returns>成功移除返回 true 失败返回 false</returns>
        public override bool Remove(AirDuctProtectiveLayerDataB data)
        {
            // Removal goes by key, so whichever entry holds this cross-section type is removed,
            // not necessarily this instance.
            return base.Remove(data.CrossSectionType);
        }

        /// <summary>
        /// 把数据写到指定的Xml节点中
        /// </summary>
        /// <param name="nodeParent">Xml节点</param>
        /// <param name="paramName">Xml节点名称</param>
        /// <returns>一个Xml节点对象</returns>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            // The base creates the container node, and each entry becomes a child of it.
            XmlElement formulaNode = base.WriteXmlNode(nodeParent, paramName);
            foreach (var item in this.Item)
            {
                var temp = item.WriteXmlNode(formulaNode, "ProtectiveLayer");
                XmlAttribute attInsert = nodeParent.OwnerDocument.CreateAttribute("CrossSection");
                attInsert.Value = item.CrossSectionType.ToString();
                // CrossSection is placed ahead of the attributes the entry wrote itself, and
                // ReadXmlNode reads it by name to restore the key.
                temp.Attributes.InsertBefore(attInsert, temp.Attributes[0]);
            }
            return formulaNode;
        }

        /// <summary>
        /// 方法重写 : 获取当前类的一个新实例
        /// </summary>
        /// <returns>当前类的一个新实例</returns>
        protected override ICalcParam GetInstance()
        {
            // Returns an empty manager with the default name and code, not a copy of this one's
            // entries.
            return new AirDuctProtectiveLayerManagerB();
        }
    }
}
