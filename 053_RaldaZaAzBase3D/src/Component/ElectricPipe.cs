/*
 * Models an electrical conduit whose name carries a material, a diameter and optionally a 明 or 暗
 * marker. Setting Name parses it with AzRegex.RgxWiringPipe and may switch LayCategory. The
 * Material and Diameter setters instead rewrite the matching text inside the current name.
 * ModifyBySystem applies an ElectricProjectSystem's conduit defaults through those setters, so the
 * name follows. It also settles LayCategory when the system's ceiling, floor and wall categories
 * agree. GetComponentProperty and InitComponentProperty form a dictionary round trip, in which 明配
 * conduits default to having hangers.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics.Contracts;
using System.Text.RegularExpressions;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.TypeConvert;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 此类为电气构件构配管对象
    /// </summary>
    public class ElectricPipe : LineComponent
    {
        /// <summary>
        /// These defaults match the constructor name PVC16, because the Material and Diameter
        /// setters search the name for these texts.
        /// </summary>
        private double _diameter = 16;
        private string _material = "PVC";

        /// <summary>
        /// 构造函数
        /// </summary>
        public ElectricPipe() : base(AzComponentType.配管)
        {
            // Writing base.Name skips the parsing setter. LayCategory starts as 暗配 until a name
            // containing 明 or 暗, or a later setting, replaces it.
            base.Name = "PVC16";
            LayCategory = LayCategory.暗配;
        }

        /// <summary>
        /// 与构件关联的名称标识文本
        /// </summary>
        [Category("通用设置")]
        [Description("与构件关联的名称标识文本")]
        [DisplayName("构件名称")]
        public override string Name
        {
            get { return base.Name; }
            set
            {
                value = value.Trim();
                double dTmp;
                // Group A gives the material and group B the diameter. The diameter must also
                // parse as a double, or the whole name is rejected.
                Match match = AzRegex.RgxWiringPipe.Match(value);
                if (match.Success && double.TryParse(match.Groups["B"].Value, out dTmp))
                {
                    dTmp = Math.Round(dTmp, 3);
                    // After rounding to 3 places, only an exact zero fails this check; for
                    // example, 0.0004 rounds to 0 and is rejected.
                    if (dTmp == 0)
                    {
                        throw new Exception("配管管径必须为大于0！");
                    }
                    _diameter = dTmp;
                    _material = match.Groups["A"].Value;
                    // 明 is tested before 暗, so a name containing both gives 明配. A name with
                    // neither keeps the current LayCategory.
                    if (value.Contains("明"))
                    {
                        LayCategory = LayCategory.明配;
                    }
                    else if (value.Contains("暗"))
                    {
                        LayCategory = LayCategory.暗配;
                    }
                    base.Name = value;
                }
                else
                {
                    throw new Exception("无法识别到配管材质和管径信息，配管名称格式如：PVC16.5、SC20(暗)、PVC22明！");
                }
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
                // Non-electrical systems are silently ignored.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) ==
                    AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 配管材质
        /// </summary>
        [Category("其它")]
        [DisplayName("材质")]
        [Description("指示配管材质如:BV、KVV3*1.5")]
        public string Material
        {
            get { return _material; }
            set
            {
                value = value.Trim();
                if (string.IsNullOrEmpty(value))
                {
                    throw new Exception("配管材质信息不能为空！");
                }
                // The first occurrence of the old material is replaced, e.g. PVC16 with SC becomes
                // SC16. The old text must appear in the name, or Substring throws.
                int nIndex = base.Name.IndexOf(_material);
                base.Name = base.Name.Substring(0, nIndex) + value + base.Name.Substring(nIndex + _material.Length);
                _material = value;
            }
        }

        /// <summary>
        /// 管道截面公称直径
        /// </summary>
        [Category("尺寸")]
        [DisplayName("公称直径(mm)")]
        [Description("指示管道截面公称直径,单位为:mm")]
        public double Diameter
        {
            get { return _diameter; }
            set
            {
                value = Math.Round(value, 3);
                if (value <= 0)
                {
                    throw new Exception("配管管径必须为大于0！");
                }
                // Replace swaps every occurrence of the old diameter's ToString text, so PVC16 set
                // to 20 becomes PVC20.
                base.Name = base.Name.Replace(_diameter.ToString(), value.ToString());
                _diameter = value;
            }
        }

        /// <summary>
        /// 电气配管敷设方式 分为 暗配、明配
        /// </summary>
        [Category("其它")]
        [DisplayName("敷设类别")]
        [Description("指示电气配管敷设方式分为暗配、明配。")]
        public LayCategory LayCategory { get; set; }

        /// <summary>
        /// 电气配管是否要计算刷漆
        /// </summary>
        [Category("换算")]
        [DisplayName("刷漆")]
        [Description("指示电气配管是否要计算刷漆。")]
        [TypeConverter(typeof(YesNoConvert))]
        public bool IsPaint { get; set; }

        /// <summary>
        /// 电气配管是否要计算吊架
        /// </summary>
        [Category("换算")]
        [DisplayName("吊架")]
        [Description("指示电气配管是否要考虑吊架")]
        [TypeConverter(typeof(YesNoConvert))]
        public bool IsHanger { get; set; }

        /// <summary>
        /// 按构件对象之间的自然顺序返回一个整数
        /// </summary>
        /// <param name="other">要比较的构件对象</param>
        /// <returns></returns>
        public override int CompareTo(AzComponent other)
        {
            // Sorts by material, then diameter, then LayCategory in enum order, then name. An
            // equal ComponentType is taken to mean the other object is an ElectricPipe.
            if (this.ComponentType == other.ComponentType)
            {
                var otherCast = (ElectricPipe)other;
                int iTmp = _material.CompareTo(otherCast._material);
                if (iTmp == 0) iTmp = this._diameter.CompareTo(otherCast._diameter);
                else return iTmp;
                if (iTmp == 0) iTmp = LayCategory.CompareTo(otherCast.LayCategory);
                else return iTmp;
                if (iTmp == 0) iTmp = this.Name.CompareTo(other.Name);
                return iTmp;
            }
            else
            {
                return base.CompareTo(other);
            }
        }

        /// <summary>
        /// 获取构件用于显示的名称
        /// </summary>
        /// <returns>返回构件用于显示的名称</returns>
        public override string GetDisplayName()
        {
            string sTmp = "";
            // Each part gets a leading comma, and Substring(1) drops the first one. For example,
            // PVC16 laid 暗配 with SuperElevation gives PVC16(暗配,超高). With neither part, the plain
            // name is returned.
            if (LayCategory != LayCategory.未定义) sTmp += "," + LayCategory;
            if (SuperElevation) sTmp += ",超高";
            if (sTmp.Length == 0) return Name;
            return Name + "(" + sTmp.Substring(1) + ")";
        }

        /// <summary>
        /// 提取构件属性至字典对象
        /// </summary>
        /// <returns>返回构件属性字典对象</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // The keys 是否刷漆 and 是否吊架 differ from the display names 刷漆 and 吊架, but they match what
            // InitComponentProperty reads.
            Dictionary<string, string> dicTmp = base.GetComponentProperty();
            dicTmp.Add("材质", Material);
            dicTmp.Add("公称直径(mm)", Diameter.ToString());
            dicTmp.Add("敷设类别", LayCategory.ToString());
            dicTmp.Add("是否刷漆", IsPaint.ToString());
            dicTmp.Add("是否吊架", IsHanger.ToString());
            return dicTmp;
        }

        /// <summary>
        /// 通过构件属性字典对构件属性进行初始化
        /// </summary>
        /// <param name="dicProperty">构件属性字典对象</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // Material and diameter go straight into the fields, without checks or name rewriting.
            // An unparsable diameter leaves _diameter at 0.
            base.InitComponentProperty(dicProperty);
            string sTmp;
            if (dicProperty.TryGetValue("材质", out sTmp))
            {
                _material = sTmp;
            }
            if (dicProperty.TryGetValue("公称直径(mm)", out sTmp))
            {
                double.TryParse(sTmp, out _diameter);
            }
            LayCategory layCategory;
            if (dicProperty.TryGetValue("敷设类别", out sTmp) &&
                Enum.TryParse(sTmp, out layCategory))
            {
                LayCategory = layCategory;
            }
            bool bTmp;
            if (dicProperty.TryGetValue("是否刷漆", out sTmp) &&
                bool.TryParse(sTmp, out bTmp))
            {
                IsPaint = bTmp;
            }
            // A missing or unparsable hanger flag defaults to true for 明配 conduits, otherwise
            // IsHanger keeps its value. This uses LayCategory as read above, so that step must
            // come first.
            if (dicProperty.TryGetValue("是否吊架", out sTmp) &&
                bool.TryParse(sTmp, out bTmp)) IsHanger = bTmp;
            else if (LayCategory == LayCategory.明配) IsHanger = true; 
        }

        /// <summary>
        /// 根据相应的专业系统初始化构件相关属性信息
        /// </summary>
        /// <param name="systemData">待参考的系统参数对象</param>
        /// <returns></returns>
        public override bool ModifyBySystem(AzSystemBase systemData)
        {
            // Returns false, changing nothing in this override, if the base rejects the system or
            // the system is not an ElectricProjectSystem.
            if (!base.ModifyBySystem(systemData))
                return false;
            var electricSystemCast = systemData as ElectricProjectSystem;
            if (electricSystemCast == null)
                return false;
            // Going through the setters rewrites the name; they throw on an empty material or a
            // non-positive diameter.
            Material = electricSystemCast.PipeMaterial;
            Diameter = electricSystemCast.PipeDiameter;
            // The ceiling, floor and wall categories are pooled into a set and 未定义 is removed.
            // Only a single remaining value is applied: 暗配, 暗配, 未定义 gives 暗配, while 暗配 plus 明配
            // leaves LayCategory unchanged. True is returned either way.
            HashSet<LayCategory> hashTmp = new HashSet<LayCategory>(new[]
                                                                    {
                                                                        electricSystemCast.CeilingLayCategory,
                                                                        electricSystemCast.FloorCategory,
                                                                        electricSystemCast.WallLayCategory
                                                                    });
            hashTmp.Remove(LayCategory.未定义);
            if (hashTmp.Count == 1)
            {
                var retTmp = new LayCategory[1];
                hashTmp.CopyTo(retTmp);
                LayCategory = retTmp[0];
            }
            return true;
        }
    }
}
