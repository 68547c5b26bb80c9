/*
 * Keeps output parameters keyed by PropertyId, together with a list of predefined symbols and a
 * list of conditional formulas read from and written to XML. Outside code sees both lists only
 * through read-only views built once in the constructor, so only ReadXmlNode changes them.
 * ReadXmlNode clears both lists and rebuilds them from the PredefineSymbol and Formulas child
 * elements. WriteXmlNode writes those elements back under the base node.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Xml;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.BaseData
{
    /// <summary>
    /// 构件参数公式类数据管理类的抽像类
    /// </summary>
    public abstract class ExternalMultipleFormulaManager<T> : DictionaryConvertParamManager<int, T> where T : ExternalConvertParam
    {
        /// <summary>
        /// Read-only views over lisSymbol and lisFormula; they follow later changes to those lists.
        /// </summary>
        private readonly ReadOnlyCollection<MathSymbol> _symbolItem;

        private readonly ReadOnlyCollection<ConditionFormulaParam> _formulaItem;

        /// <summary>
        /// 尺寸条件公式
        /// </summary>
        public ReadOnlyCollection<ConditionFormulaParam> FormulaItem
        {
            get { return _formulaItem; }
        }

        /// <summary>
        /// 预先定义的计算符号
        /// </summary>
        public ReadOnlyCollection<MathSymbol> SymbolItem
        {
            get { return _symbolItem; }
        }

        /// <summary>
        /// Both lists start with room for six items and are trimmed after each read.
        /// </summary>
        private readonly List<MathSymbol> lisSymbol = new List<MathSymbol>(6);
        private readonly List<ConditionFormulaParam> lisFormula = new List<ConditionFormulaParam>(6);

        #region 构造器

        /// <summary>
        /// 构造当前类的新实例
        /// </summary>
        public ExternalMultipleFormulaManager(string dataName, string formatType) : base(dataName, formatType)
        {
            // The views are made once; ReadXmlNode clears and refills the same lists, so the views
            // stay valid.
            _formulaItem = lisFormula.AsReadOnly();
            _symbolItem = lisSymbol.AsReadOnly();
        }
        #endregion

        #region  方法

        /// <summary>
        /// 添加输出参数
        /// </summary>
        public override bool Add(T data)
        {
            return base.Add(data.PropertyId, data);
        }

        /// <summary>
        /// 插入部件输出参数
        /// </summary>
        public override bool Insert(T curData, T newData, bool isAfter = false)
        {
            // The key is always newData's PropertyId; isAfter chooses whether it is placed before
            // or after curData.
            return base.Insert(curData, newData.PropertyId, newData, isAfter);
        }

        /// <summary>
        /// 读取XmlNode数据
        /// </summary>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            // Reading expects PredefineSymbol and Formulas child elements, because both are used
            // without a null check.
            base.ReadXmlNode(nodeXml);
            lisSymbol.Clear();
            XmlNode nodePre = nodeXml.SelectSingleNode("./PredefineSymbol");
            for (int i = 0; i <= nodePre.ChildNodes.Count - 1; i++)
            {
                XmlElement node = (XmlElement)nodePre.ChildNodes[i];
                // Factor is parsed with the current culture, the same culture that Factor.ToString
                // uses when writing, so a value written and read under one culture round-trips.
                MathSymbol symbol = new MathSymbol(node.GetAttribute("Name"), Convert.ToDouble(node.GetAttribute("Factor")));
                symbol.Description = node.GetAttribute("Description");
                lisSymbol.Add(symbol);
            }
            lisSymbol.TrimExcess();
            lisFormula.Clear();
            
            XmlNode nodeFormulas = nodeXml.SelectSingleNode("./Formulas");
            // Every child element of Formulas is read, whatever its name; each of its child
            // elements adds one property-name/value pair to the formula's conditions.
            foreach (XmlElement node in nodeFormulas.ChildNodes)
            {
                ConditionFormulaParam fp = new ConditionFormulaParam();
                fp.Formula = node.GetAttribute("Formula");
                foreach (XmlElement cnode in node.ChildNodes)
                {
                    fp.ConditionItem.Add(new KeyValuePair<string, string>(cnode.GetAttribute("PropertyName"), cnode.GetAttribute("Value")));
                }
                lisFormula.Add(fp);
            }
            lisFormula.TrimExcess();
        }

        /// <summary>
        /// 移除部件输出参数
        /// </summary>
        public override bool Remove(T data)
        {
            return base.Remove(data.PropertyId);
        }

        /// <summary>
        /// 将当前对象写入xmlNode节点(默认为<see cref="DictionaryConvertParam{TKey,TValue}.FormatType"/>)，并返回
        /// </summary>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            // The base result is used as the parent of the PredefineSymbol and Formulas elements,
            // which mirror what ReadXmlNode expects.
            XmlElement node = base.WriteXmlNode(nodeParent, paramName);
            XmlElement nodeN = nodeParent.OwnerDocument.CreateElement("PredefineSymbol");
            foreach (MathSymbol symbol in lisSymbol)
            {
                XmlElement cnodeN = nodeParent.OwnerDocument.CreateElement("Symbol");
                cnodeN.SetAttribute("Name", symbol.Name);
                cnodeN.SetAttribute("Description", symbol.Description);
                cnodeN.SetAttribute("Factor", symbol.Factor.ToString());
                nodeN.AppendChild((XmlNode)cnodeN);
            }
            node.AppendChild(nodeN);

            XmlElement nodeF = nodeParent.OwnerDocument.CreateElement("Formulas");
            foreach (ConditionFormulaParam cfp in lisFormula)
            {
                // Formulas are written as "Hanger" elements; ReadXmlNode accepts any element name,
                // so they read back unchanged.
                XmlElement cnodeF = nodeParent.OwnerDocument.CreateElement("Hanger");
                cnodeF.SetAttribute("Formula", cfp.Formula);
                foreach(KeyValuePair<string,string> pair in cfp.ConditionItem)
                {
                    XmlElement cnodec = nodeParent.OwnerDocument.CreateElement("Condition");
                    cnodec.SetAttribute("PropertyName", pair.Key);
                    cnodec.SetAttribute("Value", pair.Value); 
                    cnodeF.AppendChild((XmlNode)cnodec);
                }
                nodeF.AppendChild((XmlNode)cnodeF);
            }
            node.AppendChild(nodeF);
            return node;
        }
        #endregion
    }
}
