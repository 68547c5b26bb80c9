/*
 * Models wiring run in an electrical pipe, held in _pipe. The speciality, system, superelevation
 * and endpoint setters update the wirings through GeneralWiring and then the pipe. A lay code
 * string, "CC" by default, is kept separately from the wirings' enum lay type: "CT" maps to 桥架 and
 * any other code to 普通. The name appends the pipe model, and the lay category, paint and hanger
 * flags are stored on the pipe. ModifyBySystem sets the pipe model and paint flag from the system,
 * and picks ceiling, floor or wall defaults from an analysis of the current lay code.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using RaldaZa.AzBase3D.AzTypeConvert;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component.Renderer.Geometry;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.TypeConvert;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 三维图形中的线状构件
    /// </summary>
    public class WiringPipe : GeneralWiring
    {
        /// <summary>
        /// 构件的名称
        /// </summary>
        [Category("通用设置")]
        [DisplayName("构件名称")]
        [Description("指示配线配管的构件名称文本值。")]
        public override string Name
        {
            get
            {
                // Both models empty gives "". Otherwise the name is mark text + "/" + PipeModel.
                if (string.IsNullOrEmpty(this.WiringModel1) && string.IsNullOrEmpty(this.WiringModel2))
                {
                    return "";
                }

                return StringOperate.GetWiringMarkText(this.WiringModel1, this.WiringModel2,
                    this.WiringCount1, this.WiringCount2) +"/" + PipeModel;
            }
            // The name is computed, so every assignment throws.
            set =>
                throw new Exception("“配线配管”类型的构件不允许修改构件名称！");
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
                // GeneralWiring's override updates the wirings first, and then the pipe takes the
                // stored value.
                base.SpecialityType = value;
                this._pipe.SpecialityType = base.SpecialityType;
            }
        }
        /// <summary>
        /// 构件的系统类型
        /// </summary>
        [Category("通用设置")]
        [Description("指示构件所属的系统类型")]
        [DisplayName("系统类型")]
        public override AzSystemType SystemType
        {
            get => base.SystemType;
            set
            {
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) ==
                    AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                    // This is also reached from GeneralWiring's constructor; _pipe is already set
                    // because field initializers run before the base constructor.
                    this._pipe.SystemType = base.SystemType;
                }
            }
        }
        /// <summary>
        /// The code text is the source for the enum lay type, not the other way round. Setting the
        /// inherited LayType enum directly leaves this code unchanged.
        /// </summary>
        private string _layType = "CC";
        /// <summary>
        /// 获取或设置配线配管的敷设方式字符串
        /// </summary>
        [Category("配管")]
        [DisplayName("敷设方式")]
        [Description("指示配线配管的敷设方式，格式如：CC。")]
        [DefaultValue("CC")]
        public string LayType
        {
            get => this._layType;
            set
            {
                // The code is trimmed and upper-cased, so " ct " becomes "CT". The value must not
                // be null.
                this._layType = value.Trim().ToUpper();
                switch (this._layType)
                {
                    case "CT"://桥架敷设
                        // base.LayType is GeneralWiring's enum property, which writes to both
                        // wirings.
                        base.LayType = WiringLayType.桥架;
                        break;
                    default:
                        // Every other code, including "" and "CC", maps to 普通.
                        base.LayType = WiringLayType.普通;
                        break;
                }
            }
        }
        

        /// <summary>
        /// 电器配管的类型
        /// </summary>
        private readonly ElectricPipe _pipe = new ElectricPipe();
        /// <summary>
        /// 获取配线配管的配管类型
        /// </summary>
        [Browsable(false)]
        public ElectricPipe Pipe
        {
            get => this._pipe;
        }

        /// <summary>
        /// 获取或设置配管的规格定义字符串
        /// </summary>
        [Category("配管")]
        [DisplayName("配管规格")]
        [Description("指示配管的材质规格信息，格式如：PVC16。")]
        public string PipeModel
        {
            get => this._pipe.Name;
            set => this._pipe.Name = value;
        }

        /// <summary>
        /// 配管构件的敷设类型
        /// </summary>
        [Category("配管")]
        [DisplayName("敷设类别")]
        [Description("指示配线配管的敷设类别，分为明配、暗配。")]
        [DefaultValue(LayCategory.暗配)]
        public LayCategory LayCategory
        {
            get => this._pipe == null ? LayCategory.未定义 : this._pipe.LayCategory;
            set
            {
                if (this._pipe == null)
                    return;
                // Stored on the pipe. GetDisplayName shows the category unless it is 未定义.
                this._pipe.LayCategory = value;
            }
        }
        /// <summary>
        /// 配管是否刷漆
        /// </summary>
        [Category("配管")]
        [DisplayName("配管刷漆")]
        [Description("指示配管是否要计算刷漆。")]
        [TypeConverter(typeof(YesNoConvert))]
        [DefaultValue(false)]
        public bool IsPaint
        {
            get => this._pipe == null ? false : this._pipe.IsPaint;
            set
            {
                if (this._pipe == null) return;
                this._pipe.IsPaint = value;
            }
        }
        /// <summary>
        /// 配管是否吊架
        /// </summary>
        [Category("配管")]
        [DisplayName("配管吊架")]
        [Description("指示配管是否要计算吊架。")]
        [TypeConverter(typeof(YesNoConvert))]
        [DefaultValue(false)]
        public bool IsHanger
        {
            get => this._pipe == null ? false : this._pipe.IsHanger;
            set
            {
                if (this._pipe == null) return;
                this._pipe.IsHanger = value;
            }
        }
        /// <summary>
        /// 是否超高的属性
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
                base.SuperElevation = value;
                // The base chain updates the wirings, and then the pipe copies the stored value.
                this._pipe.SuperElevation = base.SuperElevation;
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
                base.StartPoint = value;
                // Keeps the pipe's start point equal to the component's. EndPoint below does the
                // same for the end point.
                this._pipe.StartPoint = base.StartPoint;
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
                this._pipe.EndPoint = base.EndPoint;
            }
        }
        
        /// <summary>
        /// 构造一个空的构件对象
        /// </summary>
        public WiringPipe() : base(AzComponentType.配线配管)
        {
            // Copies the component's initial endpoints into the pipe.
            this._pipe.StartPoint = base.StartPoint;
            this._pipe.EndPoint = base.EndPoint;
        }

        /// <summary>
        /// 比较两个同类对象的大小
        /// </summary>
        /// <param name="other">比较的同类构件对象</param>
        /// <returns>大小关系</returns>
        public override int CompareTo(AzComponent other)
        {
            if (this.ComponentType == other.ComponentType)
            {
                WiringPipe wiringPipe = (WiringPipe)other;
                // The pipe comparison comes first. A tie goes to GeneralWiring.CompareTo, which
                // compares the wirings and then the names.
                int result = this._pipe.CompareTo(wiringPipe._pipe);
                if (result == 0)
                    result = base.CompareTo(other);
                if (result == 0)
                    result = this.Name.CompareTo(other.Name);
                return result;
            }
            else
            {
                return base.CompareTo(other);
            }
        }

        /// <summary>
        /// 获取构成该构件各属性的字符串值
        /// </summary>
        /// <returns>构成构件各属性值的字符串列表</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicResult = base.GetComponentProperty();
            // The indexer replaces the enum text that GeneralWiring added under this key with the
            // code, for example "CT" instead of 桥架. Add would throw on the duplicate key.
            dicResult["敷设方式"] = this.LayType;//这个参数来自于GeneralWiring
            dicResult.Add("配管规格", this.PipeModel);
            dicResult.Add("敷设类别", this.LayCategory.ToString());
            // bool.ToString writes "True" or "False", which bool.TryParse in InitComponentProperty
            // reads back.
            dicResult.Add("是否刷漆", this.IsPaint.ToString());
            dicResult.Add("是否吊架", this.IsHanger.ToString());
            return dicResult;
        }
        /// <summary>
        /// 获取构件名称
        /// </summary>
        /// <returns></returns>
        public override string GetDisplayName()
        {
            // With category 明配 on a superelevated component, extend is ",明配,超高", and the method
            // returns "Name(明配,超高)".
            string extend = "";
            if (this.LayCategory != LayCategory.未定义)
                extend =$"{extend},{this.LayCategory.ToString()}";
            if (this.SuperElevation)
                extend += ",超高";
            if (extend.Length == 0)
                return this.Name;
            else
                return this.Name + "(" + extend.Substring(1) + ")";
        }

        /// <summary>
        /// 初始化构件属性值
        /// </summary>
        /// <param name="dicProperty">构件属性默认值列表</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // GeneralWiring first reads 敷设方式 as enum text. The code setter below then overwrites
            // that enum from the code.
            base.InitComponentProperty(dicProperty);
            // The pipe reads the same dictionary before the explicit pipe keys below override it.
            this._pipe.InitComponentProperty(dicProperty);
            if (dicProperty.TryGetValue("敷设方式", out string layType))
            {
                // The property setter trims and upper-cases the code and remaps the wirings' enum
                // lay type from it.
                this.LayType = layType;
                // Removes the entry from the caller's dictionary, so later readers of the same
                // dictionary no longer see it.
                dicProperty.Remove("敷设方式");
            }

            if (dicProperty.TryGetValue("配管规格", out string str))
                this.PipeModel = str;
            if (dicProperty.TryGetValue("敷设类别", out str))
                this._pipe.LayCategory = (LayCategory)Enum.Parse(typeof(LayCategory), str);
            if (dicProperty.TryGetValue("是否刷漆", out str) && bool.TryParse(str, out bool bv1))
                this._pipe.IsPaint = bv1;
            // When there is no parsable 是否吊架 entry, a pipe laid 明配 defaults to having a hanger.
            // Otherwise the hanger flag is left as it is.
            if (dicProperty.TryGetValue("是否吊架", out str) && bool.TryParse(str, out bv1))
                this._pipe.IsHanger = bv1;
            else if (this._pipe.LayCategory == LayCategory.明配)
                this._pipe.IsHanger = true;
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
            // The base chain applies the system's wiring settings. A false from it, or a
            // non-electrical system, stops the method before the pipe changes.
            if (!base.ModifyBySystem(systemData))
            {
                return false;
            }

            if (!(systemData is ElectricProjectSystem system))
            {
                return false;
            }

            // A pipe model containing 金属 is kept, and any other model is replaced by the system's
            // pipe model.
            if (!this.PipeModel.Contains("金属"))
            {
                this.PipeModel = system.PipeModel;
            }

            this.IsPaint = system.PipePainted;

            // The current code, before any change, is classified by location. Ceiling, floor and
            // wall each select their own pair of code and category from the system. Any other
            // location leaves both unchanged.
            var loc_cat = ComponentMethod.AnalyzeElecPipeLay(this._layType);
            switch (loc_cat.Key)
            {
                case LayLocation.Ceiling:
                    // Goes through the setter, so the wirings' enum lay type follows the new code.
                    this.LayType = system.CeilingLayType;
                    this.LayCategory = system.CeilingLayCategory;
                    break;
                case LayLocation.Floor:
                    this.LayType = system.FloorLayType;
                    this.LayCategory = system.FloorCategory;
                    break;
                case LayLocation.Wall:
                    this.LayType = system.WallLayType;
                    this.LayCategory = system.WallLayCategory;
                    break;
            }

            return true;
        }
    }
}
