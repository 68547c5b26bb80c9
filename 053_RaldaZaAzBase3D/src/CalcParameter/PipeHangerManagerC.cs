/*
 * Computes pipe support quantities from a text formula held by ExternalFormulaManager, with
 * per-component settings stored as PipeHangerDataC entries keyed by component property id.
 * Calculate fetches the entry for the component's property hash, or uses default values when none
 * exists. It then substitutes length, spacing, drop height and steel weight into the formula and
 * evaluates it. ReadXmlNode and WriteXmlNode add an ExteranlParams element of ExteranlParam
 * children after the base class's XML.
 */
using System;
using System.Xml;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 配管支架工料计算管理对象（电气、给排水）
    /// </summary>
    public class PipeHangerManagerC : ExternalFormulaManager<PipeHangerDataC>
    {
        /// <summary>
        /// 初始化配管计算对象
        /// </summary>
        public PipeHangerManagerC()
            : base("配管支架", "C")
        { }
        /// <summary>
        /// 计算构件工料(不存储中间数据)
        /// </summary>
        /// <param name="componentObj">定额子目</param>
        /// <returns>计算结果（key为计算表达式，value为计算出来的结果）</returns>
        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            // Non-配管 components give null.
            if (componentObj.ComponentType != AzComponentType.配管)
                return null;
            ElectricPipe wdPipeComponent = (ElectricPipe)componentObj;

            // Components with the same property hash share one settings entry.
            int propertyId = componentObj.GetPropertyHash();
            PipeHangerDataC data = GetData(propertyId);
            // The default instance is used for this call only and is not added to the manager.
            if (data == null)
                data = new PipeHangerDataC(propertyId, componentObj.Name);

            string calcFormula = this.Formula.Formula;
            // Placeholders are the lowercase letters l, b, h and m, matched case-sensitively, and
            // every occurrence of each letter is replaced. Example: formula "l/b*m" with quantity
            // 30 and default settings gives "30【配管长】/1.5【间距】*0.617【型钢重】".
            calcFormula = calcFormula.Replace("l", quantity.ToString() + "【配管长】");
            calcFormula = calcFormula.Replace("b", data.Spacing.ToString() + "【间距】");
            calcFormula = calcFormula.Replace("h", data.ToCeilingDistance.ToString() + "【吊杆高】");
            calcFormula = calcFormula.Replace("m", data.SteelWeight.ToString() + "【型钢重】");

            double tempValue = 0;

            // On success the expanded text and the evaluated value are returned; otherwise the
            // result is null.
            if (StringOperate.CalcSimpleStrValue3(calcFormula, ref tempValue))
                return new KeyValuePairEx<string, double>(calcFormula, tempValue);
            return null;
        }

        /// <summary>
        /// 在指定数据对象前或后插入一个数据对象
        /// </summary>
        public override bool Insert(PipeHangerDataC curData, PipeHangerDataC newData, bool isAfter = false)
        {
            // The new entry is keyed by its property id.
            return Insert(curData, newData.PropertyId, newData, isAfter);
        }

        /// <summary>
        /// 读入xml节点数据
        /// </summary>
        /// <param name="nodeXml">xml节点数据</param>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            // Base data is read first; the per-component entries are optional.
            base.ReadXmlNode(nodeXml);

            // The element name must match the one WriteXmlNode writes; without that element only
            // the base data is loaded.
            XmlElement xe_exteranlParams = (XmlElement)nodeXml.SelectSingleNode("./ExteranlParams");
            if (xe_exteranlParams == null)
                return;

            int propertyId = 0;
            double value = 0;
            foreach (XmlElement xe_exteranlParam in xe_exteranlParams)
            {
                if (!int.TryParse(xe_exteranlParam.GetAttribute("PropertyId"), out propertyId))
                    continue;
                // Entries without an integer PropertyId are skipped, and for repeated ids the
                // first one read is kept.
                if (Contains(propertyId))
                    continue;

                PipeHangerDataC data = new PipeHangerDataC(propertyId, xe_exteranlParam.GetAttribute("Name"));
                // Each missing or unparseable attribute keeps its default; a parsed value not
                // above zero makes the setter throw.
                if (double.TryParse(xe_exteranlParam.GetAttribute("Spacing"), out value))
                    data.Spacing = value;
                if (double.TryParse(xe_exteranlParam.GetAttribute("SteelWeight"), out value))
                    data.SteelWeight = value;
                if (double.TryParse(xe_exteranlParam.GetAttribute("ToCeilingDistance"), out value))
                    data.ToCeilingDistance = value;

                Add(data);
            }
        }

        /// <summary>
        /// 写出数据到xml节点
        /// </summary>
        /// <param name="nodeParent">同级节点</param>
        /// <param name="paramName">节点名（默认为"Parameter"）</param>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            XmlElement nodeConduit = base.WriteXmlNode(nodeParent, paramName);
            // The ExteranlParams element is written even when there are no entries.
            XmlElement nodeExteranlParams = nodeParent.OwnerDocument.CreateElement("ExteranlParams");
            foreach (PipeHangerDataC param in Item)
            {
                XmlElement nodeExteranlParam = nodeParent.OwnerDocument.CreateElement("ExteranlParam");

                nodeExteranlParam.SetAttribute("PropertyId", param.PropertyId.ToString());
                nodeExteranlParam.SetAttribute("Name", param.Name);

                nodeExteranlParam.SetAttribute("Spacing", param.Spacing.ToString());
                nodeExteranlParam.SetAttribute("ToCeilingDistance", param.ToCeilingDistance.ToString());
                nodeExteranlParam.SetAttribute("SteelWeight", param.SteelWeight.ToString());

                nodeExteranlParams.AppendChild(nodeExteranlParam);
            }
            nodeConduit.AppendChild(nodeExteranlParams);
            return nodeConduit;
        }

        protected override ICalcParam GetInstance()
        {
            return new PipeHangerManagerC();
        }
    }
}
