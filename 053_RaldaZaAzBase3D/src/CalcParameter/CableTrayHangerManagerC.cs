/*
 * Computes cable tray hanger steel from one shared formula held by the manager plus a parameter
 * set per tray category: hanger spacing, two steel weights and the distance to the ceiling. The
 * category is identified by the tray's property hash, which is also each set's PropertyId. A tray
 * whose hash has no stored set is computed with default values that are not stored. Calculate
 * replaces the letters l, b, w, h, m1 and m2 in the formula with values, each followed by a
 * bracketed label, and evaluates the text. The shared formula goes through the base XML methods,
 * while the parameter sets are written to and read from an ExteranlParams child element.
 */
using System;
using System.ComponentModel;
using System.Xml;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 桥架支吊架工程量计算参数类
    /// </summary>
    public class CableTrayHangerDataC : ExternalConvertParam
    {
        /// <summary>
        /// 获取或设置一个值,通知属性是否默认数据
        /// </summary>
        [Browsable(false)]
        public override bool IsDefault
        {
            get
            {
                // Exact comparison works because every setter rounds to three places and each
                // default has at most three.
                if (_steelWeight1 == 2.422 && _steelWeight2 == 0.617 && _spacing == 1.5 && _toCeilingDistance == 0.6)
                    return true;
                else
                    return false;
            }
        }

        /// <summary>
        /// 对象名称
        /// </summary>
        [DisplayName("桥架")]
        public override string Name
        {
            // Returns the base name unchanged, and the override only adds the 桥架 display name.
            get { return base.Name; }
        }

        /// <summary>
        /// 间距值
        /// </summary>
        [DisplayName("支吊架间距(m)")]
        public double Spacing
        {
            get { return this._spacing; }
            set
            {
                // Rounded before the check, so 0.0004 becomes 0 and is rejected. The three setters
                // below follow the same rule.
                value = Math.Round(value, 3);
                if (value > 0)
                {
                    this._spacing = value;
                }
                else
                {
                    throw new Exception("支吊架间距必须为大于0的数值！");
                }
            }
        }

        /// <summary>
        /// 水平钢支撑型材质量
        /// </summary>
        [DisplayName("水平支撑型钢质量(kg)")]
        public double SteelWeight1
        {
            get { return this._steelWeight1; }
            set
            {
                value = Math.Round(value, 3);
                if (value > 0)
                {
                    this._steelWeight1 = value;
                }
                else
                {
                    throw new Exception("水平支撑型钢质量必须为大于0的数值！");
                }
            }
        }

        /// <summary>
        /// 吊杆型钢质量
        /// </summary>
        [DisplayName("吊杆型钢质量(kg)")]
        public double SteelWeight2
        {
            get { return this._steelWeight2; }
            set
            {
                value = Math.Round(value, 3);
                if (value > 0)
                {
                    this._steelWeight2 = value;
                }
                else
                {
                    throw new Exception("吊杆型钢质量必须为大于0的数值！");
                }
            }
        }

        /// <summary>
        /// 梁高或桥架距顶板距离
        /// </summary>
        [DisplayName("梁高或桥架距顶板距离(m)")]
        public double ToCeilingDistance
        {
            get { return this._toCeilingDistance; }
            set
            {
                value = Math.Round(value, 3);
                if (value > 0)
                {
                    this._toCeilingDistance = value;
                }
                else
                {
                    throw new Exception("梁高或桥架距顶板距离必须为大于0的数值！");
                }
            }
        }

        #region 私有数据
        /// <summary>
        /// Default set, and IsDefault compares against exactly these four values.
        /// </summary>
        private double _spacing = 1.5;
        private double _steelWeight1 = 2.422;
        private double _steelWeight2 = 0.617;
        private double _toCeilingDistance = 0.6;

        #endregion

        /// <summary>
        /// 根据电缆桥架对象构造类的新实例
        /// </summary>
        /// <param name="cableTrayName">桥架对象名称</param>
        /// <param name="propertyId">构件属性ID</param>
        public CableTrayHangerDataC(string cableTrayName, int propertyId)
            : base(propertyId, cableTrayName)
        { }

    }

    /// <summary>
    /// 桥架支吊架工程量计算参数管理类
    /// </summary>
    public class CableTrayHangerManagerC : ExternalFormulaManager<CableTrayHangerDataC>
    {
        /// <summary>
        /// 构造默认的桥架支吊架工管理类
        /// </summary>
        public CableTrayHangerManagerC() : base("桥架支架", "C") { }

        /// <summary>
        /// 方法重写 : 计算指定的构件的计算数量
        /// </summary>
        /// <param name="componentObj">用于计算的构件对象</param>
        /// <param name="quantity">工程量数值</param>
        /// <returns>当前构件的计算数量</returns>
        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            if (componentObj.ComponentType != AzComponentType.桥架)
                return null;

            //检测桥架水平支吊架支撑型钢是否存在桥架所属的类别配置，不存在就使用默认数据构造新实例
            CableTray tray = componentObj as CableTray;
            // The property hash selects the category's parameter set.
            int hashCode = tray.GetPropertyHash();
            CableTrayHangerDataC curData = this.GetData(hashCode);
            // Not added to the manager, so these defaults apply only to this call.
            if (null == curData)
                curData = new CableTrayHangerDataC(tray.Name, hashCode);

            //获取计算公式
            string paramFormula = this.Formula.Formula;
            // Letters are matched case-sensitively, in this order. For a formula "l/b", a quantity
            // of 12 and a spacing of 1.5 give "12【桥架长】/1.5【间距】". The inserted numbers and labels
            // contain none of the later letters, so later replacements leave them alone.
            paramFormula = paramFormula.Replace("l", quantity.ToString() + "【桥架长】");
            paramFormula = paramFormula.Replace("b", curData.Spacing.ToString() + "【间距】");
            // Width is converted from millimetres to metres, so a width of 300 becomes 0.3.
            paramFormula = paramFormula.Replace("w", Math.Round(Convert.ToDouble(tray.GetWidth()) / 1000, 3).ToString() + "【桥架宽】");
            paramFormula = paramFormula.Replace("h", curData.ToCeilingDistance.ToString() + "【吊杆高】");
            paramFormula = paramFormula.Replace("m1", curData.SteelWeight1.ToString() + "【支撑型钢重】");
            paramFormula = paramFormula.Replace("m2", curData.SteelWeight2.ToString() + "【吊杆型钢重】");
            //获取计算结果
            double result = 0;
            // Null when the substituted text cannot be evaluated.
            if (paramFormula.CalcSimpleStrValue3(ref result))
                return new KeyValuePairEx<string, double>(paramFormula, result);
            else
                return null;
        }

        /// <summary>
        /// 如果含有指定的当前对象,就加入指定的构件类别配置的工程量参数对象
        /// </summary>
        /// <param name="curData">要加入到指定的定位对象</param>
        /// <param name="newData">要加入的工程量参数对象</param>
        /// <param name="isAfter">判断是否加入到定位对象之后</param>
        /// <returns>成功加入返回 true 失败返回 false</returns>
        /// <exception cref="Exception">当 newData 为 null 引发异常</exception>
        public override bool Insert(CableTrayHangerDataC curData, CableTrayHangerDataC newData, bool isAfter = false)
        {
            // The new set's PropertyId becomes its key, and curData only fixes the position.
            return base.Insert(curData, newData.PropertyId, newData, isAfter);
        }

        /// <summary>
        /// 方法重写 : 从指定的Xml节点中读取对象的数据
        /// </summary>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            // The base reads the shared formula part first.
            base.ReadXmlNode(nodeXml);
            XmlElement tempXmlNode = (XmlElement)nodeXml.SelectSingleNode("./ExteranlParams");

            // A node without parameter sets leaves only what the base read.
            if (tempXmlNode == null)
                return;

            int hashCode = 0;
            double tempDb = 0;
            foreach (XmlElement xmlNode in tempXmlNode)
            {
                // Elements whose PropertyId is not an int are skipped.
                if (!int.TryParse(xmlNode.GetAttribute("PropertyId"), out hashCode))
                    continue;
                // The first set for a PropertyId wins.
                if (Contains(hashCode))
                    continue;
                CableTrayHangerDataC curData = new CableTrayHangerDataC(xmlNode.GetAttribute("Name"), hashCode);
                // Each value is optional: a missing or unparsable attribute keeps the default. A
                // parsed value that rounds to zero or below makes the setter throw.
                if (double.TryParse(xmlNode.GetAttribute("Spacing"), out tempDb))
                    curData.Spacing = tempDb;
                if (double.TryParse(xmlNode.GetAttribute("SteelWeight1"), out tempDb))
                    curData.SteelWeight1 = tempDb;
                if (double.TryParse(xmlNode.GetAttribute("SteelWeight2"), out tempDb))
                    curData.SteelWeight2 = tempDb;
                if (double.TryParse(xmlNode.GetAttribute("ToCeilingDistance"), out tempDb))
                    curData.ToCeilingDistance = tempDb;
                // Added through the base Add.
                this.Add(curData);
            }
        }

        /// <summary>
        /// 方法重写 : 把数据写到指定的Xml节点中
        /// </summary>
        /// <param name="nodeParent">Xml节点</param>
        /// <param name="paramName">Xml节点名称</param>
        /// <returns>一个Xml节点对象</returns>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            XmlElement nodeFormulas = base.WriteXmlNode(nodeParent, paramName);
            // The container is appended even when there are no sets, and its name must match the
            // path ReadXmlNode selects.
            XmlElement nodeExteranlParams = nodeParent.OwnerDocument.CreateElement("ExteranlParams");
            foreach (var item in this.Item)
            {
                XmlElement exteranlParam = nodeParent.OwnerDocument.CreateElement("ExteranlParam");
                exteranlParam.SetAttribute("PropertyId", item.PropertyId.ToString());
                exteranlParam.SetAttribute("Name", item.Name);
                exteranlParam.SetAttribute("Spacing", item.Spacing.ToString());
                exteranlParam.SetAttribute("SteelWeight1", item.SteelWeight1.ToString());
                exteranlParam.SetAttribute("SteelWeight2", item.SteelWeight2.ToString());
                exteranlParam.SetAttribute("ToCeilingDistance", item.ToCeilingDistance.ToString());
                nodeExteranlParams.AppendChild(exteranlParam);
            }
            nodeFormulas.AppendChild(nodeExteranlParams);
            return nodeFormulas;
        }

        /// <summary>
        /// 方法重写 : 获取当前类的一个新实例
        /// </summary>
        /// <returns>当前类的一个新实例</returns>
        protected override ICalcParam GetInstance()
        {
            // Returns an empty manager with the default name and code.
            return new CableTrayHangerManagerC();
        }

    }
}
