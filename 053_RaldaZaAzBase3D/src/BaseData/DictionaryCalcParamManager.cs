/*
 * Base for calculation parameters whose entries live in a keyed dictionary inherited from
 * DataDictionaryManager. Each instance has a data name and format type fixed at construction, plus
 * an editable code name. CopyFrom copies through XML: the source writes itself into a scratch
 * XmlDocument, this object is emptied, and the node is read back through the virtual ReadXmlNode.
 * Subclasses that extend WriteXmlNode and ReadXmlNode therefore get their entries copied as well.
 * DeepClone combines this with the subclass factory GetInstance.
 */
using System;
using System.Xml;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.BaseData
{
    /// <summary>
    /// 以字典方式存储数据的计算参数管理对象
    /// </summary>
    public abstract class DictionaryCalcParamManager<TKey, TValue> : DataDictionaryManager<TKey, TValue>, ICalcParam, ICalcXml
    {
        /// <summary>
        /// 添加一个数据对象
        /// </summary>
        /// <param name="data">数据对象</param>
        public abstract override bool Add(TValue data);

        /// <summary>
        /// 创建一个同类型的新对象
        /// </summary>
        protected abstract ICalcParam GetInstance();

        /// <summary>
        /// 定额代码名
        /// </summary>
        public string CodeName
        {
            get { return _codeName; }
            set
            {
                // Trimmed on set; a null value throws NullReferenceException from Trim.
                _codeName = value.Trim();
            }
        }

        /// <summary>
        /// 参数名
        /// </summary>
        public string DataName
        {
            get { return _dataName; }
        }

        /// <summary>
        /// 类型名
        /// </summary>
        public string FormatType
        {
            get { return _formatType; }
        }

        /// <summary>
        /// 定额代码字符
        /// </summary>
        private string _codeName = "";

        /// <summary>
        /// 参数名
        /// </summary>
        private readonly string _dataName = "";

        /// <summary>
        /// 类型名
        /// </summary>
        private readonly string _formatType = "";

        /// <summary>
        /// 初始化数据对象
        /// </summary>
        /// <param name="dataName">数据名</param>
        /// <param name="formatType">格式类型</param>
        public DictionaryCalcParamManager(string dataName, string formatType)
        {
            // Both names must contain a non-whitespace character and are stored trimmed, so " 管道保温
            // " becomes "管道保温".
            if (string.IsNullOrWhiteSpace(dataName))
                throw new Exception("构造函数参数“dataName”不能为空！");
            if (string.IsNullOrWhiteSpace(formatType))
                throw new Exception("构造函数参数“formatType”不能为空！");
            _dataName = dataName.Trim();
            _formatType = formatType.Trim();
        }

        /// <summary>
        /// 从同类型的参数对象复制数据
        /// </summary>
        /// <param name="otherCalcParam">参数对象</param>
        public bool CopyFrom(ICalcParam otherCalcParam)
        {
            // The runtime types must match exactly, not just share a base, because this object's
            // own ReadXmlNode override reads the source's XML back.
            if (otherCalcParam.GetType() != GetType())
                return false;

            XmlDocument xmlDoc = new XmlDocument();
            XmlElement nodeRoot = xmlDoc.CreateElement("CalculateParameter");
            // The root element is never attached to xmlDoc; it only supplies OwnerDocument for the
            // nodes the source creates.
            XmlElement nodeParam = ((ICalcXml)otherCalcParam).WriteXmlNode(nodeRoot, "Parameter");
            // Existing entries are removed before the read, so the result holds only the source's
            // entries.
            base.Clear();
            ReadXmlNode(nodeParam);
            return true;
        }

        /// <summary>
        /// 深度复制当前对象
        /// </summary>
        public ICalcParam DeepClone()
        {
            ICalcParam param = GetInstance();
            // GetInstance returns the same concrete type, so CopyFrom passes its type check; null
            // comes back only if a subclass factory yields another type.
            if (param.CopyFrom(this))
                return param;
            return null;
        }

        /// <summary>
        /// 读入xml节点数据
        /// </summary>
        /// <param name="nodeXml">xml节点数据</param>
        public virtual void ReadXmlNode(XmlElement nodeXml)
        {
            // Reads only CodeName; DataName and FormatType keep their constructor values, and a
            // missing attribute gives an empty code name.
            _codeName = nodeXml.GetAttribute("CodeName");
        }

        public override string ToString()
        {
            // Gives e.g. "管道保温(B),3" for three entries.
            return _dataName + "(" + _formatType + ")," + Item.Count.ToString();
        }

        /// <summary>
        /// 写出数据到xml节点
        /// </summary>
        /// <param name="nodeParent">同级节点</param>
        /// <param name="paramName">节点名（默认为"Parameter"）</param>
        public virtual XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            // Writes the three name attributes and appends the node to nodeParent; subclasses call
            // this first and add their entries as children of the returned node.
            XmlElement nodeParam = nodeParent.OwnerDocument.CreateElement(paramName);
            nodeParam.SetAttribute("DataName", _dataName);
            nodeParam.SetAttribute("FormatType", _formatType);
            nodeParam.SetAttribute("CodeName", _codeName);
            nodeParent.AppendChild(nodeParam);
            return nodeParam;
        }

        /// <summary>
        /// Explicit interface member that forwards to the inherited dictionary Clear.
        /// </summary>
        void ICalcParam.Clear()
        {
            base.Clear();
        }
    }
}
