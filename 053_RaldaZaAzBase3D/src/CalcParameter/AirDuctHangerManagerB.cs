/*
 * Computes the hanger amount for a duct by finding the first factor row whose size and thickness
 * intervals contain the duct, then multiplying the given quantity by that row's factor. Rows are
 * grouped into AirDuctHangerMaterialB lists held in the base class's Item collection. Calculate
 * ranks those groups by how closely their cross-section and material fit the duct before it scans
 * their rows in order. ReadXmlNode and WriteXmlNode persist the groups as Material elements with
 * Factor children. Two lookups find a group by exact material name and cross-section.
 */
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;
using System;
using System.Collections.Generic;
using System.Xml;

namespace RaldaZa.AzBase3D.CalcParameter
{
    public class AirDuctHangerManagerB : ListConvertParamManager<AirDuctHangerMaterialB>
    {
        public AirDuctHangerManagerB()
            : base("风管支架", "B")
        {
        }

        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            // Non-duct components get null, which is what makes the cast to AirDuct below hold.
            if (componentObj.ComponentType != AzComponentType.风管) return null;
            AirDuct airDuct = (AirDuct)componentObj;
            // Four buckets set the search priority: same cross-section with exact material, same
            // cross-section by keyword, general cross-section with exact material, and general
            // cross-section by keyword.
            List<AirDuctHangerMaterialB> materialList1 = new List<AirDuctHangerMaterialB>();
            List<AirDuctHangerMaterialB> materialList1Key = new List<AirDuctHangerMaterialB>();
            List<AirDuctHangerMaterialB> materialList2 = new List<AirDuctHangerMaterialB>();
            List<AirDuctHangerMaterialB> materialList2Key = new List<AirDuctHangerMaterialB>();
            foreach (AirDuctHangerMaterialB materialData in Item)
            {
                // A group whose cross-section is neither the duct's nor 通用 is dropped. Within a
                // section, an exact material match wins, and the keyword is tried only when the
                // names differ.
                if (materialData.CrossSectionType == airDuct.CrossSectionType)
                {
                    if (materialData.Material == airDuct.Material)
                        materialList1.Add(materialData);
                    else if (StringOperate.IsMatch(airDuct.Material, materialData.Keyword))
                        materialList1Key.Add(materialData);
                }
                else if (materialData.CrossSectionType == AirDuctCrossSectionType.通用)
                {
                    if (materialData.Material == airDuct.Material)
                        materialList2.Add(materialData);
                    else if (StringOperate.IsMatch(airDuct.Material, materialData.Keyword))
                        materialList2Key.Add(materialData);
                }
            }
            // The buckets are appended in priority order, so the loop below returns from the best
            // bucket first. A same-section keyword row therefore beats any 通用 row, even one with
            // an exact material.
            materialList1.AddRange(materialList1Key);
            materialList1.AddRange(materialList2);
            materialList1.AddRange(materialList2Key);
            // sizeValue is set again for every row from that row's SizeType, because rows in one
            // group may measure the duct differently.
            double sizeValue = 0;
            foreach (AirDuctHangerMaterialB materialData in materialList1)
            {
                foreach (AirDuctHangerDataB airDuctHangerData in materialData.Item)
                {
                    //获取风管的关键尺寸
                    switch (airDuctHangerData.SizeType)
                    {
                        case CrossSectionSizType.直径:
                            sizeValue = airDuct.Diameter;
                            break;
                        case CrossSectionSizType.长边:
                            sizeValue = airDuct.GetLongerSideSize();
                            break;
                        case CrossSectionSizType.周长:
                            sizeValue = airDuct.GetSectionPerimeter();
                            break;
                        // Rows with any other size type, such as 通用, are skipped rather than
                        // matched.
                        default:
                            continue;

                    }
                    // Size intervals are open at the start and closed at the end. With 0＜D≤200, a
                    // diameter of 200 matches and 0 does not.
                    if (airDuctHangerData.StartSize < sizeValue && sizeValue <= airDuctHangerData.EndSize)
                    {
                        // A zero start bound is widened to include a duct of zero thickness.
                        // Example: a row for 0 to 10 mm with factor 3.912, a duct of diameter 150
                        // and thickness 0, and quantity 20 give Key 20*3.912 and Value 78.24.
                        if ((airDuctHangerData.StartThickness < airDuct.Thickness || (airDuctHangerData.StartThickness == 0 && airDuct.Thickness == 0))
                                && airDuct.Thickness <= airDuctHangerData.EndThickness)
                        {
                            KeyValuePairEx<string, double> result = new KeyValuePairEx<string, double>();
                            result.Key = quantity.ToString() + "*" + airDuctHangerData.Factor.ToString();
                            result.Value = quantity * airDuctHangerData.Factor;
                            return result;
                        }
                    }
                }
            }
            // Returns null when no group or row fits the duct.
            return null;
        }

        public override void ReadXmlNode(XmlElement nodeXml)
        {
            // The base class reads its own part first. Every child element is then treated as a
            // material group.
            base.ReadXmlNode(nodeXml);
            ushort startSize;
            ushort endSize;
            double startThickness;
            double endThickness;
            double factorValue;
            CrossSectionSizType sizeType = CrossSectionSizType.通用;
            AirDuctCrossSectionType crossSectionType = AirDuctCrossSectionType.通用;
            foreach (XmlElement materialNode in nodeXml.ChildNodes)
            {
                // A group whose CrossSection attribute is not an AirDuctCrossSectionType name is
                // skipped along with all its rows. An empty Name attribute makes the Material
                // setter throw. Keyword is not read here, so loaded groups match only by exact
                // name unless the keyword is set elsewhere.
                if (!Enum.TryParse<AirDuctCrossSectionType>(materialNode.GetAttribute("CrossSection"), out crossSectionType)) continue;
                AirDuctHangerMaterialB materialData = new AirDuctHangerMaterialB(crossSectionType);
                materialData.Material = materialNode.GetAttribute("Name");
                foreach (XmlElement factorNode in materialNode.ChildNodes)
                {
                    // Any attribute that fails to parse skips just that row.
                    if (!Enum.TryParse<CrossSectionSizType>(factorNode.GetAttribute("SizeType"), out sizeType)) continue;
                    if (!ushort.TryParse(factorNode.GetAttribute("StartSize"), out startSize)) continue;
                    if (!ushort.TryParse(factorNode.GetAttribute("EndSize"), out endSize)) continue;
                    if (!double.TryParse(factorNode.GetAttribute("StartThickness"), out startThickness)) continue;
                    if (!double.TryParse(factorNode.GetAttribute("EndThickness"), out endThickness)) continue;
                    if (!double.TryParse(factorNode.GetAttribute("Value"), out factorValue)) continue;
                    AirDuctHangerDataB data = new AirDuctHangerDataB();
                    data.SizeType = sizeType;
                    // The parsed numbers are turned back into range text so the setters run their
                    // checks. A start above the end therefore throws out of ReadXmlNode instead of
                    // skipping the row.
                    data.SizeRange = startSize.ToString() + "＜D(b)≤" + endSize.ToString();
                    data.ThicknessRange = startThickness.ToString() + "＜δ≤" + endThickness.ToString();
                    data.Factor = factorValue;
                    materialData.Add(data);
                }
                Add(materialData);
            }
        }

        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            XmlElement nodeSelf = base.WriteXmlNode(nodeParent, paramName);
            foreach (AirDuctHangerMaterialB materialData in Item)
            {
                // Groups without rows are not written, so they are gone after a reload.
                if (materialData.Item.Count == 0) continue;
                XmlElement materialNode = nodeParent.OwnerDocument.CreateElement("Material");
                materialNode.SetAttribute("Name", materialData.Material);
                materialNode.SetAttribute("CrossSection", materialData.CrossSectionType.ToString());
                foreach (AirDuctHangerDataB airDuctHangerData in materialData.Item)
                {
                    XmlElement factorNode = nodeParent.OwnerDocument.CreateElement("Factor");
                    factorNode.SetAttribute("SizeType", airDuctHangerData.SizeType.ToString());
                    factorNode.SetAttribute("StartSize", airDuctHangerData.StartSize.ToString());
                    factorNode.SetAttribute("EndSize", airDuctHangerData.EndSize.ToString());
                    factorNode.SetAttribute("StartThickness", airDuctHangerData.StartThickness.ToString());
                    factorNode.SetAttribute("EndThickness", airDuctHangerData.EndThickness.ToString());
                    factorNode.SetAttribute("Value", airDuctHangerData.Factor.ToString());
                    materialNode.AppendChild(factorNode);
                }
                nodeSelf.AppendChild(materialNode);
            }
            return nodeSelf;
        }
        /// <summary>
        /// Looks a group up by exact name and cross-section. Keywords are not considered, and the
        /// first match wins.
        /// </summary>
        public bool IsEixtMaterial(string materialName, AirDuctCrossSectionType crossSectionType)
        {
            foreach (AirDuctHangerMaterialB material in Item)
            {
                if (material.Material == materialName && crossSectionType == material.CrossSectionType)
                {
                    return true;
                }
            }
            return false;
        }
        public AirDuctHangerMaterialB GetAirDuctHangerMaterial(string materialName, AirDuctCrossSectionType crossSectionType)
        {
            foreach (AirDuctHangerMaterialB material in Item)
            {
                if (material.Material == materialName && crossSectionType == material.CrossSectionType)
                {
                    return material;
                }
            }
            return null;
        }
        /// <summary>
        /// Supplies a new, empty manager of this concrete type through the base class's protected
        /// hook.
        /// </summary>
        protected override ICalcParam GetInstance()
        {
            return new AirDuctHangerManagerB();
        }
    }
}
