/*
 * Describes a busbar line component whose cross-section is either rectangular (width and height)
 * or round (diameter). The dimension setters keep the two forms from coexisting and record the
 * shape in CrosSection. The system type accepts only values in the 电气工程 speciality. The install
 * location is the one extra value this class adds to the property dictionary shared with
 * LineComponent.
 */
using System;
using System.Collections.Generic;
using RaldaZa.AzBase3D.AzTypeConvert;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.Component
{
    public class Busbar : LineComponent
    {
        #region 属性

        [Category("通用设置")]
        [Description("指示构件所属的系统类型")]
        [DisplayName("系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Values outside the 电气工程 speciality are ignored without an error, so the previous
                // system type stays in place.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程)
                    base.SystemType = value;
            }
        }

        private ushort _width = 0;
        [Category("尺寸")]
        [Description("母线宽度,如为圆形此属性值为0,单位为:mm")]
        [DisplayName("宽度(mm)")]
        public ushort Width
        {
            get { return _width; }
            set
            {
                _width = value;
                // Any width assignment marks the shape rectangular, but the diameter is cleared
                // only once both sides are positive: after Diameter = 25, Width = 40 keeps 25, and
                // a later Height = 4 zeroes it.
                _crosSection = "矩形";
                if (_width > 0 && _height > 0)
                    _diameter = 0;
            }
        }

        private ushort _height = 0;
        [Category("尺寸")]
        [Description("母线宽度高度,如为圆形此属性值为0,单位为:mm")]
        [DisplayName("高度(mm)")]
        public ushort Height
        {
            get { return _height; }
            set
            {
                _height = value;
                if (_width > 0 && _height > 0)
                    _diameter = 0;
            }
        }

        private ushort _diameter = 0;
        [Category("尺寸")]
        [Description("圆形母线公称直径,如为矩形该属性值为0,单位为:mm")]
        [DisplayName("公称直径(mm)")]
        public ushort Diameter
        {
            get { return _diameter; }
            set
            {
                _diameter = value;
                // The shape switches to round even for 0, while width and height are cleared only
                // for a positive diameter.
                _crosSection = "圆形";
                if (value > 0)
                {
                    _height = 0;
                    _width = 0;
                }
            }
        }

        private string _crosSection = "矩形";
        [Category("其它")]
        [Description("母线截面形状")]
        [DisplayName("截面形状")]
        public string CrosSection
        {
            get { return _crosSection; }
        }

        private string _location = "";
        [Category("其它")]
        [DisplayName("安装位置")]
        [Description("指示接地母线的安装位置，从室内、室外中取值。")]
        [TypeConverter(typeof(PipeLocationList))]
        [DefaultValue("")]
        public string Location
        {
            get { return _location; }
            set
            {
                _location = value.Trim();
            }
        }
        #endregion

        public Busbar()
            : base(AzComponentType.母线)
        {
        }

        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            // Dictionary.Add throws if the base dictionary already holds this key.
            dicProperty.Add("安装位置", Location);
            return dicProperty;
        }

        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            string strProperty;
            if (dicProperty.TryGetValue("安装位置", out strProperty))
                _location = strProperty;
        }
    }
}
