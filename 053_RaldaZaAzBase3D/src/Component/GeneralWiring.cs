/*
 * Models general wiring as a line component with one required wiring (_wiring1) and an optional
 * second wiring (_wiring2), each with a count of conductors. Name is derived from the two models
 * and counts, and assigning it throws. The overridden speciality, system, superelevation and
 * endpoint setters push each change to both wiring objects, and so do the lay type, wiring type
 * and location setters. The second wiring is created when its model is first set to a nonempty
 * value and discarded when it is set to empty. The property dictionary methods and ModifyBySystem
 * move these settings in and out through the same setters.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Xml.Serialization;
using RaldaZa.AzBase3D.AzTypeConvert;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component.Renderer.Geometry;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.TypeConvert;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 管线综合设计中的“通用配线”构件，从<see cref="LineComponent"/>继承。
    /// </summary>
    public class GeneralWiring : LineComponent
    {
        /// <summary>
        /// 通用配线可以为双回路配线
        /// </summary>
        private Wiring _wiring2;
        /// <summary>
        /// 第二回路配线的数量
        /// </summary>
        private byte _wiringCount2;

        /// <summary>
        /// 定义构件的名称
        /// </summary>
        [Category("通用设置")]
        [DisplayName("构件名称")]
        [Description("指示电气普通配线的构件名称文本值。")]
        public override string Name
        {
            get
            {
                // An empty name is returned only when both models are empty. Otherwise the mark
                // text combines both models and counts, so the name changes whenever any of those
                // four values change.
                if (string.IsNullOrEmpty(this.WiringModel1) && string.IsNullOrEmpty(this.WiringModel2))
                    return "";
                else
                    return StringOperate.GetWiringMarkText(this.WiringModel1, this.WiringModel2,
                        this.WiringCount1,
                        this.WiringCount2);
            }
            set
            {
                // The name is always computed from the wiring data, so every assignment is
                // rejected with an exception.
                throw new Exception("“普通配线”类型的构件不允许修改构件名称！");
            }
        }

        /// <summary>
        /// 构件的专业类型
        /// </summary>
        [Category("通用设置")]
        [Description("指示构件所属的专业类型")]
        [DisplayName("专业类型")]
        [PropertyOrder(4)]
        [TypeConverter(typeof(AzSpecialityConvert))]
        public override AzSpecialityType SpecialityType
        {
            get => base.SpecialityType;
            set
            {
                // The base value is stored first and then read back, so the wirings receive
                // whatever the base setter actually kept.
                base.SpecialityType = value;
                if (this._wiring1 != null)
                {
                    this._wiring1.SpecialityType = base.SpecialityType;
                }

                // The second wiring exists only while WiringModel2 is nonempty, so there is
                // nothing to update when it is null.
                if (this._wiring2 != null)
                {
                    this._wiring2.SpecialityType = base.SpecialityType;
                }
            }
        }
        /// <summary>
        /// 构件的系统类型
        /// </summary>
        [Category("通用设置")]
        [Description("指示构件所属的系统类型")]
        [DisplayName("系统类型")]
        [PropertyOrder(5)]
        public override AzSystemType SystemType
        {
            get => base.SystemType;
            set
            {
                // A non-electrical system is ignored, and neither the component nor its wirings
                // change.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) ==
                    AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                    if (this._wiring1 != null)
                    {
                        this._wiring1.SystemType = base.SystemType;
                    }

                    if (this._wiring2 != null)
                    {
                        this._wiring2.SystemType = base.SystemType;
                    }
                }
            }
        }

        /// <summary>
        /// 第一种类型的配线
        /// </summary>
        private readonly Wiring _wiring1 = new Wiring();
        /// <summary>
        /// 第一种类型配线的单位数量
        /// </summary>
        private byte _wiringCount1 = 3;

        /// <summary>
        /// 获取第一种类型的配线对象
        /// </summary>
        [Browsable(false)]
        public Wiring Wiring1
        {
            get => this._wiring1;
        }

        /// <summary>
        /// 配线模式1
        /// </summary>
        [Category("配线1")]
        [DisplayName("配线规格1")]
        [Description("指示第1种配线规格信息，格式如:BV-2.5、KVV3*2.5。")]
        public string WiringModel1
        {
            get => this._wiring1.Name;
            set
            {
                // The text is upper-cased and then trimmed, so " bv-2.5 " becomes "BV-2.5". The
                // value must not be null, because ToUpper is called before the empty check.
                value = value.ToUpper().Trim();
                // A blank or whitespace-only model is rejected after trimming, so this setter
                // cannot clear wiring 1.
                if (string.IsNullOrEmpty(value))
                    throw new Exception("配线1的规格不能为空！");
                this._wiring1.Name = value;
            }
        }
        /// <summary>
        /// 配线1的数量
        /// </summary>
        [Category("配线1")]
        [DisplayName("配线根数1")]
        [Description("指示第1种配线的根数值。")]
        public byte WiringCount1
        {
            get => this._wiringCount1;
            set
            {
                // Zero is rejected, so the accepted range is 1 to 255.
                if (value == 0)
                {
                    throw new Exception("配线1的根数必须为大于0的整数！");
                }

                this._wiringCount1 = value;
            }
        }

        /// <summary>
        ///     第二种类型的配线
        /// </summary>
        [Browsable(false)]
        public Wiring Wiring2
        {
            get => this._wiring2;
        }

        /// <summary>
        ///     配线模式2
        /// </summary>
        [Category("配线2")]
        [DisplayName("配线规格2")]
        [Description("指示第2种配线规格信息，格式如:BV-2.5、KVV3*2.5。")]
        public string WiringModel2
        {
            // An empty string stands for "no second wiring". Name, WiringCount2 and
            // GetComponentProperty all rely on that convention.
            get => this._wiring2?.Name ?? "";
            set
            {
                // Uses the same normalization as WiringModel1, so a null value throws here as
                // well.
                value = value.ToUpper().Trim();
                if (string.IsNullOrEmpty(value))//为空的情况下，
                {
                    // Clearing the model discards the wiring object and resets the count to 0. A
                    // later nonempty model then builds a fresh wiring from the current settings.
                    this._wiring2 = null;
                    this._wiringCount2 = 0;
                }
                else
                {
                    if (this._wiring2 == null)
                    {
                        // The new wiring copies speciality, system, lay type, wiring type,
                        // location, superelevation and endpoints from the component and wiring 1.
                        // The propagating setters skipped it while it was null, so these values
                        // must be copied here. The count starts at 1.
                        this._wiring2 = new Wiring();
                        this._wiring2.SpecialityType = this.SpecialityType;
                        this._wiring2.SystemType = this.SystemType;
                        this._wiringCount2 = 1;

                        this._wiring2.LayType = this._wiring1.LayType;
                        this._wiring2.Type = this._wiring1.Type;
                        this._wiring2.Location = this._wiring1.Location;
                        this._wiring2.SuperElevation = this.SuperElevation;
                        this._wiring2.StartPoint = this.StartPoint;
                        this._wiring2.EndPoint = this.EndPoint;
                    }

                    // An existing second wiring keeps its count and copied settings, and only its
                    // name changes.
                    this._wiring2.Name = value;
                }
            }
        }
        /// <summary>
        ///  配线2的数量
        /// </summary>
        [Category("配线2")]
        [DisplayName("配线根数2")]
        [Description("指示第2种配线的根数值。")]
        public byte WiringCount2
        {
            get => this._wiringCount2;
            set
            {
                // The count is ignored while there is no second wiring, so it stays 0. No range
                // check is made, so 0 is accepted while a second wiring exists.
                if (!string.IsNullOrEmpty(this.WiringModel2))
                {
                    this._wiringCount2 = value;
                }
            }
        }

        /// <summary>
        /// 获取或设置配线的敷设方式字符串
        /// </summary>
        [Category("其它")]
        [DisplayName("敷设方式")]
        [Description("指示配线的敷设方式，分为普通、桥架两者中取值。")]
        [DefaultValue(WiringLayType.普通)]
        public WiringLayType LayType
        {
            // Wiring 1 is the source for reads, and writes go to both wirings.
            get => this._wiring1.LayType;
            set
            {
                this._wiring1.LayType = value;
                if (this._wiring2 != null)
                {
                    this._wiring2.LayType = value;
                }
            }
        }
        
        /// <summary>
        /// 获取或设置配线的类型
        /// </summary>
        [Category("其它")]
        [DisplayName("配线类型")]
        [Description("指示配线的类型，分为电线、电缆两者中取值。")]
        [DefaultValue(WiringType.电线)]
        public WiringType WiringType
        {
            get => this._wiring1.Type;
            set
            {
                this._wiring1.Type = value;
                if (this._wiring2 != null)
                {
                    this._wiring2.Type = value;
                }
            }
        }
        
        /// <summary>
        /// 获取或设置配线的安装位置
        /// </summary>
        [Category("其它")]
        [DisplayName("安装位置")]
        [Description("指示配线的安装位置，分为室内、室外、竖井、其它")]
        [TypeConverter(typeof(WiringLocationList))]
        [DefaultValue("")]
        public string Location
        {
            get => this._wiring1.Location;
            set
            {
                this._wiring1.Location = value;
                if (this._wiring2 != null)
                {
                    this._wiring2.Location = value;
                }
            }
        }

        /// <summary>
        /// 超高属性
        /// </summary>
        [Category("通用设置")]
        [Description("指示构件是否超高")]
        [DisplayName("超高")]
        [TypeConverter(typeof(YesNoConvert))]
        [PropertyOrder(6)]
        public override bool SuperElevation
        {
            get => base.SuperElevation;
            set
            {
                // The base setter runs first, and both wirings then receive the stored value.
                base.SuperElevation = value;
                if (this._wiring1 != null)
                {
                    this._wiring1.SuperElevation = base.SuperElevation;
                }

                if (this._wiring2 != null)
                {
                    this._wiring2.SuperElevation = base.SuperElevation;
                }
            }
        }

        /// <summary>
        /// 构件的起点值
        /// </summary>
        [Browsable(false)]
        public override Point3D StartPoint
        {
            get => base.StartPoint;
            set
            {
                // Keeps both wirings' start points equal to the component's start point. EndPoint
                // below does the same for end points.
                base.StartPoint = value;
                this._wiring1.StartPoint = base.StartPoint;
                if(this._wiring2 != null)
                    this._wiring2.StartPoint = base.StartPoint;
            }
        }
        /// <summary>
        /// 构件的终点值
        /// </summary>
        [Browsable(false)]
        public override Point3D EndPoint
        {
            get => base.EndPoint;
            set
            {
                base.EndPoint = value;
                this._wiring1.EndPoint = base.EndPoint;
                if (this._wiring2 != null)
                    this._wiring2.EndPoint = base.EndPoint;
            }
        }

        /// <summary>
        /// 创建一个空的构件对象
        /// </summary>
        public GeneralWiring() : base(AzComponentType.普通配线)
        {
            // The assignment goes through the overridden SystemType, so the electrical-category
            // filter applies to this default too.
            this.SystemType = AzSystemType.照明插座;
            // 默认参数
            this.LayType = WiringLayType.普通;
            this.WiringType = WiringType.电线;

            // Copies the base's initial endpoints into wiring 1 so it starts in step with the
            // component. Later moves arrive through the StartPoint and EndPoint overrides.
            this._wiring1.StartPoint = base.StartPoint;
            this._wiring1.EndPoint = base.EndPoint;
        }

        /// <summary>
        /// 比较两个对象的大小关系
        /// </summary>
        /// <param name="other">比较对象的另一个同类构件</param>
        /// <returns>两个构件大小的关系</returns>
        public override int CompareTo(AzComponent other)
        {
            // Components of the same type are ordered by wiring 1, then by presence or comparison
            // of wiring 2, then by name. For example, with equal first wirings, a component
            // without a second wiring returns 1 against one that has it, so components with two
            // wirings sort first.
            if (this.ComponentType == other.ComponentType)
            {
                GeneralWiring generalWiring = (GeneralWiring)other;

                int result = this._wiring1.CompareTo(generalWiring._wiring1);
                if (result == 0)
                {
                    if (this._wiring2 != null && generalWiring._wiring2 != null)
                        result = this._wiring2.CompareTo(generalWiring._wiring2);
                    else
                    {
                        // If both second wirings are null, result stays 0 and the comparison falls
                        // through to the name.
                        if (this._wiring2 == null && generalWiring._wiring2 != null)
                            return 1;
                        else if (this._wiring2 != null && generalWiring._wiring2 == null)
                            return -1;
                    }
                }
                if (result == 0)
                    result = this.Name.CompareTo(other.Name);
                return result;
            }
            else
            {
                // Components of different types are ordered by the base comparison.
                return base.CompareTo(other);
            }
        }

        /// <summary>
        /// 获取构成该构件各属性的字符串值
        /// </summary>
        /// <returns>构成构件各属性值的字符串列表</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // The wiring keys are added with Add, so the base dictionary must not already contain
            // them. WiringPipe later replaces 敷设方式 using the indexer.
            Dictionary<string, string> dicResult = base.GetComponentProperty();
            // 增加配线相关的属性信息
            dicResult.Add("配线规格1", this.WiringModel1);
            dicResult.Add("配线根数1", this.WiringCount1.ToString());
            // An absent second wiring is written as an empty model and a count of "0".
            // InitComponentProperty reads that back as clearing the second wiring.
            dicResult.Add("配线规格2", this.WiringModel2);
            dicResult.Add("配线根数2", this.WiringCount2.ToString());
            dicResult.Add("敷设方式", this.LayType.ToString());
            dicResult.Add("配线类型", this.WiringType.ToString());//这是否是电线还是电缆的区别
            dicResult.Add("安装位置", this.Location);
            return dicResult;
        }
        /// <summary>
        /// 初始化构件属性值
        /// </summary>
        /// <param name="dicProperty">构件属性默认值列表</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            // Wiring 1 reads the same dictionary first, and the explicit keys below then override
            // what it set.
            this._wiring1.InitComponentProperty(dicProperty);
            if (dicProperty.TryGetValue("配线规格1", out string str))
            {
                // Goes through the setter, so an empty 配线规格1 value throws.
                this.WiringModel1 = str;
            }

            if (dicProperty.TryGetValue("配线根数1", out str))
            {
                // Writes the field directly and bypasses the nonzero check. byte.TryParse stores 0
                // when the text fails to parse or is out of range, such as "300".
                byte.TryParse(str, out this._wiringCount1);
            }

            // Model 2 is applied before count 2, so the stored count replaces the 1 or 0 that the
            // model setter assigns.
            if (dicProperty.TryGetValue("配线规格2", out str))
            {
                this.WiringModel2 = str;
            }

            if (dicProperty.TryGetValue("配线根数2", out str))
            {
                byte.TryParse(str, out this._wiringCount2);
            }

            if (dicProperty.TryGetValue("安装位置", out str))
            {
                this.Location = str;
            }

            // Unlike 配线类型 below, LayType is assigned whenever this key is present, even if the
            // text does not parse.
            if (dicProperty.TryGetValue("敷设方式", out str))
            {
                var tmp = WiringLayType.普通;
                Enum.TryParse(str, out tmp);
                this.LayType = tmp;
            }
            // The wiring type changes only when the text names a valid WiringType.
            if (dicProperty.TryGetValue("配线类型", out str) &&
                Enum.TryParse(str, out WiringType type))
            {
                this.WiringType = type;
            }
        }

        /// <summary>
        /// 根据<see cref="LineComponent"/>命令生成的构件，根据AzBase3D的系统设置进行调整
        /// 如配管构件根据系统设置调整管材规格，若安装位置是梁下或顶板下，则调整为明配、
        /// 若安装位置是楼板或地坪以上则调整为暗配
        /// </summary>
        /// <param name="systemData">系统设置数据</param>
        /// <returns>操作结果</returns>
        public override bool ModifyBySystem(AzSystemBase systemData)
        {
            // The base adjustments run first. If the base returns false or the system is not an
            // ElectricProjectSystem, the method stops before any wiring value changes.
            if (!base.ModifyBySystem(systemData))
            {
                return false;
            }
            if (!(systemData is ElectricProjectSystem system))
            {
                return false;
            }
            // These go through the setters, so an empty system model 1 throws and a zero count 1
            // throws. An empty model 2 removes the second wiring, and count 2 is then ignored and
            // stays 0.
            this.WiringModel1 = system.WiringModel1;
            this.WiringCount1 = system.WiringCount1;
            this.WiringModel2 = system.WiringModel2;
            this.WiringCount2 = system.WiringCount2;
            this.WiringType = system.WiringType;
            return true;
        }
        /// <summary>
        /// 创建一个指定类型的空构件
        /// </summary>
        /// <param name="componentType">构件类型定义</param>
        internal GeneralWiring(AzComponentType componentType) : base(componentType)
        {
            // This constructor serves derived components with their own component type and sets
            // the same defaults as the public constructor.
            this.SystemType = AzSystemType.照明插座;
            // 默认参数
            this.LayType = WiringLayType.普通;
            this.WiringType = WiringType.电线;

            this._wiring1.StartPoint = base.StartPoint;
            this._wiring1.EndPoint = base.EndPoint;
        }
    }
}
