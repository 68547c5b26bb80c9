/*
 * Defines point-like model components for electrical work and for ventilation and air
 * conditioning, each a subclass that adds its own sizes or text attributes on top of a shared
 * base. Each constructor passes its component type to the base, and most also set a default name
 * and system type. Most classes override SystemType so that systems outside their discipline are
 * silently ignored. GetComponentProperty appends each class's fields to the base dictionary under
 * display-name keys, and InitComponentProperty reads those keys back after the base has run. Some
 * classes keep a number inside the Name text in step with a numeric property, so changing one
 * rewrites or reparses the other. The duct seal board turns itself into an ordinary duct by
 * passing its property dictionary through the component factory.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.TypeConvert;
using RaldaZa.AzBase3D.AzTypeConvert;


namespace RaldaZa.AzBase3D.Component
{
    #region 点状构件

    #region 电气工程构件

    /// <summary>
    /// 接线端子构件类
    /// </summary>
    public class Terminal : PointComponent
    {
        public Terminal()
            : base(AzComponentType.接线端子)
        {
            // Assigns base.Name directly, which skips this class's Name setter, so no wiring parse
            // runs here; the 2.5 default of _sectionArea already matches the number in the default
            // name.
            base.Name = "接线端子 BV-2.5";
            base.SystemType = AzSystemType.照明插座;
        }

        /// <summary>
        /// Section area in mm², kept in step with the name text: the Name setter reparses it, and
        /// the SectionArea setter writes the new number back into the name.
        /// </summary>
        private double _sectionArea = 2.5;

        /// <summary>
        /// 获取或者设置构件的名称
        /// </summary>
        [Category("通用设置")]
        [Description("与构件关联的名称标识文本")]
        [DisplayName("构件名称")]
        [PropertyOrder(1)]
        public override string Name
        {
            get
            {
                return base.Name;
            }
            set
            {
                // The full text is stored unchanged; only the area is derived from it, taken from
                // the third item of the tuple that AnalyzeWiringData returns and rounded to three
                // decimals.
                base.Name = value;
                var Data = ComponentMethod.AnalyzeWiringData(base.Name);
                _sectionArea = Math.Round(Data.Item3, 3);
            }
        }

        /// <summary>
        /// 获取或者设置构件的系统类型
        /// </summary>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // A value whose speciality category is not electrical engineering is dropped
                // without an exception, so the property keeps its previous system type and a
                // property-grid edit appears to do nothing.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 获取或者设置接线端子所连接的电缆的截面面积值，单位：㎜²
        /// </summary>
        [Category("尺寸")]
        [DisplayName("截面面积(㎜²)")]
        [Description("接线端子所连接的电缆的截面面积值，单位：㎜²")]
        public double SectionArea
        {
            get { return _sectionArea; }
            set
            {
                // Negative areas throw; zero is accepted.
                if (value < 0)
                    throw new Exception("接线端子截面面积值不能小于0。");
                // Rounding before the search makes the stored value and the number written into
                // the name identical, e.g. 4.00049 becomes 4 in both.
                value = Math.Round(value, 3);
                // Looks for the first occurrence of the old area's text anywhere in the name and
                // splices the new value in its place. Example: name "接线端子 BV-2.5" with old area
                // 2.5 and new value 4 gives "接线端子 BV-4". If the old text is not found, the name
                // stays as it is but the area is still updated.
                int index = base.Name.IndexOf(_sectionArea.ToString());
                if (index >= 0)
                {
                    base.Name = base.Name.Substring(0, index) + value.ToString() + base.Name.Substring(index + _sectionArea.ToString().Length);
                }
                // Assigned last because the lines above need the old value to find and measure its
                // text in the name.
                _sectionArea = value;
            }
        }

        /// <summary>
        /// 获取构件的属性值集合
        /// </summary>
        /// <returns></returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Dictionary.Add throws if the base set already holds this key; the key text must
            // equal the one InitComponentProperty looks up, or the value is lost on reload.
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("截面面积(㎜²)", this.SectionArea.ToString());
            return dicProperty;
        }

        /// <summary>
        /// 依据构件的名称与属性集合值初始化模型构件的属性值
        /// </summary>
        /// <param name="dicProperty">构件属性集合值</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            string value;
            if (dicProperty.TryGetValue("截面面积(㎜²)", out value))
            {
                // Written straight to the field, so the name is not rewritten; double.TryParse
                // stores 0 when the text does not parse.
                double.TryParse(value, out _sectionArea);
            }
        }

        /// <summary>
        /// 使构件受相关专业设置的影响的方法，返回构件是否受影响
        /// </summary>
        /// <param name="systemData"></param>
        /// <returns></returns>
        public override bool ModifyBySystem(BaseData.AzSystemBase systemData)
        {
            // Proceeds only when the base accepts the system data and that data is an electrical
            // project system; in either other case it returns false and changes nothing here.
            if (!base.ModifyBySystem(systemData))
                return false;
            var data = systemData as BaseData.ElectricProjectSystem;
            if (data == null) return false;
            // Goes through this class's Name setter, so the section area is reparsed from the new
            // wiring model text.
            this.Name = "接线端子 " + data.WiringModel1;
            return true;
        }
    }

    /// <summary>
    /// 配电柜构件类
    /// </summary>
    public class DistributionCabinet : PointComponent
    {
        public DistributionCabinet()
            : base(AzComponentType.配电柜)
        {
            // Uses the inherited SystemType setter, because this class does not override it with
            // the electrical-only filter that the other electrical components apply.
            this.SystemType = AzSystemType.照明插座;
        }

        /// <summary>
        /// 获取或者设置配电柜宽度尺寸，单位：mm
        /// </summary>
        [Category("尺寸")]
        [DisplayName("宽度(mm)")]
        [Description("指示配电柜宽度尺寸，单位：mm")]
        public ushort Width
        {
            get { return _width; }
            set
            {
                // Zero throws, so each dimension stays between 1 and 65535 mm when set through the
                // property.
                if (value == 0)
                    throw new Exception("配电柜宽度值必须为大于0的整数。");
                _width = value;
            }
        }

        /// <summary>
        /// 获取或者设置配电柜高度尺寸，单位：mm
        /// </summary>
        [Category("尺寸")]
        [DisplayName("高度(mm)")]
        [Description("指示配电柜高度尺寸，单位：mm")]
        public ushort Height
        {
            get { return _height; }
            set
            {
                if (value == 0)
                    throw new Exception("配电柜高度值必须为大于0的整数。");
                _height = value;
            }
        }

        /// <summary>
        /// 获取或者设置配电柜厚度尺寸，单位：mm
        /// </summary>
        [Category("尺寸")]
        [DisplayName("厚度(mm)")]
        [Description("指示配电柜厚度尺寸，单位：mm")]
        public ushort Thickness
        {
            get { return _thickness; }
            set
            {
                if (value == 0)
                    throw new Exception("配电柜厚度值必须为大于0的整数。");
                _thickness = value;
            }
        }

        /// <summary>
        /// 获取构件的属性值集合
        /// </summary>
        /// <returns></returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            var dicProperty = base.GetComponentProperty();
            // Each key carries its unit in the text and must match the key read back in
            // InitComponentProperty.
            dicProperty.Add("宽度(mm)", this.Width.ToString());
            dicProperty.Add("高度(mm)", this.Height.ToString());
            dicProperty.Add("厚度(mm)", this.Thickness.ToString());
            return dicProperty;
        }

        /// <summary>
        /// 依据构件的名称与属性集合值初始化模型构件的属性值
        /// </summary>
        /// <param name="dicProperty">构件属性集合值</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            string value;
            if (dicProperty.TryGetValue("宽度(mm)", out value))
            {
                // Parsed straight into the fields, so the setters' nonzero checks are not applied;
                // ushort.TryParse stores 0 for text that is not a whole number from 0 to 65535.
                ushort.TryParse(value, out _width);
            }
            if (dicProperty.TryGetValue("高度(mm)", out value))
            {
                ushort.TryParse(value, out _height);
            }
            if (dicProperty.TryGetValue("厚度(mm)", out value))
            {
                ushort.TryParse(value, out _thickness);
            }
            if (dicProperty.TryGetValue("开关模数", out value))
            {
                ushort.TryParse(value, out _switchNum);
            }
        }

        private ushort _width = 500;     //配电柜宽度尺寸
        private ushort _height = 700;    //配电柜高度尺寸
        private ushort _thickness = 200; //配电柜厚度尺寸
        private ushort _switchNum = 20;  //配电柜的开关模数
    }

    /// <summary>
    /// 保护接地构件类
    /// </summary>
    public class ProtectiveEarthing : PointComponent
    {
        public ProtectiveEarthing()
            : base(AzComponentType.保护接地)
        {
            // Defaults to the lightning protection and earthing system rather than the lighting
            // system used by most other electrical components.
            this.SystemType = AzSystemType.防雷接地;
        }

        private double _sectionArea = 2.5;

        /// <summary>
        /// 获取或者设置构件的系统类型
        /// </summary>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Same electrical-only filter as the other electrical components: other
                // disciplines are ignored without an error.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 获取构件的属性值集合
        /// </summary>
        /// <returns></returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Adds no keys of its own, so the result is exactly the base set.
            return base.GetComponentProperty();
        }

        /// <summary>
        /// 依据构件的名称与属性集合值初始化模型构件的属性值
        /// </summary>
        /// <param name="dicProperty">构件属性集合值</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            string value;
            if (dicProperty.TryGetValue("截面面积(㎜²)", out value))
            {
                // An unparsable value stores 0 in the field.
                double.TryParse(value, out _sectionArea);
            }
        }
    }

    /// <summary>
    /// 避雷器构件类
    /// </summary>
    public class Arrester : PointComponent
    {
        public Arrester()
            : base(AzComponentType.避雷器)
        {
            // Like the protective earthing component, defaults to the lightning protection and
            // earthing system.
            this.SystemType = AzSystemType.防雷接地;
        }

        private string _location = "";
        private double _sectionArea = 2.5;
        /// <summary>
        /// 获取或者设置构件的系统类型
        /// </summary>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Systems outside electrical engineering are dropped silently.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 获取或者设置避雷器所连接的电缆的安装位置
        /// </summary>
        [Category("其它")]
        [DisplayName("安装位置")]
        [Description("指示避雷器所连接的电缆的安装位置")]
        [TypeConverter(typeof(ArresterLoactionList))]
        [DefaultValue("")]
        public string Location
        {
            get { return _location; }
            // Surrounding whitespace is trimmed; a null value throws NullReferenceException from
            // Trim.
            set { _location = value.Trim(); }
        }

        /// <summary>
        /// 获取构件的属性值集合
        /// </summary>
        /// <returns></returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("安装位置", this.Location);
            return dicProperty;
        }

        /// <summary>
        /// 依据构件的名称与属性集合值初始化模型构件的属性值
        /// </summary>
        /// <param name="dicProperty">构件属性集合值</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            string value;
            if (dicProperty.TryGetValue("截面面积(㎜²)", out value))
            {
                double.TryParse(value, out _sectionArea);
            }
            if (dicProperty.TryGetValue("安装位置", out value))
            {
                // Goes through the property so text loaded from the dictionary is trimmed the same
                // way as a user edit.
                Location = value;
            }
        }
    }

    /// <summary>
    /// 电气配件构件类
    /// </summary>
    public class ElectricFitting : PointComponent
    {
        public ElectricFitting()
            : base(AzComponentType.电气配件)
        {
            // Written through base, so the override's discipline filter is not run for this
            // default.
            base.SystemType = AzSystemType.照明插座;
        }

        private string _material = "";
        private double _sectionArea = 2.5;
        /// <summary>
        /// 获取或者设置构件的系统类型
        /// </summary>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Systems outside electrical engineering are dropped silently.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 获取或者设置电气配件所连接的电缆的材质信息
        /// </summary>
        [Category("其它")]
        [Description("电气配件所连接的电缆材质信息")]
        [DisplayName("材质")]
        public string Material
        {
            get { return _material; }
            // Trims surrounding whitespace; null throws from Trim.
            set { _material = value.Trim(); }
        }

        /// <summary>
        /// 获取构件的属性值集合
        /// </summary>
        /// <returns></returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("材质", this.Material);
            return dicProperty;
        }

        /// <summary>
        /// 依据构件的名称与属性集合值初始化模型构件的属性值
        /// </summary>
        /// <param name="dicProperty">构件属性集合值</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            string value;
            if (dicProperty.TryGetValue("材质", out value))
            {
                // Assigned through the property so the loaded text is trimmed.
                Material = value;
            }
            if (dicProperty.TryGetValue("截面面积(㎜²)", out value))
            {
                double.TryParse(value, out _sectionArea);
            }
        }
    }

    /// <summary>
    /// 开关构件类
    /// </summary>
    public class Switch : PointComponent
    {
        public Switch()
            : base(AzComponentType.开关)
        {
            // Sets the speciality to strong current before writing the system type through base,
            // which skips the override's filter.
            this.SpecialityType = AzSpecialityType.强电;
            base.SystemType = AzSystemType.照明插座;
        }

        /// <summary>
        /// 获取或者设置构件的系统类型
        /// </summary>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 获取构件的属性值集合
        /// </summary>
        /// <returns></returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Pass-through override: the switch adds no keys to the base property set.
            return base.GetComponentProperty();
        }

        /// <summary>
        /// 依据构件的名称与属性集合值初始化模型构件的属性值
        /// </summary>
        /// <param name="dicProperty">构件属性集合值</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // Nothing beyond the base restore; a switch stores no extra fields.
            base.InitComponentProperty(dicProperty);
        }
    }

    /// <summary>
    /// 插座构件类
    /// </summary>
    public class Socket : PointComponent
    {
        public Socket()
            : base(AzComponentType.插座)
        {
            // Same defaults as the switch: strong current, and the lighting system written through
            // base.
            this.SpecialityType = AzSpecialityType.强电;
            base.SystemType = AzSystemType.照明插座;
        }

        /// <summary>
        /// 获取或者设置构件的系统类型
        /// </summary>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        ///  获取构件的属性值集合
        /// </summary>
        /// <returns></returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            return base.GetComponentProperty();
        }

        /// <summary>
        /// 依据构件的名称与属性集合值初始化模型构件的属性值
        /// </summary>
        /// <param name="dicProperty">构件属性集合值</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            bool value;
            // The 超高 key is optional; bool.TryParse accepts True or False in any letter case, and
            // any other text leaves SuperElevation unchanged.
            if (dicProperty.ContainsKey("超高") && bool.TryParse(dicProperty["超高"], out value))
            {
                SuperElevation = value;
            }
        }
    }

    /// <summary>
    /// 配电箱构件类
    /// </summary>
    public class DistributionBox : PointComponent
    {
        public DistributionBox()
            : base(AzComponentType.配电箱)
        {
            // Strong-current speciality and lighting system by default, the latter written through
            // base to skip the filter.
            this.SpecialityType = AzSpecialityType.强电;
            base.SystemType = AzSystemType.照明插座;
        }

        /// <summary>
        /// 获取或者设置构件的系统类型
        /// </summary>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Systems outside electrical engineering are dropped silently.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 获取或者设置配电箱宽度尺寸，单位：mm
        /// </summary>
        [Category("尺寸")]
        [DisplayName("宽度(mm)")]
        [Description("指示配电箱宽度尺寸，单位：mm")]
        public ushort Width
        {
            get { return this._width; }
            set
            {
                // Zero throws, so the stored width is 1 to 65535 mm when set through the property.
                if (value == 0)
                    throw new Exception("配电箱宽度值必须为大于0的整数。");
                this._width = value;
            }
        }

        /// <summary>
        /// 获取或者设置配电箱高度尺寸，单位：mm
        /// </summary>
        [Category("尺寸")]
        [DisplayName("高度(mm)")]
        [Description("指示配电箱高度尺寸，单位：mm")]
        public ushort Height
        {
            get { return this._height; }
            set
            {
                // Same nonzero rule as the width.
                if (value == 0)
                    throw new Exception("配电箱高度值必须为大于0的整数。");
                this._height = value;
            }
        }

        /// <summary>
        /// 获取或者设置配电箱厚度尺寸，单位：mm
        /// </summary>
        [Category("尺寸")]
        [DisplayName("厚度(mm)")]
        [Description("指示配电箱厚度尺寸，单位：mm")]
        public ushort Thickness
        {
            get { return this._thickness; }
            set
            {
                // Same nonzero rule as the width.
                if (value == 0)
                    throw new Exception("配电箱厚度值必须为大于0的整数。");
                this._thickness = value;
            }
        }

        /// <summary>
        /// 指示配电箱的开关模数
        /// </summary>
        [Category("其它")]
        [DisplayName("配电箱开关模数(回路数)")]
        [Description("指示配电箱的开关模数")]
        public ushort SwitchNum
        {
            get { return _switchNum; }
            // No range check, so 0 is accepted here, unlike the three dimensions.
            set { _switchNum = value; }
        }

        /// <summary>
        ///  获取构件的属性值集合
        /// </summary>
        /// <returns></returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("宽度(mm)", this.Width.ToString());
            dicProperty.Add("高度(mm)", this.Height.ToString());
            dicProperty.Add("厚度(mm)", this.Thickness.ToString());
            // Stored under 开关模数, the same key InitComponentProperty reads back.
            dicProperty.Add("开关模数", this.SwitchNum.ToString());
            return dicProperty;
        }

        /// <summary>
        /// 依据构件的名称与属性集合值初始化模型构件的属性值
        /// </summary>
        /// <param name="dicProperty">构件属性集合值</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            // Each present key is parsed straight into its field, so the nonzero checks are
            // skipped and a failed parse stores 0.
            if (dicProperty.ContainsKey("宽度(mm)"))
                ushort.TryParse(dicProperty["宽度(mm)"], out this._width);
            if (dicProperty.ContainsKey("高度(mm)"))
                ushort.TryParse(dicProperty["高度(mm)"], out this._height);
            if (dicProperty.ContainsKey("厚度(mm)"))
                ushort.TryParse(dicProperty["厚度(mm)"], out this._thickness);
            if (dicProperty.ContainsKey("开关模数"))
                ushort.TryParse(dicProperty["开关模数"], out this._switchNum);
        }

        private ushort _width = 500;     //配电箱宽度尺寸
        private ushort _height = 700;    //配电箱高度尺寸
        private ushort _thickness = 300; //配电箱厚度尺寸
        private ushort _switchNum = 20;  //配电箱的开关模数
    }

    /// <summary>
    /// 设备仪表构件类
    /// </summary>
    public class ElectricDevice : PointComponent
    {
        public ElectricDevice()
            : base(AzComponentType.设备仪表)
        {
            // Strong current and lighting system by default, the system written through base.
            this.SpecialityType = AzSpecialityType.强电;
            base.SystemType = AzSystemType.照明插座;
        }

        /// <summary>
        /// 获取或者设置构件的系统类型
        /// </summary>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Systems outside electrical engineering are dropped silently.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 获取构件的属性值集合
        /// </summary>
        /// <returns></returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Pass-through override: no extra keys.
            return base.GetComponentProperty();
        }

        /// <summary>
        /// 依据构件的名称与属性集合值初始化模型构件的属性值
        /// </summary>
        /// <param name="dicProperty">构件属性集合值</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
        }
    }

    #endregion 电气工程构件

    #region 通风空调构件

    /// <summary>
    /// 风管连接件构件类
    /// </summary>
    public class AirDuctConnector : AirDuctSizeBaseComponent
    {
        public AirDuctConnector()
            : base(AzComponentType.风管连接件)
        {
            // The width, height and diameter are set explicitly after the name, so they are the
            // final values whatever the name text holds; here a 500 by 250 rectangle with diameter
            // 0.
            this.Name = "正三通 500*500-500*250-250*250";
            this.SystemType = AzSystemType.送风;
            this.SetWidth(500);
            this.SetHeight(250);
            this.SetDiameter(0);
        }
        /// <summary>
        /// 风管连接件截面宽度,单位为:mm
        /// </summary>
        [Category("尺寸")]
        [Description("风管连接件截面宽度,单位为:mm")]
        [DisplayName("宽度(mm)")]
        public override ushort Width
        {
            get { return base.Width; }
            set
            {
                if (value < 0)
                    throw new Exception("风管连接件截面宽度值不能小于0！");
                // Writes through the base's SetWidth; Height and Diameter follow the same pattern
                // with SetHeight and SetDiameter.
                this.SetWidth(value);
            }
        }

        /// <summary>
        /// 风管连接件截面高度,单位为:mm
        /// </summary>
        [Category("尺寸")]
        [Description("风管连接件截面高度,单位为:mm")]
        [DisplayName("高度(mm)")]
        public override ushort Height
        {
            get { return base.Height; }
            set
            {
                if (value < 0)
                    throw new Exception("风管连接件截面高度值不能小于0！");
                this.SetHeight(value);
            }
        }

        /// <summary>
        /// 指示风管连接件的截面直径值,单位为:mm
        /// </summary>
        [Category("尺寸")]
        [Description("风管连接件截面直径,单位为:mm")]
        [DisplayName("直径(mm)")]
        public override ushort Diameter
        {
            get { return base.Diameter; }
            set
            {
                if (value < 0)
                    throw new Exception("风管连接件截面直径值不能小于0！");
                this.SetDiameter(value);
            }
        }

    }

    /// <summary>
    /// 风管阀门构件类
    /// </summary>
    public class AirDuctValve : AirDuctSizeBaseComponent
    {
        public AirDuctValve()
            : base(AzComponentType.风管阀门)
        {
            // A 500 by 500 rectangular section with diameter 0, set after the name so these
            // numbers win.
            this.Name = "蝶阀 500×500";
            this.SystemType = AzSystemType.送风;
            this.SetWidth(500);
            this.SetHeight(500);
            this.SetDiameter(0);
        }
        private string _valveType = "蝶阀";
        /// <summary>
        /// 获取或者设置构件的阀门类型
        /// </summary>
        [TypeConverter(typeof(AirDuctValveTypeList))]
        [Category("其它")]
        [DisplayName("阀门类型")]
        [Description("指示风管阀门的类型，一般取蝶阀、插板阀、止回阀、防火阀、多页对开调节阀。")]
        public string ValveType
        {
            get { return _valveType; }
            // Trims surrounding whitespace; null throws from Trim.
            set { _valveType = value.Trim(); }
        }

        /// <summary>
        /// 获取构件的属性值集合
        /// </summary>
        /// <returns></returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            var dic = base.GetComponentProperty();
            // Stored under 阀门类型, the key InitComponentProperty reads back.
            dic.Add("阀门类型", this.ValveType);
            return dic;
        }

        /// <summary>
        /// 依据构件的名称与属性集合值初始化模型构件的属性值
        /// </summary>
        /// <param name="dicProperty">构件属性集合值</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            if (dicProperty.ContainsKey("阀门类型"))
            {
                // Written to the field directly, so unlike the setter the loaded text is not
                // trimmed.
                this._valveType = dicProperty["阀门类型"];
            }
        }
    }

    /// <summary>
    /// 风管法兰构件类
    /// </summary>
    public class AirDuctFlange : AirDuctSizeBaseComponent
    {
        public AirDuctFlange()
            : base(AzComponentType.风管法兰)
        {
            // Only sets defaults, a 500 by 500 rectangle; every other behaviour comes from
            // AirDuctSizeBaseComponent.
            this.Name = "法兰 500×500";
            this.SystemType = AzSystemType.送风;
            this.SetWidth(500);
            this.SetHeight(500);
            this.SetDiameter(0);
        }
    }

    /// <summary>
    /// 风管软接头构件类
    /// </summary>
    public class AirDuctFlexibleConnector : AirDuctSizeBaseComponent
    {
        public AirDuctFlexibleConnector()
            : base(AzComponentType.风管软接头)
        {
            // Uses base.Name to skip this class's parsing setter; the explicit sizes below and the
            // 300 default of _length agree with the default name text.
            base.Name = "软接头 500×500(L=300mm)";
            base.SystemType = AzSystemType.送风;
            this.SetWidth(500);
            this.SetHeight(500);
            this.SetDiameter(0);
            // Set explicitly because the auto-property starts false; the DefaultValue(true)
            // attribute only tells the property grid which value counts as the default and does
            // not assign it.
            IsDeduct = true;
        }

        #region 属性
        /// <summary>
        /// 获取或者设置构件的名称
        /// </summary>
        [Category("通用设置")]
        [Description("与构件关联的名称标识文本")]
        [DisplayName("构件名称")]
        public override string Name
        {
            get
            {
                return base.Name;
            }
            set
            {
                // Normalizes before matching: trims, and turns full-width parentheses into ASCII
                // ones so both patterns can find the (L=...) suffix.
                value = value.Trim();
                value = value.Replace("（", "(");
                value = value.Replace("）", ")");
                // Tries the rectangular pattern first. Example: "软接头 500×500(L=300mm)" gives
                // A=500, B=500 and C=300, so width 500, height 500, diameter 0 and length 300.
                var match = rgxRecName.Match(value);
                if (match.Success)
                {
                    // The pattern admits decimals such as 500.5, but ushort.Parse throws
                    // FormatException on them and OverflowException above 65535.
                    ushort width = ushort.Parse(match.Groups["A"].Value);
                    if (width == 0)
                    {
                        throw new Exception("矩形风管软接头截面宽度值必须为大于0的整数值！");
                    }
                    ushort height = ushort.Parse(match.Groups["B"].Value);
                    if (height == 0)
                    {
                        throw new Exception("矩形风管软接头截面高度值必须为大于0的整数值！");
                    }
                    ushort length = ushort.Parse(match.Groups["C"].Value);
                    if (length == 0)
                    {
                        throw new Exception("风管软接头长度必须为大于0的数值！");
                    }
                    // All three numbers are checked before any size changes, so a name that throws
                    // leaves the component as it was.
                    this.SetWidth(width);
                    this.SetHeight(height);
                    this.SetDiameter(0);
                    this._length = length;
                    base.Name = value;
                    // Returns so the circular pattern is not tried on a name that has already
                    // matched.
                    return;
                }
                // Circular form, e.g. "软接头 φ400(L=200)": diameter 400 and length 200, with width
                // and height zeroed so only the diameter describes the section.
                match = rgxCircularName.Match(value);
                if (match.Success)
                {
                    ushort diameter = ushort.Parse(match.Groups["A"].Value);
                    if (diameter == 0)
                    {
                        throw new Exception("圆形风管软接头截面直径值必须为大于0的整数值！");
                    }
                    ushort length = ushort.Parse(match.Groups["B"].Value);
                    if (length == 0)
                    {
                        throw new Exception("风管壁软接头长度必须为大于0的数值！");
                    }
                    this.SetWidth(0);
                    this.SetHeight(0);
                    this.SetDiameter(diameter);
                    this._length = length;
                    // Reached only on a circular match; a name that fits neither pattern is
                    // discarded without an error and the old name stays.
                    base.Name = value;
                }
            }
        }

        /// <summary>
        /// 获取或者设置构件的系统类型
        /// </summary>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Narrower than the electrical classes: only systems whose speciality type is 空调风
                // are kept, and any other value is ignored silently.
                if (ComponentMethod.GetSpecialityTypeBySystem(value) == AzSpecialityType.空调风)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 获取或者设置构件的长度值，单位：mm
        /// </summary>
        [Category("尺寸")]
        [DisplayName("长度(mm)")]
        [Description("指示风管软接头的长度值，单位：mm")]
        public ushort Length
        {
            get { return _length; }
            set
            {
                // Zero throws, so a length set through the property is 1 to 65535 mm.
                if (value == 0)
                {
                    throw new Exception("风管软接头长度值必须为大于0的整数值！");
                }
                _length = value;
                // Rewrites at most one match of AzRegex.RgxLength in the name to "L=" followed by
                // the new value, keeping the name and Length in step; if nothing matches, only the
                // field changes.
                base.Name = AzRegex.RgxLength.Replace(base.Name, "L=" + value.ToString(), 1);
            }
        }

        /// <summary>
        /// 是否按规定扣减该软接头。
        /// </summary>
        [Category("换算")]
        [DisplayName("是否扣减")]
        [Description("指示计算软接头所在位置处的风格长度时，是否按规定扣减该软接头。")]
        [DefaultValue(true)]
        [TypeConverter(typeof(YesNoConvert))]
        public bool IsDeduct
        {
            get;
            set;
        }

        #endregion 属性

        #region 成员变量
        /// <summary>
        /// Rectangular name: width A and height B separated by ×, *, x or X, then any text without
        /// parentheses, then (L= or (l= with a whole-number length C and an optional mm, anchored
        /// at the end of the text.
        /// </summary>
        private static readonly System.Text.RegularExpressions.Regex rgxRecName = new System.Text.RegularExpressions.Regex(@"(?<A>\d+(\.\d+)?)[×\*xX](?<B>\d+(\.\d+)?)[^\(\)]*\([lL]=(?<C>\d+)(mm)?\)$");
        /// <summary>
        /// Circular name: d, D, φ or Φ with an optional = before the whole-number diameter A, then
        /// the same (L=length) suffix at the end of the text.
        /// </summary>
        private static readonly System.Text.RegularExpressions.Regex rgxCircularName = new System.Text.RegularExpressions.Regex(@"[dDφΦ]=?(?<A>\d+)[^\(\)]*\([lL]=(?<B>\d+)(mm)?\)$");
        /// <summary>
        /// Default length in mm, matching L=300 in the default name.
        /// </summary>
        private ushort _length = 300;
        #endregion 成员变量

        #region 方法
        /// <summary>
        /// 获取构件的属性值集合
        /// </summary>
        /// <returns></returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            var dic = base.GetComponentProperty();
            dic.Add("长度(mm)", this.Length.ToString());
            // bool.ToString writes True or False, which bool.TryParse in InitComponentProperty
            // reads back.
            dic.Add("是否扣减", this.IsDeduct.ToString());
            return dic;
        }

        /// <summary>
        /// 依据构件的名称与属性集合值初始化模型构件的属性值
        /// </summary>
        /// <param name="dicProperty">构件属性集合值</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            string str;
            if (dicProperty.TryGetValue("长度(mm)", out str))
            {
                // Restores the field only; the L= text in the name is not rewritten, and
                // unparsable text stores 0.
                ushort.TryParse(str, out _length);
            }
            bool value;
            // A missing or unparsable value leaves IsDeduct as it is, which is true after
            // construction.
            if (dicProperty.TryGetValue("是否扣减", out str) && bool.TryParse(str, out value))
            {
                this.IsDeduct = value;
            }
        }

        /// <summary>
        /// 校验新的名称名是否是有效的名称值
        /// </summary>
        /// <param name="newName">新名称名</param>
        /// <returns>是否有效的风管软接头名称值</returns>
        public override bool VerifyName(string newName)
        {
            // Checks the raw text: unlike the Name setter it neither trims it nor converts
            // full-width parentheses, so such a name fails here although the setter would accept
            // it. Zero sizes and decimal widths pass here, but the setter rejects them by
            // throwing.
            return rgxRecName.IsMatch(newName) || rgxCircularName.IsMatch(newName);
        }
        #endregion 方法

    }

    /// <summary>
    /// 风管配件构件类
    /// </summary>
    public class AirDuctFitting : PointComponent
    {
        /// <summary>
        /// Leaves the name and system type at whatever the base constructor assigns.
        /// </summary>
        public AirDuctFitting()
            : base(AzComponentType.风管配件)
        { }
        #region 成员变量
        private string _material = "";
        private double _sectionArea = 2.5;
        #endregion 成员变量
        #region 属性

        /// <summary>
        /// 获取或者设置构件的系统类型
        /// </summary>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Accepts any system in the ventilation and air-conditioning category, a wider
                // test than the flexible connector's speciality-type check.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.通风空调)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 获取或者设置风管配件的材质信息
        /// </summary>
        [Category("其它")]
        [Description("风管配件的材质信息")]
        [DisplayName("材质")]
        public string Material
        {
            get { return _material; }
            // Trims surrounding whitespace; null throws from Trim.
            set { _material = value.Trim(); }
        }
        #endregion 属性

        #region 方法
        /// <summary>
        /// 获取构件的属性值集合
        /// </summary>
        /// <returns></returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("材质", this.Material);
            return dicProperty;
        }

        /// <summary>
        /// 依据构件的名称与属性集合值初始化模型构件的属性值
        /// </summary>
        /// <param name="dicProperty">构件属性集合值</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            if (dicProperty.ContainsKey("材质"))
            {
                // Assigned through the property so the loaded text is trimmed.
                Material = dicProperty["材质"];
            }
            if (dicProperty.ContainsKey("截面面积(㎜²)"))
            {
                double.TryParse(dicProperty["截面面积(㎜²)"], out _sectionArea);
            }
        }
        #endregion 方法
    }

    /// <summary>
    /// 风管堵板构件类
    /// </summary>
    public class AirDuctSealBoard : AirDuct
    {
        /// <summary>
        /// Derives from AirDuct, so it carries the full duct property set that ConvertToAirDuct
        /// copies.
        /// </summary>
        public AirDuctSealBoard()
            : base(AzComponentType.风管堵板)
        { }



        #region 属性
        /// <summary>
        /// 尝试设置或者获取构件是否所属吊架的方法（不推荐使用）
        /// </summary>
        [Browsable(false)]
        public override bool IsHanger
        {
            get
            {
                // The override only adds Browsable(false), hiding the flag from the property grid;
                // reads and writes pass straight to the base.
                return base.IsHanger;
            }
            set
            {
                base.IsHanger = value;
            }
        }
        #endregion

        #region 方法
        /// <summary>
        /// 将风管堵板转换为对应的风管构件
        /// </summary>
        /// <returns></returns>
        public AirDuct ConvertToAirDuct()
        {
            // Round-trips through the property dictionary: every value of the board is kept, and
            // only the type and name entries change before the factory builds a new object. The
            // board itself is not modified.
            var dic = this.GetComponentProperty();
            // The factory is given the enum member's name as text, so the duct type is chosen from
            // this string.
            dic["构件类型"] = AzComponentType.风管.ToString();
            // Replaces every 堵板 in the name, e.g. "堵板 500×320" becomes "风管 500×320"; the indexer
            // read throws KeyNotFoundException if the base set lacks the 构件名称 key.
            dic["构件名称"] = dic["构件名称"].Replace("堵板", "风管");
            // The as cast yields null if the factory returns something that is not an AirDuct.
            return ComponentMethod.CreateComponent(dic) as AirDuct;
        } 
        #endregion

    }
    #endregion 通风空调构件

    #endregion 点状构件

}
