/*
 * Holds twenty switches that say whether the calculation formula behind each sum is shown, split
 * into four electrical, five plumbing and eleven HVAC flags. WriteToXml stores them as attributes
 * on three child elements of a new OptionsShowSumFormula element, in the order electric, plumbing,
 * HVAC. ReadFromXml expects the element that WriteToXml built and reads its children back by
 * position. A flag whose attribute is missing or unreadable keeps its current value. Because the
 * constructor sets every flag to true, a missing flag ends up shown.
 */
using System.Xml;

namespace RaldaZa.AzBase3D.Document
{
    /// <summary>
    /// Each flag is an independent auto-property with no validation and no link to the others.
    /// </summary>
    public class OptionsShowSumFormula
    {
        /// <summary>
        /// 获取或设置是否显示电气物理属性合计的计算公式
        /// </summary>
        public bool ShowElecPhysicalSumFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示电缆桥架支吊架合计的计算公式
        /// </summary>
        public bool ShowCableTrayHangerFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示电气管道支吊架合计的计算公式
        /// </summary>
        public bool ShowElecPipeHangerFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示电气管道油漆防腐合计的计算公式
        /// </summary>
        public bool ShowElecPipePaintFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示给排水物理属性合计的计算公式
        /// </summary>
        public bool ShowPlumPhysicalSumFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示给排水管道支吊架合计的计算公式
        /// </summary>
        public bool ShowPlumPipeHangerFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示给排水管道油漆防腐合计的计算公式
        /// </summary>
        public bool ShowPlumPipePaintFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示给排水管道保护层合计的计算公式
        /// </summary>
        public bool ShowPlumPipeProtectiveLayerFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示给排水管道保温合计的计算公式
        /// </summary>
        public bool ShowPlumPipeInsulateFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示暖通物理属性合计的计算公式
        /// </summary>
        public bool ShowHvacPhysicalSumFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示风管面积合计的计算公式
        /// </summary>
        public bool ShowAirDuctAreaFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示风管支吊架合计的计算公式
        /// </summary>
        public bool ShowAirDuctHangerFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示风管吊架油漆防腐合计的计算公式
        /// </summary>
        public bool ShowAirDuctHangerPaintFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示风管保温绝热合计的计算公式
        /// </summary>
        public bool ShowAirDuctInsulateFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示风管油漆防腐合计的计算公式
        /// </summary>
        public bool ShowAirDuctPaintFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示风管保护层合计的计算公式
        /// </summary>
        public bool ShowAirDuctProtectiveLayerFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示暖通管道支吊架合计的计算公式
        /// </summary>
        public bool ShowHvacPipeHangerFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示暖通管道油漆防腐合计的计算公式
        /// </summary>
        public bool ShowHvacPipePaintFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示暖通管道保护层合计的计算公式
        /// </summary>
        public bool ShowHvacPipeProtectiveLayerFormula { get; set; }
        /// <summary>
        /// 获取或设置是否显示暖通管道保温合计的计算公式
        /// </summary>
        public bool ShowHvacPipeInsulateFormula { get; set; }
        /// <summary>
        /// Every flag starts true, so a flag absent from saved XML is shown by default.
        /// </summary>
        public OptionsShowSumFormula()
        {
            this.ShowElecPhysicalSumFormula = true;
            this.ShowCableTrayHangerFormula = true;
            this.ShowElecPipeHangerFormula = true;
            this.ShowElecPipePaintFormula = true;
            this.ShowPlumPhysicalSumFormula = true;
            this.ShowPlumPipeHangerFormula = true;
            this.ShowPlumPipePaintFormula = true;
            this.ShowPlumPipeProtectiveLayerFormula = true;
            this.ShowPlumPipeInsulateFormula = true;
            this.ShowHvacPhysicalSumFormula = true;
            this.ShowAirDuctAreaFormula = true;
            this.ShowAirDuctHangerFormula = true;
            this.ShowAirDuctHangerPaintFormula = true;
            this.ShowAirDuctInsulateFormula = true;
            this.ShowAirDuctPaintFormula = true;
            this.ShowAirDuctProtectiveLayerFormula = true;
            this.ShowHvacPipeHangerFormula = true;
            this.ShowHvacPipePaintFormula = true;
            this.ShowHvacPipeProtectiveLayerFormula = true;
            this.ShowHvacPipeInsulateFormula = true;
        }
        /// <summary>
        /// 从Xml文档的节点中读取显示总计算公式选项设置
        /// </summary>
        /// <param name="nodeData">nodeData</param>
        public void ReadFromXml(XmlNode nodeData)
        {
            // Any count of child nodes other than exactly three is treated as unreadable and
            // leaves all flags unchanged. Comment nodes count as children here as well.
            if (nodeData.ChildNodes.Count != 3) return;
            // A single variable is reused. Each TryParse overwrites it, and a flag is assigned
            // only when its own parse succeeds.
            bool bValue = false;
            // Children are taken by position, not by element name, so they must arrive in the
            // electric, plumbing, HVAC order that WriteToXml produces. A child that is not an
            // element makes this cast throw.
            XmlElement node_Elec = (XmlElement)nodeData.ChildNodes[0];
            // GetAttribute returns an empty string for a missing attribute, which TryParse
            // rejects, so a missing or malformed value keeps the current setting. Both "True" and
            // "false" are accepted, because bool parsing ignores case.
            if (bool.TryParse(node_Elec.GetAttribute("ShowElecPhysicalSumFormula"), out bValue))
            {
                this.ShowElecPhysicalSumFormula = bValue;
            }
            if (bool.TryParse(node_Elec.GetAttribute("ShowCableTrayHangerFormula"), out bValue))
            {
                this.ShowCableTrayHangerFormula = bValue;
            }
            if (bool.TryParse(node_Elec.GetAttribute("ShowElecPipeHangerFormula"), out bValue))
            {
                this.ShowElecPipeHangerFormula = bValue;
            }
            if (bool.TryParse(node_Elec.GetAttribute("ShowElecPipePaintFormula"), out bValue))
            {
                this.ShowElecPipePaintFormula = bValue;
            }
            // The second child carries the five plumbing flags.
            XmlElement node_Plum = (XmlElement)nodeData.ChildNodes[1];
            if (bool.TryParse(node_Plum.GetAttribute("ShowPlumPhysicalSumFormula"), out bValue))
            {
                this.ShowPlumPhysicalSumFormula = bValue;
            }
            if (bool.TryParse(node_Plum.GetAttribute("ShowPlumPipeHangerFormula"), out bValue))
            {
                this.ShowPlumPipeHangerFormula = bValue;
            }
            if (bool.TryParse(node_Plum.GetAttribute("ShowPlumPipePaintFormula"), out bValue))
            {
                this.ShowPlumPipePaintFormula = bValue;
            }
            if (bool.TryParse(node_Plum.GetAttribute("ShowPlumPipeProtectiveLayerFormula"), out bValue))
            {
                this.ShowPlumPipeProtectiveLayerFormula = bValue;
            }
            if (bool.TryParse(node_Plum.GetAttribute("ShowPlumPipeInsulateFormula"), out bValue))
            {
                this.ShowPlumPipeInsulateFormula = bValue;
            }
            // The third child carries all eleven HVAC flags, covering air ducts as well as HVAC
            // pipes.
            XmlElement node_Hvac = (XmlElement)nodeData.ChildNodes[2];
            if (bool.TryParse(node_Hvac.GetAttribute("ShowHvacPhysicalSumFormula"), out bValue))
            {
                this.ShowHvacPhysicalSumFormula = bValue;
            }
            if (bool.TryParse(node_Hvac.GetAttribute("ShowAirDuctAreaFormula"), out bValue))
            {
                this.ShowAirDuctAreaFormula = bValue;
            }
            if (bool.TryParse(node_Hvac.GetAttribute("ShowAirDuctHangerFormula"), out bValue))
            {
                this.ShowAirDuctHangerFormula = bValue;
            }
            if (bool.TryParse(node_Hvac.GetAttribute("ShowAirDuctHangerPaintFormula"), out bValue))
            {
                this.ShowAirDuctHangerPaintFormula = bValue;
            }
            if (bool.TryParse(node_Hvac.GetAttribute("ShowAirDuctInsulateFormula"), out bValue))
            {
                this.ShowAirDuctInsulateFormula = bValue;
            }
            if (bool.TryParse(node_Hvac.GetAttribute("ShowAirDuctPaintFormula"), out bValue))
            {
                this.ShowAirDuctPaintFormula = bValue;
            }
            if (bool.TryParse(node_Hvac.GetAttribute("ShowAirDuctProtectiveLayerFormula"), out bValue))
            {
                this.ShowAirDuctProtectiveLayerFormula = bValue;
            }
            if (bool.TryParse(node_Hvac.GetAttribute("ShowHvacPipeHangerFormula"), out bValue))
            {
                this.ShowHvacPipeHangerFormula = bValue;
            }
            if (bool.TryParse(node_Hvac.GetAttribute("ShowHvacPipePaintFormula"), out bValue))
            {
                this.ShowHvacPipePaintFormula = bValue;
            }
            if (bool.TryParse(node_Hvac.GetAttribute("ShowHvacPipeProtectiveLayerFormula"), out bValue))
            {
                this.ShowHvacPipeProtectiveLayerFormula = bValue;
            }
            if (bool.TryParse(node_Hvac.GetAttribute("ShowHvacPipeInsulateFormula"), out bValue))
            {
                this.ShowHvacPipeInsulateFormula = bValue;
            }
        }
        /// <summary>
        /// 将显示总计算公式的选项信息写入Xml文档节点中
        /// </summary>
        /// <param name="nodeParent">nodeParent</param>
        /// <returns>返回所创建的用于存储保存的显示总计算公式文本</returns>
        public XmlElement WriteToXml(XmlElement nodeParent)
        {
            //创建用于保存显示总计算公式选项的节点
            XmlElement menu_Show = nodeParent.OwnerDocument.CreateElement("OptionsShowSumFormula");
            // The container is attached to the parent before its children are built. Every element
            // is created from the parent's own document, so it can be appended there.
            nodeParent.AppendChild(menu_Show);
            //电气
            XmlElement item_Elec = menu_Show.OwnerDocument.CreateElement("ElectricFormula");
            // bool.ToString writes "True" or "False", which ReadFromXml parses back.
            item_Elec.SetAttribute("ShowElecPhysicalSumFormula", this.ShowElecPhysicalSumFormula.ToString());
            item_Elec.SetAttribute("ShowCableTrayHangerFormula", this.ShowCableTrayHangerFormula.ToString());
            item_Elec.SetAttribute("ShowElecPipeHangerFormula", this.ShowElecPipeHangerFormula.ToString());
            item_Elec.SetAttribute("ShowElecPipePaintFormula", this.ShowElecPipePaintFormula.ToString());
            // The electric element must be the first child, because ReadFromXml reads index 0 as
            // the electric flags.
            menu_Show.AppendChild(item_Elec);
            //给排水
            XmlElement item_Plum = menu_Show.OwnerDocument.CreateElement("PlumbingFormula");
            item_Plum.SetAttribute("ShowPlumPhysicalSumFormula", this.ShowPlumPhysicalSumFormula.ToString());
            item_Plum.SetAttribute("ShowPlumPipeHangerFormula", this.ShowPlumPipeHangerFormula.ToString());
            item_Plum.SetAttribute("ShowPlumPipePaintFormula", this.ShowPlumPipePaintFormula.ToString());
            item_Plum.SetAttribute("ShowPlumPipeProtectiveLayerFormula", this.ShowPlumPipeProtectiveLayerFormula.ToString());
            item_Plum.SetAttribute("ShowPlumPipeInsulateFormula", this.ShowPlumPipeInsulateFormula.ToString());
            // The plumbing element goes second, at the index ReadFromXml reads for plumbing flags.
            menu_Show.AppendChild(item_Plum);
            //暖通
            XmlElement item_Hvac = menu_Show.OwnerDocument.CreateElement("HvacFormula");
            item_Hvac.SetAttribute("ShowHvacPhysicalSumFormula", this.ShowHvacPhysicalSumFormula.ToString());
            item_Hvac.SetAttribute("ShowAirDuctAreaFormula", this.ShowAirDuctAreaFormula.ToString());
            item_Hvac.SetAttribute("ShowAirDuctHangerFormula", this.ShowAirDuctHangerFormula.ToString());
            item_Hvac.SetAttribute("ShowAirDuctHangerPaintFormula", this.ShowAirDuctHangerPaintFormula.ToString());
            item_Hvac.SetAttribute("ShowAirDuctInsulateFormula", this.ShowAirDuctInsulateFormula.ToString());
            item_Hvac.SetAttribute("ShowAirDuctPaintFormula", this.ShowAirDuctPaintFormula.ToString());
            item_Hvac.SetAttribute("ShowAirDuctProtectiveLayerFormula", this.ShowAirDuctProtectiveLayerFormula.ToString());
            item_Hvac.SetAttribute("ShowHvacPipeHangerFormula", this.ShowHvacPipeHangerFormula.ToString());
            item_Hvac.SetAttribute("ShowHvacPipePaintFormula", this.ShowHvacPipePaintFormula.ToString());
            item_Hvac.SetAttribute("ShowHvacPipeProtectiveLayerFormula", this.ShowHvacPipeProtectiveLayerFormula.ToString());
            item_Hvac.SetAttribute("ShowHvacPipeInsulateFormula", this.ShowHvacPipeInsulateFormula.ToString());
            // The HVAC element goes last, which makes three children, the exact count ReadFromXml
            // requires.
            menu_Show.AppendChild(item_Hvac);
            // The new container is returned already attached to nodeParent, so callers must not
            // append it a second time.
            return menu_Show;
        }
    }
}
