/*
 * Holds tables of pipe diameters as pairs of nominal and outside diameter, and converts one value
 * to the other by lookup. ConduitDiameterData is one pair whose setters call a validator delegate,
 * normally the owning list's Validate, so a change is checked for negatives and duplicates before
 * it is stored. ConduitDiameterManagerA keeps one flat list. ConduitDiameterManagerB keys
 * per-material lists (ConduitMaterialDataB) by material name, uses keyword matching on
 * specification text, and falls back to the 通用 entry. Both managers write Diameter elements with
 * DN and DE attributes; B nests them under Material elements.
 */
using System;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Xml;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.NetExtension;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 管径数据
    /// </summary>
    public class ConduitDiameterData : IComparable<ConduitDiameterData>
    {
        /// <summary>
        /// 表示对公称直径或外径赋值时调用的方法
        /// </summary>
        public delegate bool Validate(ConduitDiameterData sender, double newNormalDiameter, double newOutSideDiameter, out string errMsg);

        #region 属性 ==============
        /// <summary>
        /// 对公称直径或外径赋值时使用的验证方法
        /// </summary>
        private readonly Validate validator;
        /// <summary>
        /// 公称直径
        /// </summary>
        public double NominalDiameter
        {
            get { return _nominalDiameter; }
            set
            {
                string errMsg;
                // The new nominal value is checked together with the current outside diameter. It
                // is stored only on success; otherwise the validator's message is thrown and the
                // value stays as it was.
                if (validator(this, value, _outsideDiameter, out errMsg)) _nominalDiameter = value;
                else throw new Exception(errMsg);
            }
        }
        /// <summary>
        /// 外径
        /// </summary>
        public double OutsideDiameter
        {
            get { return _outsideDiameter; }
            set
            {
                string errMsg;
                // Mirror of NominalDiameter: the current nominal value and the new outside value
                // are checked as a pair.
                if (validator(this, _nominalDiameter, value, out errMsg)) _outsideDiameter = value;
                else throw new Exception(errMsg);
            }
        }
        /// <summary>
        /// The defaults 15/22 apply only to the two public constructors; the internal one
        /// overwrites them.
        /// </summary>
        private double _nominalDiameter = 15;
        private double _outsideDiameter = 22;
        #endregion
        #region 构造函数 ==========
        /// <summary>
        /// 初始化 ConduitDiameterData 类实例，使用默认的验证方法
        /// </summary>
        public ConduitDiameterData()
        {
            // Without an owner, the validator is DefaultValidate, which rejects negatives but does
            // not look for duplicates.
            validator = new Validate(DefaultValidate);
        }
        /// <summary>
        /// 初始化 ConduitDiameterData 类实例
        /// </summary>
        /// <param name="validator">对公称直径或外径赋值时调用的验证方法</param>
        public ConduitDiameterData(Validate validator)
        {
            if (validator == null) throw new ArgumentNullException("构造函数参数“validator”不能为null！");
            // The delegate is normally an owner's Validate, which ties later edits to that owner's
            // list.
            this.validator = validator;
        }
        /// <summary>
        /// 初始化 ConduitDiameterData 类实例
        /// </summary>
        /// <param name="validator">对公称直径或外径赋值时调用的验证方法</param>
        /// <param name="nominalDiameter">公称管径</param>
        /// <param name="outsideDiameter">管道外径</param>
        internal ConduitDiameterData(Validate validator, double nominalDiameter, double outsideDiameter)
        {
            if (validator == null) throw new ArgumentNullException("构造函数参数“validator”不能为null！");
            this.validator = validator;
            // Fields are set directly, so the initial pair skips the validator; the Add methods
            // run the check themselves right after construction.
            this._nominalDiameter = nominalDiameter;
            this._outsideDiameter = outsideDiameter;
        }
        #endregion
        #region 公开方法 ==============
        /// <summary>
        /// 获取有效的管径值
        /// </summary>
        public double GetEffectiveDiameter()
        {
            // Nominal wins when positive, then outside, then 0: 20/25 gives 20 and 0/25 gives 25.
            if (NominalDiameter > 0) return NominalDiameter;
            if (OutsideDiameter > 0) return OutsideDiameter;
            else return 0;
        }
        /// <summary>
        /// 返回此管径数据的字符串表示形式
        /// </summary>
        /// <returns>表示当前对象的字符串</returns>
        public override string ToString()
        {
            // Gives 15/22 when both values are positive, DN15 when only the nominal is, and De22
            // otherwise, including De0 when both are zero.
            if (this.NominalDiameter > 0 && this.OutsideDiameter > 0) return this.NominalDiameter + "/" + this.OutsideDiameter;
            else if (this.NominalDiameter > 0) return "DN" + this.NominalDiameter;
            else return "De" + this.OutsideDiameter;
        }
        #endregion
        #region 内部方法 ==============
        /// <summary>
        /// 默认的管径验证方法，管径值不能小于0
        /// </summary>
        internal bool DefaultValidate(ConduitDiameterData sender, double newNormalDiameter, double newOutSideDiameter, out string errMsg)
        {
            // Only negative values fail; zero passes. Nominal is checked first, so its message is
            // the one reported when both are negative. An empty errMsg is the success signal that
            // the owners' Validate methods rely on.
            if (newNormalDiameter < 0) errMsg = "管道公称直径值必须大于0！";
            else if (newOutSideDiameter < 0) errMsg = "管道外径值必须大于0！";
            else errMsg = "";
            return errMsg.Length == 0;
        }
        #endregion
        #region IComparable<ConduitDiameterData> 成员
        /// <summary>
        /// 与同一类型的另一个对象相比较
        /// </summary>
        /// <param name="other">要比较的对象</param>
        /// <returns>一个有符号整数，指示要比较的对象的相对顺序。返回值的含义如下：
        /// 返回值含义：
        /// 小于零：此实例在排序顺序中的位置先于 other。
        /// 零：此实例在排序顺序中的位置与 other 相同。
        /// 大于零：此实例在排序顺序中的位置位于 other 之后。</returns>
        public int CompareTo(ConduitDiameterData other)
        {
            // 优先根据公称管径比较
            int result = this._nominalDiameter.CompareTo(other._nominalDiameter);
            // 公称管径相同则根据外径直径比较
            return result == 0 ? this._outsideDiameter.CompareTo(other._outsideDiameter) : result;
        }

        #endregion
    }
    /// <summary>
    /// 管径数据管理器(A)
    /// </summary>
    public class ConduitDiameterManagerA : ListCalcParamManager<ConduitDiameterData>
    {
        /// <summary>
        /// 初始化 ConduitDiameterManagerA 类实例
        /// </summary>
        public ConduitDiameterManagerA() : base("管道管径", "A") { }
        /// <summary>
        /// 添加一项数据，继续了 ListCalcParamsManetor.Add(T data) 方法
        /// </summary>
        /// <param name="data">添加的数据</param>
        /// <returns>如果数据已成功添加，则为 true；否则为 false</returns>
        public override bool Add(ConduitDiameterData data)
        {
            // The single-object Add is blocked so that no item enters without this manager's
            // validator; internal code calls base.Add directly.
            throw new NotSupportedException("方法对该类无效，使用该方法的重载方法替换！");
        }
        #region 添加方法
        /// <summary>
        /// 添加一项数据。如果已存在则返回已存在的对象
        /// </summary>
        /// <param name="nominalDiameter">公称管径</param>
        /// <param name="outsideDiameter">管道外径</param>
        public ConduitDiameterData Add(double nominalDiameter, double outsideDiameter)
        {
            // The new item is bound to this manager's Validate, so later edits are checked against
            // this list. If validation fails, an identical existing pair is returned instead, so
            // Add(15, 22) twice yields the same object. A negative value with no identical item
            // throws ArgumentException.
            ConduitDiameterData data = new ConduitDiameterData(Validate, nominalDiameter, outsideDiameter);
            string errMsg;
            if (this.Validate(data, nominalDiameter, outsideDiameter, out errMsg))
            {
                base.Add(data);
                return data;
            }
            else
            {
                foreach (var diameter in this.Item)
                {
                    if (diameter.NominalDiameter != nominalDiameter || diameter.OutsideDiameter != outsideDiameter) continue;
                    else return diameter; //已存在则返回已存在的对象
                }
                throw new ArgumentException(errMsg);
            }
        }
        /// <summary>
        /// 添加新的管径数据，方法将自动计算管径值
        /// </summary>
        public ConduitDiameterData Add()
        {
            // 取最大的管径值
            double maxNormalDiameter = 0;
            // The largest nominal and largest outside diameters are found independently and each
            // raised by 5. Items 15/22 and 20/28 give 25/33; an empty list gives 5/5.
            double maxOutsideDiameter = 0;
            foreach (var conduitDiameter in Item)
            {
                if (conduitDiameter.NominalDiameter > maxNormalDiameter)
                {
                    maxNormalDiameter = conduitDiameter.NominalDiameter;
                }
                if (conduitDiameter.OutsideDiameter > maxOutsideDiameter)
                {
                    maxOutsideDiameter = conduitDiameter.OutsideDiameter;
                }
            }
            return Add(maxNormalDiameter + 5, maxOutsideDiameter + 5);
        }
        #endregion
        #region 根据管径计算方法
        /// <summary>
        /// 根据管道外径值获取对应的公称管径值
        /// </summary>
        /// <param name="outsideDiameter">管道外径值</param>
        /// <returns>公称管径值(存在浮点误差)，未找到则返回 0 </returns>
        public double GetNominalDiameter(double outsideDiameter)
        {
            // Returns the nominal diameter of the first item, in list order, whose outside
            // diameter is within 0.1 of the argument; 22.05 matches 22. A result of 0 cannot be
            // told apart from a stored nominal of 0.
            foreach (var diameter in this.Item)
            {
                if (Math.Abs(diameter.OutsideDiameter - outsideDiameter) < 0.1)
                {
                    // 方法返回时，返回索引小的项
                    return diameter.NominalDiameter;
                }
            }
            // 没有找到更接近的管径值
            return 0;
        }
        /// <summary>
        /// 根据管道公称直径值获取对应的外径值
        /// </summary>
        /// <param name="nominalDiameter">管道公称直径值</param>
        /// <returns>外径值(存在浮点误差)，未找到则返回 0 </returns>
        public double GetOutsideDiameter(double nominalDiameter)
        {
            // The same search in the other direction: the first item whose nominal diameter is
            // within 0.1.
            foreach (var diameter in this.Item)
            {
                if (Math.Abs(diameter.NominalDiameter - nominalDiameter) < 0.1)
                {
                    // 方法返回时，返回索引小的项
                    return diameter.OutsideDiameter;
                }
            }
            // 没有找到更接近的管径值
            return 0;
        }
        #endregion
        #region 继承方法
        /// <summary>
        /// 在指定数据的后面插入新的管径数据
        /// </summary>
        /// <param name="curData">当前数据的信息</param>
        /// <param name="newData">新插入的数据</param>
        public override bool Insert(ConduitDiameterData curData, ConduitDiameterData newData, bool isAfter = false)
        {
            string errMsg;
            // The check runs on curData with its own current pair; newData goes to base.Insert as
            // given.
            if (Validate(curData, curData.NominalDiameter, curData.OutsideDiameter, out errMsg))
                return base.Insert(curData, newData, isAfter);
            else throw new ArgumentException(errMsg);
        }

        /// <summary>
        /// 从 XML 中读取管径信息
        /// </summary>
        /// <param name="nodeXml">读取节点TmanagerXE.SelectSingleNode("TypeParameter")</param>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            // After the base part, each child adds one item from its DN and DE attributes, and a
            // child whose value fails Double.TryParse is skipped. Values are rounded to three
            // decimals and stored through base.Add, which avoids the throwing Add(data) and does
            // no duplicate check.
            base.ReadXmlNode(nodeXml);
            double dn, dE;
            foreach (XmlElement node in nodeXml.ChildNodes)
            {
                if (!Double.TryParse(node.GetAttribute("DN"), out dn)) continue;
                if (!Double.TryParse(node.GetAttribute("DE"), out dE)) continue;
                ConduitDiameterData condiutDiameter = new ConduitDiameterData(this.Validate, Math.Round(dn, 3), Math.Round(dE, 3));
                base.Add(condiutDiameter);
            }
        }
        /// <summary>
        /// 将参数写入指定 XML 节点中
        /// </summary>
        /// <param name="nodeParent">写入节点的父节点</param>
        /// <param name="paramName">参数名称</param>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            // Writes one Diameter child per item, with DN and DE, which is the layout ReadXmlNode
            // parses.
            XmlElement nodeParam = base.WriteXmlNode(nodeParent, paramName);
            foreach (var condiutDiameter in this.Item)
            {
                XmlElement nodeXea = nodeParent.OwnerDocument.CreateElement("Diameter");
                nodeXea.SetAttribute("DN", condiutDiameter.NominalDiameter.ToString());
                nodeXea.SetAttribute("DE", condiutDiameter.OutsideDiameter.ToString());
                nodeParam.AppendChild(nodeXea);
            }
            return nodeParam;
        }

        /// <summary>
        /// 获取一个实例，该方法返回一个空值，供 DeepCloneTo() 方法调用
        /// </summary>
        /// <returns>实例对象</returns>
        protected override ICalcParam GetInstance()
        {
            // Returns a new, empty manager of this type.
            return new ConduitDiameterManagerA();
        }
        #endregion
        #region 内部默认方法（一般由内部类对象调用)
        /// <summary>
        /// Starts from DefaultValidate's verdict, then looks for another item with exactly the same
        /// pair. Items are compared by reference, so the one being edited is skipped, and a
        /// duplicate message replaces any earlier one. Example: with 15/22 and 20/28 stored,
        /// changing the second to nominal 15 gives 15/28 and passes, while changing it to 15/22
        /// fails and names 15/22.
        /// </summary>
        private bool Validate(ConduitDiameterData sender, double newNominalDiameter, double newOutSideDiameter, out string errMsg)
        {
            // 母类默认验证
            sender.DefaultValidate(sender, newNominalDiameter, newOutSideDiameter, out errMsg);
            foreach (var diameter in this.Item)
            {
                if (diameter == sender) continue;//忽略本身
                if (diameter.NominalDiameter != newNominalDiameter || diameter.OutsideDiameter != newOutSideDiameter) continue;
                errMsg = string.Format("已存在“{0}”的管径数据！", diameter);
                break;
            }
            return errMsg.Length == 0;
        }
        #endregion
    }
    /// <summary>
    /// 管道管径数据类(B)
    /// </summary>
    public class ConduitMaterialDataB : IDeepClone<ConduitMaterialDataB>
    {
        #region 属性 ==============
        /// <summary>
        /// 获取对所属的实例对象
        /// </summary>
        private readonly ConduitDiameterManagerB _diameterManager;

        /// <summary>
        /// lisData is the only mutable store; callers read it through Item and change it through
        /// Add and Remove.
        /// </summary>
        private readonly List<ConduitDiameterData> lisData = new List<ConduitDiameterData>();
        /// <summary>
        /// Read-only wrapper over lisData, assigned in the constructor that takes a name and a
        /// keyword.
        /// </summary>
        private readonly ReadOnlyCollection<ConduitDiameterData> _item;
        /// <summary>
        /// 获取管径数据集合
        /// </summary>
        public ReadOnlyCollection<ConduitDiameterData> Item
        {
            get { return _item; }
        }
        /// <summary>
        /// 获取或设置管道材质
        /// </summary>
        public string Material
        {
            get { return _material; }
            set
            {
                // Setting the same name does nothing. The 通用 entry cannot be renamed, and a blank
                // name is rejected.
                if (value == this._material) return;
                if (this._material == "通用") throw new Exception("“通用”材质不允许修改材质信息！");
                if (string.IsNullOrWhiteSpace(value)) throw new Exception("管道材质不能为空！");
                var validMat = value.Trim();
                // A rename goes ahead only when the manager has no other entry under the trimmed
                // name.
                var matData = _diameterManager.GetData(validMat);
                if (matData == null || matData.Equals(this))
                {
                    // 进行修改
                    this._diameterManager.Remove(this);
                    // The entry was removed from the manager under its old name on the line above
                    // and is added back below, because the manager keys entries by Material.
                    // Renaming in place would leave the entry under the old key.
                    this._material = validMat;
                    this._diameterManager.Add(this);
                }
                else
                {
                    throw new ArgumentException(string.Format("已存在材质“{0}”！", validMat));
                }
            }
        }
        private string _material = "通用";

        /// <summary>
        /// 管材匹配关键字
        /// </summary>
        public string Keyword
        {
            get { return _keyword; }
            set
            {
                // The 通用 entry keeps its keyword. For other entries, blank input clears the
                // keyword to an empty string, which GetMaterial treats as no keyword.
                if (this._material == "通用")
                    throw new Exception("“通用”材质的不允许修改匹配关键字数字！");
                if (string.IsNullOrWhiteSpace(value))
                    this._keyword = "";
                else
                    this._keyword = value.Trim();
            }
        }
        private string _keyword = "";
        #endregion
        #region 构造函数 ==========
        /// <summary>
        /// 初始化 ConduitMaterialData 类实例
        /// </summary>
        internal ConduitMaterialDataB(ConduitDiameterManagerB diameterManager)
        {
            if (diameterManager == null) throw new ArgumentNullException("构造函数参数“diameterManager”不能为null！");
            this._diameterManager = diameterManager;
        }
        /// <summary>
        /// 初始化 ConduitMaterialDataB 类实例
        /// </summary>
        /// <param name="material">管材名称</param>
        /// <param name="keyword">管材的匹配关键字</param>
        internal ConduitMaterialDataB(ConduitDiameterManagerB diameterManager, string material, string keyword)
        {
            if (diameterManager == null) throw new ArgumentNullException("构造函数参数“diameterManager”不能为null！");
            // Material must be non-blank and is trimmed, as is the keyword.
            if(string.IsNullOrWhiteSpace(material)) throw new ArgumentNullException("构造函数参数“material”不能为空！");
            this._material = material.Trim();
            this._keyword = keyword.Trim();
            this._diameterManager = diameterManager;
            this._item = new ReadOnlyCollection<ConduitDiameterData>(lisData);
        }
        #endregion
        #region 添加方法 ==========
        /// <summary>
        /// 添加一项数据。如果已存在则返回已存在的对象
        /// </summary>
        /// <param name="nominalDiameter">公称管径</param>
        /// <param name="outsideDiameter">管道外径</param>
        public ConduitDiameterData Add(double nominalDiameter, double outsideDiameter)
        {
            string errMsg;
            // Works like ConduitDiameterManagerA.Add(double, double), but against this material's
            // list: a new pair is stored, an identical pair is returned, and a negative value
            // throws.
            ConduitDiameterData data = new ConduitDiameterData(Validate, nominalDiameter, outsideDiameter);
            if (Validate(data, data.NominalDiameter, data.OutsideDiameter, out errMsg))
            {
                this.lisData.Add(data);
                return data;
            }
            else
            {
                foreach (var diameter in this._item)
                {
                    if (diameter.NominalDiameter != nominalDiameter || diameter.OutsideDiameter != outsideDiameter) continue;
                    else return diameter; //已存在则返回已存在的对象
                }
                throw new ArgumentException(errMsg);
            }
        }

        /// <summary>
        /// 添加新的管径数据，方法将自动计算管径值
        /// </summary>
        /// <param name="material">管材名称</param>
        public bool Add(string material)
        {
            // Acts only when the name equals this entry's Material. It adds the largest nominal
            // and largest outside diameter each plus 5, and returns true even when Add hands back
            // an existing item.
            if (Material == material)
            {
                // 取最大的管径值
                double maxNormalDiameter = 0;
                double maxOutsideDiameter = 0;
                foreach (var conduitDiameter in Item)
                {
                    if (conduitDiameter.NominalDiameter > maxNormalDiameter)
                    {
                        maxNormalDiameter = conduitDiameter.NominalDiameter;
                    }
                    if (conduitDiameter.OutsideDiameter > maxOutsideDiameter)
                    {
                        maxOutsideDiameter = conduitDiameter.OutsideDiameter;
                    }
                }
                Add(maxNormalDiameter + 5, maxOutsideDiameter + 5);
                return true;
            }
            return false;
        }
        #endregion
        #region 克隆深拷贝方法 ===
        /// <summary>
        /// 克隆（深拷贝）此对象
        /// </summary>
        /// <returns></returns>
        public ConduitMaterialDataB DeepClone()
        {
            // The copy shares the manager, name and keyword, but its diameters are new objects
            // bound to the copy's own Validate, so edits are checked against the copy's list. The
            // copy is not added to the manager.
            ConduitMaterialDataB mData = new ConduitMaterialDataB(this._diameterManager, this._material, this._keyword);
            foreach (var diameter in this.lisData)
            {
                mData.lisData.Add(new ConduitDiameterData(mData.Validate, diameter.NominalDiameter, diameter.OutsideDiameter));
            }
            return mData;
        }
        #endregion
        #region 公开方法
        /// <summary>
        /// 根据管道外径值获取对应的公称管径值
        /// </summary>
        /// <param name="outsideDiameter">管道外径值</param>
        /// <returns>公称管径值(存在浮点误差)，未找到则返回 0 </returns>
        public double GetNominalDiameter(double outsideDiameter)
        {
            // Same lookup as in the A manager: the first item within 0.1, or 0 when none matches.
            foreach (var diameter in this.Item)
            {
                if (Math.Abs(diameter.OutsideDiameter - outsideDiameter) < 0.1)
                {
                    return diameter.NominalDiameter;
                }
            }
            return 0;
        }
        /// <summary>
        /// 根据管道公称直径值获取对应的外径值
        /// </summary>
        /// <param name="nominalDiameter">管道公称直径值</param>
        /// <returns>外径值(存在浮点误差)，未找到则返回 0 </returns>
        public double GetOutsideDiameter(double nominalDiameter)
        {
            foreach (var diameter in this.Item)
            {
                if (Math.Abs(diameter.NominalDiameter - nominalDiameter) < 0.1)
                {
                    return diameter.OutsideDiameter;
                }
            }
            return 0;
        }
        /// <summary>
        /// 移除一项数据
        /// </summary>
        /// <param name="diameterData">移除的数据</param>
        /// <returns>如果成功移除数据，则为 true；否则为 false</returns>
        public bool Remove(ConduitDiameterData diameterData)
        {
            // Removes by reference from this material's list only; the manager is not involved.
            return this.lisData.Remove(diameterData);
        }
        /// <summary>
        /// 返回此管材数据的字符串表示形式
        /// </summary>
        /// <returns>表示当前对象的字符串</returns>
        public override string ToString()
        {
            // Shows name, keyword and diameter count, e.g. [通用:,3] for an entry without a keyword
            // holding three diameters.
            return String.Format("[{0}:{1},{2}]", this._material, this._keyword, this._item.Count);
        }
        #endregion
        #region 内部默认方法（一般由内部类对象调用)
        /// <summary>
        /// Same rule as ConduitDiameterManagerA.Validate: no negatives, and no other item in this
        /// material with the identical pair.
        /// </summary>
        private bool Validate(ConduitDiameterData sender, double newNominalDiameter, double newOutSideDiameter, out string errMsg)
        {
            // 母类默认验证
            sender.DefaultValidate(sender, newNominalDiameter, newOutSideDiameter, out errMsg);
            foreach (var diameter in this.Item)
            {
                if (diameter == sender) continue;//忽略本身
                if (diameter.NominalDiameter != newNominalDiameter || diameter.OutsideDiameter != newOutSideDiameter) continue;
                errMsg = string.Format("已存在“{0}”的管径数据！", diameter);
                break;
            }
            return errMsg.Length == 0;
        }
        #endregion
    }
    /// <summary>
    /// 管径数据管理器(B)
    /// </summary>
    public class ConduitDiameterManagerB : DictionaryCalcParamManager<string, ConduitMaterialDataB>
    {
        /// <summary>
        /// 初始化 ConduitDiameterManagerB 类实例
        /// </summary>
        public ConduitDiameterManagerB() : base("管道管径", "B") { }
        /// <summary>
        /// 添加一项数据，继续了 ListCalcParamsManetor.Add(T data) 方法
        /// </summary>
        /// <param name="data">添加的数据</param>
        /// <returns>如果数据已成功添加，则为 true；否则为 false</returns>
        public override bool Add(ConduitMaterialDataB data)
        {
            // Entries are keyed by their Material, which is why the Material setter removes the
            // entry and adds it back.
            return base.Add(data.Material, data);
        }
        #region 添加数据方法
        /// <summary>
        /// 添加一项材质的管径数据
        /// </summary>
        /// <param name="material">管材名称</param>
        /// <param name="keyword">管材的匹配关键字</param>
        public ConduitMaterialDataB Add(string material,string keyword)
        {
            // The name is trimmed before the duplicate check and then used as the key; an existing
            // name throws ArgumentException.
            material = material.Trim();
            if (base.Contains(material)) throw new ArgumentException(string.Format("材质“{0}”已存在！", material));
            ConduitMaterialDataB matData = new ConduitMaterialDataB(this, material, keyword);
            base.Add(matData.Material, matData);
            return matData;
        }
        #endregion
        #region 管道管径计算方法
        /// <summary>
        /// 根据指定的管径值获取指定材质的外径或公称管径
        /// </summary>
        /// <param name="material">管道材质</param>
        /// <param name="diameter">管道管径</param>
        /// <param name="isNominalDiameter">获取公称管径或外径?true 公称管径 false 外径</param>
        public double GetDiameter(string material, double diameter, bool isNominalDiameter)
        {
            // The lookup falls back to the 通用 entry. If that yields nothing, the result is 0;
            // otherwise the flag picks which value is returned.
            var matData = GetMaterial(material, true);
            if (matData == null) return 0;
            return isNominalDiameter ? matData.GetNominalDiameter(diameter) : matData.GetOutsideDiameter(diameter);
        }
        /// <summary>
        /// 通过指定的材质名称或管材规格获取对应的管径数据
        /// </summary>
        /// <param name="material">管材名称或规格</param>
        /// <param name="returnDefault">当未找到对应的管材时是否返回“通用”材料的管径数据，true则返回，false则返回null</param>
        public ConduitMaterialDataB GetMaterial(string material, bool returnDefault)
        {
            // 默认的管径数据
            ConduitMaterialDataB defMdata = null;
            // 当期规格中包含的管材名称
            ConduitMaterialDataB itemMdeta = null;

            // One pass does three things. It remembers the 通用 entry, returns an exact name match
            // at once, and remembers any non-empty keyword for which
            // StringOperate.IsMatch(material, keyword) holds, with a later match replacing an
            // earlier one. So an exact name beats every keyword, and among keyword matches the
            // last in Item order wins.
            foreach (var mat in Item)
            {
                // 获取默认的管径数据
                if (mat.Material == "通用") defMdata = mat; else
                {
                    // 完全匹配的数据
                    if (mat.Material == material)
                        return mat;
                    // 否则判断是否匹配关键字
                    if (!string.IsNullOrEmpty(mat.Keyword) && StringOperate.IsMatch(material, mat.Keyword))
                        itemMdeta = mat;
                }
            }
            // 判断是否返回匹配关键词的管材
            if (itemMdeta != null)
                return itemMdeta;
            // 判断是否返回默认的管材
            else if  (returnDefault || material == "通用")
                return defMdata;
            // Reached when no keyword matched, returnDefault is false and the request is not 通用; a
            // request for 通用 returns that entry even with returnDefault false.
            return null;
        }
        #endregion
        #region 继承方法
        /// <summary>
        /// 在指定数据的后面插入新的管径数据
        /// </summary>
        /// <param name="curData">当前数据的信息</param>
        /// <param name="newData">新插入的数据</param>
        public override bool Insert(ConduitMaterialDataB curData, ConduitMaterialDataB newData,bool isAfter = false)
        {
            // The new entry is keyed by its Material.
            return base.Insert(curData, newData.Material, newData, isAfter);
        }
        /// <summary>
        /// 移除指定材质的管径数据
        /// </summary>
        /// <param name="materialData">要移除的材质数据</param>
        /// <returns>如果数据已成功移除，则为 true；否则为 false</returns>
        public override bool Remove(ConduitMaterialDataB materialData)
        {
            // The 通用 entry is GetMaterial's fallback and cannot be removed.
            if (materialData.Material == "通用") throw new System.Exception("“通用”材质所属的管径数据不能移除！");
            return base.Remove(materialData);
        }
        /// <summary>
        /// 从 XML 中读取管径信息
        /// </summary>
        /// <param name="nodeXml">读取节点TmanagerXE.SelectSingleNode("TypeParameter")</param>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            base.ReadXmlNode(nodeXml);
            foreach (XmlElement node in nodeXml.ChildNodes)
            {
                // Each Material child becomes one entry from its Name and Keyword attributes; a
                // blank Name throws from the constructor.
                ConduitMaterialDataB material = new ConduitMaterialDataB(this, node.GetAttribute("Name"), node.GetAttribute("Keyword"));
                foreach (XmlElement nodeDiameter in node.ChildNodes)
                {
                    material.Add(Convert.ToDouble(nodeDiameter.GetAttribute("DN")), Convert.ToDouble(nodeDiameter.GetAttribute("DE")));
                }
                // The finished entry is stored through base.Add, keyed by its name.
                base.Add(material.Material, material);
            }
        }
        /// <summary>
        /// 将参数写入指定 XML 节点中
        /// </summary>
        /// <param name="nodeParent">写入节点的父节点</param>
        /// <param name="paramName">参数名称</param>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            // Writes the nesting that ReadXmlNode reads: Material elements with Name and Keyword,
            // each holding Diameter children with DN and DE.
            XmlElement nodeParam = base.WriteXmlNode(nodeParent, paramName);
            foreach (ConduitMaterialDataB material in this.Item)
            {
                XmlElement nodeMaterial = nodeParent.OwnerDocument.CreateElement("Material");
                nodeMaterial.SetAttribute("Name", material.Material);
                nodeMaterial.SetAttribute("Keyword", material.Keyword);
                foreach (var pipe in material.Item)
                {
                    XmlElement PipeDiameter = nodeParent.OwnerDocument.CreateElement("Diameter");
                    PipeDiameter.SetAttribute("DN", pipe.NominalDiameter.ToString());
                    PipeDiameter.SetAttribute("DE", pipe.OutsideDiameter.ToString());
                    nodeMaterial.AppendChild(PipeDiameter);
                }
                nodeParam.AppendChild(nodeMaterial);
            }
            return nodeParam;
        }

        /// <summary>
        /// 创建一个新对象，以继续由基类型定义的深度克隆
        /// </summary>
        /// <returns>实例对象</returns>
        protected override ICalcParam GetInstance()
        {
            // Returns a new, empty manager of this type.
            return new ConduitDiameterManagerB();
        }
        #endregion
    }
}
