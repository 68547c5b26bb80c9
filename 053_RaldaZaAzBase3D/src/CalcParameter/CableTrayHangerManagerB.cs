/*
 * Stores support and hanger factors for cable trays keyed by tray width, and turns a tray's base
 * quantity into a hanger quantity by multiplying it by the factor found for that width. No formula
 * text is evaluated: Calculate builds the display text "quantity*factor" and the product directly.
 * Factors are saved as Factor elements with Width and Value attributes. ReadXmlNode rebuilds an
 * entry from each element whose Width parses, skipping widths already present.
 */
using System;
using System.ComponentModel;
using System.Xml;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 桥架支吊架参数类
    /// </summary>
    public class CableTrayHangerDataB : IComparable<CableTrayHangerDataB>
    {
        /// <summary>
        /// 桥架宽度值 , 单位 : mm
        /// </summary>
        [DisplayName("宽度")]
        [Description("桥架宽度值，单位：mm")]
        public ushort Width
        {
            get { return this._width; }
            // A ushort cannot be negative, so this only rejects 0.
            set { if (value > 0) this._width = value; else throw new Exception("桥架宽度值必须为大于0的数值！"); }
        }

        /// <summary>
        /// 桥架支吊架的换算系数必须大于等于 0 否则引发异常
        /// </summary>
        /// <exception cref="Exception">当桥架支吊架的换算系数小于 0 引发异常</exception>
        [DisplayName("系数")]
        [Description("当前桥架宽度值所对应的支吊架换算系数,该值必须为大于0的数值。")]
        public double Factor
        {
            get { return this._factor; }
            set
            {
                // Zero is accepted, and only negative factors are rejected.
                if (value < 0) throw new Exception("桥架支吊架系数不能小于0 ！");
                this._factor = value;
            }
        }

        /// <summary>
        /// 返回此实例对象的字符串描述
        /// </summary>
        /// <returns>此实例对象的字符串描述</returns>
        public override string ToString()
        {
            // With the defaults this gives "[300,0.353]".
            return ("[" + this._width.ToString() + "," + this._factor.ToString() + "]");
        }
        int IComparable<CableTrayHangerDataB>.CompareTo(CableTrayHangerDataB other)
        {
            // Orders entries by width only. The interface is implemented explicitly, so this is
            // reached through IComparable<CableTrayHangerDataB>.
            return this.Width.CompareTo(other.Width);
        }

        #region 私有数据

        /// <summary>
        /// Defaults that hold until Width and Factor are set, as ReadXmlNode does right after
        /// construction.
        /// </summary>
        private ushort _width = 300;
        private double _factor = 0.353;
        #endregion 私有数据
    }

    /// <summary>
    /// 桥架支吊架参数管理类
    /// </summary>
    public class CableTrayHangerManagerB : DictionaryConvertParamManager<ushort, CableTrayHangerDataB>
    {
        /// <summary>
        /// 构造默认的桥架支吊架工管理类
        /// </summary>
        public CableTrayHangerManagerB() : base("桥架支架", "B") { }
        /// <summary>
        /// 如果不存在当前已配置的宽度或实际宽度，那么可以加入指定的支吊架参数对象,否则不加入并返回 false
        /// </summary>
        /// <param name="data">工程参数对象</param>
        /// <returns>如果成功加入该参数对象返回 true 否则返回 false</returns>
        public override bool Add(CableTrayHangerDataB data)
        {
            // The width is the dictionary key, so there is one entry per width.
            return base.Add(data.Width, data);
        }

        /// <summary>
        /// 方法重写 : 计算指定的构件的计算数量
        /// </summary>
        /// <param name="componentObj">用于计算的构件对象</param>
        /// <param name="quantity">工程量数值</param>
        /// <returns>当前构件的计算数量</returns>
        /// <remarks>桥架的支吊架计算比较特殊，它并不是使用与之匹配的公式，而是直接使用桥架宽度的数值乘以系数，所以公式是桥架宽度乘以系数。</remarks>
        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            if (componentObj.ComponentType != AzComponentType.桥架)
                return null;
            // The tray's width is cast to ushort on the next line to match the key type.
            CableTray tray = componentObj as CableTray;
            //计算使用的计算公式数据对象
            CableTrayHangerDataB curData = this.GetData((ushort)tray.GetWidth());
            // No factor for this width, so no hanger quantity.
            if (curData == null)
                return null;
            KeyValuePairEx<string, double> curExp = new KeyValuePairEx<string, double>();
            // For a quantity of 10 and a factor of 0.353, the key is "10*0.353" and the value is
            // about 3.53.
            curExp.Key = quantity.ToString() + "*" + curData.Factor.ToString();
            curExp.Value = quantity * curData.Factor;
            return curExp;
        }

        /// <summary>
        /// 获取当前宽度参数的最大值，也就是之前所设置的最大宽度
        /// </summary>
        /// <returns>当前设置的桥架最大宽度值</returns>
        public ushort GetMaxWidth()
        {
            // Starts at 0, so an empty manager reports 0.
            ushort maxWidth = 0;
            foreach (var curData in Item)
            {
                if (curData.Width > maxWidth)
                {
                    maxWidth = curData.Width;
                }
            }
            return maxWidth;
        }

        /// <summary>
        /// 如果当前参数对象集中含有指定的当前的宽度参数，就加入指定的工程量参数对象,否则不加入并返回 false
        /// </summary>
        /// <param name="curData">要加入到指定的定位对象</param>
        /// <param name="newData">要加入的参数对象</param>
        /// <param name="isAfter">判断是否加入到定位对象之后</param>
        /// <returns>成功加入返回 true 失败返回 false</returns>
        /// <exception cref="Exception">当 newData 的参数 Width 不存在引发异常</exception>
        public override bool Insert(CableTrayHangerDataB curData, CableTrayHangerDataB newData, bool isAfter = false)
        {
            // The new entry's width becomes its key, and curData only fixes the position.
            return base.Insert(curData, newData.Width, newData, isAfter);
        }

        /// <summary>
        /// 方法重写 : 从指定的Xml节点中读取对象的数据
        /// </summary>
        /// <param name="nodeXml">Xml节点</param>
        /// <exception cref="Exception">当参数为null引发异常</exception>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            ushort nodeValue = 0;
            foreach (XmlElement xmlnode in nodeXml.ChildNodes)
            {
                // Children whose Width is missing or not an integer from 0 to 65535 are skipped.
                if (!ushort.TryParse(xmlnode.GetAttribute("Width"), out nodeValue))
                    continue;
                // The first element for a width wins, and later ones or widths already held are
                // ignored.
                if (Contains(nodeValue))
                    continue;
                CableTrayHangerDataB newFormulaParam = new CableTrayHangerDataB();
                newFormulaParam.Width = nodeValue;
                // Value holds the factor as WriteXmlNode wrote it.
                newFormulaParam.Factor = double.Parse(xmlnode.GetAttribute("Value"));
                // The same keyed add that the Add override performs.
                base.Add(newFormulaParam.Width, newFormulaParam);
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
            XmlElement factorNode = base.WriteXmlNode(nodeParent, paramName);
            foreach (var item in this.Item)
            {
                // Each entry is written as its own Factor element, the shape ReadXmlNode expects.
                XmlElement xmlNode = nodeParent.OwnerDocument.CreateElement("Factor");
                xmlNode.SetAttribute("Width", item.Width.ToString());
                xmlNode.SetAttribute("Value", item.Factor.ToString());
                factorNode.AppendChild(xmlNode);
            }
            return factorNode;
        }

        /// <summary>
        /// 方法重写 : 获取当前类的一个新实例
        /// </summary>
        /// <returns>当前类的一个新实例</returns>
        /// <remarks>该方法的结果在拷贝当前工程工程量中起作用</remarks>
        protected override ICalcParam GetInstance()
        {
            // Returns an empty manager with the default name and code.
            return new CableTrayHangerManagerB();
        }

    }
}
