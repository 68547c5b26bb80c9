/*
 * Looks up pipe support and hanger factors in two levels: the manager keeps one
 * ConduitHangerSystemB per system type, and each of those keeps one ConduitHangerDataB per pipe
 * diameter. Calculate takes a 管道 component, finds the table for its SystemType, then the entry for
 * its NormalDiameter. It returns the base quantity times that entry's factor, together with the
 * text "quantity*factor". A missing system or diameter entry gives null rather than zero. In XML
 * each system is a System element named by its system type, with Factor children holding Diameter
 * and Value, and ReadXmlNode adds a system only if at least one of its factors was read.
 */
using System;
using System.ComponentModel;
using System.Xml;
using RaldaZa.AzBase3D;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 管道支吊架计算参数类
    /// </summary>
    public class ConduitHangerDataB : IComparable<ConduitHangerDataB>, ICopyFrom<ConduitHangerDataB>
    {
        /// <summary>
        /// 适用的管道管径
        /// </summary>
        [DisplayName("配管管径(mm)")]
        [Description("适用当前支架换算系数的管道管径值，单位:mm")]
        public double Diameter
        {
            get { return this._diameter; }
            set
            {
                // Rounded to three places first, so 15.0004 is stored as 15 and 0.0004 is rejected
                // as zero.
                value = Math.Round(value, 3);
                if (value > 0)
                    this._diameter = value;
                else
                    throw new Exception("管道管径值不能必须为大于0的数值！");
            }
        }

        /// <summary>
        /// 支吊架系数
        /// </summary>
        [DisplayName("系数")]
        [Description("适用当前管径的管道换算支架换算系数。")]
        public double Factor
        {
            get { return this._factor; }
            set
            {
                // Rounded to five places, so 0.3160049 becomes 0.316, and zero is allowed.
                value = Math.Round(value, 5);
                if (value < 0)
                    throw new Exception("管道支吊架换算系数值不能小于0！");
                this._factor = value;
            }
        }
        /// <summary>
        /// Copies the fields directly, without going through the setters' rounding and checks. A
        /// null source leaves this instance unchanged.
        /// </summary>
        public void CopyFrom(ConduitHangerDataB otherData)
        {
            if (otherData == null)
                return;
            this._diameter = otherData._diameter;
            this._factor = otherData._factor;
        }

        /// <summary>
        /// 返回此实例对象的字符串描述
        /// </summary>
        /// <returns>此实例对象的字符串描述</returns>
        public override string ToString()
        {
            // The defaults give "[15,0.316]".
            return ("[" + this._diameter.ToString() + "," + this._factor.ToString() + "]");
        }
        int IComparable<ConduitHangerDataB>.CompareTo(ConduitHangerDataB other)
        {
            // Orders entries by diameter.
            return this._diameter.CompareTo(other._diameter);
        }

        /// <summary>
        /// 管道管径
        /// </summary>
        private double _diameter = 15;

        /// <summary>
        /// 钢支吊架的计算公式系数
        /// </summary>
        private double _factor = 0.316;
    }

    /// <summary>
    /// 管道支架系统数据管理类
    /// </summary>
    public class ConduitHangerSystemB : DataDictionaryManager<double, ConduitHangerDataB>
    {
        /// <summary>
        /// 当前系统类型实例
        /// </summary>
        public AzSystemType SystemType
        {
            // Read-only, because the manager uses it as the key of this table.
            get { return this._systemType; }
        }

        /// <summary>
        /// 当前系统类型
        /// </summary>
        private readonly AzSystemType _systemType = AzSystemType.未定义;

        /// <summary>
        /// 根据指定的系统类型构造系统数据实例
        /// </summary>
        /// <param name="systemType">系统类型</param>
        public ConduitHangerSystemB(AzSystemType systemType)
        {
            this._systemType = systemType;
        }

        /// <summary>
        /// 如果不存在当前管径的参数对象,就加入指定的支吊架参数对象,否则不加入并返回 false
        /// </summary>
        /// <param name="data">支吊架参数对象</param>
        /// <returns>如果成功加入支吊架参数对象返回 true 否则返回 false</returns>
        public override bool Add(ConduitHangerDataB data)
        {
            // Diameter is the key, so a table holds one factor per diameter.
            return Add(data.Diameter, data);
        }

        /// <summary>
        /// 获取当前系统类型的最大管径值
        /// </summary>
        /// <returns>当前系统类型的最大管径值</returns>
        /// <remarks>已经配置的最大管径，如果没有配置则返回 0 </remarks>
        public double GetMaxConduitDiameter()
        {
            // Diameters are always positive, so the starting 0 is also the result for an empty
            // table.
            double maxValue = 0;
            foreach (var item in this.Item)
            {
                if (item.Diameter > maxValue)
                {
                    maxValue = item.Diameter;
                }
            }
            return maxValue;
        }

        /// <summary>
        /// 返回此实例对象的字符串描述
        /// </summary>
        /// <returns>此实例对象的字符串描述</returns>
        public override string ToString()
        {
            // A 未定义 table with no entries prints "未定义[0]".
            return this._systemType.ToString() + "[" + this.Item.Count.ToString() + "]";
        }

        /// <summary>
        /// 如果当前对象集中含有指定的当前对象时,加入指定的支吊架参数对象,否则不加入并返回 false
        /// </summary>
        /// <param name="curData">要加入到指定的对象定位对象</param>
        /// <param name="newData">要加入的支吊架参数对象</param>
        /// <param name="isAfter">判断是否加入到定位对象之后</param>
        /// <returns>成功加入返回 true 失败返回 false</returns>
        public override bool Insert(ConduitHangerDataB curData, ConduitHangerDataB newData, bool isAfter = false)
        {
            // The new entry's diameter becomes its key, and curData only fixes the position.
            return Insert(curData, newData.Diameter, newData, isAfter);
        }
    }

    /// <summary>
    /// 管道支吊架计算参数管理类
    /// </summary>
    public class ConduitHangerManagerB : DictionaryConvertParamManager<AzSystemType, ConduitHangerSystemB>
    {
        /// <summary>
        /// 构造默认的支吊架工程量计算参数管理类
        /// </summary>
        public ConduitHangerManagerB()
            : base("管道支架", "B")
        { }

        /// <summary>
        /// 如果不存在当前指定的系统类型的配置,就加入指定的支吊架工程量计算参数对象,否则不加入并返回 false
        /// </summary>
        /// <param name="data">支吊架工程量计算参数对象</param>
        /// <returns>如果成功加入支吊架工程量计算参数对象返回 true 否则返回 false</returns>
        public override bool Add(ConduitHangerSystemB data)
        {
            // Keyed by system type, so there is one table per system.
            return Add(data.SystemType, data);
        }

        /// <summary>
        /// 方法重写 : 计算指定的族构件的计算工程量
        /// </summary>
        /// <param name="componentObj">用于计算的构件对象</param>
        /// <param name="quantity">基准工程量</param>
        /// <returns>当前构件的计算工程量对象</returns>
        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            //校验构件类型
            if (componentObj.ComponentType != AzComponentType.管道)
                return null;
            //获取当前构件所属系统类型的配置
            ConduitHangerSystemB curData = GetData(componentObj.SystemType);
            // The component's system has no table.
            if (curData == null)
                return null;
            //获取管道构件
            var curPipe = componentObj as Pipe;
            //从当前构件的所属系统类型配置中获取当前的管道管径对应的参数对象
            ConduitHangerDataB hangerData = curData.GetData(curPipe.NormalDiameter);
            // The system's table has no entry for this nominal diameter.
            if (hangerData == null)
                return null;

            KeyValuePairEx<string, double> temp = new KeyValuePairEx<string, double>();
            // For a quantity of 20 and a factor of 0.316, the value is 6.32 and the key is
            // "20*0.316".
            temp.Value = quantity * hangerData.Factor;
            temp.Key = quantity.ToString() + "*" + hangerData.Factor.ToString();
            return temp;
        }

        /// <summary>
        /// 如果含有指定的当前对象,就加入指定的系统支吊架参数对象,否则不加入并返回 false
        /// </summary>
        /// <param name="curData">要加入到指定的对象定位对象</param>
        /// <param name="newData">要加入的系统支吊架参数对象</param>
        /// <param name="isAfter">判断是否加入到定位对象之后</param>
        /// <returns>成功加入返回 true 失败返回 false</returns>
        /// <exception cref="Exception">当 newData 为 null 引发异常</exception>
        public override bool Insert(ConduitHangerSystemB curData, ConduitHangerSystemB newData, bool isAfter = false)
        {
            // Keyed by the new table's system type, and curData only fixes the position.
            return Insert(curData, newData.SystemType, newData, isAfter);
        }

        /// <summary>
        /// 方法重写 : 从指定的Xml节点中读取对象的数据
        /// </summary>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            double tempValue = 0;
            AzSystemType tempSystemType = AzSystemType.未定义;
            foreach (XmlElement xmlNode in nodeXml.ChildNodes)
            {
                // The Name attribute must parse as an AzSystemType. Other children are skipped
                // together with all their factors.
                if (!Enum.TryParse<AzSystemType>(xmlNode.GetAttribute("Name"), out tempSystemType))
                    continue;
                // A fresh table per System element, so factors from different elements are never
                // merged.
                var tempData = new ConduitHangerSystemB(tempSystemType);
                foreach (XmlElement factorNode in xmlNode.ChildNodes)
                {
                    //使用新实例接受读取的数据，如果读取过程中出错就可以放弃之前读取的数据
                    var newFormulaParam = new ConduitHangerDataB();
                    // A factor needs both a parsable Diameter and a parsable Value, and is skipped
                    // if either is missing. A parsed value that the setter rejects throws.
                    if (double.TryParse(factorNode.GetAttribute("Diameter"), out tempValue))
                        newFormulaParam.Diameter = tempValue;
                    else
                        continue;
                    if (double.TryParse(factorNode.GetAttribute("Value"), out tempValue))
                        newFormulaParam.Factor = tempValue;
                    else
                        continue;
                    // The first factor read for a diameter wins.
                    if (tempData.Contains(newFormulaParam.Diameter))
                        continue;
                    tempData.Add(newFormulaParam);
                }
                // Systems left without a valid factor are dropped, so an empty table is never
                // added.
                if (tempData.Item.Count > 0)
                {
                    this.Add(tempData);
                }
            }
        }

        /// <summary>
        /// 方法重写 : 如果含有指定的当前对象,就移除指定的系统支吊架参数对象,否则不移除并返回 false
        /// </summary>
        /// <param name="data">要移除的系统支吊架参数对象</param>
        /// <returns>成功移除返回 true 失败返回 false</returns>
        public override bool Remove(ConduitHangerSystemB data)
        {
            // Removal goes by system type, so whichever table holds that type is removed.
            return Remove(data.SystemType);
        }

        /// <summary>
        /// 方法重写 : 把数据写到指定的Xml节点中
        /// </summary>
        /// <param name="nodeParent">Xml节点</param>
        /// <param name="paramName">Xml节点名称</param>
        /// <returns>一个Xml节点对象</returns>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            // The base creates the container, and each system becomes a child of it.
            XmlElement systemNode = base.WriteXmlNode(nodeParent, paramName);
            foreach (var curDeviceSystem in this.Item)
            {
                XmlElement systemXml = nodeParent.OwnerDocument.CreateElement("System");
                systemXml.SetAttribute("Name", curDeviceSystem.SystemType.ToString());

                // Written in the table's item order, with the Diameter and Value attributes that
                // ReadXmlNode parses.
                foreach (ConduitHangerDataB factorData in curDeviceSystem.Item)
                {
                    XmlElement factorNode = nodeParent.OwnerDocument.CreateElement("Factor");
                    factorNode.SetAttribute("Diameter", factorData.Diameter.ToString());
                    factorNode.SetAttribute("Value", factorData.Factor.ToString());
                    systemXml.AppendChild(factorNode);
                }
                systemNode.AppendChild(systemXml);
            }
            return systemNode;
        }

        /// <summary>
        /// 方法重写 : 获取当前类的一个新实例
        /// </summary>
        /// <returns>当前类的一个新实例</returns>
        protected override ICalcParam GetInstance()
        {
            // Returns an empty manager with the default name and code.
            return new ConduitHangerManagerB();
        }
    }
}
