/*
 * Keeps output parameters keyed by their PropertyId and adds one replacement formula that is
 * stored with them in XML. Add and Remove take the key from the parameter itself, and ReadXmlNode
 * and WriteXmlNode extend the base serialization with the formula. Formula stays null until
 * ReadXmlNode has run.
 */
using System.Collections.Generic;
using System.Xml;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.BaseData
{
    /// <summary>
    /// 构件参数公式类数据管理类的抽像类
    /// </summary>
    public abstract class ExternalFormulaManager<T> : DictionaryConvertParamManager<int, T>, IConvertParam, ICalcParam, ICalcXml where T : ExternalConvertParam
    {
        private CalcFormulaParam _formula;

        /// <summary>
        /// 获取构件属性替换公式
        /// </summary>
        public MathFormula Formula { get { return _formula; } }

        #region 构造器

        /// <summary>
        /// 构造当前类的新实例
        /// </summary>
        public ExternalFormulaManager(string dataName, string formatType) : base(dataName, formatType) { }

        #endregion

        #region  方法

        /// <summary>
        /// 添加输出参数
        /// </summary>
        public override bool Add(T data)
        {
            // The key is always the parameter's own PropertyId, so two parameters with the same id
            // compete for one slot.
            return base.Add(data.PropertyId, data);
        }

        /// <summary>
        /// 读取XmlNode数据
        /// </summary>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            base.ReadXmlNode(nodeXml);
            //读取属性替换公式相关
            XmlElement node = (XmlElement)nodeXml.SelectSingleNode("./Formula");
            if (node == null)
            { node = nodeXml; }
            // A new formula object replaces the old one on every read.
            _formula = new CalcFormulaParam(null, "");
            _formula.ReadXmlNode(node);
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
            XmlElement node = base.WriteXmlNode(nodeParent, paramName);
            // The node is appended under nodeParent before the formula is written into it as its
            // "Formula" child.
            nodeParent.AppendChild(node);
            _formula.WriteXmlNode(node, "Formula");
            return node;
        }

        #endregion
    }
}
