/*
 * Models an HVAC duct whose display name carries its material, section size and wall thickness in
 * text. The Name setter parses that text, trying the rectangular pattern first and then the
 * circular one, into private fields. The Width, Height, Diameter, Thickness and Material setters
 * work the other way, rewriting the matching part of the stored name so that text and fields stay
 * in step. A nonzero _diameter marks a circular duct, and switching shape zeroes the other kind's
 * sizes. The plain area and perimeter methods work in mm; the "2" variants return metres with a
 * printable formula. GetComponentProperty and InitComponentProperty round-trip state through a
 * string dictionary, which ConvertToSealBoard reuses.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text.RegularExpressions;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.TypeConvert;
using RaldaZa.AzBase3D.BaseData;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 描述风管构件
    /// </summary>
    public class AirDuct : LineComponent, IAirDuctSize, IWidthUShort, IHeightUShort, IDiameterUShort, IGetSectionPerimeter, IGetSectionArea
    {        
        /// <summary>
        /// 获取或设置关联的构件名称标识文本
        /// </summary>
        [Category("通用设置")]
        [Description("与构件关联的名称标识文本")]
        [DisplayName("构件名称")]
        public override string Name
        {
            get { return base.Name; }
            // Every parse and check below runs before the first field is assigned, so a rejected
            // name leaves the fields and the old name untouched. A zero size, a non-positive
            // thickness, or a number too large for ushort (which makes Parse throw) all count as
            // rejected.
            set
            {
                //首先去除空白字符、全角括号替换为半角括号
                value = value.Trim();
                // Full-width brackets become half-width ones, so a name typed either way is
                // matched and stored in the same form.
                value = value.Replace("（", "(");
                value = value.Replace("）", ")");
                // As the code below reads the groups, A holds the material text, B and C the width
                // and height, and D the wall thickness.
                Match macth = AzRegex.RgxRectangularAirDuctName.Match(value);
                if (macth.Success)
                {
                    ushort width = ushort.Parse(macth.Groups["B"].Value);
                    if (width == 0) throw new Exception("矩形风管截面宽度值必须为大于0的整数值！");
                    ushort height = ushort.Parse(macth.Groups["C"].Value);
                    if (height == 0) throw new Exception("矩形风管截面高度值必须为大于0的整数值！");
                    // Rounding to 3 decimals matches the Thickness setter, so a later equality
                    // check against the same value sees no change.
                    double thickness = Math.Round(double.Parse(macth.Groups["D"].Value), 3);
                    if (thickness <= 0) throw new Exception("风管壁厚值必须为大于0的数值！");
                    // Both words are stripped, so a duct name and a seal-board name with the same
                    // material text give the same _material.
                    _material = macth.Groups["A"].Value.Replace("风管", "").Replace("堵板", "").Trim();
                    _width = width;
                    _height = height;
                    // Clearing the diameter is what makes CrossSectionType report rectangular.
                    _diameter = 0;
                    _thickness = thickness;
                    //重置为新的风管构件名称
                    base.Name = value;
                }
                else
                {
                    // This is the fallback for circular names, where group B is the diameter and C
                    // the thickness.
                    macth = AzRegex.RgxCircularAirDuctName.Match(value);
                    if (macth.Success)
                    {
                        ushort diameter = ushort.Parse(macth.Groups["B"].Value);
                        if (diameter == 0) throw new Exception("圆形风管截面直径值必须为大于0的整数值！");
                        double thickness = Math.Round(double.Parse(macth.Groups["C"].Value), 3);
                        if (thickness <= 0) throw new Exception("风管壁厚值必须为大于0的数值！");
                        _material = macth.Groups["A"].Value.Replace("风管", "").Replace("堵板", "").Trim();
                        // Zeroing width and height keeps the rule that only one shape's sizes are
                        // nonzero; GetSectionArea checks width and height for this.
                        _width = 0;
                        _height = 0;
                        _diameter = diameter;
                        _thickness = thickness;
                        //重置为新的风管构件名称
                        base.Name = value;
                    }
                    else
                    {
                        // This is reached only when neither pattern matches; nothing has been
                        // changed yet.
                        throw new Exception("无法从风管构件名称中识别风管材质、截面尺寸、风管壁厚信息，\r\n风管名称格式如：镀锌钢板风管400*500(δ=10)、镀锌钢板风管d=500(δ=10),\r\n其中风管材质不能包含数字！");
                    }
                }
            }
        }

        /// <summary>
        /// 获取或设置构件所属系统类型
        /// </summary>
        [Category("通用设置")]
        [Description("指示构件所属的系统类型")]
        [DisplayName("系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            // Values outside the HVAC speciality are dropped silently without an exception, so a
            // caller can detect the rejection only by reading the value back.
            set
            {
                //系统类型必须属于通风空调专业的系统，否则什么也不干
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.通风空调)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 获取或设置矩形风管截面宽度，如为圆形风管此属性值为0(默认为900，单位mm)
        /// </summary>
        [Category("尺寸")]
        [Description("矩形风管截面宽度,如为圆形风管此属性值为0,单位为:mm")]
        [DisplayName("宽度(mm)")]
        public ushort Width
        {
            get { return _width; }
            // The equality test comes before the zero test, so assigning the current value never
            // throws.
            set
            {
                if (_width == value)
                    return;
                if (value == 0)
                    throw new Exception("风管截面宽度值必须为大于0的整数值！");
                _width = value;
                // On a circular duct _height is still 0, so this returns after storing the width
                // alone. The name and _diameter stay untouched and the duct still reads as
                // circular until Height is set too.
                if (_width == 0 || _height == 0)
                    return;
                //判断风管名称的格式是否为用尺寸表示，如：400*500
                if (_diameter > 0)
                {
                    // Example: the name "…d=500(δ=10)" gets Width=400, which stores only the
                    // width; then Height=300 reaches this line and replaces the first "d=500" with
                    // "400*300".
                    base.Name = rgxAirDuctDiameter.Replace(base.Name, _width + "*" + _height, 1);
                }
                else
                {
                    // The size pattern accepts ×, *, x or X between the numbers, but the rewritten
                    // text always uses "*". Only the first match is replaced, e.g. "900*600"
                    // becomes "400*600".
                    base.Name = rgxAirDuctSize.Replace(base.Name, _width + "*" + _height, 1);
                }
                // Clearing the diameter here completes the switch to a rectangular section.
                _diameter = 0;
            }
        }

        /// <summary>
        /// 获取或设置矩形风管截面高度，如为圆形风管此属性值为0(默认为600，单位mm)
        /// </summary>
        [Category("尺寸")]
        [Description("矩形风管截面高度,如为圆形风管此属性值为0,单位为:mm")]
        [DisplayName("高度(mm)")]
        public ushort Height
        {
            get { return _height; }
            // This mirrors Width: a lone Height on a circular duct is stored without touching the
            // name, and once both sides are nonzero the name and shape are updated.
            set
            {
                if (value == _height)
                    return;
                if (value == 0)
                    throw new Exception("风管截面高度必须为大于0的整数值！");
                _height = value;
                if (_width == 0 || _height == 0)
                    return;
                //判断风管名称的格式是否为用尺寸表示，如：400*500
                if (_diameter > 0)
                {
                    base.Name = rgxAirDuctDiameter.Replace(base.Name, _width + "*" + _height, 1);
                }
                else
                {
                    base.Name = rgxAirDuctSize.Replace(base.Name, _width + "*" + _height, 1);
                }
                _diameter = 0;
            }
        }

        /// <summary>
        /// 获取或设置圆形风管截面公称直径，如为矩形风管该属性值为0(默认为0，单位mm)
        /// </summary>
        [Category("尺寸")]
        [Description("圆形风管截面公称直径,如为矩形风管该属性值为0,单位为:mm")]
        [DisplayName("公称直径(mm)")]
        public ushort Diameter
        {
            get { return _diameter; }
            set
            {
                // The regex is chosen by the current shape. A rectangular name has its size text,
                // e.g. "900*600", replaced by "d=500"; a circular one has its "d=…" text replaced.
                if (value == _diameter)
                    return;
                if (value == 0)
                    throw new Exception("风管截面直径值必须为大于0的整数值！");
                // Regex.Replace returns the name unchanged when nothing matches, yet the fields
                // below still switch to circular.
                if (_diameter == 0)
                {
                    //判断风管名称的格式是用尺寸表示还是直径表示，如：400*500
                    base.Name = rgxAirDuctSize.Replace(base.Name, "d=" + value, 1);
                }
                else
                {
                    //判断风管名称的格式是用尺寸表示还是直径表示，如：d=500
                    base.Name = rgxAirDuctDiameter.Replace(base.Name, "d=" + value, 1);
                }
                // Width and height are zeroed after the name is rewritten, because the branch
                // above depends on the old _diameter.
                _diameter = value;
                _height = 0;
                _width = 0;
            }
        }

        /// <summary>
        /// 获取或设置风管壁厚，一般由系统根据风管截面尺寸自动生成(默认为10.0,单位mm)
        /// </summary>
        [Category("尺寸")]
        [Description("风管壁厚,一般由系统根据风管材质、截面尺寸自动生成,单位为:mm")]
        [DisplayName("壁厚(mm)")]
        public double Thickness
        {
            get { return _thickness; }
            set
            {
                // Rounding first makes the comparison use the same 3-decimal value that gets
                // stored. Only negative values are rejected here; zero is accepted.
                value = Math.Round(value, 3);
                if (value == _thickness)
                    return;
                if (value < 0)
                    throw new Exception("风管壁厚值必须为大于0的数值！");
                _thickness = value;
                // The pattern takes δ, an optional "=", and a number with optional decimals.
                // Example: "(δ=10mm)" with value 12.5 becomes "(δ=12.5mm)", because the "mm" is
                // outside the match and stays.
                Regex rgx = new Regex(@"δ=?\d+(\.\d+)?");
                base.Name = rgx.Replace(base.Name, "δ=" + value, 1);
            }
        }

        /// <summary>
        /// 获取或设置风管保温层厚度(默认为15，单位mm)
        /// </summary>
        [Category("尺寸")]
        [Description("风管保温层厚度,一般取15、20、25,单位为:mm")]
        [DisplayName("保温厚度(mm)")]
        public double InsulationThickness
        {
            get { return _insulationThickness; }
            set
            {
                // Negative values are ignored silently rather than rejected with an exception.
                if (value >= 0)
                    _insulationThickness = value;
            }
        }

        /// <summary>
        /// 获取或设置风管的材质信息(默认为镀锌钢板，一般不需要此属性)
        /// </summary>
        [Category("其它")]
        [Description("风管的材质信息,一般不需要此属性")]
        [DisplayName("材质")]
        public string Material
        {
            get { return _material; }
            set
            {
                // Uppercasing affects only Latin letters. The equality test runs after trimming
                // and uppercasing, so an unchanged material leaves the name and IsCalcThickness
                // alone.
                value = value.Trim().ToUpper();
                if (string.IsNullOrEmpty(value))
                    throw new Exception("风管材质不能为空！");
                if (value == _material)
                    return;
                // The new material is spliced in at the first occurrence of the old one. Example:
                // material "镀锌钢板" changed to "ABC" turns the default name into "ABC风管
                // 900*600(δ=10mm)".
                int pos = base.Name.IndexOf(_material);
                base.Name = base.Name.Substring(0, pos) + value + base.Name.Substring(pos + _material.Length);
                _material = value;
                //值为复合材质的风管默认考虑风管壁厚
                IsCalcThickness = value.Contains("复合");
            }
        }

        /// <summary>
        /// 获取或设置风管类型(默认为普通风管)
        /// </summary>
        [Category("其它")]
        [Description("指示风管类型")]
        [DisplayName("风管类型")]
        [DefaultValue(AirDuctType.普通风管)]
        public AirDuctType Type
        {
            get { return _airDuctType; }
            set { _airDuctType = value; }
        }

        /// <summary>
        /// 获取或设置风管所属压力类别(默认为中压系统)
        /// </summary>
        [Category("其它")]
        [Description("风管所属压力类别分为中低压系统、高压系统、除尘系统")]
        [DisplayName("压力等级")]
        [DefaultValue(AirDuctPressureLevel.中压)]
        public AirDuctPressureLevel PressureLevel
        {
            get { return _pressureCategory; }
            set { _pressureCategory = value; }
        }

        /// <summary>
        /// 获取风管截面形状
        /// </summary>
        [Browsable(false)]
        public AirDuctCrossSectionType CrossSectionType
        {
            // The shape is derived only from _diameter; width and height are not consulted.
            get
            {
                //Diameter == 0表示为矩形风管否则为圆形风管
                if (_diameter > 0)
                    return AirDuctCrossSectionType.圆形;
                else
                    return AirDuctCrossSectionType.矩形;
            }
        }

        /// <summary>
        /// 获取或设置风管是否需要刷漆(默认为否)
        /// </summary>
        [Category("换算")]
        [Description("该属性指示在工程量计算是是否要考虑刷漆")]
        [DisplayName("是否刷漆")]
        [TypeConverter(typeof(YesNoConvert))]
        [DefaultValue(false)]
        public bool IsPaint { get; set; }

        /// <summary>
        /// 获取或设置风管是否需要吊架(默认为是)
        /// </summary>
        [Category("换算")]
        [Description("该属性指示在工程量计算是是否要考虑吊架")]
        [DisplayName("是否吊架")]
        [TypeConverter(typeof(YesNoConvert))]
        [DefaultValue(false)]
        public virtual bool IsHanger { get; set; }

        /// <summary>
        /// 获取或设置风管是否需要保温(默认为否)
        /// </summary>
        [Category("换算")]
        [Description("该属性指示风管是否要计算保温工程量")]
        [DisplayName("是否保温")]
        [TypeConverter(typeof(YesNoConvert))]
        [DefaultValue(false)]
        public bool IsInsulate { get; set; }

        /// <summary>
        /// 获取或设置风管是否与保护层(默认为否)
        /// </summary>
        [Category("换算")]
        [Description("指示风管是否带有保护层。")]
        [DisplayName("带保护层")]
        [TypeConverter(typeof(YesNoConvert))]
        [DefaultValue(false)]
        public bool WithProtectiveLayer { get; set; }

        /// <summary>
        /// 获取或设置风管是否计算风管壁厚(默认为否)
        /// </summary>
        [TypeConverter(typeof(YesNoConvert))]
        [DefaultValue(false)]
        [Category("其它")]
        [Description("该属性指示计算风管周长时是否考虑风管厚度值影响,一般复合材质的风管默认考虑，其它材质风管不考虑")]
        [DisplayName("考虑厚度")]
        public bool IsCalcThickness { get; set; }

        /// <summary>
        /// 用于初始化AirDuct的新实例
        /// </summary>
        public AirDuct()
            : base(AzComponentType.风管)
        {
            // The name is assigned on base directly, skipping the parser, so it has to agree with
            // the field initializers (镀锌钢板, 900, 600, 10). IsHanger starts true here even though
            // its DefaultValue attribute says false.
            IsHanger = true;
            base.SystemType = AzSystemType.送风;
            base.Name = "镀锌钢板风管 900*600(δ=10mm)";
        }

        /// <summary>
        /// 转换为风管堵板
        /// </summary>
        /// <returns></returns>
        public AirDuctSealBoard ConvertToSealBoard()
        {
            // The duct is rebuilt through the property dictionary: the component type key is
            // switched and every "风管" in the name becomes "堵板". The cast relies on the factory
            // returning an AirDuctSealBoard for that type.
            Dictionary<string, string> dicProperty = GetComponentProperty();
            dicProperty["构件类型"] = AzComponentType.风管堵板.ToString();
            dicProperty["构件名称"] = dicProperty["构件名称"].Replace("风管", "堵板");
            return (AirDuctSealBoard)ComponentMethod.CreateComponent(dicProperty);
        }

        /*方法重写区开始*/

        /// <summary>
        /// 按“材质、截面尺寸、名称”的优先级来比较相同类型的构件
        /// </summary>
        /// <param name="other">相比较的另一个构件</param>
        /// <returns></returns>
        public override int CompareTo(AzComponent other)
        {
            //仅在构件类型相同的情况下，才比较其它内容
            if (ComponentType == other.ComponentType)
            {
                //把构件对象转换为AirDuct类型
                AirDuct airDuct = (AirDuct)other;
                // Ordering runs material, then diameter, width, height, and finally name. The cast
                // relies on equal ComponentType meaning the other object is an AirDuct.
                int result = _material.CompareTo(airDuct._material);
                if (result == 0)
                    result = _diameter.CompareTo(airDuct._diameter);
                // A nonzero material or diameter result falls through to this else and is
                // returned. Example: equal materials with diameters 0 and 0, and widths 400 vs
                // 500, return a negative value at the height step.
                if (result == 0)
                    result = _width.CompareTo(airDuct._width);
                else
                    return result;
                if (result == 0)
                    result = _height.CompareTo(airDuct._height);
                else
                    return result;
                if (result == 0)
                    result = Name.CompareTo(other.Name);
                return result;
            }
            else
            {
                // Components of different types are ordered by the base class.
                return base.CompareTo(other);
            }
        }

        /// <summary>
        /// 获取构件的属性信息
        /// </summary>
        /// <returns>构件属性名和数据值的键值数组</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Entries are appended to the base dictionary with Add, which throws on a key the base
            // already added. Keys must match those read in InitComponentProperty.
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("材质", Material);
            dicProperty.Add("公称直径(mm)", Diameter.ToString());
            dicProperty.Add("宽度(mm)", Width.ToString());
            dicProperty.Add("高度(mm)", Height.ToString());
            dicProperty.Add("壁厚(mm)", Thickness.ToString());
            dicProperty.Add("保温厚度(mm)", InsulationThickness.ToString());
            dicProperty.Add("风管类型", Type.ToString());
            // PressureLevel is stored under "系统类别", and InitComponentProperty reads it back from
            // the same key.
            dicProperty.Add("系统类别", PressureLevel.ToString());
            // Booleans become "True" or "False", which bool.TryParse accepts when the dictionary
            // is read back.
            dicProperty.Add("是否刷漆", IsPaint.ToString());
            dicProperty.Add("是否吊架", IsHanger.ToString());
            dicProperty.Add("是否保温", IsInsulate.ToString());
            dicProperty.Add("考虑厚度", IsCalcThickness.ToString());
            dicProperty.Add("带保护层", WithProtectiveLayer.ToString());
            return dicProperty;
        }

        /// <summary>
        /// 计算当前构件所代表的风管在平直状态下的截面积信息，单位为平方毫米
        /// </summary>
        /// <returns></returns>
        public double GetSectionArea()
        {
            // The result is in mm² and ignores wall thickness. Example: 400×500 gives 200000;
            // d=500 gives π×250² ≈ 196349.5.
            if (_width > 0 && _height > 0)
                return _width * _height;
            return Math.PI * Math.Pow((double)_diameter / 2, 2);
        }

        /// <summary>
        /// 计算当前构件所代表的风管在平直状态下的截面积及计算公式
        /// </summary>
        /// <returns></returns>
        public KeyValuePair<string, double> GetSectionArea2()
        {
            // The result is in m² and uses 3.14 rather than Math.PI. Sizes in the formula text are
            // metres rounded to 3 decimals, with the thickness tagged 【壁厚】.
            string formula = "";
            double result = 0;
            if (IsCalcThickness && Thickness > 0)
            {
                string thicknessStr = Math.Round(Thickness / 1000, 5).ToString() + "【壁厚】";
                if (CrossSectionType == AirDuctCrossSectionType.矩形)
                {
                    // The thickness is added twice to each side. Example: 400×500 with δ=10 gives
                    // 420×520/1e6 = 0.2184 and the formula "(0.4+0.01【壁厚】*2)*(0.5+0.01【壁厚】*2)".
                    result = Math.Round((Width + Thickness * 2) * (Height + Thickness * 2) / Math.Pow(1000, 2), 5);
                    formula = string.Format("({0}+{1}*2)*({2}+{3}*2)",
                        Math.Round(Convert.ToDouble(Width) / 1000, 3), thicknessStr, Math.Round(Convert.ToDouble(Height) / 1000, 3), thicknessStr);
                }
                else
                {
                    // The thickness widens the radius, and this result is not rounded. Example:
                    // d=500, δ=10 gives 3.14×260²/1e6 = 0.212264.
                    result = 3.14 * Math.Pow((double)Diameter / 2 + Thickness, 2) / Math.Pow(1000, 2);
                    formula = string.Format("3.14*({0}/2+{1})^2", Math.Round(Convert.ToDouble(Diameter) / 1000, 3), thicknessStr);
                }
            }
            else
            {
                if (CrossSectionType == AirDuctCrossSectionType.矩形)
                {
                    // The product is formed in double. Example: 400×500 gives 0.2 with the formula
                    // "0.4*0.5".
                    result = Math.Round(Convert.ToDouble(Width) * Height / Math.Pow(1000, 2), 5);
                    formula = string.Format("{0}*{1}", Math.Round(Convert.ToDouble(Width) / 1000, 3), Math.Round(Convert.ToDouble(Height) / 1000, 3));
                }
                else
                {
                    result = 3.14 * Math.Pow((double)Diameter / 2, 2) / Math.Pow(1000, 2);
                    formula = string.Format("3.14*({0}/2)^2", Math.Round(Convert.ToDouble(Diameter) / 1000, 3));
                }
            }
            return new KeyValuePair<string, double>(formula, result);
        }

        /// <summary>
        /// 计算当前构件所代表的风管在平直状态下的周长
        /// </summary>
        /// <returns></returns>
        public double GetSectionPerimeter()
        {
            // The result is in mm with exact π and ignores thickness. Example: 400×500 gives 1800.
            if (CrossSectionType == AirDuctCrossSectionType.圆形)
                return Math.PI * _diameter;
            return (_width + _height) * 2;
        }

        /// <summary>
        /// 计算当前构件所代表的风管在平直状态下的截面周长及计算公式
        /// </summary>
        /// <returns></returns>
        public KeyValuePair<string, double> GetCrossSectionPerimeter2()
        {
            // The result is in metres with 3.14 for π; the rectangular results are rounded to 4
            // decimals and the circular ones are not.
            string formula = "";
            double result = 0;
            if (IsCalcThickness && Thickness > 0)
            {
                string thicknessStr = Math.Round(Thickness / 1000, 5).ToString() + "【壁厚】";
                if (CrossSectionType == AirDuctCrossSectionType.矩形)
                {
                    // Each of width and height gains two walls, hence 4×thickness. Example:
                    // 400×500 with δ=10 gives (400+500+40)×2/1000 = 1.88.
                    result = Math.Round((Width + Height + 4 * Thickness) * 2 / 1000, 4);
                    formula = string.Format("({0}【宽】+{1}【高】+4*{2})*2", Math.Round(Convert.ToDouble(Width) / 1000, 3).ToString(),
                        Math.Round(Convert.ToDouble(Height) / 1000, 3).ToString(), thicknessStr);
                }
                else
                {
                    // Example: d=500 with δ=10 gives 3.14×520/1000 = 1.6328.
                    result = 3.14 * (Diameter + 2 * Thickness) / 1000;
                    formula = string.Format("3.14*({0}【直径】+2*{1})", Math.Round(Convert.ToDouble(Diameter) / 1000, 3).ToString(), thicknessStr);
                }
            }
            else
            {
                if (CrossSectionType == AirDuctCrossSectionType.矩形)
                {
                    // Example: 400×500 gives 1800/1000 = 1.8 with the formula "(0.4【宽】+0.5【高】)*2".
                    result = Math.Round(Convert.ToDouble(Width + Height) * 2 / 1000, 4);
                    formula = string.Format("({0}【宽】+{1}【高】)*2", Math.Round(Convert.ToDouble(Width) / 1000, 3).ToString(),
                        Math.Round(Convert.ToDouble(Height) / 1000, 3).ToString());
                }
                else
                {
                    result = 3.14 * Diameter / 1000;
                    formula = string.Format("3.14*{0}【直径】", Math.Round(Convert.ToDouble(Diameter) / 1000, 3).ToString());
                }
            }
            return new KeyValuePair<string, double>(formula, result);
        }

        /// <summary>
        /// 用构件属性数组集合初始化构件对象的各个成员字段
        /// </summary>
        /// <param name="dicProperty">构件属性名和数据值的键值数组</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // Fields are written directly, bypassing the setters, so the name is not rewritten and
            // nothing is validated. A missing key keeps the current value.
            base.InitComponentProperty(dicProperty);
            string propertyValue;
            if (dicProperty.TryGetValue("材质", out propertyValue))
            {
                _material = propertyValue;
            }
            if (dicProperty.TryGetValue("宽度(mm)", out propertyValue))
            {
                // A value that fails to parse sets the field to 0, because TryParse writes the
                // default to its out argument. A failed width parse therefore leaves 0.
                ushort.TryParse(propertyValue, out _width);
            }
            if (dicProperty.TryGetValue("高度(mm)", out propertyValue))
            {
                ushort.TryParse(propertyValue, out _height);
            }
            if (dicProperty.TryGetValue("公称直径(mm)", out propertyValue))
            {
                ushort.TryParse(propertyValue, out _diameter);
            }
            if (dicProperty.TryGetValue("壁厚(mm)", out propertyValue))
            {
                double.TryParse(propertyValue, out _thickness);
            }
            if (dicProperty.TryGetValue("保温厚度(mm)", out propertyValue))
            {
                double.TryParse(propertyValue, out _insulationThickness);
            }
            if (dicProperty.TryGetValue("风管类型", out propertyValue))
            {
                // A failed Enum.TryParse also writes the enum's default value, not the previous
                // one.
                Enum.TryParse(propertyValue, out _airDuctType);
            }
            if (dicProperty.TryGetValue("系统类别", out propertyValue))
            {
                Enum.TryParse(propertyValue, out _pressureCategory);
            }
            bool bResult;
            // Unlike the numeric keys, each boolean is assigned only when parsing succeeds, so a
            // bad value keeps the current flag.
            if (dicProperty.TryGetValue("是否刷漆", out propertyValue) && bool.TryParse(propertyValue, out bResult))
            {
                IsPaint = bResult;
            }
            if (dicProperty.TryGetValue("是否吊架", out propertyValue) && bool.TryParse(propertyValue, out bResult))
            {
                IsHanger = bResult;
            }
            if (dicProperty.TryGetValue("是否保温", out propertyValue) && bool.TryParse(propertyValue, out bResult))
            {
                IsInsulate = bResult;
            }
            if (dicProperty.TryGetValue("考虑厚度", out propertyValue) && bool.TryParse(propertyValue, out bResult))
            {
                // Because _material is set directly above, the Material setter's reset of
                // IsCalcThickness does not run; the stored flag wins.
                IsCalcThickness = bResult;
            }
            if (dicProperty.TryGetValue("带保护层", out propertyValue) && bool.TryParse(propertyValue, out bResult))
            {
                WithProtectiveLayer = bResult;
            }
        }

        /// <summary>
        /// 获取风管的长边尺寸
        /// </summary>
        /// <returns></returns>
        public ushort GetLongerSideSize()
        {
            //对于圆形风管Diameter属性就是长边尺寸
            if (CrossSectionType == AirDuctCrossSectionType.圆形)
            {
                // A circular duct's diameter serves as its longer side.
                return _diameter;
            }
            else
            {
                return Math.Max(_width, _height);
            }
        }

        /// <summary>
        /// 用当前风管所属的系统来修改构件
        /// </summary>
        /// <param name="systemData"></param>
        /// <returns></returns>
        public override bool ModifyBySystem(AzSystemBase systemData)
        {
            // The system must pass the base check and be an HvacProjectSystem; otherwise false is
            // returned.
            if (!base.ModifyBySystem(systemData))
                return false;
            HvacProjectSystem hvacSystem = systemData as HvacProjectSystem;
            if (hvacSystem == null)
                return false;
            // This goes through the Material setter, so the name is rewritten, IsCalcThickness is
            // recomputed, and an empty material throws.
            Material = hvacSystem.Material;
            PressureLevel = hvacSystem.PressureLevel;
            IsPaint = hvacSystem.IsPaint;
            IsHanger = hvacSystem.IsHanger;
            IsInsulate = hvacSystem.IsInsulate;
            WithProtectiveLayer = hvacSystem.WithProtectiveLayer;
            return true;
        }

        /*方法重写区结束*/

        private static readonly Regex rgxAirDuctSize = new Regex(@"\d+[×\*xX]\d+");
        /// <summary>
        /// The diameter text is d or D, an optional "=", and digits; the setters replace only its
        /// first occurrence.
        /// </summary>
        private static readonly Regex rgxAirDuctDiameter = new Regex(@"(d|D)=?\d+");
        /// <summary>
        /// A nonzero value means circular, in which case width and height are kept at 0.
        /// </summary>
        private ushort _diameter = 0;
        private string _material = "镀锌钢板";
        /// <summary>
        /// These defaults must agree with the name text both constructors assign without parsing.
        /// </summary>
        private ushort _width = 900;
        private ushort _height = 600;
        private double _thickness = 10;
        private double _insulationThickness = 15;
        private AirDuctType _airDuctType = AirDuctType.普通风管;
        private AirDuctPressureLevel _pressureCategory = AirDuctPressureLevel.中压;
        /// <summary>
        /// 用于初始化AirDuct构造函数
        /// </summary>
        /// <param name="componentType"></param>
        protected AirDuct(AzComponentType componentType)
            : base(componentType)
        {
            // Only the duct and seal-board types are allowed. Unlike the public constructor,
            // IsHanger is not set to true here.
            if (componentType != AzComponentType.风管 && componentType != AzComponentType.风管堵板)
                throw new Exception("构造函数参数“componentType”必须为“AzComponentType.风管”或“AzComponentType.风管堵板”！");
            base.SystemType = AzSystemType.送风;
            // The default name is chosen to match the type, so seal boards start with "堵板" in
            // place of "风管".
            if (componentType == AzComponentType.风管)
                base.Name = "镀锌钢板风管 900*600(δ=10mm)";
            else
                base.Name = "镀锌钢板堵板 900*600(δ=10mm)";
        }
    }
}
