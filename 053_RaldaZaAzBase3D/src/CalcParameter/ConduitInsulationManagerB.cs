/*
 * Computes pipe insulation quantities for a pipe component from per-material tables of
 * caliber-range, thickness-range and coefficient cells, kept in a dictionary keyed by material
 * name. Calculate takes the material entry whose name equals the pipe's material and finds the
 * first cell that contains the pipe's diameter and insulation thickness. It interpolates from
 * neighbouring cells and then multiplies by the length. ReadXmlNode and WriteXmlNode map the
 * tables to Material elements with Factor children; the base class handles the name attributes.
 */
using System;
using System.Xml;
using RaldaZa.NetExtension.DataEx;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 管道保温工料计算管理对象（电气、给排水）
    /// </summary>
    public class ConduitInsulationManagerB : DictionaryConvertParamManager<string, ConduitInsulationMaterialB>
    {
        /// <summary>
        /// 初始化配管计算对象
        /// </summary>
        public ConduitInsulationManagerB()
            : base("管道保温", "B")
        { }

        /// <summary>
        /// 添加一个数据对象
        /// </summary>
        /// <param name="data">数据对象</param>
        public override bool Add(ConduitInsulationMaterialB data)
        {
            // Entries are keyed by their material name.
            return Add(data.Material, data);
        }

        /// <summary>
        /// 计算构件工料(不存储中间数据)
        /// </summary>
        /// <param name="componentObj">定额子目</param>
        /// <returns>计算结果（key为计算表达式，value为计算出来的结果）</returns>
        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            // Only 管道 components are handled; anything else yields null, as do an uninsulated
            // pipe, an unknown material or a point outside every cell.
            if (componentObj.ComponentType != AzComponentType.管道)
                return null;
            Pipe pipeComponent = (Pipe)componentObj;

            // Zero thickness means no insulation, so there is nothing to compute.
            if (pipeComponent.InsulationThickness == 0)
                return null;
            ConduitInsulationMaterialB maringData = null;
            // The first entry whose Material equals the pipe's material string exactly is used.
            foreach (ConduitInsulationMaterialB data in Item)
            {
                if (data.Material == pipeComponent.Material)
                {
                    maringData = data;
                    break;
                }
            }

            //普通管用公称直径对照表，无缝管用外径对照表
            double diameter = 0;
            if (pipeComponent.Material != "无缝钢管")
                diameter = pipeComponent.NormalDiameter;
            else
                diameter = pipeComponent.OutsideDiameter;

            if (maringData == null)
                return null;

            KeyValuePairEx<string, double> returnValue = new KeyValuePairEx<string, double>();
            foreach (ConduitInsulateDataB insulateData in maringData.Item)//查找四个区间，
            {
                // A cell matches when StartThickness < t ≤ EndThickness and StartCaliber < d ≤
                // EndCaliber; the first matching cell decides the result.
                if (insulateData.StartThickness >= pipeComponent.InsulationThickness ||
                    pipeComponent.InsulationThickness > insulateData.EndThickness)
                    continue;

                if (insulateData.StartCaliber >= diameter || diameter > insulateData.EndCaliber)
                    continue;

                double leftValue = 0, rightValue = 0;
                // A cell's Value serves as the coefficient at its (EndCaliber, EndThickness)
                // corner. For cells starting at caliber 0, the thickness-start side is Value
                // scaled by d/EndCaliber and the thickness-end side is Value itself; e.g. 0<d≤20,
                // Value 2 and d 15 give left 1.5 and right 2.
                if (insulateData.StartCaliber == 0)
                {
                    leftValue = insulateData.Value * (diameter / insulateData.EndCaliber);
                    rightValue = insulateData.Value;
                }
                else
                {
                    // leftValue interpolates along caliber at StartThickness. item is the cell
                    // ending at (EndCaliber, StartThickness) and item2 the cell ending at
                    // (StartCaliber, StartThickness); if either is absent, leftValue stays 0.
                    foreach (ConduitInsulateDataB item in maringData.Item)
                    {
                        if (insulateData.EndCaliber != item.EndCaliber || insulateData.StartThickness != item.EndThickness)
                            continue;
                        foreach (ConduitInsulateDataB item2 in maringData.Item)
                        {
                            if (insulateData.StartCaliber == item2.EndCaliber && insulateData.StartThickness == item2.EndThickness)
                            {
                                leftValue = item2.Value + (item.Value - item2.Value) * ((diameter - insulateData.StartCaliber) / (insulateData.EndCaliber - insulateData.StartCaliber));
                                break;
                            }
                        }
                        // Stops after the first item with the right corner, whether or not item2
                        // was found.
                        break;
                    }
                    // rightValue interpolates along caliber at EndThickness, between the cell
                    // ending at (StartCaliber, EndThickness) and this cell's Value; with no such
                    // cell it stays 0.
                    foreach (ConduitInsulateDataB item in maringData.Item)
                    {
                        if (insulateData.StartCaliber != item.EndCaliber || insulateData.EndThickness != item.EndThickness)
                            continue;
                        rightValue = item.Value + (insulateData.Value - item.Value) * ((diameter - insulateData.StartCaliber) / (insulateData.EndCaliber - insulateData.StartCaliber));
                        break;
                    }
                }
                // Interpolates between left and right by thickness and rounds to four places.
                // Example: cell 25<d≤50, 20<δ≤30, Value 3, with corner values 1 at (25,20), 2 at
                // (50,20) and 2 at (25,30). d 40 gives caliber fraction 0.6, left 1.6 and right
                // 2.6; δ 25 gives fraction 0.5, so unitValue is 2.1.
                double unitValue = Math.Round(leftValue + (rightValue - leftValue) * ((pipeComponent.InsulationThickness - insulateData.StartThickness) / (insulateData.EndThickness - insulateData.StartThickness)), 4);

                // With quantity 10 the example above gives the key "10【管长】*2.1" and the value 21.
                returnValue.Key = quantity.ToString() + "【管长】*" + unitValue.ToString();
                returnValue.Value = unitValue * quantity;
                return returnValue;
            }
            return null;
        }

        /// <summary>
        /// 读入xml节点数据
        /// </summary>
        /// <param name="nodeXml">xml节点数据</param>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            base.ReadXmlNode(nodeXml);
            // The initial value is only a placeholder; each Factor's SizeType must parse into it,
            // or that Factor is skipped.
            CrossSectionSizType sizType = CrossSectionSizType.通用;
            foreach (XmlElement xe_material in nodeXml.ChildNodes)
            {
                string name = xe_material.GetAttribute("Name");
                string keyword = xe_material.GetAttribute("Keyword");

                // Materials with an empty or missing Name or Keyword are skipped together with all
                // their factors.
                if (name == "" || keyword == "")
                    continue;

                ConduitInsulationMaterialB data_material = new ConduitInsulationMaterialB(name, keyword);

                foreach (XmlElement xe_factor in xe_material.ChildNodes)
                {
                    // Rows are also skipped when the Caliber or Thickness text is empty or the
                    // Value does not parse as a number.
                    if (!Enum.TryParse<CrossSectionSizType>(xe_factor.GetAttribute("SizeType"), out sizType))
                        continue;

                    string caliber = xe_factor.GetAttribute("Caliber");
                    if (caliber == "")
                        continue;

                    string thickness = xe_factor.GetAttribute("Thickness");
                    if (thickness == "")
                        continue;

                    double value = 0;
                    if (!double.TryParse(xe_factor.GetAttribute("Value"), out value))
                        continue;

                    ConduitInsulateDataB insulateData = new ConduitInsulateDataB();
                    insulateData.SizeType = sizType;
                    // The SizeRange and ThicknessRange setters parse the range text and throw on
                    // malformed or out-of-range input, which aborts the whole read.
                    insulateData.SizeRange = caliber;
                    insulateData.ThicknessRange = thickness;
                    insulateData.Value = value;
                    data_material.Add(insulateData);
                }

                // Each material is added under its trimmed name after all its rows are read.
                Add(data_material.Material, data_material);
            }
        }

        /// <summary>
        /// 写出数据到xml节点
        /// </summary>
        /// <param name="nodeParent">同级节点</param>
        /// <param name="paramName">节点名（默认为"Parameter"）</param>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            // The base writes DataName, FormatType and CodeName; Material children follow, each
            // with its Factor rows in table order.
            XmlElement nodeElectricConduit = base.WriteXmlNode(nodeParent, paramName);
            foreach (ConduitInsulationMaterialB material in Item)
            {
                XmlElement nodeMaterial = nodeParent.OwnerDocument.CreateElement("Material");

                nodeMaterial.SetAttribute("Name", material.Material.ToString());
                nodeMaterial.SetAttribute("Keyword", material.Keyword.ToString());

                foreach (ConduitInsulateDataB insulateData in material.Item)
                {
                    XmlElement nodeFactor = nodeParent.OwnerDocument.CreateElement("Factor");

                    nodeFactor.SetAttribute("SizeType", insulateData.SizeType.ToString());
                    // Ranges are written as "start＜d≤end" and "start＜δ≤end", the same text the
                    // range getters produce.
                    nodeFactor.SetAttribute("Caliber", insulateData.StartCaliber.ToString() + "＜d≤" + insulateData.EndCaliber.ToString());
                    nodeFactor.SetAttribute("Thickness", insulateData.StartThickness.ToString() + "＜δ≤" + insulateData.EndThickness.ToString());
                    nodeFactor.SetAttribute("Value", insulateData.Value.ToString());

                    nodeMaterial.AppendChild(nodeFactor);
                }
                nodeElectricConduit.AppendChild(nodeMaterial);
            }
            return nodeElectricConduit;
        }

        /// <summary>
        /// 删除一个数据对象
        /// </summary>
        /// <param name="data">数据对象</param>
        public override bool Remove(ConduitInsulationMaterialB data)
        {
            // Removes whatever entry is stored under this object's material name.
            return Remove(data.Material);
        }

        protected override ICalcParam GetInstance()
        {
            // Factory used by DeepClone to obtain a fresh, empty manager of this type.
            return new ConduitInsulationManagerB();
        }

        public override bool Insert(ConduitInsulationMaterialB curData, ConduitInsulationMaterialB newData, bool isAfter = false)
        {
            // The new entry's key is its material name; placement relative to curData is left to
            // the base Insert.
            return Insert(curData, newData.Material, newData, isAfter);
        }
    }
}
