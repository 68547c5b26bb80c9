/*
 * Extends general wiring with a metal flexible tube held in _pipe. The speciality, system,
 * superelevation and endpoint setters first run GeneralWiring's overrides, which update the
 * wirings, and then copy the stored value to the tube. The name appends the tube model to the
 * wiring mark text. Ordering compares the tube before the wirings. The property dictionary adds
 * the tube model and length range, and system adjustment sets the tube diameter after the wiring
 * adjustments.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using RaldaZa.AzBase3D.AzTypeConvert;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component.Renderer;
using RaldaZa.AzBase3D.Component.Renderer.Geometry;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.TypeConvert;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 三维图形中的线状构件
    /// </summary>
    public class MetalPipeWiring : GeneralWiring, ILengthRange
    {
        /// <summary>
        /// 构件的名称
        /// </summary>
        [Category("通用设置")]
        [DisplayName("构件名称")]
        [Description("指示金属软管配线的构件名称文本值。")]
        public override string Name
        {
            get
            {
                // When both models are empty the name is "", without the "/" and tube suffix.
                // Otherwise it has the form mark text + "/" + PipeModel.
                if (string.IsNullOrEmpty(this.WiringModel1) && string.IsNullOrEmpty(this.WiringModel2))
                {
                    return "";
                }

                return StringOperate.GetWiringMarkText(this.WiringModel1, this.WiringModel2,
                           this.WiringCount1, this.WiringCount2) +
                       "/" + PipeModel;
            }
            // The name is computed, so every assignment throws.
            set =>
                throw new Exception("“金属软管配线”类型的构件不允许修改构件名称！");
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
                // base.SpecialityType is GeneralWiring's override, so the wirings are updated
                // before the tube.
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
                    // This also works while GeneralWiring's constructor assigns SystemType,
                    // because field initializers such as _pipe's run before the base constructor.
                    this._pipe.SystemType = base.SystemType;
                }
            }
        }

        /// <summary>
        /// 电器配管的类型
        /// </summary>
        private readonly MetalFlexibleTube _pipe = new MetalFlexibleTube();
        /// <summary>
        /// 获取配线的金属软管对象
        /// </summary>
        [Browsable(false)]
        public MetalFlexibleTube Pipe
        {
            get => this._pipe;
        }

        /// <summary>
        /// 金属软管规格
        /// </summary>
        [Category("配管")]
        [DisplayName("金属软管规格")]
        [Description("指示金属软管的材质规格信息，格式如：PVC16。")]
        public string PipeModel
        {
            get => this._pipe.Name;
            // The value is passed straight to the tube, and any normalization is left to the tube.
            set => this._pipe.Name = value;
        }
        /// <summary>
        /// 金属软管的长度范围
        /// </summary>
        [Category("配管")]
        [DisplayName("金属软管长度")]
        [Description("指示金属软管的单根长度信息。")]
        public string LengthRange
        {
            get => this._pipe.LengthRange;
            set => this._pipe.LengthRange = value;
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
                // The base chain updates the wirings, and then the tube copies the stored value.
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
                // Keeps the tube's start point equal to the component's. EndPoint below does the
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
        public MetalPipeWiring() : base(AzComponentType.金属软管配线)
        {
            // Copies the component's initial endpoints into the tube so all parts start aligned.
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
                MetalPipeWiring metalPipeWiring = (MetalPipeWiring)other;
                // The tube comparison comes first. A tie goes to GeneralWiring.CompareTo, which
                // compares the wirings and then the names.
                int result = this._pipe.CompareTo(metalPipeWiring._pipe);
                if (result == 0)
                    result = base.CompareTo(other);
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
            Dictionary<string, string> dicResult = base.GetComponentProperty();
            // The keys are added to the dictionary built by GeneralWiring, so they must not
            // already be present there.
            dicResult.Add("配管规格", PipeModel);
            dicResult.Add("长度范围", LengthRange);
            return dicResult;
        }

        public override string GetDisplayName()
        {
            // extend collects ",length" and ",超高" parts, and Substring(1) drops the leading comma.
            // For example, a length range "X" on a superelevated component gives "Name(X,超高)", and
            // with neither the plain name is returned.
            string extend = "";
            if (this.LengthRange.Length > 0)
                extend = $"{extend},{this.LengthRange}";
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
            // The wiring keys are read by the base first, and the tube model and length range are
            // then set from their own keys.
            base.InitComponentProperty(dicProperty);
            if (dicProperty.TryGetValue("配管规格", out string str))
            {
                this.PipeModel = str;
            }
            if (dicProperty.TryGetValue("长度范围", out str))
            {
                this.LengthRange = str;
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
            // A false from the base chain or a non-electrical system stops the method before the
            // tube is touched.
            if (!base.ModifyBySystem(systemData))
            {
                return false;
            }
            if (!(systemData is ElectricProjectSystem system))
            {
                return false;
            }

            // Only the diameter comes from the system, and the tube model is left as it is.
            this._pipe.Diameter = system.PipeDiameter;
            return true;
        }

    }
}
