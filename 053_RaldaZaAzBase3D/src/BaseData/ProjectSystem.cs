/*
 * Two project-system classes, one for electrical circuits and one for HVAC ducts, hold their
 * parameters as property-grid properties, save and load them as XML attributes, and duplicate
 * themselves through Clone and CopyFrom. In the electrical class, wiring model strings are split
 * into material, size and area, and the pipe model is split into material and diameter. The lay
 * string is split into ceiling, floor and wall codes, and any location without a code is filled in
 * from the others. Many setters are coupled: assigning a wiring model sets WiringType, WiringType
 * and SystemType can change the slack fields, and SlackFactor can turn UseSlack off, so the order
 * of assignments matters. CopyFrom and ReadFromXml therefore write most fields directly and call
 * only chosen setters. The HVAC class adds a pressure level, accepts only HVAC specialities and
 * updates its material when the speciality changes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Xml;
using System.Text.RegularExpressions;

using RaldaZa.NetExtension.DataEx;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.AttributeEx;

using RaldaZa.AzBase3D.AzTypeConvert;

namespace RaldaZa.AzBase3D.BaseData
{
    /// <summary>
    /// 电气工程项目系统类。
    /// </summary>
    public class ElectricProjectSystem : AzSystemBase
    {
        #region 属性
        /// <summary>
        /// Carried over by CopyFrom together with the other fields.
        /// </summary>
        private ushort _orderId;
        /// <summary>
        /// 默认的敷设位置。当敷设方式中未指定吊顶或地面时，true表示地面，false表示吊顶。
        /// </summary>
        private bool defaultLayFloor = false;

        /// <summary>
        /// 默认的吊顶定义值。
        /// </summary>
        [Browsable(false)]
        public bool DefaultLayCeiling { get { return !defaultLayFloor; } }

        #region 字段
        /// <summary>
        /// 指示管道是否上漆。
        /// </summary>
        private bool _pipePainted;
        /// <summary>
        /// 预留数值。
        /// </summary>
        private double _reserveValue;
        /// <summary>
        /// Together these defaults describe wiring 1 as three BV conductors of size 2.5 with area
        /// 2.5, and leave wiring 2 empty (blank material and size, area 0) until WiringModel2 is
        /// given a value.
        /// </summary>
        private byte _wiringCount1 = 3;
        private string _wiringSize1 = "2.5";
        private string _wiringSize2 = "";
        /// <summary>
        /// The area is derived from the size string by GetWiringArea whenever a size is set, so the
        /// two are always written together.
        /// </summary>
        private double _wiringArea1 = 2.5;
        private double _wiringArea2 = 0;
        private string _wiringMaterial1 = "BV";
        private string _wiringMaterial2 = "";
        /// <summary>
        /// One type is shared by both wirings; whichever wiring model is assigned last decides it
        /// through the WiringType setter.
        /// </summary>
        private WiringType _wiringType = WiringType.电线;
        private bool _isCombine1 = true;
        private bool _isCombine2 = false;
        private string _pipeMaterial = "PVC";
        private double _pipeDiameter = 16;
        /// <summary>
        /// The combined lay string; the per-location code and category fields below are its split
        /// form, rebuilt when LayType receives a different value.
        /// </summary>
        private string _layType = "WC,CC";
        private string _loadName = "照明";
        /// <summary>
        /// A factor of exactly 1 counts as unset: the SystemType and WiringType setters replace it
        /// with their own defaults only while it is still 1, and the SlackFactor setter turns
        /// UseSlack off when it becomes 1.
        /// </summary>
        private double _slackFactor = 1;
        private bool _useSlack = false;
        /// <summary>
        /// An empty per-location code means no token for that location was found; the WallLayType
        /// getter and GetLayData derive values from the other locations in that case.
        /// </summary>
        private string _wallLayType = "WC";
        private string _floorLayTyp = "FC";
        private string _ceilingLayType = "CC";
        private LayCategory _wallLayCategory = LayCategory.暗配;
        private LayCategory _floorLayCategory = LayCategory.暗配;
        private LayCategory _ceilingLayCategory = LayCategory.暗配;
        #endregion

        #region 专业与系统类型

        /// <summary>
        /// 获取或设置专业类型。
        /// </summary>
        /// <remarks>
        /// 指定非电气专业将引发异常。
        /// </remarks>
        [Category("常规")]
        [DisplayName("专业类型")]
        [Description("指示当前系统所属的专业类型。")]
        [PropertyOrder(2)]
        public override AzSpecialityType SpecialityType
        {
            get
            {
                return base.SpecialityType;
            }
            set
            {
                // Only specialities whose category ComponentMethod reports as 电气工程 are accepted;
                // any other value throws and leaves the current speciality unchanged.
                if (ComponentMethod.GetSpecialityCategoryByType(value) == AzSpecialityCategory.电气工程)
                {
                    base.SpecialityType = value;
                }
                else
                {
                    throw new Exception("专业“" + value.ToString() + "”不属于电气工程！");
                }
            }
        }

        /// <summary>
        /// 获取或设置系统类型。
        /// </summary>
        /// <remarks>
        /// <para>
        /// 当指定为<see cref="AzSystemType.防雷接地"/>值时，
        /// 如果之前的系统值未指定桥架松弛系数值时，将需要考虑松弛系数，且设置松弛系数的默认取值为1.039。
        /// </para>
        /// </remarks>
        [Category("常规")]
        [DisplayName("系统类型")]
        [Description("指示当前系统的类型。")]
        [PropertyOrder(3)]
        [TypeConverter(typeof(AzSystemConvert))]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                base.SystemType = value;
                // The base setter may keep a value other than the one requested; in that case none
                // of the slack defaults below are applied.
                if (base.SystemType != value)
                {
                    return;
                }
                // For 防雷接地, slack is switched on, and a factor still at its unset value 1 becomes
                // 1.039; a factor that was already changed, such as 1.05, is kept.
                if (base.SystemType == AzSystemType.防雷接地)
                {
                    this._useSlack = true;
                    if (this._slackFactor == 1)
                    {
                        this._slackFactor = 1.039;
                    }
                }
            }
        }
        #endregion

        #region 配线

        /// <summary>
        /// 获取配线截面积1。
        /// </summary>
        [Browsable(false)]
        public double WiringArea1 { get { return this._wiringArea1; } }

        /// <summary>
        /// 获取或设置配线根数1。
        /// </summary>
        /// <remarks>
        /// 设置的值小于等于0将引发异常。
        /// </remarks>
        [Category("配线")]
        [DisplayName("配线根数1")]
        [Browsable(true)]
        [Description("第1种配线对应根数值")]
        [PropertyOrder(13)]
        public Byte WiringCount1
        {
            get
            {
                return this._wiringCount1;
            }
            set
            {
                // Zero is the only byte value rejected, since Byte cannot be negative; assigning a
                // cable model forces the count back to 1.
                if (value > 0)
                    this._wiringCount1 = value;
                else
                    throw new Exception("“配线根数1”必须为大于0的整数值！");
            }
        }

        /// <summary>
        /// 获取或设置配线规格1。
        /// </summary>
        /// <remarks>
        /// 设置的值为空将引发异常；
        /// <para>指定的配线规格将自动设置<see cref="WiringCount1"/>和<see cref="IsCombine1"/>的值；</para>
        /// <para>如果配线是电缆，则还将自动关闭配线根数1（固定为1）且可能改变<see cref="SlackFactor"/>和<see cref="UseSlack"/>的值；</para>
        /// </remarks>
        [Category("配线")]
        [DisplayName("配线规格1")]
        [Browsable(true)]
        [Description("第1种配线规格，不含配线根数，但包含构成截面的芯数，格式如BV-2.5、YJV-3*50")]
        [PropertyOrder(12)]
        public string WiringModel1
        {
            get
            {
                // With no size, the model is the bare material; for example, material 'BV' with
                // size '' gives 'BV'.
                if (String.IsNullOrEmpty(this._wiringSize1))
                    return this._wiringMaterial1;
                // A dash is added only when neither part already carries one: 'BV' and '2.5' give
                // 'BV-2.5', while 'YJV-' and '3*50' give 'YJV-3*50' without a doubled dash.
                if (this._wiringMaterial1.EndsWith("-") || this._wiringSize1.StartsWith("-"))
                    return this._wiringMaterial1 + this._wiringSize1;
                return this._wiringMaterial1 + "-" + this._wiringSize1;
            }
            set
            {
                // Input is upper-cased first, so 'bv-2.5' and 'BV-2.5' give the same material and
                // size.
                value = value.Trim().ToUpper();
                if (String.IsNullOrEmpty(value))
                {
                    throw new Exception("“配线规格1”不能为空！");
                }

                // GetWiringModelInfo returns the material as Key and the size as Value, and
                // updates _isCombine1 through the ref argument.
                var tmpResult = ComponentMethod.GetWiringModelInfo(value, ref this._isCombine1);
                this._wiringMaterial1 = tmpResult.Key;
                this._wiringSize1 = tmpResult.Value;
                // The area is recomputed from the new size so WiringArea1 stays consistent; for
                // example, size '3*50' yields area 50.
                this._wiringArea1 = GetWiringArea(this._wiringSize1);
                // The cable branch runs after material and size are stored. Assigning WiringType
                // may already set slack on and turn a factor of 1 into 1.025. The next lines then
                // force count 1, factor 1.025 and slack on, whatever the previous values were.
                if (BaseConfig.IsCable(value))
                {
                    this.WiringType = WiringType.电缆;
                    this.WiringCount1 = 1;
                    this._slackFactor = 1.025;
                    this._useSlack = true;
                }
                else
                {
                    // Switching to a wire turns slack off but leaves the factor as it is, so a
                    // later UseSlack = true reuses it.
                    this.WiringType = WiringType.电线;
                    this._useSlack = false;
                }
            }
        }

        /// <summary>
        /// 获取配线1是否是组合类型。
        /// </summary>
        [Browsable(false)]
        public bool IsCombine1 { get { return this._isCombine1; } }

        /// <summary>
        /// 获取配线截面积2。
        /// </summary>
        [Browsable(false)]
        public double WiringArea2 { get { return this._wiringArea2; } }

        /// <summary>
        /// 获取或设置配线根数2。
        /// </summary>
        [Category("配线")]
        [DisplayName("配线根数2")]
        [Browsable(true)]
        [Description("第2种配线对应根数值")]
        [PropertyOrder(15)]
        public Byte WiringCount2 { get; set; }

        /// <summary>
        /// 获取或设置配线规格2。
        /// </summary>
        /// <remarks>
        /// 指定的配线规格将自动设置<see cref="WiringCount2"/>和<see cref="IsCombine2"/>的值；
        /// </remarks>
        [Category("配线")]
        [DisplayName("配线规格2")]
        [Browsable(true)]
        [Description("第2种配线规格，不含配线根数，但包含构成截面的芯数，如BV-2.5、YJV-3*50")]
        [PropertyOrder(14)]
        public string WiringModel2
        {
            // Same joining rule as WiringModel1; a cleared wiring 2 returns its empty material.
            get
            {
                if (String.IsNullOrEmpty(this._wiringSize2))
                    return this._wiringMaterial2;
                if (this._wiringMaterial2.EndsWith("-") || this._wiringSize2.StartsWith("-"))
                    return this._wiringMaterial2 + this._wiringSize2;
                return this._wiringMaterial2 + "-" + this._wiringSize2;
            }
            set
            {
                // Unlike wiring 1, an empty value is allowed and clears wiring 2: material and
                // size become empty and the area 0, while WiringCount2 and IsCombine2 keep their
                // values.
                value = value.Trim().ToUpper();
                if (String.IsNullOrEmpty(value))
                {
                    this._wiringMaterial2 = "";
                    this._wiringSize2 = "";
                    this._wiringArea2 = 0;
                }
                else
                {
                    var tmpResult = ComponentMethod.GetWiringModelInfo(value, ref this._isCombine2);
                    this._wiringMaterial2 = tmpResult.Key;
                    this._wiringSize2 = tmpResult.Value;
                    this._wiringArea2 = GetWiringArea(this._wiringSize2);
                    // A newly given wiring 2 needs at least one conductor, so a count of 0 is
                    // raised to 1; a count already set is kept for wires.
                    if (WiringCount2 == 0)
                    {
                        WiringCount2 = 1;
                    }

                    // This writes the shared WiringType, so giving wiring 2 a wire model sets the
                    // type to 电线 and slack off, even when wiring 1 is a cable.
                    if (BaseConfig.IsCable(value))
                    {
                        this.WiringType = WiringType.电缆;
                        this.WiringCount2 = 1;
                        this._slackFactor = 1.025;
                        this._useSlack = true;
                    }
                    else
                    {
                        this.WiringType = WiringType.电线;
                        this._useSlack = false;
                    }
                }
            }
        }

        /// <summary>
        /// 获取配线2是否是组合类型。
        /// </summary>
        [Browsable(false)]
        public bool IsCombine2 { get { return this._isCombine2; } }

        /// <summary>
        /// 获取或设置配线类型。
        /// </summary>
        [Category("配线")]
        [DisplayName("配线类型")]
        [Browsable(true)]
        [Description("配线类型，从电线、电缆中取值")]
        [PropertyOrder(18)]
        public WiringType WiringType
        {
            get
            {
                return this._wiringType;
            }
            set
            {
                // Assigning the current value returns early, so the slack side effects below only
                // happen on an actual change.
                if (this._wiringType == value)
                {
                    return;
                }
                this._wiringType = value;
                // Changing to 电缆 switches slack on and replaces an unset factor of 1 with 1.025;
                // changing to 电线 touches neither slack field.
                if (this._wiringType == WiringType.电缆)
                {
                    this._useSlack = true;
                    if (this._slackFactor == 1)
                    {
                        this._slackFactor = 1.025;
                    }
                }
            }
        }
        #endregion

        #region 配管
        /// <summary>
        /// 获取配管材质。
        /// </summary>
        [Browsable(false)]
        public string PipeMaterial {get { return this._pipeMaterial; }}

        /// <summary>
        /// 获取配管规格。
        /// </summary>
        [Browsable(false)]
        public double PipeDiameter { get { return this._pipeDiameter; } }

        /// <summary>
        /// 获取或设置管道类型。
        /// </summary>
        /// <remarks>
        /// 设置的值若为空或者格式不正确将引发异常。
        /// </remarks>
        [Category("配管")]
        [DisplayName("配管规格")]
        [Browsable(true)]
        [Description("配管规格类型,格式如PVC16.5")]
        [PropertyOrder(10)]
        public string PipeModel
        {
            get
            {
                // The diameter uses default double formatting, so 'PVC' with 16 gives 'PVC16' and
                // with 16.5 gives 'PVC16.5'.
                return this._pipeMaterial + this._pipeDiameter;
            }
            set
            {
                value = value.Trim().ToUpper();
                if (String.IsNullOrEmpty(value))
                {
                    throw new Exception("配管规格不能为空！");
                }
                // AzRegex.RgxWiringPipe must provide group A for the material and group B for the
                // diameter.
                Match tmpMatch = AzRegex.RgxWiringPipe.Match(value);
                if (tmpMatch.Success)
                {
                    // The diameter is rounded to three decimals before the zero check, so a value
                    // that rounds to 0, such as 0.0004, is rejected as well.
                    double tmpNum = Math.Round(Convert.ToDouble(tmpMatch.Groups["B"].Value), 3);
                    if (tmpNum == 0)
                    {
                        throw new Exception("配管管径值必须为大于0！");
                    }
                    // Material and diameter are stored only after every check passes, so a
                    // rejected value leaves the previous pipe model intact.
                    this._pipeMaterial = tmpMatch.Groups["A"].Value;
                    this._pipeDiameter = tmpNum;
                }
                else
                {
                    throw new Exception("配管规格输入不正确，格式由“材质+管径”组成，如PVC16.5。");
                }
            }
        }

        /// <summary>
        /// 获取或设置配管是否刷漆。
        /// </summary>
        [Category("配管")]
        [DisplayName("配管刷漆")]
        [Browsable(true)]
        [Description("指示当前系统配管是否需要刷漆。")]
        [TypeConverter(typeof(NetExtension.TypeConvert.YesNoConvert))]
        public bool PipePainted
        {
            get
            {
                return this._pipePainted;
            }
            set
            {
                this._pipePainted = value;
            }
        }
        #endregion

        #region 敷设

        /// <summary>
        /// 获取吊顶敷设类型。
        /// </summary>
        [Browsable(false)]
        public string CeilingLayType { get { return this._ceilingLayType; } }

        /// <summary>
        /// 获取吊顶敷设类别。
        /// </summary>
        [Browsable(false)]
        public LayCategory CeilingLayCategory { get { return this._ceilingLayCategory; } }

        /// <summary>
        /// 获取地面敷设类型。
        /// </summary>
        [Browsable(false)]
        public string FloorLayType { get { return this._floorLayTyp; } }

        /// <summary>
        /// 获取地面敷设类别。
        /// </summary>
        [Browsable(false)]
        public LayCategory FloorCategory { get { return this._floorLayCategory; } }

        /// <summary>
        /// 获取墙体敷设类型。
        /// </summary>
        [Browsable(false)]
        public string WallLayType
        {
            get
            {
                // With no stored wall code, the wall takes its code from whichever one of ceiling
                // or floor has a code; if both or neither have one, the result is empty.
                if (String.IsNullOrEmpty(this._wallLayType))
                {
                    var tmpCeiling = String.IsNullOrEmpty(this._ceilingLayType);
                    var tmpFloor = String.IsNullOrEmpty(this._floorLayTyp);
                    if (tmpCeiling == tmpFloor)
                        return "";
                    if (tmpCeiling)
                    {
                        // Only the source location's category matters: 明配 gives 'WE' and anything
                        // else 'WC'. For example, an empty ceiling and floor 'FC' with 暗配 give
                        // 'WC'.
                        if (this._floorLayCategory == LayCategory.明配)
                            return "WE";
                        else
                            return "WC";
                    }
                    else
                    {
                        if (this._ceilingLayCategory == LayCategory.明配)
                            return "WE";
                        else
                            return "WC";
                    }
                }
                else
                {
                    return this._wallLayType;
                }
            }
        }

        /// <summary>
        /// 获取墙体敷设类别。
        /// </summary>
        [Browsable(false)]
        public LayCategory WallLayCategory
        {
            get
            {
                // An undefined wall category is borrowed from the ceiling, or from the floor when
                // the ceiling is undefined; unlike WallLayType, the ceiling wins when both are
                // defined.
                if (this._wallLayCategory == LayCategory.未定义)
                {
                    var tmpCeiling = this._ceilingLayCategory == LayCategory.未定义;
                    var tmpFloor = this._floorLayCategory == LayCategory.未定义;
                    if (tmpCeiling & tmpFloor)
                        return LayCategory.未定义;
                    if (tmpCeiling)
                        return this._floorLayCategory;
                    return this._ceilingLayCategory;
                }
                else
                {
                    return this._wallLayCategory;
                }
            }
        }

        /// <summary>
        /// 获取或设置管道敷设方式。
        /// </summary>
        /// <remarks>
        /// 设置的值若为空将引发异常；
        /// <para>设置的值会被分解为各个不同部位的敷设方式，如吊顶（天花板）、地面和墙内的敷设取值。</para>
        /// </remarks>
        [Category("配管")]
        [DisplayName("敷设方式")]
        [Browsable(true)]
        [Description("管道的敷设方式，如果存在多种敷设方式中间用逗号隔开，如“CC,CE,FC”")]
        [PropertyOrder(11)]
        public string LayType
        {
            get
            {
                return this._layType;
            }
            set
            {
                value = value.Trim().ToUpper();
                #region 规格化
                // Every run of non-letters becomes a comma, and commas at the ends are dropped;
                // for example, ' cc ce; fc ' becomes 'CC,CE,FC'. Input with no letters at all ends
                // up empty and is rejected.
                string tmpValue = Regex.Replace(value, "[^A-Z]+", ",").Trim(',');
                if (String.IsNullOrEmpty(tmpValue))
                    throw new Exception("敷设方式为空或输入不合法！");
                // An unchanged normalised value returns here, so the per-location fields and
                // defaultLayFloor keep their current values.
                if (this._layType == tmpValue)
                    return;

                this._layType = tmpValue;
                string[] arrayLays = tmpValue.Split(',');
                // All three locations are cleared before parsing so that codes from the previous
                // value cannot survive.
                this._wallLayType = "";
                this._wallLayCategory = LayCategory.未定义;
                this._floorLayTyp = "";
                this._floorLayCategory = LayCategory.未定义;
                this._ceilingLayType = "";
                this._ceilingLayCategory = LayCategory.未定义;
                foreach (string sr in arrayLays)
                {
                    var tmpLay = ComponentMethod.AnalyzeElecPipeLay(sr);
                    // Tokens that ComponentMethod.AnalyzeElecPipeLay reports as 未定义 are ignored,
                    // so unknown codes neither clear nor overwrite a location.
                    if (tmpLay.Value == LayCategory.未定义)
                    {
                        continue;
                    }

                    switch (tmpLay.Key)
                    {
                        case LayLocation.Ceiling:
                            // For each location, a later 明配 token never replaces an earlier 暗配
                            // one; in every other case the later token wins. The same rule repeats
                            // for floor and wall.
                            if (tmpLay.Value == LayCategory.明配 && this._ceilingLayCategory == LayCategory.暗配)
                            {
                                // Inside the switch, continue moves straight to the next token of
                                // the foreach.
                                continue;
                            }
                            this._ceilingLayType = sr;
                            this._ceilingLayCategory = tmpLay.Value;
                            break;
                        case LayLocation.Floor:
                            if (tmpLay.Value == LayCategory.明配 && this._floorLayCategory == LayCategory.暗配)
                            {
                                continue;
                            }
                            this._floorLayTyp = sr;
                            this._floorLayCategory = tmpLay.Value;
                            break;
                        case LayLocation.Wall:
                            if (tmpLay.Value == LayCategory.明配 && this._wallLayCategory == LayCategory.暗配)
                            {
                                continue;
                            }
                            this._wallLayType = sr;
                            this._wallLayCategory = tmpLay.Value;
                            break;
                        default:
                            break;
                    }
                }
                #endregion

                #region 规定默认的敷设方式
                // This is computed before the gaps are filled, because afterwards the ceiling
                // always has a code whenever any location has one. So 'floor given, ceiling not'
                // can only be seen at this point.
                this.defaultLayFloor = String.IsNullOrEmpty(this._ceilingLayType) && !String.IsNullOrEmpty(this._floorLayTyp);
                // Gaps are filled in the order ceiling, floor, wall, and each fill sees the ones
                // before it. For example, 'FC' alone gives a ceiling of 'CE' or 'CC' from the
                // floor's category, then a wall of 'WE' or 'WC' from that ceiling.
                if (String.IsNullOrEmpty(this._ceilingLayType))
                {
                    // If no token was recognised, GetLayData finds all three locations empty and
                    // returns the whole normalised string with 未定义, so every location receives
                    // that same string.
                    var tmpInfo = GetLayData(LayLocation.Ceiling);
                    this._ceilingLayType = tmpInfo.Key;
                    this._ceilingLayCategory = tmpInfo.Value;
                }
                if (String.IsNullOrEmpty(this._floorLayTyp))
                {
                    var tmpInfo = GetLayData(LayLocation.Floor);
                    this._floorLayTyp = tmpInfo.Key;
                    this._floorLayCategory = tmpInfo.Value;
                }
                if (String.IsNullOrEmpty(this._wallLayType))
                {
                    var tmpInfo = GetLayData(LayLocation.Wall);
                    this._wallLayType = tmpInfo.Key;
                    this._wallLayCategory = tmpInfo.Value;
                }
                #endregion
            }
        }
        #endregion

        #region 其它
        /// <summary>
        /// 获取或设置负荷名称（或类型）。
        /// </summary>
        [Category("其它")]
        [DisplayName("负荷")]
        [Browsable(true)]
        [Description("用于表征末端用电设备的类型")]
        [PropertyOrder(19)]
        public string LoadName
        {
            get
            {
                return this._loadName;
            }
            set
            {
                // The name is only trimmed; no other check is made.
                this._loadName = value.Trim();
            }
        }
        #endregion

        #region 盘柜

        /// <summary>
        /// 获取或设置桥架松弛系数值。
        /// </summary>
        /// <remarks>
        /// 设置的值不能小于0；
        /// <para>当设置的松弛系数值为1时，将自动关闭<see cref="UseSlack"/>的使用。</para>
        /// </remarks>
        [TypeConverter(typeof(ElectricSlackFactorConvert))]
        [Category("配线")]
        [DisplayName("松弛系数")]
        [Browsable(true)]
        [Description("回路系统中的桥架配线所要考虑的松弛系数")]
        [PropertyOrder(16)]
        public double SlackFactor
        {
            get
            {
                return this._slackFactor;
            }
            set
            {
                // Zero is allowed and means no factor; the UseSlack setter replaces it with a
                // default when slack is switched on.
                if (value < 0)
                {
                    throw new Exception("松弛系数必须大于等于0！");
                }
                // Rounding to four decimals happens before the comparison with 1, so 1.00004 is
                // stored as 1 and turns UseSlack off.
                this._slackFactor = Math.Round(value, 4);
                if (this._slackFactor == 1)
                {
                    this._useSlack = false;
                }
            }
        }

        /// <summary>
        /// 获取或设置是否使用桥架松弛系数。
        /// </summary>
        /// <remarks>
        /// 当松弛系数为0且设置该值为true时，将自动指定松弛系数值：防雷接地系统为1.025，其它系统为1.039。
        /// </remarks>
        [TypeConverter(typeof(NetExtension.TypeConvert.YesNoConvert))]
        [Category("配线")]
        [DisplayName("使用系数")]
        [Browsable(true)]
        [Description("回路系统中的桥架配线是否启用松弛系数")]
        [PropertyOrder(17)]
        public bool UseSlack
        {
            get
            {
                return this._useSlack;
            }
            set
            {
                this._useSlack = value;
                // Only a factor of exactly 0 is replaced: 防雷接地 systems get 1.025 and all others
                // 1.039. Any other factor, including 1, is kept.
                if (this._slackFactor == 0 && this._useSlack)
                {
                    if (this.SystemType == AzSystemType.防雷接地)
                        this._slackFactor = 1.025;
                    else
                        this._slackFactor = 1.039;
                }
            }
        }
        #endregion

        #region 内部属性
        /// <summary>
        /// 获取配线材质1。
        /// </summary>
        internal string WiringMaterial1 { get { return this._wiringMaterial1; } }

        /// <summary>
        /// 获取配线规格1。如果规格包含芯数（如superbv-2*2.5），则该方法值是不含芯数的（即仅返回2.5）。
        /// </summary>
        [Browsable(false)]
        internal string WiringSize1 { get { return this._wiringSize1; } }

        /// <summary>
        /// 获取配线材质2。
        /// </summary>
        [Browsable(false)]
        internal string WiringMaterial2 { get { return this._wiringMaterial2; } }

        /// <summary>
        /// 获取配线规格2。如果规格包含芯数（如superbv-2*2.5），则该方法值是不含芯数的（即仅返回2.5）。
        /// </summary>
        [Browsable(false)]
        internal string WiringSize2 { get { return this._wiringSize2; } }
        #endregion
        #endregion

        #region 构造函数
        /// <summary>
        /// 使用指定的系统管理器对象和系统名称初始化一个新的系统对象。
        /// </summary>
        /// <param name="systemManager">系统管理器</param>
        /// <param name="systemName">系统名称</param>
        /// <param name="id">系统Id</param>
        public ElectricProjectSystem(AzSystemManager systemManager, string systemName, int id = 0)
            : base(systemManager, systemName, id)
        {
        }

        /// <summary>
        /// Used by Clone. It runs the checked SpecialityType and SystemType setters so the new
        /// object holds accepted values before CopyFrom overwrites them.
        /// </summary>
        protected ElectricProjectSystem()
        {
            this.SpecialityType = AzSpecialityType.强电;
            this.SystemType = AzSystemType.照明插座;
        }
        #endregion

        #region 方法
        /// <summary>
        /// 添加子树节点值。
        /// </summary>
        /// <param name="dataName">数据名称</param>
        /// <returns>新增的节点</returns>
        public override TreeData AddChildData(string dataName)
        {
            // Electrical systems are leaves of the tree: both AddChildData overloads always throw.
            throw new Exception("电气系统回路数据对象不允许添加子系统回路！");
        }

        /// <summary>
        /// 添加一个子树节点。
        /// </summary>
        /// <param name="systemData">要增加的子系统数据</param>
        /// <param name="recursive">是否递归操作</param>
        public override void AddChildData(TreeData systemData, Boolean recursive = true)
        {
            throw new Exception("电气系统回路数据对象不允许添加子系统回路！");
        }

        /// <summary>
        /// 克隆一个与当前系统参数完全相等的新系统。
        /// </summary>
        /// <returns>克隆的新系统对象</returns>
        /// <remarks>
        /// 为了区分，若要强制克隆一个新的系统对象，调用此方法。
        /// </remarks>
        public override AzSystemBase Clone()
        {
            // A new object is built with the protected constructor, then filled with this object's
            // values through CopyFrom.
            ElectricProjectSystem tmpResult = new ElectricProjectSystem();
            tmpResult.CopyFrom(this);
            return tmpResult;
        }

        /// <summary>
        /// 从指定的系统对象复制系统的各个参数值。
        /// </summary>
        /// <param name="otherSystem">参照对象</param>
        public override void CopyFrom(AzSystemBase otherSystem)
        {
            #region 代码
            // The base copies its own data first; for a source that is not an
            // ElectricProjectSystem, only that base part is copied.
            base.CopyFrom(otherSystem);

            if (otherSystem is ElectricProjectSystem == false)
            {
                return;
            }
            ElectricProjectSystem _other = (ElectricProjectSystem)otherSystem;
            this._orderId = _other._orderId;
            // Sizes, areas and materials are copied as raw fields, skipping the WiringModel
            // setters so that no wiring type or slack side effects run.
            this._wiringSize1 = _other._wiringSize1;
            this._wiringSize2 = _other._wiringSize2;
            this._wiringArea1 = _other._wiringArea1;
            this._wiringArea2 = _other._wiringArea2;
            this._wiringMaterial1 = _other._wiringMaterial1;
            this._wiringMaterial2 = _other._wiringMaterial2;
            // Counts go through their setters, so a source WiringCount1 of 0 raises an exception
            // here.
            this.WiringCount1 = _other.WiringCount1;
            this.WiringCount2 = _other.WiringCount2;
            // The WiringType setter may switch slack on and change a factor of 1 to 1.025; the
            // slack factor copied a few lines below replaces that value.
            this.WiringType = _other.WiringType;
            this._isCombine1 = _other._isCombine1;
            this._isCombine2 = _other._isCombine2;
            this._pipeMaterial = _other._pipeMaterial;
            this._pipeDiameter = _other._pipeDiameter;
            // LayType goes through its setter, so the per-location codes are rebuilt from the
            // string rather than copied; if this object already holds the same string, the rebuild
            // is skipped.
            this.LayType = _other._layType;
            this._loadName = _other._loadName;
            this._reserveValue = _other._reserveValue;
            this._slackFactor = _other._slackFactor;
            this.SystemType = _other.SystemType;
            // _useSlack is copied after the SystemType setter, whose side effects can switch slack
            // on, so the source's flag is the one kept.
            this._useSlack = _other._useSlack;
            // Copied last, this overrides whatever the LayType setter derived above.
            this.defaultLayFloor = _other.defaultLayFloor;
            #endregion
        }

        /// <summary>
        /// 获取默认的配管敷设数据。
        /// </summary>
        public KeyValuePair<string, LayCategory> GetDefaultLayData()
        {
            // LayType sets defaultLayFloor only when the lay string has a floor code and no
            // ceiling code; otherwise the ceiling code, possibly derived from the other locations,
            // is the default.
            if (this.defaultLayFloor)
            {
                return new KeyValuePair<string, LayCategory>(this._floorLayTyp, this._floorLayCategory);
            }
            else
            {
                return new KeyValuePair<string, LayCategory>(this._ceilingLayType, this._ceilingLayCategory);
            }
        }

        /// <summary>
        /// 电气系统回路不执行删除操作。
        /// </summary>
        /// <param name="recursive">指示是否递归操作</param>
        public override void Remove(Boolean recursive = false)
        {

        }

        /// <summary>
        /// 验证参数配线的组合是否合法。
        /// </summary>
        /// <param name="wiringCount1">配线根数1</param>
        /// <param name="wiringCount2">配线根数2</param>
        /// <returns>根数和规格搭配组合返回true，否则返回false</returns>
        public bool ValidateWiringCombine(int wiringCount1, int wiringCount2)
        {
            bool tmpFlag1 = false;
            bool tmpFlag2 = false;

            // A wiring counts only with a positive count and a non-empty model text; WiringModel1
            // still returns its material when its size is empty.
            if (wiringCount1 > 0 && !String.IsNullOrEmpty(this.WiringModel1))
                tmpFlag1 = true;
            if (wiringCount2 > 0 && !String.IsNullOrEmpty(this.WiringModel2))
                tmpFlag2 = true;

            // Either wiring alone is enough: (0, 2) with WiringModel2 'BV-4' gives true, while (0,
            // 0) always gives false.
            if (tmpFlag1 || tmpFlag2)
                return true;

            return false;
        }

        /// <summary>
        /// 以XML数据节点对象初始化该系统的各个属性值。
        /// </summary>
        /// <param name="nodeData">XML数据节点对象</param>
        public override void ReadFromXml(XmlElement nodeData)
        {
            #region 代码
            base.ReadFromXml(nodeData);

            //配线
            this._wiringMaterial1 = nodeData.GetAttribute("WiringMaterial1");
            // Material and size are taken as raw attribute text, bypassing the WiringModel
            // setters, so no upper-casing or type and slack side effects happen; the area is
            // recomputed from the size.
            this._wiringSize1 = nodeData.GetAttribute("WiringSize1");
            this._wiringArea1 = GetWiringArea(this._wiringSize1);
            // Convert.ToByte needs a numeric attribute: a missing attribute is read as an empty
            // string and makes it throw, and a 0 is rejected by the WiringCount1 setter.
            this.WiringCount1 = Convert.ToByte(nodeData.GetAttribute("WiringCount1"));
            // TryParse leaves false in the field when the attribute is missing or not a boolean.
            bool.TryParse(nodeData.GetAttribute("IsCombine1"), out this._isCombine1);
            this._wiringMaterial2 = nodeData.GetAttribute("WiringMaterial2");
            this._wiringSize2 = nodeData.GetAttribute("WiringSize2");
            this._wiringArea2 = GetWiringArea(this._wiringSize2);
            // WiringCount2 accepts 0 but still needs a numeric attribute text.
            this.WiringCount2 = Convert.ToByte(nodeData.GetAttribute("WiringCount2"));
            bool.TryParse(nodeData.GetAttribute("IsCombine2"), out this._isCombine2);
            // Slack values and WiringType are written straight into fields, so they stay exactly
            // as saved instead of being altered by setter defaults; unparsable text leaves 0,
            // false or the enum's zero value.
            double.TryParse(nodeData.GetAttribute("SlackFactor"), out this._slackFactor);
            bool.TryParse(nodeData.GetAttribute("UseSlack"), out this._useSlack);
            Enum.TryParse(nodeData.GetAttribute("WiringType"), out this._wiringType);
            //配管
            this._pipeMaterial = nodeData.GetAttribute("PipeMaterial");
            double.TryParse(nodeData.GetAttribute("PipeDiameter"), out this._pipeDiameter);
            bool.TryParse(nodeData.GetAttribute("PipePainted"), out this._pipePainted);
            // LayType goes through its setter, which rebuilds the per-location codes; an empty or
            // letterless attribute raises an exception here.
            this.LayType = nodeData.GetAttribute("LayType");
            this._loadName = nodeData.GetAttribute("LoadName");
            #endregion
        }
        #endregion

        #region 内部方法
        /// <summary>
        /// 使用指定的系统管理器对象和系统名称初始化一个新的系统对象。
        /// </summary>
        /// <param name="systemmanager">系统管理器</param>
        internal ElectricProjectSystem(AzSystemManager systemmanager)
            : base(systemmanager, "未定义", 0)
        {
            // Unlike the public constructor, this one ends by calling ConvertToZeroSystem from the
            // base class.
            this.ConvertToZeroSystem();
        }

        /// <summary>
        /// 在指定的XML数据节点类中显式各个属性。
        /// </summary>
        /// <param name="nodeParent">XML数据节点对象</param>
        protected internal override XmlElement WriteToXml(XmlElement nodeParent)
        {
            #region 代码
            // Attribute names here must match those read in ReadFromXml; the raw material and size
            // are saved rather than the joined model text.
            XmlElement nodeSystem = base.WriteToXml(nodeParent);

            //配线
            nodeSystem.SetAttribute("WiringMaterial1", this.WiringMaterial1);
            nodeSystem.SetAttribute("WiringSize1", this.WiringSize1);
            nodeSystem.SetAttribute("WiringCount1", this.WiringCount1.ToString());
            nodeSystem.SetAttribute("IsCombine1", this.IsCombine1.ToString());
            nodeSystem.SetAttribute("WiringMaterial2", this.WiringMaterial2);
            nodeSystem.SetAttribute("WiringSize2", this.WiringSize2);
            nodeSystem.SetAttribute("WiringCount2", this.WiringCount2.ToString());
            nodeSystem.SetAttribute("IsCombine2", this.IsCombine2.ToString());
            nodeSystem.SetAttribute("SlackFactor", this.SlackFactor.ToString());
            nodeSystem.SetAttribute("UseSlack", this.UseSlack.ToString());
            nodeSystem.SetAttribute("WiringType", this.WiringType.ToString());
            //配管
            nodeSystem.SetAttribute("PipeMaterial", this.PipeMaterial);
            nodeSystem.SetAttribute("PipeDiameter", this.PipeDiameter.ToString());
            nodeSystem.SetAttribute("PipePainted", this.PipePainted.ToString());
            nodeSystem.SetAttribute("LayType", this.LayType);
            nodeSystem.SetAttribute("LoadName", this.LoadName);
            //其它
            nodeSystem.SetAttribute("IsDelete", this.IsDelete.ToString());

            return nodeSystem;
            #endregion
        }
        #endregion

        #region 辅助函数
        /// <summary>
        /// 获取指示指定定位方式的敷设方式等数据。
        /// </summary>
        /// <param name="location">定位方式</param>
        /// <returns>指定定位方式的敷设数据</returns>
        /// <remarks>
        /// 这里的参数location只能为吊顶、地面或墙体，否则返回默认值。
        /// </remarks>
        private KeyValuePair<string, LayCategory> GetLayData(LayLocation location)
        {
            #region 代码
            // Each location prefers its own code, then derives one from the other locations in a
            // fixed order. A 明配 source maps to the 'E' code with 明配, and anything else to the 'C'
            // code with 暗配.
            switch (location)
            {
                case LayLocation.Ceiling:
                    // Ceiling falls back to floor before wall.
                    if (!String.IsNullOrEmpty(this._ceilingLayType))
                    {
                        return new KeyValuePair<string, LayCategory>(this._ceilingLayType, this._ceilingLayCategory);
                    }
                    else if (!String.IsNullOrEmpty(this._floorLayTyp))
                    {
                        if (this._floorLayCategory == LayCategory.明配)
                            return new KeyValuePair<string, LayCategory>("CE", LayCategory.明配);
                        else
                            return new KeyValuePair<string, LayCategory>("CC", LayCategory.暗配);
                    }
                    else if (!String.IsNullOrEmpty(this._wallLayType))
                    {
                        if (this._wallLayCategory == LayCategory.明配)
                            return new KeyValuePair<string, LayCategory>("CE", LayCategory.明配);
                        else
                            return new KeyValuePair<string, LayCategory>("CC", LayCategory.暗配);
                    }
                    break;
                case LayLocation.Floor:
                    // Floor falls back to ceiling before wall.
                    if (!String.IsNullOrEmpty(this._floorLayTyp))
                    {
                        return new KeyValuePair<string, LayCategory>(this._floorLayTyp, this._floorLayCategory);
                    }
                    else if (!String.IsNullOrEmpty(this._ceilingLayType))
                    {
                        if (this._ceilingLayCategory == LayCategory.明配)
                            return new KeyValuePair<string, LayCategory>("FE", LayCategory.明配);
                        else
                            return new KeyValuePair<string, LayCategory>("FC", LayCategory.暗配);
                    }
                    else if (!String.IsNullOrEmpty(this._wallLayType))
                    {
                        if (this._wallLayCategory == LayCategory.明配)
                            return new KeyValuePair<string, LayCategory>("FE", LayCategory.明配);
                        else
                            return new KeyValuePair<string, LayCategory>("FC", LayCategory.暗配);
                    }
                    break;
                case LayLocation.Wall:
                    // Wall falls back to ceiling before floor.
                    if (!String.IsNullOrEmpty(this._wallLayType))
                    {
                        return new KeyValuePair<string, LayCategory>(this._wallLayType, this._wallLayCategory);
                    }
                    else if (!String.IsNullOrEmpty(this._ceilingLayType))
                    {
                        if (this._ceilingLayCategory == LayCategory.明配)
                            return new KeyValuePair<string, LayCategory>("WE", LayCategory.明配);
                        else
                            return new KeyValuePair<string, LayCategory>("WC", LayCategory.暗配);
                    }
                    else if (!String.IsNullOrEmpty(this._floorLayTyp))
                    {
                        if (this._floorLayCategory == LayCategory.明配)
                            return new KeyValuePair<string, LayCategory>("WE", LayCategory.明配);
                        else
                            return new KeyValuePair<string, LayCategory>("WC", LayCategory.暗配);
                    }
                    break;
                default:
                    // Any other location returns a pair with a null string and the enum's zero
                    // value.
                    return default(KeyValuePair<string, LayCategory>);
            }

            // Reached only when all three locations are empty; for example, a _layType of 'AB,CD'
            // whose tokens were all unrecognised gives ('AB,CD', 未定义).
            return new KeyValuePair<string, LayCategory>(this._layType, LayCategory.未定义);
            #endregion
        }

        /// <summary>
        /// 获取配线的截面积，若配线规格中包含芯数，该规格不计算在内。
        /// </summary>
        /// <param name="wiringSize">配线规格</param>
        /// <returns>截面积</returns>
        private double GetWiringArea(string wiringSize)
        {
            // A plain number is the area itself: '2.5' gives 2.5.
            if (NetExtension.StringOperate.IsNumeric(wiringSize))
            {
                return Convert.ToDouble(wiringSize);
            }
            else
            {
                // A core count, one separator and then the area: '3*50' gives 50 and '2*2.5' gives
                // 2.5.
                Match tmpMatch = Regex.Match(wiringSize, @"^\d+\D(?<A>\d+(\.\d+)?)$");
                if (tmpMatch.Success)
                    return Convert.ToDouble(tmpMatch.Groups["A"].Value);

                // A main group plus one extra conductor group: '3*50+1*25' gives 50, the main
                // group's area.
                tmpMatch = Regex.Match(wiringSize, @"^\d+\D(?<A>\d+(\.\d+)?)\+\d+\D\d+(\.\d+)?$");
                if (tmpMatch.Success)
                    return Convert.ToDouble(tmpMatch.Groups["A"].Value);
            }
            // Anything else gives 0, for example '4*35+2*16+1*10', which has two extra groups.
            return 0;
        }
        #endregion
    }

    #region 通风空调系统类
    /// <summary>
    /// 通风空调工程项目的系统类。
    /// </summary>
    public class HvacProjectSystem : PlumbingProjectSystem
    {
        /// <summary>
        /// 获取或设置专业类型。
        /// </summary>
        /// <remarks>
        /// 指定非通风空调专业将引发异常；
        /// 实质上该方法调用了基类的<see cref="PlumbingProjectSystem.SetSpeciality"/>。
        /// </remarks>
        [Category("常规")]
        [DisplayName("专业类型")]
        [Description("指示当前系统所属的专业类型，该值根据系统类型自动指定。")]
        [PropertyOrder(2)]
        public override AzSpecialityType SpecialityType
        {
            get
            {
                return base.SpecialityType;
            }
            set
            {
                // Assigning the current speciality does nothing, so no material update is
                // triggered.
                if (value == base.SpecialityType)
                    return;

                // Only 通风空调 specialities are accepted; others throw and change nothing.
                if (ComponentMethod.GetSpecialityCategoryByType(value) == AzSpecialityCategory.通风空调)
                {
                    // SystemType is captured before SetSpeciality, which may change it, so
                    // UpdateMaterialBySystem receives both the previous and the resulting system
                    // type.
                    var tmpLastSystemType = this.SystemType;
                    this.SetSpeciality(value);
                    this.UpdateMaterialBySystem(tmpLastSystemType, this.SystemType);
                }
                else
                {
                    throw new Exception("专业“" + value.ToString() + "”不属于通风空调！");
                }
            }
        }

        /// <summary>
        /// 获取系统所属构件的材质信息。
        /// </summary>
        [DisplayName("材质")]
        [Description("指示当前系统所属的构件的材质信息。")]
        [TypeConverter(typeof(HvacSystemMaterialList))]
        public override string Material
        {
            // Overridden only to attach the HvacSystemMaterialList converter and display
            // attributes; reads and writes go straight to the base.
            get
            {
                return base.Material;
            }
            set
            {
                base.Material = value;
            }
        }

        /// <summary>
        /// 通风管道的压力等级。
        /// </summary>
        [DisplayName("压力等级")]
        [Description("指示风管压力等级。")]
        public AirDuctPressureLevel PressureLevel { get; set; }

        #region 构造函数
        /// <summary>
        /// 使用指定的系统管理器对象和系统名称初始化一个新的系统对象。
        /// </summary>
        /// <param name="systemManager">系统管理器</param>
        /// <param name="systemName">系统名称</param>
        /// <param name="id">系统Id</param>
        public HvacProjectSystem(AzSystemManager systemManager, string systemName, int id = 0)
            : base(systemManager, systemName, id)
        {
            // The public constructor sets material and IsHanger but not PressureLevel, which keeps
            // the enum's zero value unless assigned later.
            base.Material = "镀锌钢板";
            this.IsHanger = true;
        }

        /// <summary>
        /// 使用指定的系统管理器对象和系统名称初始化一个新的系统对象。
        /// </summary>
        /// <param name="systemManager">系统管理器</param>
        internal HvacProjectSystem(AzSystemManager systemManager)
            : base(systemManager)
        {
            // The internal constructor starts with 中压.
            this.PressureLevel = AirDuctPressureLevel.中压;
        }

        protected HvacProjectSystem()
        {
            // Used by Clone; SetSpeciality is called directly rather than through the
            // SpecialityType setter, so UpdateMaterialBySystem is not run here.
            this.PressureLevel = AirDuctPressureLevel.中压;
            this.SetSpeciality(AzSpecialityType.空调风);
            this.SystemType = AzSystemType.送风;
        }
        #endregion

        /// <summary>
        /// 克隆一个与当前系统参数完全相等的新系统。
        /// </summary>
        /// <returns>克隆的新系统对象</returns>
        /// <remarks>
        /// 为了区分，若要强制克隆一个新的系统对象，调用此方法。
        /// </remarks>
        public override AzSystemBase Clone()
        {
            // Built with the protected constructor, then CopyFrom copies the base chain and
            // PressureLevel.
            HvacProjectSystem tmpResult = new HvacProjectSystem();
            tmpResult.CopyFrom(this);
            return tmpResult;
        }

        /// <summary>
        /// 从指定的系统对象复制系统的各个参数值。
        /// </summary>
        /// <param name="otherSystem">参照对象</param>
        public override void CopyFrom(AzSystemBase otherSystem)
        {
            #region 代码
            base.CopyFrom(otherSystem);

            // A source that is not HVAC only has its base part copied.
            if (otherSystem is HvacProjectSystem == false)
            {
                return;
            }
            HvacProjectSystem _other = (HvacProjectSystem)otherSystem;

            this.PressureLevel = _other.PressureLevel;
            #endregion
        }

        /// <summary>
        /// 以XML数据节点对象初始化该系统的各个属性值。
        /// </summary>
        /// <param name="nodeData">XML数据节点对象</param>
        public override void ReadFromXml(XmlElement nodeData)
        {
            #region 代码
            base.ReadFromXml(nodeData);

            AirDuctPressureLevel tmpValue;
            // A missing or unknown PressureLevel attribute falls back to 中压, the value set by the
            // internal and protected constructors.
            if (Enum.TryParse(nodeData.GetAttribute("PressureLevel"), out tmpValue))
                this.PressureLevel = tmpValue;
            else
                this.PressureLevel = AirDuctPressureLevel.中压;
            #endregion
        }

        /// <summary>
        /// 在指定的XML数据节点类中显式各个属性。
        /// </summary>
        /// <param name="nodeParent">XML数据节点对象</param>
        protected internal override XmlElement WriteToXml(XmlElement nodeParent)
        {
            #region 代码
            XmlElement nodeSystem = base.WriteToXml(nodeParent);

            // Written after the base attributes and read back by ReadFromXml under the same name.
            nodeSystem.SetAttribute("PressureLevel", this.PressureLevel.ToString());
            return nodeSystem;
            #endregion
        }
    }
    #endregion
}
