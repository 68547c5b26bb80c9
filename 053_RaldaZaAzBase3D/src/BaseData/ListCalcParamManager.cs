/*
 * Base for calculation parameters whose entries live in a list inherited from DataListManager. It
 * mirrors the dictionary-based manager: a fixed data name and format type, an editable code name,
 * and copying done by an XML round trip. In that round trip the source writes itself to a scratch
 * document and this object clears itself and reads the node back. Because ReadXmlNode and
 * WriteXmlNode are virtual, subclass entries travel through the same path, and DeepClone uses the
 * GetInstance factory for the target.
 */
using System;
using System.Xml;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.BaseData
{
    /// <summary>
    /// 以列表方式存储数据的计算参数管理对象
    /// </summary>
    public abstract class ListCalcParamManager<T> : DataListManager<T>, ICalcParam, ICalcXml
    {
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
        public ListCalcParamManager(string dataName, string formatType)
        {
            // Whitespace-only or empty names throw; accepted names are stored trimmed.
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
            // Requires the exact same runtime type, since this object's ReadXmlNode must
            // understand the XML the source writes.
            if (otherCalcParam.GetType() != GetType())
                return false;

            XmlDocument xmlDoc = new XmlDocument();
            XmlElement nodeRoot = xmlDoc.CreateElement("CalculateParameter");
            // The scratch root stays detached from xmlDoc and only provides OwnerDocument for the
            // source's nodes.
            XmlElement nodeParam = ((ICalcXml)otherCalcParam).WriteXmlNode(nodeRoot, "Parameter");
            // Clearing before the read keeps old entries from surviving alongside the copied ones.
            Clear();
            ReadXmlNode(nodeParam);
            return true;
        }

        /// <summary>
        /// 深度复制当前对象
        /// </summary>
        public ICalcParam DeepClone()
        {
            ICalcParam param = GetInstance();
            // The fresh instance has the same type, so CopyFrom succeeds unless a subclass factory
            // returns a different type.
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
            // Only CodeName is read here; an absent attribute yields an empty string.
            _codeName = nodeXml.GetAttribute("CodeName");
        }

        public override string ToString()
        {
            // Formats as "name(type),count".
            return _dataName + "(" + _formatType + ")," + Item.Count.ToString();
        }

        /// <summary>
        /// 写出数据到xml节点
        /// </summary>
        /// <param name="nodeParent">同级节点</param>
        /// <param name="paramName">节点名（默认为"Parameter"）</param>
        public virtual XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            // Subclasses call this first and append their own children to the returned node.
            XmlElement nodeParam = nodeParent.OwnerDocument.CreateElement(paramName);
            nodeParam.SetAttribute("DataName", _dataName);
            nodeParam.SetAttribute("FormatType", _formatType);
            nodeParam.SetAttribute("CodeName", _codeName);
            nodeParent.AppendChild(nodeParam);
            return nodeParam;
        }
    }
}
