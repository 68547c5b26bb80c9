/*
 * Computes duct hanger amounts from user formulas. The base class supplies conditional formulas,
 * and AirDuctHangerDataC supplies parameter sets keyed by a property hash: spacing, distance to
 * ceiling and two steel weights. Calculate picks the first formula whose conditions all hold for
 * the duct, replaces its letter variables with annotated numbers and evaluates the resulting text.
 * The parameter sets are persisted under an ExternalParam element, next to whatever the base class
 * writes.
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
    public class AirDuctHangerDataC : ExternalConvertParam
    {
        /// <summary>
        /// These initial values are the defaults that IsDefault checks for.
        /// </summary>
        private double _spacing = 1.5;
        private double _toCeilingDistance=0.6;
        private double _horzSteelWeight=2.422;
        private double _vertSteelWeight=0.617;

        [System.ComponentModel.DisplayName("风管支吊架")]
        public override string Name
        {
            get { return base.Name; }
        }
        [System.ComponentModel.Browsable(false)]
        public override bool IsDefault
        {
            get
            {
                // Compares exactly with the initial values. Setters round to three places, so a
                // spacing set to 1.5004 is stored as 1.5 and still counts as default.
                if (_spacing == 1.5 && _toCeilingDistance == 0.6 && _horzSteelWeight == 2.422 && _vertSteelWeight == 0.617)
                    return true;
                return false;
            }
        }
        [System.ComponentModel.DisplayName("支吊架间距(m)")]
        public double Spacing
        {
            get { return _spacing; }
            set
            {
                // Any value that rounds to 0, such as 0.0004, is rejected.
                value = Math.Round(value, 3);
                if (value != 0)
                {
                    _spacing = value;
                }
                else
                {
                    throw new Exception("风管支吊架间距必须为大于0的值！");
                }
            }
        }
        [System.ComponentModel.DisplayName("距顶板高度(m)")]
        public double ToCeilingDistance
        {
            get { return _toCeilingDistance; }
            set
            {
                // The value is rounded to three places and must then be positive. The two steel
                // weight setters below follow the same rule.
                value = Math.Round(value, 3);
                if (value > 0)
                {
                    _toCeilingDistance = value;
                }
                else
                    throw new Exception("风管距顶板高度值必须为大于0的数值！");
            }
        }
        [System.ComponentModel.DisplayName("支撑型钢质量(kg/(m*个))")]
        public double HorzSteelWeight
        {
            get { return _horzSteelWeight; }
            set
            {
                value = Math.Round(value, 3);
                if (value > 0)
                {
                    _horzSteelWeight = value;
                }
                else
                    throw new Exception("支撑型钢质量必须为大于0的数值！");
            }
        }
        [System.ComponentModel.DisplayName("吊杆型钢质量(kg/(m*个))")]
        public double VertSteelWeight
        {
            get { return _vertSteelWeight; }
            set
            {
                value = Math.Round(value, 3);
                if (value > 0)
                {
                    _vertSteelWeight = value;
                }
                else
                    throw new Exception("吊杆型钢质量必须为大于0的数值！");
            }
        }
        /// <summary>
        /// The base receives the property id first and the name second, the reverse of this
        /// constructor's order.
        /// </summary>
        public AirDuctHangerDataC(string airDuctName, int propertyId)
            : base(propertyId, airDuctName)
        {
        }
    }
    public class AirDuctHangerManagerC : ExternalMultipleFormulaManager<AirDuctHangerDataC>
    {
        public AirDuctHangerManagerC()
            : base("风管支架", "C")
        {
        }
        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            if (componentObj.ComponentType != AzComponentType.风管) return null;
            // The hash selects the stored parameter set. The property dictionary supplies the
            // values tested by the formula conditions.
            int propertyHash = componentObj.GetPropertyHash();
            Dictionary<string, string> componentPropDic = componentObj.GetComponentProperty();
            bool isMatch = false;
            foreach (ConditionFormulaParam formulaData in FormulaItem)
            {
                // A formula with no conditions matches every duct.
                isMatch = true;
                foreach (KeyValuePair<string,string> conditionData in formulaData.ConditionItem)
                {
                    string conditionStr = null;
                    // Numeric properties are written bare and others in single quotes. The
                    // condition text is then appended, and StringOperate.CalcLogicExpression
                    // evaluates the whole string. The dictionary indexer throws if a condition
                    // names a property the component does not report.
                    if (ComponentMethod.IsNumericalProperty(conditionData.Key))
                        conditionStr = componentPropDic[conditionData.Key] + conditionData.Value;
                    else
                        conditionStr = "'" + componentPropDic[conditionData.Key] + "'" + conditionData.Value;
                    // One false condition rejects the formula, and the next formula is tried.
                    if (!StringOperate.CalcLogicExpression(conditionStr))
                    {
                        isMatch = false;
                        break;
                    }
                }
                if (!isMatch) continue;
                // If no set is stored for this hash, a default instance is built for this call
                // only and is not added to the manager.
                AirDuctHangerDataC airDuctHangerData = GetData(propertyHash);
                if (airDuctHangerData == null)
                {
                    airDuctHangerData = new AirDuctHangerDataC(componentObj.Name, propertyHash);
                }
                // airDuct is non-null here only because of the duct type test at the top.
                AirDuct airDuct = componentObj as AirDuct;
                string formula = formulaData.Formula;
                // Letters are replaced in this order, each followed by a bracketed label, so the
                // string returned as Key shows where every number came from. With quantity 12 and
                // spacing 1.5, l/b becomes 12【长】/1.5【间距】. Diameter and width are divided by 1000
                // and rounded to three places, so 630 becomes 0.63.
                formula = formula.Replace("l", quantity.ToString() + "【长】");
                formula = formula.Replace("b", airDuctHangerData.Spacing.ToString() + "【间距】");
                formula = formula.Replace("d", Math.Round(Convert.ToDouble(airDuct.Diameter) / 1000, 3).ToString() + "【直径】");
                formula = formula.Replace("w", Math.Round(Convert.ToDouble(airDuct.Width) / 1000, 3).ToString() + "【宽度】");
                formula = formula.Replace("h", airDuctHangerData.ToCeilingDistance.ToString() + "【距顶板高】");
                formula = formula.Replace("m1", airDuctHangerData.HorzSteelWeight.ToString() + "【支撑型钢重】");
                formula = formula.Replace("m2", airDuctHangerData.VertSteelWeight.ToString() + "【吊杆型钢重】");
                double result = 0;
                // Only the first formula whose conditions hold is evaluated. If its evaluation
                // fails, the result is null and later formulas are not tried.
                if (StringOperate.CalcSimpleStrValue3(formula, ref result))
                    return new KeyValuePairEx<string, double>(formula, result);
                else
                    return null;
            }
            return null;
        }
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            base.ReadXmlNode(nodeXml);
            // Parameter sets live under an ExternalParam child. Without that child, only the base
            // class's part is loaded.
            XmlNode nodeExternalParam = nodeXml.SelectSingleNode("./" + "ExternalParam");
            if (nodeExternalParam == null) return;
            int propertyId = 0;
            double valueItem = 0;
            foreach (XmlElement nodeParam in nodeExternalParam.ChildNodes)
            {
                if (!int.TryParse(nodeParam.GetAttribute("PropertyId"), out propertyId)) continue;
                // For duplicate property ids, the first occurrence is kept.
                if (Contains(propertyId)) continue;
                AirDuctHangerDataC data = new AirDuctHangerDataC(nodeParam.GetAttribute("Name"), propertyId);
                // A missing or unparsable attribute skips the whole set. A value that parses but
                // breaks a setter's rule, such as a spacing of 0, throws out of ReadXmlNode.
                if (double.TryParse(nodeParam.GetAttribute("Spacing"), out valueItem))
                    data.Spacing = valueItem;
                else
                    continue;
                if (double.TryParse(nodeParam.GetAttribute("ToCeilingDistance"), out valueItem))
                    data.ToCeilingDistance = valueItem;
                else
                    continue;
                if (double.TryParse(nodeParam.GetAttribute("HorzSteelWeight"), out valueItem))
                    data.HorzSteelWeight = valueItem;
                else
                    continue;
                if (double.TryParse(nodeParam.GetAttribute("VertSteelWeight"), out valueItem))
                    data.VertSteelWeight = valueItem;
                else
                    continue;
                Add(data);
            }
        }
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            XmlElement paramNode = base.WriteXmlNode(nodeParent, paramName);
            // The ExternalParam element is written even when there are no sets, matching the path
            // ReadXmlNode looks for.
            XmlElement paramSubNode = paramNode.OwnerDocument.CreateElement("ExternalParam");
            foreach (AirDuctHangerDataC data in Item)
            {
                XmlElement nodeParam = nodeParent.OwnerDocument.CreateElement("Param");
                nodeParam.SetAttribute("PropertyId", data.PropertyId.ToString());
                nodeParam.SetAttribute("Name", data.Name);
                nodeParam.SetAttribute("Spacing", data.Spacing.ToString());
                nodeParam.SetAttribute("ToCeilingDistance", data.ToCeilingDistance.ToString());
                nodeParam.SetAttribute("HorzSteelWeight", data.HorzSteelWeight.ToString());
                nodeParam.SetAttribute("VertSteelWeight", data.VertSteelWeight.ToString());
                paramSubNode.AppendChild(nodeParam);
            }
            paramNode.AppendChild(paramSubNode);
            return paramNode;
        }
        /// <summary>
        /// Supplies a new, empty manager of this concrete type through the base class's protected
        /// hook.
        /// </summary>
        protected override ICalcParam GetInstance()
        {
            return new AirDuctHangerManagerC();
        }
    }
}
