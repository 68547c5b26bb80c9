/*
 * Models an electrical wire or cable run whose name, such as BV-2.5 or KVV3*1.5, encodes material,
 * core count and section area. Setting Name stores the text and refills all three fields from
 * ComponentMethod.AnalyzeWiringData. Setting Material, CoreNum or SectionArea edits the name text
 * in place so it keeps matching the fields. Type and LayType feed the display suffix and the
 * property dictionary. InitComponentProperty restores the fields without rebuilding the name.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text.RegularExpressions;
using RaldaZa.AzBase3D.AzTypeConvert;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 配线构件
    /// </summary>
    public class Wiring : LineComponent
    {
        /// <summary>
        /// These defaults match the constructor name BV-2.5: material BV, one core, area 2.5. The
        /// setters search the name for these texts.
        /// </summary>
        private byte _coreNum = 1;
        private string _location = "";
        private string _material = "BV";
        private double _sectionArea = 2.5;

        /// <summary>
        /// 构造函数
        /// </summary>
        public Wiring() : base(AzComponentType.配线)
        {
            base.Name = "BV-2.5";
            Type = WiringType.电线;
        }

        /// <summary>
        /// 配线名称
        /// </summary>
        [Category("通用设置")]
        [DisplayName("构件名称")]
        [Description("指示配件构件的名称文本值。")]
        public override string Name
        {
            get
            {
                return base.Name;
            }
            set
            {
                // Assigning the unchanged name returns early, so fields restored by
                // InitComponentProperty are not overwritten by re-parsing.
                if (value == Name)
                    return;
                base.Name = value;
                // The name is stored first. The tuple then gives material, core count and section
                // area in that order, with no validation here.
                var tmpTuple = ComponentMethod.AnalyzeWiringData(value);
                _material = tmpTuple.Item1;
                _coreNum = tmpTuple.Item2;
                _sectionArea = tmpTuple.Item3;
            }
        }

        /// <summary>
        /// 指示构件所属的系统类型
        /// </summary>
        [Category("通用设置")]
        [Description("指示构件所属的系统类型")]
        [DisplayName("系统类型")]
        [PropertyOrder(5)]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) ==
                    AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 配线材质
        /// </summary>
        [Category("其它")]
        [DisplayName("材质")]
        [Description("指示配线材质如:BV、KVV3*1.5")]
        public string Material
        {
            get { return _material; }
            set
            {
                value = value.Trim();
                if (string.IsNullOrEmpty(value))
                {
                    throw new Exception("配线材质信息不能为空！");
                }
                base.Name = base.Name.ReplaceFirstMatch(_material, value);
                _material = value;
            }
        }

        /// <summary>
        /// 配线芯数
        /// </summary>
        [Category("其它")]
        [DisplayName("芯数")]
        [Description("指示配线芯数，默认为1即单芯")]
        public byte CoreNum
        {
            get { return _coreNum; }
            set
            {
                if (value == 0)
                {
                    throw new Exception("配线芯数必须为大于0的整数！");
                }
                string nameWithoutMaterial = base.Name.ReplaceFirstMatch(_material, "");
                // Only a remainder such as 3*1.5 holds a core count: KVV3*1.5 set to 4 becomes
                // KVV4*1.5. BV-2.5 has no digit, separator, digit run, since the dot is excluded,
                // so its name stays and only the field changes.
                if (Regex.IsMatch(nameWithoutMaterial, @"\d+[^\d.]\d+"))
                    base.Name = _material + nameWithoutMaterial.ReplaceFirstMatch(_coreNum.ToString(), value.ToString());
                _coreNum = value;
            }
        }

        /// <summary>
        /// 配线截面面积
        /// </summary>
        [Category("尺寸")]
        [DisplayName("截面面积(㎜²)")]
        [Description("指示配线截面面积,:㎜²")]
        public double SectionArea
        {
            get { return _sectionArea; }
            set
            {
                // Zero is accepted; only negative areas throw.
                if (value < 0)
                {
                    throw new Exception("配线截面面积值必须为大于等于0的数值！");
                }
                // When the name holds a core and area pair such as 3*1.5 or 3x1.5, the pair is
                // rewritten as core*area. For example, KVV3x1.5 set to 2.5 becomes KVV3*2.5.
                var match = Regex.Match(base.Name, @"(?<A>\d+)[^\d.](?<B>\d+(\.\d+)?)");
                if (match.Success)
                {
                    var regex = new Regex(@"\d+[^\d.]\d+(\.\d+)?");
                    base.Name = regex.Replace(base.Name, _coreNum + "*" + value.ToString());
                }
                else
                {
                    // Otherwise the material is removed, the old area text is swapped for the new
                    // one, and the material is put back in front: BV-2.5 set to 4 becomes BV-4.
                    base.Name = _material + base.Name.ReplaceFirstMatch(_material, "").ReplaceFirstMatch(_sectionArea.ToString(), value.ToString());
                }
                _sectionArea = value;
            }
        }

        /// <summary>
        /// 配线类型
        /// </summary>
        [Category("其它")]
        [DisplayName("配线类型")]
        [Description("指示配线所属类型,从电线、电缆中取值。")]
        [DefaultValue(WiringType.电线)]
        public WiringType Type { get; set; }

        /// <summary>
        /// 指示配线的敷设方式
        /// </summary>
        [Category("其它")]
        [DisplayName("敷设方式")]
        [Description("指示配线的敷设方式，从普通、桥架中取值。")]
        [DefaultValue(WiringLayType.普通)]
        public WiringLayType LayType { get; set; }

        /// <summary>
        /// 指示配线的安装位置
        /// </summary>
        [Category("其它")]
        [DisplayName("安装位置")]
        [Description("指示配线的安装位置，一般为室内、室外、竖井")]
        [TypeConverter(typeof(WiringLocationList))]
        [DefaultValue("")]
        public string Location
        {
            get { return _location; }
            set { _location = value.Trim(); }
        }

        /// <summary>
        /// 按构件对象之间的自然顺序返回一个整数
        /// </summary>
        /// <param name="other">要比较的构件对象</param>
        /// <returns></returns>
        public override int CompareTo(AzComponent other)
        {
            if (this.ComponentType == other.ComponentType)
            {
                var otherCast = (Wiring)other;
                // Sorts by material, then section area, then name; core count is compared only
                // through the name. The cast assumes an equal ComponentType means the other object
                // is a Wiring.
                int iTmp = _material.CompareTo(otherCast._material);
                if (iTmp == 0) iTmp = _sectionArea.CompareTo(otherCast._sectionArea);
                else
                    return iTmp;
                if (iTmp == 0) iTmp = this.Name.CompareTo(other.Name);
                return iTmp;
            }
            else
            {
                return base.CompareTo(other);
            }
        }

        /// <summary>
        /// 提取构件属性至字典对象
        /// </summary>
        /// <returns>返回构件属性字典对象</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicTmp = base.GetComponentProperty();
            dicTmp.Add("材质", this.Material);
            dicTmp.Add("芯数", this.CoreNum.ToString());
            dicTmp.Add("截面面积(㎜²)", this.SectionArea.ToString());
            dicTmp.Add("配线类型", this.Type.ToString());
            dicTmp.Add("敷设方式", this.LayType.ToString());
            dicTmp.Add("安装位置", this.Location);
            return dicTmp;
        }

        /// <summary>
        /// 获取构件用于显示的名称
        /// </summary>
        /// <returns>返回构件用于显示的名称</returns>
        public override string GetDisplayName()
        {
            // The CT marker is added only for ordinary wires laid in a tray. 超高 shares the same
            // parentheses, as in BV-2.5(CT,超高).
            if (LayType == WiringLayType.桥架 && Type == WiringType.电线)
                return SuperElevation ? Name + "(CT,超高)" : Name + "(CT)";
            return SuperElevation ? Name + "(超高)" : Name;
        }

        /// <summary>
        /// 通过构件属性字典对构件属性进行初始化
        /// </summary>
        /// <param name="dicProperty">构件属性字典对象</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // Fields are written directly, without checks or name rewriting. A failed number parse
            // leaves the field at 0, for example a core count of 0, which the CoreNum setter would
            // refuse.
            base.InitComponentProperty(dicProperty);
            string sTmp;
            if (dicProperty.TryGetValue("材质", out sTmp))
            {
                _material = sTmp;
            }
            if (dicProperty.TryGetValue("芯数", out sTmp))
            {
                byte.TryParse(sTmp, out _coreNum);
            }
            if (dicProperty.TryGetValue("截面面积(㎜²)", out sTmp))
            {
                double.TryParse(sTmp, out _sectionArea);
            }
            if (dicProperty.TryGetValue("安装位置", out sTmp))
            {
                _location = sTmp;
            }
            WiringType types;
            // Missing or unparsable enum text keeps the current Type and LayType.
            if (dicProperty.TryGetValue("配线类型", out sTmp) &&
                Enum.TryParse(sTmp, out types))
            {
                Type = types;
            }
            WiringLayType layType;
            if (dicProperty.TryGetValue("敷设方式", out sTmp) &&
                Enum.TryParse(sTmp, out layType))
            {
                LayType = layType;
            }
        }
    }
}
