/*
 * Holds a three-level table of pipe-support conversion factors and uses it to turn a pipe quantity
 * into a support quantity. ConduitHangerManagerC maps each system type to a ConduitHangerSystemC,
 * which maps material names to ConduitHangerMaterialC lists, each holding ConduitHangerDataC rows
 * that pair a diameter range and optional pipe-type and insulation filters with a factor.
 * Calculate walks down these levels for one pipe, falling back to the 未定义 system and the 通用
 * material when no specific entry exists, and multiplies the quantity by the first matching row's
 * factor. ReadXmlNode and WriteXmlNode store the same hierarchy as nested System, Material and
 * Factor elements.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing.Design;
using System.Text.RegularExpressions;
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
    /// 管道支吊架参数
    /// </summary>
    public class ConduitHangerDataC : IComparable<ConduitHangerDataC>, ICopyFrom<ConduitHangerDataC>
    {
        /// <summary>
        /// Until Diameter and Factor are assigned, a new row covers diameters above 0 up to 15 with
        /// factor 0.34.
        /// </summary>
        private double _factor = 0.34;
        private double _startDiameter = 0;
        private double _endDiameter = 15;

        /// <summary>
        /// 支架换算系数
        /// </summary>
        [DisplayName("系数"), Description("管道支架换算系数")]
        public double Factor
        {
            get { return _factor; }
            set
            {
                // The value is rounded to 5 decimals before the check, so zero is accepted and
                // only values that are still negative after rounding are rejected.
                value = Math.Round(value, 5);
                if (value < 0)
                    throw new Exception(@"管道支吊架系数值不能小于0！");

                _factor = value;
            }
        }

        /// <summary>
        /// 适用管道尺寸对应的直径
        /// </summary>
        [Browsable(false)]
        public double EndDiameter
        {
            get
            {
                return _endDiameter;
            }
        }

        /// <summary>
        /// 适用管道尺寸对应的直径
        /// </summary>
        [Browsable(false)]
        public double StartDiameter
        {
            get
            {
                return _startDiameter;
            }
        }

        [DisplayName("公称直径(mm)"), Description("适用当前管道支架换算系数的的管道管径值，格式如：0＜D≤15。")]
        public string Diameter
        {
            get
            {
                // Builds the same 'start＜D≤end' text that the setter parses, so the value
                // WriteXmlNode stores can be read back through this property; with the defaults it
                // yields 0＜D≤15.
                return _startDiameter + "＜D≤" + _endDiameter;
            }
            set
            {
                value = value.Trim();
                // The range pattern must supply groups named A and C; only those two groups are
                // read, as the lower and upper bounds.
                Match match = AzRegex.RgxDblValueRange.Match(value);

                if (match.Success)
                {
                    // Both bounds are rounded to 3 decimals, so '0＜D≤15.12345' stores an upper
                    // bound of 15.123.
                    double startValue = Math.Round(double.Parse(match.Groups["A"].Value), 3);
                    double endValue = Math.Round(double.Parse(match.Groups["C"].Value), 3);

                    // The range must not be empty, so equal bounds such as 20＜D≤20 throw. Both
                    // fields stay unchanged whenever a check fails.
                    if (endValue > startValue)
                    {
                        _startDiameter = startValue;
                        _endDiameter = endValue;
                    }
                    else
                    {
                        throw new Exception(@"管道起始管径值必须小于终止管径值 ！");
                    }
                }
                else
                {
                    throw new Exception(@"管道管径值输入不合法，格式如：0＜D≤15！");
                }
            }
        }

        /// <summary>
        /// 是否保温
        /// </summary>
        [DisplayName("是否保温"), Description("指示是否保温，值为“通用”时表示计算支吊架时不考虑管道是否保温。")]
        public YesNo Insulation
        {
            get;
            set;
        }

        /// <summary>
        /// 管道类型
        /// </summary>
        [DisplayName("管道类型"),Description("适用当前管道支架换算系数的管道类型")]
        public ConduitType ConduitType
        {
            get;
            set;
        }

        /// <summary>
        /// Copies the private fields directly, bypassing the Factor and Diameter setters. A null
        /// source leaves this row unchanged.
        /// </summary>
        public void CopyFrom(ConduitHangerDataC otherData)
        {
            if (otherData == null)
                return;

            _endDiameter = otherData._endDiameter;
            _startDiameter = otherData._startDiameter;
            _factor = otherData._factor;
            Insulation = otherData.Insulation;
            ConduitType = otherData.ConduitType;
        }


        /// <summary>
        /// Orders rows by their lower diameter bound only, so two rows with the same start compare
        /// equal whatever their filters or factor.
        /// </summary>
        int IComparable<ConduitHangerDataC>.CompareTo(ConduitHangerDataC other)
        {
            return _startDiameter.CompareTo(other._startDiameter);
        }
    }

    /// <summary>
    /// One material's ordered list of factor rows. GetHangerData scans them in list order, so when
    /// ranges overlap the earlier row wins.
    /// </summary>
    public class ConduitHangerMaterialC : DataListManager<ConduitHangerDataC>
    {
        /// <summary>
        /// 管道材料
        /// </summary>
        private string _material = "";

        /// <summary>
        /// 材料名称关键字
        /// </summary>
        private string _keyword = "";

        public string Keyword
        {
            get
            {
                return _keyword;
            }
        }

        /// <summary>
        /// 管道材料
        /// </summary>
        public string Material
        {
            // An empty field stands for the generic material and is reported as 通用. That is also
            // the key ConduitHangerSystemC.Add stores it under, which lets the system's fallback
            // lookup find it.
            get
            {
                if (_material.Length == 0)
                    return @"通用";
                return _material;
            }
            set
            {
                // Any change of material clears the keyword, which is why the constructor assigns
                // Material before _keyword.
                _keyword = "";
                value = value.Trim();
                // Assigning 通用 stores an empty string, so the generic material is kept internally
                // as empty.
                if (value == "通用")
                    _material = "";
                else
                    _material = value.Trim();
            }
        }

        public ConduitHangerMaterialC(string material, string keyword)
        {
            Material = material.Trim();
            _keyword = keyword.Trim();
        }

        /// <summary>
        /// Returns the first row whose range contains the pipe's NormalDiameter and whose filters
        /// accept the pipe, or null if no row does. The lower bound is exclusive and the upper
        /// inclusive: a 15 mm pipe matches 0＜D≤15 but not 15＜D≤25.
        /// </summary>
        public ConduitHangerDataC GetHangerData(Pipe pipeComponent)
        {
            foreach (ConduitHangerDataC item in Item)
            {
                if (pipeComponent.NormalDiameter > item.StartDiameter && pipeComponent.NormalDiameter <= item.EndDiameter)
                {
                    // A row with a specific pipe type applies only to pipes of that type, while 通用
                    // matches every type.
                    if (item.ConduitType != ConduitType.通用)
                    {
                        if (item.ConduitType != pipeComponent.ConduitType)
                            continue;
                    }

                    // 通用 ignores insulation, 是 requires an insulated pipe, and any other value
                    // requires an uninsulated one. A row that is rejected here falls through to
                    // the next row.
                    if (item.Insulation == YesNo.通用)
                    {
                        return item;
                    }
                    else if (item.Insulation == YesNo.是)
                    {
                        if (pipeComponent.IsInsulate)
                            return item;
                    }
                    else
                    {
                        if (!pipeComponent.IsInsulate)
                            return item;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// 获取当前管道材料规格中最大直径
        /// </summary>
        /// <returns></returns>
        public double GetMaxConduitDiameter()
        {
            // The maximum starts at zero, so an empty list reports 0.
            double maxDiameter = 0;
            foreach (ConduitHangerDataC item in Item)
            {
                if (item.EndDiameter > maxDiameter)
                    maxDiameter = item.EndDiameter;
            }
            return maxDiameter;
        }

        public override string ToString()
        {
            // Uses the raw field, so the generic material prints as an empty name followed by its
            // row count, for example '[3]'.
            if(_keyword.Length == 0)
            {
                return _material + "[" + Item.Count + "]";
            }
            else
            {
                return _material + "(" + _keyword + ")[" + Item.Count + "]";
            }
        }
    }

    /// <summary>
    /// 管道系统支吊架[管道支吊架系统]
    /// </summary>
    public class ConduitHangerSystemC : DataDictionaryManager<string, ConduitHangerMaterialC>
    {
        /// <summary>
        /// 管道系统类型
        /// </summary>
        private readonly AzSystemType _systemType = AzSystemType.未定义;

        /// <summary>
        /// 管道系统类型
        /// </summary>
        public AzSystemType SystemType
        {
            get
            {
                return _systemType;
            }
        }

        public ConduitHangerSystemC(AzSystemType systemType)
        {
            _systemType = systemType;
        }

        public override bool Add(ConduitHangerMaterialC data)
        {
            // Keys each material by its Material text, so the generic material is stored under 通用,
            // the key GetData falls back to.
            return base.Add(data.Material, data);
        }

        /// <summary>
        /// Looks a material up in three steps: first the exact key, then the first material in
        /// iteration order whose Keyword matches the requested name through StringOperate.IsMatch,
        /// and finally the 通用 entry. When the first two steps fail, the method returns whatever the
        /// 通用 lookup gives.
        /// </summary>
        public override ConduitHangerMaterialC GetData(string key)
        {
            ConduitHangerMaterialC material = base.GetData(key);
            if (material != null)
                return material;

            foreach (ConduitHangerMaterialC hm in Item)
            {
                if (StringOperate.IsMatch(key, hm.Keyword))
                    return hm;
            }

            return base.GetData("通用");
        }

        public override bool Remove(ConduitHangerMaterialC data)
        {
            // Removes the entry keyed by the material's Material text, the same key Add used.
            return base.Remove(data.Material);
        }

        public override string ToString()
        {
            return _systemType + "[" + Item.Count + "]";
        }

        public override bool Insert(ConduitHangerMaterialC curData, ConduitHangerMaterialC newData, bool isAfter = false)
        {
            // Inserts newData under its Material key, placed relative to curData's position.
            return base.Insert(curData, newData.Material, newData, isAfter);
        }
    }

    /// <summary>
    /// 管道支架换算系数
    /// </summary>
    public class ConduitHangerManagerC : DictionaryConvertParamManager<AzSystemType, ConduitHangerSystemC>
    {
        public ConduitHangerManagerC()
            : base("管道支架", "C")
        { }

        public override bool Add(ConduitHangerSystemC data)
        {
            // Keys each system by its SystemType; the 未定义 system acts as the fallback table in
            // Calculate.
            return base.Add(data.SystemType, data);
        }

        /// <summary>
        /// Returns null for non-pipe components and whenever no system, material or row applies.
        /// Otherwise the value is quantity times factor and the key is that product written as
        /// text: quantity 10 with factor 0.34 gives the key '10*0.34' and a value of about 3.4.
        /// </summary>
        public override  KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            if (componentObj.ComponentType != AzComponentType.管道)
                return null;

            ConduitHangerSystemC systemCalcParam = null;
            // A system-specific table takes priority over the generic (未定义) system table. If neither
            // exists, no value is produced.
            if (Contains(componentObj.SystemType))
            {
                systemCalcParam = GetData(componentObj.SystemType);
            }
            else if (Contains(AzSystemType.未定义))
            {
                systemCalcParam = GetData(AzSystemType.未定义);
            }
            else
            {
                return null;
            }

            // Relies on components of type 管道 being Pipe instances; any other object here makes
            // the cast throw InvalidCastException.
            Pipe pipeComponent = (Pipe)componentObj;
            // The material fallback happens inside ConduitHangerSystemC.GetData, so a pipe with an
            // unlisted material still uses the 通用 list if the system has one.
            ConduitHangerMaterialC hangerMaterial = systemCalcParam.GetData(pipeComponent.Material);
            if (hangerMaterial == null)
            {
                return null;
            }

            // A null row means the material list has no row whose range and filters fit this pipe,
            // and no value is produced.
            ConduitHangerDataC valueData = hangerMaterial.GetHangerData(pipeComponent);
            if (valueData == null)
            {
                return null;
            }

            KeyValuePairEx<string, double> kv = new KeyValuePairEx<string, double>();
            kv.Value = quantity * valueData.Factor;

            kv.Key = quantity + "*" + valueData.Factor;
         
            return kv;
        }

        /// <summary>
        /// Returns null when no table exists for the system type. The loop below runs only when the
        /// system's own lookup, including its 通用 fallback, returned null. It then retries with an
        /// exact Material comparison or a keyword match.
        /// </summary>
        public ConduitHangerMaterialC GetMaterial(AzSystemType systemType, string materialName)
        {
            ConduitHangerSystemC hs = GetData(systemType);
            if (hs == null)
                return null;

            ConduitHangerMaterialC hm = hs.GetData(materialName);
            if (hm == null)
            {
                foreach (ConduitHangerMaterialC mc in hs.Item)
                {
                    if (mc.Material == materialName || StringOperate.IsMatch(materialName, mc.Keyword))
                        return mc;
                }
            }

            return hm;
        }

        public override bool Insert(ConduitHangerSystemC curData, ConduitHangerSystemC newData, bool isAfter = false)
        {
            return base.Insert(curData, newData.SystemType, newData, isAfter);
        }

        /// <summary>
        /// Builds systems from System elements. An element whose Name is not an AzSystemType is
        /// skipped, and so is one whose system is already loaded, so the first occurrence of a
        /// system wins. A Factor element with an unparsable Value is skipped, but an invalid
        /// Diameter throws from its setter before Value is checked.
        /// </summary>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            double factor = 0;//换算系数
            YesNo insulation = YesNo.通用;
            ConduitType conduitType = ConduitType.通用;
            AzSystemType systemType = AzSystemType.未定义;
            foreach (XmlElement ceSystemElement in nodeXml.ChildNodes)
            {
                if (!Enum.TryParse<AzSystemType>(ceSystemElement.GetAttribute("Name"), out systemType))
                    continue;
                if (Contains(systemType))
                {
                    continue;
                }

                ConduitHangerSystemC hangerSystem = new ConduitHangerSystemC(systemType);
                foreach (XmlElement ceElement in ceSystemElement.ChildNodes)
                {
                    string materialName = ceElement.GetAttribute("Name");
                    string keyword = ceElement.GetAttribute("Keyword");

                    ConduitHangerMaterialC hangerMaterial = new ConduitHangerMaterialC(materialName, keyword);
                    foreach (XmlElement cceFactorElement in ceElement.ChildNodes)
                    {
                        ConduitHangerDataC hangerData = new ConduitHangerDataC();
                         hangerData.Diameter = cceFactorElement.GetAttribute("Diameter");
                         if (!double.TryParse(cceFactorElement.GetAttribute("Value"), out factor))
                            continue;
                        hangerData.Factor = factor;

                        // A missing PipeType attribute fails to parse and becomes 通用. This matches
                        // WriteXmlNode, which omits the attribute for 通用.
                        if (Enum.TryParse<ConduitType>(cceFactorElement.GetAttribute("PipeType"), out conduitType))
                            hangerData.ConduitType = conduitType;
                        else
                            hangerData.ConduitType = ConduitType.通用;

                        // The Insulation attribute follows the same rule: when it is absent or
                        // unparsable, the row ignores insulation.
                        if (Enum.TryParse<YesNo>(cceFactorElement.GetAttribute("Insulation"), out insulation))
                            hangerData.Insulation = insulation;
                        else
                            hangerData.Insulation = YesNo.通用;

                        hangerMaterial.Add(hangerData);
                    }
                    hangerSystem.Add(hangerMaterial);
                    base.Add(hangerSystem.SystemType,hangerSystem);
                }
            }
        }

        public override bool Remove(ConduitHangerSystemC data)
        {
            return base.Remove(data.SystemType);
        }

        /// <summary>
        /// Appends System, Material and Factor elements under the node created by the base class.
        /// The Diameter text is the range string that the Diameter setter parses when the file is
        /// read back.
        /// </summary>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            XmlElement ceNode = base.WriteXmlNode(nodeParent, paramName);

            foreach (ConduitHangerSystemC system in Item)
            {
                XmlElement ceSystemNode = nodeParent.OwnerDocument.CreateElement("System");
                ceSystemNode.SetAttribute("Name", system.SystemType.ToString());
                foreach (ConduitHangerMaterialC material in system.Item)
                {
                    XmlElement ceElement = nodeParent.OwnerDocument.CreateElement("Material");
                    ceElement.SetAttribute("Name", material.Material);
                    ceElement.SetAttribute("Keyword", material.Keyword);

                    foreach (ConduitHangerDataC data in material.Item)
                    {
                        XmlElement cceFactorElement = nodeParent.OwnerDocument.CreateElement("Factor");
                        cceFactorElement.SetAttribute("Diameter", data.Diameter.ToString());
                        // 通用 filters are written by leaving the attribute out, and ReadXmlNode
                        // maps an absent attribute back to 通用.
                        if (data.Insulation != YesNo.通用)//保温与否
                            cceFactorElement.SetAttribute("Insulation", data.Insulation.ToString());
                        if (data.ConduitType != ConduitType.通用)//管道类型
                            cceFactorElement.SetAttribute("PipeType", data.ConduitType.ToString());
                        cceFactorElement.SetAttribute("Value", data.Factor.ToString());
                        ceElement.AppendChild(cceFactorElement);
                    }
                    ceSystemNode.AppendChild(ceElement);
                }

                ceNode.AppendChild(ceSystemNode);
            }
            return ceNode;
        }

        /// <summary>
        /// Supplies the base class with a new, empty manager of this type.
        /// </summary>
        protected override ICalcParam GetInstance()
        {
            return new ConduitHangerManagerC();
        }
    }
}
