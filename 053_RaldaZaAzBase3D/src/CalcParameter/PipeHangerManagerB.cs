/*
 * Computes pipe support quantities by looking up a factor by pipe diameter in a dictionary of
 * PipeHangerDataB rows keyed by diameter. Calculate handles electric pipe components only and
 * multiplies the length by the factor of the row whose key equals the pipe diameter. ReadXmlNode
 * and WriteXmlNode map the rows to Factor elements under the base class's parameter node.
 */
using System.Xml;
using RaldaZa.NetExtension.DataEx;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 配管支架工料计算管理对象（电气、给排水）
    /// </summary>
    public class PipeHangerManagerB : DictionaryConvertParamManager<double, PipeHangerDataB>
    {
        /// <summary>
        /// 初始化配管计算对象
        /// </summary>
        public PipeHangerManagerB()
            : base("配管支架", "B")
        { }
        /// <summary>
        /// 计算构件工料(不存储中间数据)
        /// </summary>
        /// <param name="componentObj">定额子目</param>
        /// <returns>计算结果（key为计算表达式，value为计算出来的结果）</returns>
        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            // Only 配管 components are handled; they are cast to ElectricPipe to read their
            // diameter.
            if (componentObj.ComponentType != AzComponentType.配管)
                return null;
            ElectricPipe wdPipeComponent = (ElectricPipe)componentObj;

            // The key must equal the pipe diameter exactly; a diameter that falls between table
            // rows returns null, with no interpolation.
            if (Contains(wdPipeComponent.Diameter))
            {
                KeyValuePairEx<string, double> returnValue = new KeyValuePairEx<string, double>();

                // e.g. quantity 20 and factor 0.149 give the key "20*0.149" and the value 2.98.
                double unitValue = GetData(wdPipeComponent.Diameter).Factor;
                returnValue.Key = quantity.ToString() + "*" + unitValue.ToString();
                returnValue.Value = quantity * unitValue;

                return returnValue;
            }
            else
            {
                return null;
            }
        }

        #region 管理器方法

        /// <summary>
        /// 添加一个数据对象
        /// </summary>
        /// <param name="hangerData">数据对象</param>
        public override bool Add(PipeHangerDataB hangerData)
        {
            // The key is the diameter after the setter's rounding.
            return Add(hangerData.Diameter, hangerData);
        }

        /// <summary>
        /// 获取最大的管径值
        /// </summary>
        public double GetMaxDiameter()
        {
            // Linear scan over all rows; an empty table returns 0.
            double returnValue = 0;
            foreach (PipeHangerDataB data in Item)
            {
                if (data.Diameter > returnValue)
                    returnValue = data.Diameter;
            }
            return returnValue;
        }

        /// <summary>
        /// 读入xml节点数据
        /// </summary>
        /// <param name="nodeXml">xml节点数据</param>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            // The base reads CodeName before any rows are added.
            base.ReadXmlNode(nodeXml);

            double value = 0;
            foreach (XmlElement xe_valueNode in nodeXml.ChildNodes)
            {
                if (!double.TryParse(xe_valueNode.GetAttribute("Diameter"), out value))
                    continue;
                PipeHangerDataB hangerData = new PipeHangerDataB();
                // The Diameter setter throws for a value not above zero, which aborts the read.
                hangerData.Diameter = value;

                // A row without a parseable Value is dropped.
                if (!double.TryParse(xe_valueNode.GetAttribute("Value"), out value))
                    continue;
                hangerData.Factor = value;
                Add(hangerData.Diameter, hangerData);
            }
        }

        /// <summary>
        /// 写出数据到xml节点
        /// </summary>
        /// <param name="nodeParent">同级节点</param>
        /// <param name="paramName">节点名（默认为"Parameter"）</param>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            XmlElement nodeElectricConduit = base.WriteXmlNode(nodeParent, paramName);

            foreach (PipeHangerDataB hangerData in Item)
            {
                XmlElement nodeFactor = nodeParent.OwnerDocument.CreateElement("Factor");
                // Written with the same attribute names ReadXmlNode looks for.
                nodeFactor.SetAttribute("Diameter", hangerData.Diameter.ToString());
                nodeFactor.SetAttribute("Value", hangerData.Factor.ToString());
                nodeElectricConduit.AppendChild(nodeFactor);
            }

            return nodeElectricConduit;
        }

        protected override ICalcParam GetInstance()
        {
            return new PipeHangerManagerB();
        }

        public override bool Insert(PipeHangerDataB curData, PipeHangerDataB newData, bool isAfter = false)
        {
            // The new row is keyed by its diameter.
            return Insert(curData, newData.Diameter, newData, isAfter);
        }

        #endregion
    }
}
