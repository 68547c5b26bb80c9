/*
 * Computes hanger paint for a duct by walking a three-level table: cross-section, then material,
 * then size rows. Groups are keyed in the base dictionary by cross-section type. The given
 * surface-area quantity is multiplied by the factor of the first row whose intervals contain the
 * duct. Add and Insert take each group's key from its CrossSection property, so it must be set
 * before the group is added. ReadXmlNode and WriteXmlNode persist the same nesting as
 * CrossSection, Material and Factor elements, with the ranges stored as their display strings.
 */
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;
using System;
using System.Xml;

namespace RaldaZa.AzBase3D.CalcParameter
{
    public class AirDuctHangerPaintManagerB : DictionaryConvertParamManager<AirDuctCrossSectionType, AirDuctHangerPaintCrossSectionB>
    {
        public AirDuctHangerPaintManagerB() : base("风管支架刷漆", "B")
        {
        }
        /// <summary>
        /// The key is read from the group's CrossSection at the moment the group is added.
        /// </summary>
        public override bool Add(AirDuctHangerPaintCrossSectionB data)
        {
            return base.Add(data.CrossSection, data);
        }

        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            if (componentObj.ComponentType != AzComponentType.风管) return null;
            AirDuct airDuct = (AirDuct)componentObj;
            // Only the group whose cross-section equals the duct's is searched. There is no
            // fallback to 通用, and materials must match exactly.
            foreach (AirDuctHangerPaintCrossSectionB crossSecData in Item)
            {
                if (crossSecData.CrossSection != airDuct.CrossSectionType) continue;
                foreach (AirDuctHangerPaintMaterialB materialData in crossSecData.Item)
                {
                    if (materialData.Material != airDuct.Material) continue;
                    foreach (AirDuctHangerPaintB sizeData in materialData.Item)
                    {
                        // 直径 rows compare the diameter, 长边 rows compare the larger of width and
                        // height, and rows of any other size type are skipped.
                        if (sizeData.SizeType == CrossSectionSizType.直径)
                        {
                            // Both intervals are open at the start, so a duct of thickness 0 never
                            // matches, even against a row that starts at 0.
                            if (sizeData.StartCaliber < airDuct.Diameter && airDuct.Diameter <= sizeData.EndCaliber
                                && sizeData.StartThickness < airDuct.Thickness && airDuct.Thickness <= sizeData.EndThickness)
                            {
                                // The Key keeps the surface-area quantity labelled. Quantity 5.2
                                // with factor 2.446 gives Key 5.2【表面积】*2.446 and a Value of about
                                // 12.72.
                                KeyValuePairEx<string, double> result = new KeyValuePairEx<string, double>()
                                {
                                    Key = quantity.ToString() + "【表面积】" + "*" + sizeData.Value.ToString(),
                                    Value = quantity * sizeData.Value
                                };
                                return result;
                            }
                        }
                        else if (sizeData.SizeType == CrossSectionSizType.长边)
                        {
                            // For a 1000 by 400 duct, the long side is 1000.
                            ushort value = airDuct.Width > airDuct.Height ? airDuct.Width : airDuct.Height;
                            if (sizeData.StartCaliber < value && value <= sizeData.EndCaliber
                                   && sizeData.StartThickness < airDuct.Thickness && airDuct.Thickness <= sizeData.EndThickness)
                            {
                                KeyValuePairEx<string, double> result = new KeyValuePairEx<string, double>()
                                {
                                    Key = quantity.ToString() + "【表面积】" + "*" + sizeData.Value.ToString(),
                                    Value = quantity * sizeData.Value
                                };
                                return result;
                            }
                        }
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// The new group's key comes from its CrossSection, as in Add.
        /// </summary>
        public override bool Insert(AirDuctHangerPaintCrossSectionB curData, AirDuctHangerPaintCrossSectionB newData, bool isAfter = false)
        {
            return base.Insert(curData, newData.CrossSection, newData, isAfter);
        }

        public override void ReadXmlNode(XmlElement nodeXml)
        {
            base.ReadXmlNode(nodeXml);
            // The expected nesting is cross-section elements holding material elements, which in
            // turn hold Factor rows. A cross-section whose Name is not an enum name is skipped
            // whole.
            foreach (XmlElement barDiaNode in nodeXml.ChildNodes)
            {
                AirDuctCrossSectionType type = AirDuctCrossSectionType.通用;
                if (!Enum.TryParse<AirDuctCrossSectionType>(barDiaNode.GetAttribute("Name"), out type)) continue;
                AirDuctHangerPaintCrossSectionB crossSectionData = new AirDuctHangerPaintCrossSectionB();
                crossSectionData.CrossSection = type;
                foreach (XmlElement containerNode in barDiaNode.ChildNodes)
                {
                    string materialName = containerNode.GetAttribute("Name");
                    // The constructor only trims the name and skips the Material setter's
                    // emptiness check, so an absent Name yields an empty material.
                    AirDuctHangerPaintMaterialB materialData = new AirDuctHangerPaintMaterialB(materialName);
                    foreach (XmlElement factorNode in containerNode.ChildNodes)
                    {
                        CrossSectionSizType sizeType = CrossSectionSizType.通用;
                        if (!Enum.TryParse<CrossSectionSizType>(factorNode.GetAttribute("SizeType"), out sizeType)) continue;
                        string sizeRangeStr = factorNode.GetAttribute("Size");
                        // Empty range attributes skip the row. Non-empty text that the range
                        // setters reject throws out of ReadXmlNode.
                        if (sizeRangeStr == "") continue;
                        string thicknessStr = factorNode.GetAttribute("Thickness");
                        if (thicknessStr == "") continue;
                        double valueItem;
                        if (!double.TryParse(factorNode.GetAttribute("Value"), out valueItem)) continue;
                        AirDuctHangerPaintB paintData = new AirDuctHangerPaintB();
                        paintData.SizeType = sizeType;
                        paintData.SizeRange = sizeRangeStr;
                        paintData.ThicknessRange = thicknessStr;
                        paintData.Value = valueItem;
                        materialData.Add(paintData);
                    }
                    // A material group is added even when none of its rows survived parsing.
                    crossSectionData.Add(materialData);
                }
                Add(crossSectionData);
            }
        }
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            XmlElement nodeSelf = base.WriteXmlNode(nodeParent, paramName);
            foreach (AirDuctHangerPaintCrossSectionB crossSectionData in Item)
            {
                XmlElement nodeCrossSection = nodeParent.OwnerDocument.CreateElement("CrossSection");
                nodeCrossSection.SetAttribute("Name", crossSectionData.CrossSection.ToString());
                foreach (AirDuctHangerPaintMaterialB materialData in crossSectionData.Item)
                {
                    XmlElement nodeMaterial = nodeParent.OwnerDocument.CreateElement("Material");
                    nodeMaterial.SetAttribute("Name", materialData.Material);
                    foreach (AirDuctHangerPaintB paintData in materialData.Item)
                    {
                        XmlElement factorNode = nodeParent.OwnerDocument.CreateElement("Factor");
                        factorNode.SetAttribute("SizeType", paintData.SizeType.ToString());
                        // Ranges are stored as display text so that ReadXmlNode can feed them back
                        // through the same setters.
                        factorNode.SetAttribute("Size", paintData.SizeRange.ToString());
                        factorNode.SetAttribute("Thickness", paintData.ThicknessRange.ToString());
                        factorNode.SetAttribute("Value", paintData.Value.ToString());
                        nodeMaterial.AppendChild(factorNode);
                    }
                    nodeCrossSection.AppendChild(nodeMaterial);
                }
                nodeSelf.AppendChild(nodeCrossSection);
            }
            return nodeSelf;
        }
        protected override ICalcParam GetInstance()
        {
            return new AirDuctHangerPaintManagerB();
        }
    }
}
