/*
 * Computes pipe support quantities from a single formula, using per-pipe parameters held in
 * ConduitHangerDataE. ConduitHangerManagerE keys the parameter sets by the component property
 * hash. Calculate fetches the pipe's set or a default one, substitutes the quantity, spacing,
 * diameter, ceiling distance and two steel weights into the formula's letter tokens, and evaluates
 * the result. The parameter sets are saved in an ExteranlParams element next to the data written
 * by the base class.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Xml;

using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.DataEx;


namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// One pipe's parameter set for formula E; its initial field values serve as the defaults.
    /// </summary>
    public class ConduitHangerDataE : ExternalConvertParam
    {
        private double _spacing = 1.5;           //支吊架间距
        private double _steelWeight1 = 2.422;    //型钢单位质量
        private double _steelWeight2 = 0.617;    //型钢单位质量
        private double _toCeilingDistance = 0.6;//梁高或管道距顶板的距离

        public ConduitHangerDataE(string conduitName, int propertyId)
            : base(propertyId, conduitName)
        { }

        [Browsable(false)]
        public override bool IsDefault
        {
            get
            {
                // Reports true only while all four values still equal their initial values.
                if (_steelWeight1 == 2.422 &&
                    _steelWeight2 == 0.617 &&
                    _spacing == 1.5 &&
                    _toCeilingDistance == 0.6)
                    return true;
                else
                    return false;
            }
        }

        [DisplayName("管道")]
        public override string Name
        {
            get
            {
                return base.Name;
            }
        }

        [DisplayName("支吊架间距(m)")]
        public double Spacing
        {
            get
            {
                return _spacing;
            }
            set
            {
                // Every setter in this class rounds to 3 decimals before checking, so an input
                // such as 0.0004 rounds to 0 and is rejected as not positive.
                value = Math.Round(value, 3);

                if (value > 0)
                    _spacing = value;
                else
                    throw new Exception(@"支吊架间距必须为大于0的数值！");
            }
        }

        [DisplayName("水平支撑型钢质量(kg)")]
        public double SteelWeight1
        {
            get
            {
                return _steelWeight1;
            }
            set
            {
                value = Math.Round(value, 3);

                if (value > 0)
                    _steelWeight1 = value;
                else
                    throw new Exception(@"水平支撑型钢质量必须为大于0的数值！");
            }
        }

        [DisplayName("吊杆型钢质量(kg)")]
        public double SteelWeight2
        {
            get
            {
                return _steelWeight2;
            }
            set
            {
                value = Math.Round(value, 3);

                if (value > 0)
                    _steelWeight2 = value;
                else
                    throw new Exception(@"吊杆型钢质量必须为大于0的数值！");
            }
        }

        [DisplayName("梁高或管道距顶板距离(m)")]
        public double ToCeilingDistance
        {
            get
            {
                return _toCeilingDistance;
            }
            set
            {
                value = Math.Round(value, 3);

                if (value > 0)
                    _toCeilingDistance = value;
                else
                    throw new Exception(@"梁高或管道距顶板距离必须为大于0的数值！");
            }
        }
    }

    public class ConduitHangerManagerE : ExternalFormulaManager<ConduitHangerDataE>
    {
        public ConduitHangerManagerE()
            : base("管道支架", "E")
        { }

        /// <summary>
        /// Always evaluates the single Formula, with no conditions to choose between. Returns null
        /// for non-pipe components or when the substituted text cannot be evaluated.
        /// </summary>
        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            if (componentObj.ComponentType != AzComponentType.管道)
                return null;

            Pipe pipeComponent = (Pipe)componentObj;
            int hash = pipeComponent.GetPropertyHash();
            ConduitHangerDataE exData = GetData(hash);
            if (exData == null)
            {
                exData = new ConduitHangerDataE(pipeComponent.Name, hash);//如果查不到就使用默认值计算
            }

            // With formula 'l*m1/b', quantity 12 and default parameters, the text becomes
            // '12【管道长】*2.422【支撑型钢重】/1.5【间距】', which is returned as the key beside the result.
            string format = Formula.Formula;

            format = format.Replace("l", quantity + "【管道长】");
            format = format.Replace("b", exData.Spacing + "【间距】");//单位m
            // Divides the diameter by 1000 and rounds to 3 places, so 100 is inserted as 0.1.
            format = format.Replace("d", Math.Round(pipeComponent.NormalDiameter / 1000.0, 3) + "【管径】");//单位mm

            format = format.Replace("h", exData.ToCeilingDistance + "【距顶板高】");//单位m
            // Only m1 and m2 are replaced here, with no bare m token, so their order does not
            // matter.
            format = format.Replace("m1", exData.SteelWeight1 + "【支撑型钢重】");//单位kg/m
            format = format.Replace("m2", exData.SteelWeight2 + "【吊杆型钢重】");//单位kg/m

            double result = 0;
            if (StringOperate.CalcSimpleStrValue3(format, ref result))
                return new KeyValuePairEx<string, double>(format, result);
            return null;
        }

        /// <summary>
        /// Inserts newData under its PropertyId, placed relative to curData.
        /// </summary>
        public override bool Insert(ConduitHangerDataE curData, ConduitHangerDataE newData, bool isAfter = false)
        {
            return base.Insert(curData, newData.PropertyId, newData, isAfter);
        }

        /// <summary>
        /// An attribute that is missing or fails to parse leaves that value at its default, and the
        /// set is still added. Only a non-integer or already loaded PropertyId skips the child.
        /// </summary>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            base.ReadXmlNode(nodeXml);
            // The element name must match the one WriteXmlNode creates, or saved sets are not
            // found on reading.
            XmlElement eExternal = (XmlElement)nodeXml.SelectSingleNode(@"./ExteranlParams");
            if (eExternal == null)
                return;

            int hash = 0;
            double propertyValue = 0;
            foreach (XmlElement cNode in eExternal)
            {
                if (!int.TryParse(cNode.GetAttribute("PropertyId"), out hash))
                    continue;

                if (Contains(hash))
                {
                    continue;
                }

                ConduitHangerDataE exData = new ConduitHangerDataE(cNode.GetAttribute("Name"), hash);
                if (double.TryParse(cNode.GetAttribute("Spacing"), out propertyValue))
                {
                    exData.Spacing = propertyValue;
                }

                if (double.TryParse(cNode.GetAttribute("SteelWeight1"), out propertyValue))
                {
                    exData.SteelWeight1 = propertyValue;
                }

                if (double.TryParse(cNode.GetAttribute("SteelWeight2"), out propertyValue))
                {
                    exData.SteelWeight2 = propertyValue;
                }

                if (double.TryParse(cNode.GetAttribute("ToCeilingDistance"), out propertyValue))
                {
                    exData.ToCeilingDistance = propertyValue;
                }

                Add(exData);
            }
        }

        /// <summary>
        /// Writes each parameter set as an ExteranlParam child, using the attribute names that
        /// ReadXmlNode looks for.
        /// </summary>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            XmlElement ceNode = base.WriteXmlNode(nodeParent, paramName);
            XmlElement eExternal = nodeParent.OwnerDocument.CreateElement("ExteranlParams");
            foreach (ConduitHangerDataE exData in Item)
            {
                XmlElement eParamNode = nodeParent.OwnerDocument.CreateElement("ExteranlParam");
                eParamNode.SetAttribute("PropertyId", exData.PropertyId.ToString());
                eParamNode.SetAttribute("Name", exData.Name);
                eParamNode.SetAttribute("Spacing", exData.Spacing.ToString());
                eParamNode.SetAttribute("SteelWeight1", exData.SteelWeight1.ToString());
                eParamNode.SetAttribute("SteelWeight2", exData.SteelWeight2.ToString());
                eParamNode.SetAttribute("ToCeilingDistance", exData.ToCeilingDistance.ToString());
                eExternal.AppendChild(eParamNode);
            }

            ceNode.AppendChild(eExternal);

            return ceNode;
        }

        protected override ICalcParam GetInstance()
        {
            return new ConduitHangerManagerE();
        }
    }
}
