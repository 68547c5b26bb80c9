/*
 * Keeps a list of length ranges for metal flexible tubes and maps a tube length to the label of
 * the range that holds it. Each range stores a start and an end in whole millimetres, plus a
 * category label. MFTLengthRangeDataA holds one range and converts between millimetres and metre
 * text of the form 0＜L≤0.5. MFTLengthRangeManagerA owns the list, rejects overlapping ranges on
 * Add and Insert, and reads and writes the ranges as Category child elements. The component
 * overload of Calculate handles only tube and tube-wiring components: it measures the line length
 * and returns the matching label paired with 0.
 */
using System;
using System.ComponentModel;
using System.Xml;
using RaldaZa.AzBase3D.BaseData;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 金属软管长度范围数据
    /// </summary>
    public class MFTLengthRangeDataA : IComparable<MFTLengthRangeDataA>
    {
        #region 属性 ==============
        /// <summary>
        /// 获取对所属数据管理器的引用
        /// </summary>
        private readonly MFTLengthRangeManagerA _dataManager;
        /// <summary>
        /// 获取对所属数据管理器的引用
        /// </summary>
        [Browsable(false)]
        public MFTLengthRangeManagerA DataManager
        {
            get { return _dataManager; }
        }
        /// <summary>
        /// 获取长度范围的最小值(毫米为单位)
        /// </summary>
        [Browsable(false)]
        public ushort StartLength
        {
            get { return _startLenght; }
        }
        /// <summary>
        /// 获取长度范围的最大值(毫米为单位)
        /// </summary>
        [Browsable(false)]
        public ushort EndLength
        {
            get { return _endLength; }
        }
        /// <summary>
        /// 获取或设置金属软管的长度范围。
        /// </summary>
        [DisplayName("长度(m)"), Description("适用当前金属软管长度类别的长度值，格式如：0＜L≤0.5。")]
        public string Length
        {
            // Converts the stored millimetres to metres rounded to three places, so 1500 and 2000
            // show as 1.5＜L≤2. The full-width ＜ and ≤ match the text that the setter and the
            // manager build.
            get { return string.Format("{0}＜L≤{1}", Math.Round((Convert.ToDouble(_startLenght) / 1000), 3), Math.Round((Convert.ToDouble(_endLength) / 1000), 3)); }
            set
            {
                // Trims the text, then parses it with AzRegex.RgxDblValueRange, taking group A as
                // the start and group C as the end in metres. Text the pattern rejects, or a start
                // that is not strictly below the end (such as 0.5＜L≤0.5), throws before either
                // field is touched.
                value = value.Trim();
                var match = AzRegex.RgxDblValueRange.Match(value);
                if (match.Success)
                {
                    var startValue = Double.Parse(match.Groups["A"].Value);
                    var endValue = Double.Parse(match.Groups["C"].Value);
                    if (startValue < endValue)
                    {
                        // Metres become whole millimetres, so 0.5 gives 500. Convert.ToUInt16
                        // rounds to the nearest integer and throws OverflowException outside 0 to
                        // 65535, which is above 65.535 m.
                        this._startLenght = Convert.ToUInt16(startValue * 1000);
                        this._endLength = Convert.ToUInt16(endValue * 1000);
                    }
                    else
                    {
                        throw new Exception("金属软管长度值输入不合法，格式如：0＜L≤0.5！");
                    }
                }
                else
                {
                    throw new Exception("金属软管长度值输入不合法，格式如：0＜L≤0.5！");
                }
            }
        }
        /// <summary>
        /// 获取或设置金属软管的长度类别。
        /// </summary>
        [DisplayName("长度类别"), Description("由金属软管长度范围所确定的长度类别。")]
        public string LengthRange
        {
            get { return this._lengthRange; }
            set
            {
                // A blank or whitespace label is rejected; otherwise the trimmed text is kept.
                if (string.IsNullOrWhiteSpace(value))
                    throw new Exception("长度类别不能为空！");
                this._lengthRange = value.Trim();
            }
        }

        /// <summary>
        /// These defaults describe 0 to 500 mm labelled 0.5m以内, the same range the manager's Add
        /// creates on an empty list.
        /// </summary>
        private ushort _startLenght = 0;
        private ushort _endLength = 500;
        private string _lengthRange = "0.5m以内";
        #endregion
        #region 构造函数 ==========
        /// <summary>
        /// 初始化 MFTLengthRangeDataA 类实例
        /// </summary>
        public MFTLengthRangeDataA(MFTLengthRangeManagerA dataManager)
        {
            // Every range needs its manager; a null one throws here.
            if (dataManager == null) throw new Exception("构造函数参数“dataManager”不能为null！");
            this._dataManager = dataManager;
        }
        #endregion
        #region IComparable<MFTLengthRangeDataA> 成员
        /// <summary>
        /// 与同一类型的另一个对象相比较
        /// </summary>
        /// <param name="other">要比较的对象</param>
        /// <returns>一个有符号整数，指示要比较的对象的相对顺序。返回值的含义如下：
        /// 返回值含义：
        /// 小于零：此实例在排序顺序中的位置先于 other。
        /// 零：此实例在排序顺序中的位置与 other 相同。
        /// 大于零：此实例在排序顺序中的位置位于 other 之后。</returns>
        public int CompareTo(MFTLengthRangeDataA other)
        {
            // Orders by start, then end, then the label's string order, so two ranges compare
            // equal only when all three match.
            int result = this._startLenght.CompareTo(other._startLenght);
            if (result == 0)
                result = this._endLength.CompareTo(other._endLength);
            if (result == 0)
                return this._lengthRange.CompareTo(other._lengthRange);
            else
                return result;
        }

        #endregion
        /// <summary>
        /// 返回此长度范围数据的字符串表示形式
        /// </summary>
        /// <returns>表示当前对象的字符串</returns>
        public override string ToString()
        {
            // Produces, for example, 0＜L≤0.5:0.5m以内; the manager puts this text into its overlap
            // error.
            return String.Format("{0}:{1}", this.Length, this.LengthRange);
        }
    }

    /// <summary>
    /// 金属软管长度范围参数管理器
    /// </summary>
    public class MFTLengthRangeManagerA : ListConvertParamManager<MFTLengthRangeDataA>
    {
        /// <summary>
        /// 初始化 MFTLengthRangeManagerA 类实例
        /// </summary>
        public MFTLengthRangeManagerA() : base("金属软管长度类别", "A") { }
        #region 添加数据方法 ==========
        /// <summary>
        /// 添加新的金属软管长度类别数据
        /// </summary>
        public MFTLengthRangeDataA Add()
        {
            // 获取最后一个参数
            double startValue = 0;
            // startValue is replaced by the metre value of an item's EndLength whenever that
            // item's millimetre EndLength exceeds the running value. Items ending at 500 and then
            // 1000 give 0.5 and then 1.0, so the new range is 1＜L≤1.5. An empty list leaves 0 and
            // yields 0＜L≤0.5.
            double endValue = 0;
            foreach (var item in this.Item)
            {
                if (item.EndLength > startValue)
                {
                    startValue = Math.Round((Convert.ToDouble(item.EndLength) / 1000), 3);
                }
            }
            // 大于当前最大值0.5m
            endValue = startValue + 0.5;
            // The range is set through the Length text, so it is parsed like user input, and the
            // label becomes e.g. 1.5m以内. this.Add is the overriding Add, so an overlapping result
            // throws instead of being stored.
            var data = new MFTLengthRangeDataA(this);
            data.Length = string.Format("{0}＜L≤{1}", startValue, endValue);
            data.LengthRange = string.Format("{0}m以内", endValue);
            this.Add(data);
            return data;
        }
        #endregion
        #region 金属软管长度类别计算方法 ==========
        /// <summary>
        /// 根据指定的金属软管长度值获取对应的长度类别
        /// </summary>
        /// <param name="length">长度值</param>
        public string Calculate(double length)
        {
            // 从数据开始循环判断
            foreach (var data in this.Item)
            {
                // A range matches when StartLength ≤ length < EndLength, compared directly with
                // the stored millimetre values. The first match in Item order wins, and null means
                // no range holds the length.
                if (length < data.StartLength || length >= data.EndLength) continue;
                //找到对应的数据
                return data.LengthRange;
            }
            //未找到
            return null;
        }
        /// <summary>
        /// 根据指定的构件或构件类型从管理器中获取对应的工程量值描述
        /// </summary>
        /// <param name="componentData">指定的构件</param>
        /// <param name="quantity">工程量值</param>
        /// <returns>返回工程量参数类型及对应的值描述，未匹配返回 null</returns>
        public override RaldaZa.NetExtension.DataEx.KeyValuePairEx<string, double> Calculate(Component.AzComponent componentData, double quantity)
        {
            // Only 金属软管配线 and 金属软管 components are handled; for wiring, the tube is taken from its
            // Pipe, and any other type returns null.
            Component.MetalFlexibleTube mft;
            if (componentData.ComponentType == AzComponentType.金属软管配线)
                mft = ((Component.MetalPipeWiring)componentData).Pipe;
            else if (componentData.ComponentType == AzComponentType.金属软管)
                mft = (Component.MetalFlexibleTube)componentData;
            else
                return null;// 软管类型构件
            // 获取软管的长度
            Component.LineComponent line = (Component.LineComponent)componentData;
            // The length is taken from the component itself cast to LineComponent and passed
            // unchanged to Calculate(double).
            double length = line.GetLength();
            // 判断长度范围
            string lengthRange = this.Calculate(length);
            // A found label becomes the key, with a value of 0; a null or empty label gives null.
            return string.IsNullOrEmpty(lengthRange) ? null : new NetExtension.DataEx.KeyValuePairEx<string, double>(lengthRange, 0);
        }
        #endregion
        #region 继承方法
        /// <summary>
        /// 添加一项数据，继续了 ListCalcParamsManetor.Add(T data) 方法
        /// </summary>
        /// <param name="data">添加的数据</param>
        /// <returns>如果数据已成功添加，则为 true；否则为 false</returns>
        public override bool Add(MFTLengthRangeDataA data)
        {
            // Every current item is checked before base.Add; an overlap throws rather than
            // returning false.
            if (Validate(data))
                return base.Add(data);
            else
                throw new Exception(string.Format("已存的在金属软管长度范围参数与“{0}”范围存在重叠！",data));
        }
        /// <summary>
        /// 在指定数据的后面插入新的管径数据
        /// </summary>
        /// <param name="curData">当前数据的信息</param>
        /// <param name="newData">新插入的数据</param>
        public override bool Insert(MFTLengthRangeDataA curData, MFTLengthRangeDataA newData, bool isAfter = false)
        {
            // The new range gets the same overlap check as Add, wherever it is placed.
            if (Validate(newData))
                return base.Insert(curData, newData, isAfter);
            else
                throw new Exception(string.Format("已存的在金属软管长度范围参数与“{0}”范围存在重叠！",newData));
        }
        /// <summary>
        /// 从 XML 中读取管径信息
        /// </summary>
        /// <param name="nodeXml">读取节点TmanagerXE.SelectSingleNode("TypeParameter")</param>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            // The base reads its own part first. Each child then becomes one range: its millimetre
            // attributes are turned into metre text and parsed back by the Length setter.
            base.ReadXmlNode(nodeXml);
            foreach (XmlElement node in nodeXml.ChildNodes)
            {
                var lengthRange = new MFTLengthRangeDataA(this);
                var lenStart = Convert.ToDouble(node.GetAttribute("StartLength")) / 1000;
                var lenEnd = Convert.ToDouble(node.GetAttribute("EndLength")) / 1000;
                lengthRange.Length = string.Format("{0}＜L≤{1}", lenStart, lenEnd);
                lengthRange.LengthRange = node.GetAttribute("Value");
                // base.Add skips this class's overlap check, so ranges read from XML are stored as
                // written.
                base.Add(lengthRange);
            }
        }
        /// <summary>
        /// 将参数写入指定 XML 节点中
        /// </summary>
        /// <param name="nodeParent">写入节点的父节点</param>
        /// <param name="paramName">参数名称</param>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            // Writes one Category child per range, with StartLength and EndLength in millimetres
            // and the label as Value, which is the layout ReadXmlNode expects.
            XmlElement nodeParam = base.WriteXmlNode(nodeParent, paramName);
            foreach (var lengt in this.Item)
            {
                XmlElement nodeXea = nodeParent.OwnerDocument.CreateElement("Category");
                nodeXea.SetAttribute("StartLength", lengt.StartLength.ToString());
                nodeXea.SetAttribute("EndLength", lengt.EndLength.ToString());
                nodeXea.SetAttribute("Value", lengt.LengthRange);
                nodeParam.AppendChild(nodeXea);
            }
            return nodeParam;
        }
        /// <summary>
        /// 检查新添加的管径数据范围是否与已存在的管径范围有重叠现象
        /// </summary>
        /// <param name="data">需要检查的数据</param>
        internal bool Validate(MFTLengthRangeDataA data)
        {
            // Worked case: with 0–500 stored, a new 500–1000 gives 500 < 500 false in the first
            // test and 1000 <= 500 false in the second, so it passes. A new 0–500 fails the first
            // test, and an empty list always passes.
            foreach (var item in this.Item)
            {
                // A range that starts before an existing range ends and ends after it starts
                // is an overlap.
                if (data.StartLength < item.EndLength && data.EndLength > item.StartLength)
                {
                    return false;
                }
                // An end that lies inside an existing range, excluding its start and including
                // its end, is an overlap. Ranges that only touch at a bound can chain either way.
                if (data.EndLength > item.StartLength && data.EndLength <= item.EndLength)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// 创建一个对象，供派生类重载
        /// </summary>
        /// <returns>实例对象</returns>
        protected override ICalcParam GetInstance()
        {
            // Returns a new, empty manager of this type.
            return new MFTLengthRangeManagerA();
        }
        #endregion
    }
}
