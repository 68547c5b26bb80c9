/*
 * Represents a flexible metal conduit whose name carries its diameter. The Name setter reads the
 * number from group C of AzRegex.RgxPipeName, and the Diameter setter rewrites the first
 * AzRegex.RgxDiameter match in the name, using group B as a prefix. Diameters are rounded to three
 * decimals and must be positive. A length-range label and the superelevation flag are appended to
 * the display name, and the diameter and length range travel through the property dictionary under
 * their own keys.
 */
using System;
using System.Collections.Generic;
using RaldaZa.AzBase3D.AzTypeConvert;
using RaldaZa.AzBase3D.BaseData;
using System.ComponentModel;
using System.Text.RegularExpressions;

namespace RaldaZa.AzBase3D.Component
{
    public class MetalFlexibleTube : LineComponent, ILengthRange
    {
        #region 属性
        [Category("通用设置")] 
        [DisplayName("构件名称")]
        [Description("指示金属软管名称标识文本。")]
        public override string Name
        {
            get { return base.Name; }
            set
            {
                value = value.Trim();
                Match mh = AzRegex.RgxPipeName.Match(value);
                // A non-matching name or a diameter of zero or less throws, leaving the previous
                // name and diameter in place.
                if (mh.Success)
                {
                    double diameter = Math.Round(double.Parse(mh.Groups["C"].Value), 3);
                    if (diameter > 0)
                    {
                        _diameter = diameter;
                        base.Name = value;
                    }
                    else
                        throw new Exception("金属软管管径值必须为大于0的数值！");
                }
                else
                    throw new Exception("金属软管的构件名称输入不合法，名称格式如：金属软管 Φ18.1！");
            }
        }

        [Category("通用设置")]
        [Description("指示构件所属的系统类型")]
        [DisplayName("系统类型")]
        [Browsable(true)]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程)
                    base.SystemType = value;
            }
        }

        private double _diameter = 16;
        [Category("尺寸")]
        [DisplayName("管径(mm)")]
        [Description("指示金属软管的管径值，单位:mm")]
        public double Diameter
        {
            get { return _diameter; }
            set
            {
                value = Math.Round(value, 3);
                if (value > 0)
                {
                    Match mh = AzRegex.RgxPipeName.Match(base.Name);
                    // Replace with a count of 1 rewrites only the first RgxDiameter match,
                    // substituting group B's text followed by the new rounded value.
                    base.Name = AzRegex.RgxDiameter.Replace(base.Name, mh.Groups["B"].Value + value.ToString(), 1);
                    _diameter = value;
                }
                else
                    throw new Exception("金属软管的管径值必须大于0！");
            }
        }

        private string _lengthRange = "0.5m以内";
        [Category("尺寸")]
        [DisplayName("管长")]
        [Description("指示金属软管的单根长度类型。")]
        public string LengthRange
        {
            get { return _lengthRange; }
            // Null or whitespace-only input is stored as an empty string, which GetDisplayName
            // treats as no range.
            set { _lengthRange = string.IsNullOrWhiteSpace(value) ? "" : value.Trim(); }
        }
        #endregion

        public MetalFlexibleTube()
            : base(AzComponentType.金属软管)
        {
            // The default name's Φ16 matches the field's default of 16.
            SetComponentName("金属软管 Φ16");
        }

        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("管径(mm)", Diameter.ToString());
            dicProperty.Add("长度范围", _lengthRange);
            return dicProperty;
        }

        public override string GetDisplayName()
        {
            string str = "";
            if (_lengthRange.Length > 0) str = _lengthRange;
            // With range 0.5m以内 and superelevation set, the result is 金属软管 Φ16(0.5m以内,超高); with
            // neither, the bare name is returned.
            if (SuperElevation) str += str.Length == 0 ? "超高" : ",超高";
            if (str.Length > 0) return Name + "(" + str + ")";
            else return Name;
        }

        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            string strProperty;
            if (dicProperty.TryGetValue("管径(mm)", out strProperty))
            {
                // Fields are written directly, so the name is not resynced; a failed parse stores
                // 0, and the range text is kept untrimmed.
                double.TryParse(strProperty, out _diameter);
            }
            if (dicProperty.TryGetValue("长度范围", out strProperty))
            {
                _lengthRange = strProperty;
            }
        }


        public override bool ModifyBySystem(AzSystemBase systemData)
        {
            // The base check runs first, then the cast to ElectricProjectSystem, then PipeDiameter
            // is assigned through the setter, which also rewrites the name.
            if (!base.ModifyBySystem(systemData))
                return false;
            BaseData.ElectricProjectSystem eSystem = systemData as ElectricProjectSystem;
            if (eSystem == null)
                return false;
            Diameter = eSystem.PipeDiameter;
            return true;
        }
    }
}
