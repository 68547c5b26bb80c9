/*
 * Defines point components in two specialities: radiators, kitchenware, urinals, lavatory pans,
 * wash basins and shower heads accept only 水暖工程 system types, while electric casing pipes and
 * cable heads accept only 电气工程 ones. Any other system value is ignored without error. Each
 * constructor passes its component type to PointComponent and writes a default system through
 * base.SystemType, which skips that filter. Extra fields are saved by adding display-name keys to
 * the base GetComponentProperty dictionary, and are restored by InitComponentProperty after the
 * base has read its own keys. The casing pipe and cable head keep numbers inside their Name text
 * in step with their numeric fields, in both directions.
 */
using System.Dynamic;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.AzTypeConvert;
using RaldaZa.NetExtension.AttributeEx;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 表示散热器构件
    /// </summary>
    public class Radiator : PointComponent
    {
        /// <summary>
        /// [可在设计视图中设置]构件所属的系统，当设置的值为有效的系统类型时，将改变构件的系统类型，否则不改变
        /// </summary>
        [Category("通用设置"), DisplayName("系统类型"), Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // ComponentMethod picks the category. A value outside 水暖工程 leaves the current
                // system unchanged and raises no error.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.水暖工程)
                {
                    base.SystemType = value;
                }
            }
        }
        /// <summary>
        /// 获取或设置材质
        /// </summary>
        [Category("其它"), DisplayName("材质"), Description("指示散热器的材质信息。")]
        public string Material
        {
            get
            {
                return _material;
            }
            set
            {
                // Surrounding whitespace is trimmed before storing, and a null value throws
                // NullReferenceException from Trim.
                _material = value.Trim();
            }
        }
        string _material = "";
        /// <summary>
        /// 获取散热片数量（片）
        /// </summary>
        [Category("其它"), DisplayName("片数(片)"), Description("指示散热器的暖气片的数量。")]
        public UInt16 PieceNum { get; set; }
        /// <summary>
        /// Width, height and thickness all start at 0, a value their own setters reject, so a new
        /// radiator reports 0 until a size is assigned or loaded.
        /// </summary>
        UInt16 _width = 0;
        /// <summary>
        /// 获取散热器宽度尺寸（mm）
        /// </summary>
        [Category("尺寸"), DisplayName("宽度(mm)"), Description("指示散热器宽度尺寸，单位：mm")]
        public UInt16 Width
        {
            get
            {
                return _width;
            }
            set
            {
                // Zero is the only value rejected, since UInt16 already excludes negatives, so the
                // accepted widths run from 1 to 65535 mm.
                if (value == 0)
                    throw new Exception("散热器宽度值必须为大于0的整数。");
                _width = value;
            }
        }
        UInt16 _height = 0;
        /// <summary>
        /// 获取散热器高度尺寸（mm）
        /// </summary>
        [Category("尺寸"), DisplayName("高度(mm)"), Description("指示散热器高度尺寸，单位：mm")]
        public UInt16 Height
        {
            get
            {
                return _height;
            }
            set
            {
                if (value == 0)
                    throw new Exception("散热器高度值必须为大于0的整数。");
                _height = value;
            }
        }
        UInt16 _thickness = 0;
        /// <summary>
        /// 获取散热器厚度尺寸（mm）
        /// </summary>
        [Category("尺寸"), DisplayName("厚度(mm)"), Description("指示散热器厚度尺寸，单位：mm")]
        public UInt16 Thickness
        {
            get
            {
                return _thickness;
            }
            set
            {
                if (value == 0)
                    throw new Exception("散热器厚度值必须为大于0的整数。");
                _thickness = value;
            }
        }
        /// <summary>
        /// 构造构件实例
        /// </summary>
        public Radiator() : base(AzComponentType.散热器)
        {
            // The default system is written through base.SystemType, so this class's category
            // filter does not run.
            base.SystemType = AzSystemType.采暖蒸汽;
        }
        /// <summary>
        /// 获取当前各属性的设置信息
        /// </summary> 
        public override Dictionary<string, string> GetComponentProperty()
        {
            // The method starts from the base dictionary and adds five keys. Dictionary.Add throws
            // ArgumentException if the base already holds any of them, so these display names must
            // stay distinct from the base keys.
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("材质", this.Material);
            // Numbers are written as plain decimal strings, for example PieceNum 12 becomes "12",
            // and InitComponentProperty reads them back.
            dicProperty.Add("片数(片)", this.PieceNum.ToString());
            dicProperty.Add("宽度(mm)", this.Width.ToString());
            dicProperty.Add("高度(mm)", this.Height.ToString());
            dicProperty.Add("厚度(mm)", this.Thickness.ToString());
            return dicProperty;
        }
        /// <summary>
        /// 根据属性字典信息初始化属性设置
        /// </summary>
        /// <param name="dicProperty"></param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // Base keys are read first. Every key below is optional, and a missing key leaves the
            // current value in place.
            base.InitComponentProperty(dicProperty);
            if (dicProperty.ContainsKey("材质"))
            {
                // This assigns the field directly, so unlike the Material setter the loaded text
                // is not trimmed.
                this._material = dicProperty["材质"];
            }
            if (dicProperty.ContainsKey("片数(片)"))
            {
                // UInt16.Parse throws on text that is not a number from 0 to 65535, such as "-1"
                // or "70000", so a bad piece count stops the remaining reads.
                this.PieceNum = UInt16.Parse(dicProperty["片数(片)"]);
            }
            if (dicProperty.ContainsKey("宽度(mm)"))
            {
                // TryParse writes the field directly, so the setter's nonzero check does not run.
                // Unparseable text such as "" stores 0 instead of keeping the old width.
                UInt16.TryParse(dicProperty["宽度(mm)"], out _width);
            }
            if (dicProperty.ContainsKey("高度(mm)"))
            {
                // The height follows the same rule: a failed parse stores 0.
                UInt16.TryParse(dicProperty["高度(mm)"], out _height);
            }
            if (dicProperty.ContainsKey("厚度(mm)"))
            {
                // The thickness follows the same rule: a failed parse stores 0.
                UInt16.TryParse(dicProperty["厚度(mm)"], out _thickness);
            }
        }
    }
    /// <summary>
    /// 表示厨具构件
    /// </summary>
    public class KitchenWare : PointComponent
    {
        /// <summary>
        /// [可在设计视图中设置]构件所属的系统，当设置的值为有效的系统类型时，将改变构件的系统类型，否则不改变
        /// </summary>
        [Category("通用设置"), DisplayName("系统类型"), Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Kitchenware follows the same rule, and a non-plumbing system value is silently
                // dropped.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.水暖工程)
                {
                    base.SystemType = value;
                }
            }
        }
        /// <summary>
        /// 获取或设置材质
        /// </summary>
        [Category("材质"), DisplayName("材质"), Description("厨具材质信息")]
        public string Material
        {
            get
            {
                return _material;
            }
            set
            {
                _material = value.Trim();
            }
        }
        string _material = "";
        /// <summary>
        /// 构造构件实例
        /// </summary>
        public KitchenWare()
            : base(AzComponentType.厨具)
        {
            // The default system 给水 is set through base.SystemType, which bypasses the filter
            // above.
            base.SystemType = AzSystemType.给水;
        }
        /// <summary>
        /// 获取当前各属性的设置信息
        /// </summary> 
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("材质", this.Material);
            return dicProperty;
        }
        /// <summary>
        /// 根据属性字典信息初始化属性设置
        /// </summary>
        /// <param name="dicProperty"></param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            if (dicProperty.ContainsKey("材质"))
            {
                // The value goes through the Material setter, so the loaded text is trimmed.
                this.Material = dicProperty["材质"];
            }
        }
    }
    /// <summary>
    /// 表示小便器构件
    /// </summary>
    public class Urinal : PointComponent
    {
        /// <summary>
        /// [可在设计视图中设置]构件所属的系统，当设置的值为有效的系统类型时，将改变构件的系统类型，否则不改变
        /// </summary>
        [Category("通用设置"), DisplayName("系统类型"), Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Only 水暖工程 systems are accepted, and any other value leaves the system unchanged.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.水暖工程)
                {
                    base.SystemType = value;
                }
            }
        }
        /// <summary>
        /// 获取或设置材质
        /// </summary>
        [Category("材质"), DisplayName("材质"), Description("小便器材质信息")]
        public string Material
        {
            get
            {
                return _material;
            }
            set
            {
                _material = value.Trim();
            }
        }
        /// <summary>
        /// This default material text stays until the setter or a loaded 材质 key replaces it.
        /// </summary>
        string _material = "陶瓷";
        /// <summary>
        /// 构造构件实例
        /// </summary>
        public Urinal()
            : base(AzComponentType.小便器)
        {
            // The default system 污水 is written through the base, so the filter does not apply.
            base.SystemType = AzSystemType.污水;
        }
        /// <summary>
        /// 获取当前各属性的设置信息
        /// </summary> 
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("材质", this.Material);
            return dicProperty;
        }
        /// <summary>
        /// 根据属性字典信息初始化属性设置
        /// </summary>
        /// <param name="dicProperty"></param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            if (dicProperty.ContainsKey("材质"))
            {
                this.Material = dicProperty["材质"];
            }
        }
    }
    /// <summary>
    /// 表示大便器构件
    /// </summary>
    public class LavatoryPan : PointComponent
    {
        /// <summary>
        /// [可在设计视图中设置]构件所属的系统，当设置的值为有效的系统类型时，将改变构件的系统类型，否则不改变
        /// </summary>
        [Category("通用设置"), DisplayName("系统类型"), Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // This uses the same plumbing-category filter as the other fixtures.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.水暖工程)
                {
                    base.SystemType = value;
                }
            }
        }
        /// <summary>
        /// 获取或设置材质
        /// </summary>
        [Category("材质"), DisplayName("材质"), Description("大便器材质信息")]
        public string Material
        {
            get
            {
                return _material;
            }
            set
            {
                _material = value.Trim();
            }
        }
        /// <summary>
        /// This default material holds until replaced by the setter or a loaded 材质 key.
        /// </summary>
        string _material = "陶瓷";
        /// <summary>
        /// 构造构件实例
        /// </summary>
        public LavatoryPan()
            : base(AzComponentType.大便器)
        {
            // The default system 污水 is written through the base, so the filter does not apply.
            base.SystemType = AzSystemType.污水;
        }
        /// <summary>
        /// 获取当前各属性的设置信息
        /// </summary> 
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("材质", this.Material);
            return dicProperty;
        }
        /// <summary>
        /// 根据属性字典信息初始化属性设置
        /// </summary>
        /// <param name="dicProperty"></param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            if (dicProperty.ContainsKey("材质"))
            {
                this.Material = dicProperty["材质"];
            }
        }
    }
    /// <summary>
    /// 表示盥洗盆构件
    /// </summary>
    public class WashBasin : PointComponent
    {
        /// <summary>
        /// [可在设计视图中设置]构件所属的系统，当设置的值为有效的系统类型时，将改变构件的系统类型，否则不改变
        /// </summary>
        [Category("通用设置"), DisplayName("系统类型"), Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // This uses the same plumbing-category filter as the other fixtures.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.水暖工程)
                {
                    base.SystemType = value;
                }
            }
        }
        /// <summary>
        /// 获取或设置材质
        /// </summary>
        [Category("材质"), DisplayName("材质"), Description("盥洗盆材质信息")]
        public string Material
        {
            get
            {
                return _material;
            }
            set
            {
                _material = value.Trim();
            }
        }
        string _material = "陶瓷";
        /// <summary>
        /// 构造构件实例
        /// </summary>
        public WashBasin()
            : base(AzComponentType.盥洗盆)
        {
            // The default system 污水 is written through the base, so the filter does not apply.
            base.SystemType = AzSystemType.污水;
        }
        /// <summary>
        /// 获取当前各属性的设置信息
        /// </summary> 
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("材质", this.Material);
            return dicProperty;
        }
        /// <summary>
        /// 根据属性字典信息初始化属性设置
        /// </summary>
        /// <param name="dicProperty"></param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            if (dicProperty.ContainsKey("材质"))
            {
                this.Material = dicProperty["材质"];
            }
        }
    }
    /// <summary>
    /// 表示喷头构件
    /// </summary>
    public class ShowerHead : PointComponent
    {
        /// <summary>
        /// [可在设计视图中设置]构件所属的系统，当设置的值为有效的系统类型时，将改变构件的系统类型，否则不改变
        /// </summary>
        [Category("通用设置"), DisplayName("系统类型"), Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // The shower head has no extra fields, so this filter and the default system are
                // all it adds to PointComponent.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.水暖工程)
                {
                    base.SystemType = value;
                }
            }
        }
        /// <summary>
        /// 构造构件实例
        /// </summary>
        public ShowerHead()
            : base(AzComponentType.淋浴器)
        {
            // The default system 给水 is set through the base, skipping the filter.
            base.SystemType = AzSystemType.给水;
        }
    }
    /// <summary>
    /// 表示电气——套管构件
    /// </summary> 
    public class ElectricCasingPipe : PointComponent
    {
        /// <summary>
        /// [可在设计视图中设置]构件名称
        /// </summary> 
        [Category("通用设置"), Description("与构件关联的名称标识文本"), DisplayName("构件名称")]
        public override string Name
        {
            get
            {
                return base.Name;
            }
            set
            {
                // The name is trimmed before matching, so leading or trailing spaces never reach
                // the pattern or the stored name.
                value = value.Trim();
                //管道名称信息正则表达式匹配搜索
                System.Text.RegularExpressions.Match mtch = AzRegex.RgxPipeName.Match(value);
                // When the name fits AzRegex.RgxPipeName, its named group C is parsed as the
                // diameter. Otherwise the name is kept as free text and the diameter drops to 0.
                if (mtch.Success)
                {
                    //从匹配探索的结果中提取其它参数值信息
                    double diameter = Math.Round(double.Parse(mtch.Groups["C"].Value), 3);
                    // double.Parse throws if group C is not numeric text, and the result is
                    // rounded to three decimals. A zero diameter throws before anything is stored,
                    // so Name and Diameter both keep their previous values.
                    if (diameter == 0)
                    {
                        throw new Exception("管道套管管径值不能为0！");
                    }
                    base.Name = value;
                    // The name and the diameter are updated together, so the field matches the
                    // text just assigned.
                    _diameter = diameter;
                }
                else
                {
                    base.Name = value;
                    _diameter = 0;
                }
            }
        }
        /// <summary>
        /// [可在设计视图中设置]构件所属的系统，当设置的值为有效的系统类型时，将改变构件的系统类型，否则不改变
        /// </summary>
        [Category("通用设置"), DisplayName("系统类型"), Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Only 电气工程 systems are accepted, and any other value leaves the system unchanged.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }
        /// <summary>
        /// The default of 16 agrees with the Φ16 in the constructor's default name, which is
        /// written through base.Name and never parsed.
        /// </summary>
        double _diameter = 16;
        /// <summary>
        /// 获取或设置套管的管径
        /// </summary>
        [Category("尺寸"), DisplayName("管径(mm)"), Description("指示管道阀门的管径，一般阀门管径与其所控制的管道的管径相同，单位：mm")]
        public double Diameter
        {
            get
            {
                return _diameter;
            }
            set
            {
                // Only negative values throw. A value of 0 is stored here, whereas a name whose
                // group C parses to 0 is refused by the Name setter.
                if (value < 0)
                {
                    throw new Exception("管道套管管径值不能小于0！");
                }
                _diameter = Math.Round(value, 3);
                //管道名称信息正则表达式匹配搜索
                System.Text.RegularExpressions.Match mtch = AzRegex.RgxPipeName.Match(this.Name);
                // If the current name fits the pipe-name pattern, the first RgxDiameter match in
                // it is replaced by group B followed by the new value, so the text follows the
                // number. A name that does not fit is left untouched.
                if (mtch.Success)
                {
                    //从匹配探索的结果中提取其它参数值信息
                    base.Name = AzRegex.RgxDiameter.Replace(
                        base.Name, mtch.Groups["B"].Value + value.ToString(), 1);
                }
            }
        }
        /// <summary>
        /// 获取或设置套管类别
        /// </summary>
        [Category("其它"), DisplayName("套管类别"), Description("指示电气套管的安装位置")]
        public CasingPipeType Type { get; set; }
        /// <summary>
        /// The initial value equals the DefaultValue("穿楼板") attribute, so a new instance shows this
        /// property as unchanged in a property grid.
        /// </summary>
        string _location = "穿楼板";
        /// <summary>
        /// 获取或设置安装位置
        /// </summary>
        [Category("其它"), DisplayName("安装位置"), Description("指示电气套管的安装位置")]
        [TypeConverter(typeof(CasingPipeLocationList)), DefaultValue("穿楼板")]
        public string Location
        {
            get
            {
                return _location;
            }
            set
            {
                _location = value.Trim();
            }
        }
        /// <summary>
        /// 构造构件实例
        /// </summary>
        public ElectricCasingPipe()
            : base(AzComponentType.套管)
        {
            // The name is assigned through base.Name, so the override's regex parsing is skipped,
            // and _diameter already holds the matching 16.
            base.Name = "刚性套管 Φ16";
            this.Type = CasingPipeType.刚性;
            base.SystemType = AzSystemType.照明插座;
        }
        /// <summary>
        /// 获取当前各属性的设置信息
        /// </summary>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            // The field value is saved whether or not the name contains it.
            dicProperty.Add("管径(mm)", this._diameter.ToString());
            // Type is saved by its enum member name, which Enum.TryParse in InitComponentProperty
            // reads back.
            dicProperty.Add("套管类别", this.Type.ToString());
            dicProperty.Add("安装位置", this.Location);
            return dicProperty;
        }
        /// <summary>
        /// 根据属性字典信息初始化属性设置
        /// </summary>
        /// <param name="dicProperty"></param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            string strValue;
            if (dicProperty.TryGetValue("管径(mm)", out strValue))
            {
                // The diameter is parsed straight into the field without rewriting the name, and
                // text that fails to parse stores 0.
                double.TryParse(strValue, out _diameter);
            }
            if (dicProperty.TryGetValue("安装位置", out strValue))
            {
                // The location is stored as given, without the Trim that the Location setter
                // applies.
                _location = strValue;
            }
            CasingPipeType pipType;
            // Both the key and a valid member name are required; otherwise Type keeps its current
            // value.
            if (dicProperty.TryGetValue("套管类别", out strValue) && Enum.TryParse(strValue, out pipType))
            {
                this.Type = pipType;
            }
        }
    }
    /// <summary>
    /// 表示电气——电缆头构件
    /// </summary>
    public class CableHead : PointComponent
    {
        /// <summary>
        /// [可在设计视图中设置]构件名称
        /// </summary>
        [Category("通用设置"), Description("与构件关联的名称标识文本"), DisplayName("构件名称"),
        PropertyOrder(1)]
        public override string Name
        {
            get
            {
                return base.Name;
            }
            set
            {
                // The name is stored first and then parsed. The second item from AnalyzeWiringData
                // becomes the core count, and the third, rounded to three decimals, becomes the
                // section area. Both fields are written directly, so CoreNum's nonzero check and
                // SectionArea's name rewrite do not run.
                base.Name = value;
                var values = ComponentMethod.AnalyzeWiringData(base.Name);
                this._coreNum = values.Item2;
                this._sectionArea = Math.Round(values.Item3, 3);
            }
        }
        /// <summary>
        /// [可在设计视图中设置]构件所属的系统，当设置的值为有效的系统类型时，将改变构件的系统类型，否则不改变
        /// </summary>
        [Category("通用设置"), DisplayName("系统类型"), Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Only 电气工程 systems are accepted, and any other value leaves the system unchanged.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }
        /// <summary>
        /// The default of one core goes with the default name set in the constructor.
        /// </summary>
        byte _coreNum = 1;
        /// <summary>
        /// 获取或设置电缆头的芯数
        /// </summary>
        [Category("其它"), DisplayName("芯数"), Description("指示电缆头芯数，默认为1即单芯。")]
        public byte CoreNum
        {
            get
            {
                return _coreNum;
            }
            set
            {
                // Zero throws, and the byte type limits the count to the range 1 to 255.
                if (value == 0)
                    throw new Exception("电缆头芯数必须为大于0的整数！");
                _coreNum = value;
            }
        }
        /// <summary>
        /// The default of 2.5 matches the "2.5" in the constructor's default name, which lets the
        /// SectionArea setter find and replace it.
        /// </summary>
        double _sectionArea = 2.5;
        /// <summary>
        /// 获取或设置电缆头所连接的电缆的截面面积值（㎜²）
        /// </summary>
        [Category("尺寸"), DisplayName("截面面积(㎜²)"), Description("电缆头所连接的电缆的截面面积值，单位：㎜²")]
        public double SectionArea
        {
            get
            {
                return _sectionArea;
            }
            set
            {
                if (value < 0)
                {
                    throw new Exception("电缆头截面面积值不能小于0。");
                }
                value = Math.Round(value, 3);
                // The old area's text is searched for before the field is updated, so the order
                // matters. For a name ending in "NBHV-2.5" with area 2.5, setting 4 finds "2.5",
                // rewrites the ending to "NBHV-4", then stores 4. Only the first occurrence is
                // replaced, and the name stays as it is if the text is absent.
                int index = base.Name.IndexOf(_sectionArea.ToString());
                if (index >= 0)
                {
                    base.Name = base.Name.Substring(0, index) + value.ToString() +
                        base.Name.Substring(index + _sectionArea.ToString().Length);
                }
                _sectionArea = value;
            }
        }
        /// <summary>
        /// The empty default matches DefaultValue(""), so a new instance shows this property as
        /// unchanged.
        /// </summary>
        string _location = "";
        /// <summary>
        /// 获取或设置电缆头所连接的电缆的安装位置
        /// </summary>
        [Category("其它"), DisplayName("安装位置"), Description("指示电缆头所连接的电缆的安装位置")]
        [TypeConverter(typeof(WiringLocationList)), DefaultValue("")]
        public string Location
        {
            get
            {
                return _location;
            }
            set
            {
                _location = value.Trim();
            }
        }
        /// <summary>
        /// 构造构件实例
        /// </summary>
        public CableHead()
            : base(AzComponentType.电缆头)
        {
            // The name is written through base.Name, so it is not parsed, and the field defaults
            // of 1 and 2.5 already agree with it.
            base.Name = ComponentType.ToString() + " NBHV-2.5";
            base.SystemType = AzSystemType.照明插座;
        }
        /// <summary>
        /// 获取当前各属性的设置信息
        /// </summary>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            // The field is written so the core count round-trips as a plain decimal string.
            dicProperty.Add("芯数", this._coreNum.ToString());
            dicProperty.Add("截面面积(㎜²)", this.SectionArea.ToString());
            dicProperty.Add("安装位置", this.Location);
            return dicProperty;
        }
        /// <summary>
        /// 根据属性字典信息初始化属性设置
        /// </summary>
        /// <param name="dicProperty"></param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            string strValue;
            if (dicProperty.TryGetValue("芯数", out strValue))
            {
                // The value is read straight into the field. A failed parse or the text "0" stores
                // 0, which the CoreNum setter would refuse.
                byte.TryParse(strValue, out this._coreNum);
            }
            if (dicProperty.TryGetValue("截面面积(㎜²)", out strValue))
            {
                // The area is read into the field without editing the name, and a failed parse
                // stores 0.
                double.TryParse(strValue, out _sectionArea);
            }
            if (dicProperty.TryGetValue("安装位置", out strValue))
            {
                // The value goes through the Location setter, so the loaded text is trimmed.
                this.Location = strValue;
            }
        }
        /// <summary>
        /// 向构件写入系统数据的信息。如果当前构件已存储有相关系统信息则会重写覆盖，系统数据写入成功将返回TRUE，否则返回FALSE！
        /// </summary>
        public override bool ModifyBySystem(AzSystemBase systemData)
        {
            // The base must accept the system data first, and a false from the base is passed on.
            if (base.ModifyBySystem(systemData) == false)
            {
                return false;
            }
            var data = systemData as ElectricProjectSystem;
            // System data that is not an ElectricProjectSystem returns false, but whatever the
            // base call already wrote stays applied.
            if (data == null)
            {
                return false;
            }
            // The name is assigned through the Name override, so the core count and area are
            // parsed again from the wiring model text.
            this.Name = "电缆头 " + data.WiringModel1;
            return true;
        }
    }
}
