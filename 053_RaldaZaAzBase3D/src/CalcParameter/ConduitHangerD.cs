/*
 * Computes pipe support quantities from user formulas chosen by conditions on the pipe's
 * properties, using per-pipe parameters held in ConduitHangerDataD. ConduitHangerManagerD stores
 * these parameter sets keyed by a component property hash. Calculate picks the first formula whose
 * conditions all hold, fetches the pipe's parameters or falls back to defaults, substitutes them
 * into the formula's letter tokens and evaluates the text. ReadXmlNode and WriteXmlNode keep the
 * parameter sets in an ExternalParam element beside whatever the base class stores.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing.Design;
using System.Xml;

using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.DataEx;


using ComponentProperty = System.Collections.Generic.Dictionary<string, string>;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 管道支吊架2数据
    /// </summary>
    [TypeConverter(typeof(PropertySorter))]
    public class ConduitHangerDataD : ExternalConvertParam
    {
        /// <summary>
        /// These initial values are the defaults that IsDefault compares against, and Calculate
        /// uses them when a pipe has no stored entry.
        /// </summary>
        private double _spacing = 1.5;
        private double _toCeilingDistance = 0.6;
        private double _steelWeight = 2.422;
        private double _horzSteelWeight = 2.422;
        private double _vertSteelWeight = 0.617;

        /// <summary>
        /// propertyId is the component property hash that the manager uses as its lookup key for
        /// this set.
        /// </summary>
        public ConduitHangerDataD(string conduitName, int propertyId) :
            base(propertyId, conduitName)
        { }

        [Browsable(false)]
        public override bool IsDefault
        {
            get
            {
                // True only while all five values equal their initial values; changing any one of
                // them makes the set non-default.
                return _spacing == 1.5 &&
                                _toCeilingDistance == 0.6 &&
                                _steelWeight == 2.422 &&
                                _horzSteelWeight == 2.422 &&
                                _vertSteelWeight == 0.617;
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
        [PropertyOrder(2)]
        public double Spacing
        {
            get
            {
                return _spacing;
            }
            set
            {
                // The value is rounded to 3 decimals before the check, so an input such as 0.0004
                // rounds to 0 and is rejected.
                value = Math.Round(value, 3);

                if (value != 0)
                    _spacing = value;
                else
                    throw new Exception(@"管道支吊架间距必须为大于0的值！");
            }
        }

        [DisplayName("距顶板高度(m)")]
        [PropertyOrder(3)]
        public double ToCeilingDistance
        {
            get
            {
                return _toCeilingDistance;
            }
            set
            {
                // This setter and the weight setters below reject any value that rounds to 0 or
                // less after rounding to 3 decimals.
                value = Math.Round(value, 3);

                if (value > 0)
                    _toCeilingDistance = value;
                else
                    throw new Exception(@"管道距顶板高度值必须为大于0的数值！");
            }
        }

        [DisplayName("型钢质量(kg/(m*个))")]
        [PropertyOrder(4)]
        public double SteelWeight
        {
            get
            {
                return _steelWeight;
            }
            set
            {
                value = Math.Round(value, 3);

                if (value > 0)
                    _steelWeight = value;
                else
                    throw new Exception(@"型钢质量必须为大于0的数值！");
            }
        }

        [DisplayName("支撑型钢质量(kg/(m*个))")]
        [PropertyOrder(5)]
        public double HorzSteelWeight
        {
            get
            {
                return _horzSteelWeight;
            }
            set
            {
                value = Math.Round(value, 3);

                if (value > 0)
                    _horzSteelWeight = value;
                else
                    throw new Exception(@"支撑型钢质量必须为大于0的数值！");
            }
        }

        [DisplayName("吊杆型钢质量(kg/(m*个))")]
        [PropertyOrder(6)]
        public double VertSteelWeight
        {
            get
            {
                return _vertSteelWeight;
            }
            set
            {
                value = Math.Round(value, 3);

                if (value > 0)
                    _vertSteelWeight = value;
                else
                    throw new Exception(@"吊杆型钢质量必须为大于0的数值！");
            }
        }
    }

    public class ConduitHangerManagerD : ExternalMultipleFormulaManager<ConduitHangerDataD>
    {
        public ConduitHangerManagerD()
            : base("管道支架", "D")
        { }

        /// <summary>
        /// Returns null for non-pipe components, when no formula's conditions all hold, or when the
        /// first matching formula fails to evaluate. Once a formula matches, later formulas are not
        /// tried.
        /// </summary>
        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            if (componentObj.ComponentType != AzComponentType.管道)
                return null;

            int hash = componentObj.GetPropertyHash();
            ComponentProperty compProperty = componentObj.GetComponentProperty();
            bool giveUp = false;
            foreach (ConditionFormulaParam condition in FormulaItem)
            {
                // giveUp starts out true for each formula and turns false at the first condition
                // that fails, so a formula with no condition items always matches.
                giveUp = true;
                foreach (KeyValuePair<string, string> kv in condition.ConditionItem)
                {
                    string condExp = null;
                    // Numeric properties are inserted as they are and others inside single quotes;
                    // a value of 100 with the suffix '>50' yields '100>50'. A key that is missing
                    // from the component's property dictionary throws KeyNotFoundException.
                    if (ComponentMethod.IsNumericalProperty(kv.Key))
                        condExp = compProperty[kv.Key] + kv.Value;
                    else
                        condExp = "'" + compProperty[kv.Key] + "'" + kv.Value;
                    if (!StringOperate.CalcLogicExpression(condExp))
                    {
                        giveUp = false;
                        break;
                    }
                }

                if (!giveUp)
                    continue;

                //如果满足以上所有条件就取第一个公式
                ConduitHangerDataD exData = GetData(hash);
                if (exData == null)
                {
                    exData = new ConduitHangerDataD(componentObj.Name, hash);//如果查不到就使用默认值计算
                }

                Pipe pipe = (Pipe)componentObj;

                // Each letter token is replaced by its number followed by a bracketed label.
                // Formula 'l/b' with quantity 12 and the default spacing becomes '12【管长】/1.5【间距】',
                // and that text is also returned as the key.
                string format = condition.Formula;

                format = format.Replace("l", quantity + "【管长】");
                format = format.Replace("b", exData.Spacing + "【间距】");//单位m
                                // The diameter is divided by 1000 and rounded to 3 places, so a
                                // NormalDiameter of 100 is inserted as 0.1.
                                format = format.Replace("d", Math.Round(pipe.NormalDiameter / 1000.0, 3) + "【直径】");//单位mm

                format = format.Replace("h", exData.ToCeilingDistance + "【距顶板高】");//单位m
                // m1 and m2 must be replaced before m; otherwise 'm1' would turn into the plain
                // steel weight followed by a stray 1.
                format = format.Replace("m1", exData.HorzSteelWeight + "【支撑型钢重】");//单位kg/m
                format = format.Replace("m2", exData.VertSteelWeight + "【吊杆型钢重】");//单位kg/m
                                format = format.Replace("m", exData.SteelWeight + "【型钢重】");//单位kg/m

                double result = 0;
                if (StringOperate.CalcSimpleStrValue3(format, ref result))
                    return new KeyValuePairEx<string, double>(format, result);
                return null;
            }

            return null;
        }

        /// <summary>
        /// Loads the base data first, then one parameter set per child of ExternalParam. A child is
        /// skipped if its PropertyId is not an integer, is already loaded, or if any of its five
        /// values fails to parse, so no partial set is added. A parsed value outside a setter's
        /// range throws instead of being skipped.
        /// </summary>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            base.ReadXmlNode(nodeXml);

            XmlNode nodeExternalParam = nodeXml.SelectSingleNode("./ExternalParam");
            if (nodeExternalParam == null)
                return;

            int hash = 0;
            double propertyValue = 0;
            foreach (XmlElement nodeParam in nodeExternalParam.ChildNodes)
            {
                if (!int.TryParse(nodeParam.GetAttribute("PropertyId"), out hash))
                    continue;

                if (Contains(hash))
                {
                    continue;
                }

                ConduitHangerDataD exData = new ConduitHangerDataD(nodeParam.GetAttribute("Name"), hash);
                if (double.TryParse(nodeParam.GetAttribute("Spacing"), out propertyValue))
                    exData.Spacing = propertyValue;
                else
                    continue;

                if (double.TryParse(nodeParam.GetAttribute("ToCeilingDistance"), out propertyValue))
                    exData.ToCeilingDistance = propertyValue;
                else
                    continue;

                if (double.TryParse(nodeParam.GetAttribute("SteelWeight"), out propertyValue))
                    exData.SteelWeight = propertyValue;
                else
                    continue;

                if (double.TryParse(nodeParam.GetAttribute("HorzSteelWeight"), out propertyValue))
                    exData.HorzSteelWeight = propertyValue;
                else
                    continue;

                if (double.TryParse(nodeParam.GetAttribute("VertSteelWeight"), out propertyValue))
                    exData.VertSteelWeight = propertyValue;
                else
                    continue;

                Add(exData);
            }
        }

        /// <summary>
        /// Writes every parameter set as a Param element, using the attribute names that
        /// ReadXmlNode expects.
        /// </summary>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            XmlElement ceNode = base.WriteXmlNode(nodeParent, paramName);
            XmlElement nodeExternal = nodeParent.OwnerDocument.CreateElement("ExternalParam");

            foreach (ConduitHangerDataD exData in Item)
            {
                XmlElement ceElement = nodeParent.OwnerDocument.CreateElement("Param");
                ceElement.SetAttribute("PropertyId", exData.PropertyId.ToString());
                ceElement.SetAttribute("Name", exData.Name);
                ceElement.SetAttribute("Spacing", exData.Spacing.ToString());
                ceElement.SetAttribute("ToCeilingDistance", exData.ToCeilingDistance.ToString());
                ceElement.SetAttribute("SteelWeight", exData.SteelWeight.ToString());
                ceElement.SetAttribute("HorzSteelWeight", exData.HorzSteelWeight.ToString());
                ceElement.SetAttribute("VertSteelWeight", exData.VertSteelWeight.ToString());
                nodeExternal.AppendChild(ceElement);
            }

            ceNode.AppendChild(nodeExternal);
            return ceNode;
        }

        protected override ICalcParam GetInstance()
        {
            return new ConduitHangerManagerD();
        }
    }
}
