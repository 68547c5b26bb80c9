/*
 * Models a groove cut for a pipe, whose component name and diameter are kept in step through the A
 * group of AzRegex.RgxGrooveName. Setting the name parses the diameter out of it, and setting the
 * diameter splices the number back into the name. Diameters are rounded to four decimals and must
 * be positive. ModifyBySystem copies the pipe diameter from an electrical project system through
 * the same setter.
 */
using System;
using System.Collections.Generic;
using RaldaZa.AzBase3D.AzTypeConvert;
using RaldaZa.AzBase3D.BaseData;
using System.ComponentModel;
using System.Text.RegularExpressions;

namespace RaldaZa.AzBase3D.Component
{
    public class Groove : LineComponent
    {
        #region 属性

        [Category("通用设置")]
        [Description("与构件关联的名称标识文本")]
        [DisplayName("构件名称")]
        public override string Name
        {
            get { return base.Name; }
            set
            {
                value = value.Trim();
                // A name with no recognisable diameter, or one that parses to zero or less, throws
                // and leaves both the name and the diameter unchanged.
                Match mh = AzRegex.RgxGrooveName.Match(value);
                if (mh.Success)
                {
                    double diameter = Math.Round(double.Parse(mh.Groups["A"].Value), 4);
                    if (diameter > 0)
                    {
                        _diameter = diameter;
                        base.Name = value;
                    }
                    else
                        throw new Exception("刨沟管径值必须为大于0的数值！");
                }
                else
                    throw new Exception("无法从刨沟构件名称中识别处管径尺寸，刨沟名称格式如：刨沟(混凝土墙) DN16、砖墙刨沟18！");
            }
        }

        private double _diameter = 16;
        [Category("尺寸")]
        [Description("刨沟截面公称直径,单位:mm")]
        [DisplayName("公称直径(mm)")]
        public double Diameter
        {
            get { return _diameter; }
            set
            {
                value = Math.Round(value, 4);
                if (value > 0)
                {
                    // The name is kept in step by locating the diameter text matched by the "A" group
                    // of AzRegex.RgxGrooveName and splicing in the new value, e.g. "刨沟(砖结构) DN16"
                    // set to 20 becomes "刨沟(砖结构) DN20".
                    Match mh = AzRegex.RgxGrooveName.Match(base.Name);
                    // When the current name does not match, only the field changes and the name
                    // keeps its old number.
                    if (mh.Success)
                    {
                        Group grp = mh.Groups["A"];
                        base.Name = base.Name.Substring(0, grp.Index) + value.ToString() + base.Name.Substring(grp.Index + grp.Length);
                    }
                    // The field is updated after the name splice.
                    _diameter = value;
                }
                else
                    throw new Exception("刨沟管径值不能小于0！");
            }
        }
        #endregion

        public Groove()
            : base(AzComponentType.刨沟)
        {
            // Assigned through base.Name, which bypasses the parsing setter; the field's default
            // of 16 matches the DN16 here.
            base.Name = "刨沟(砖结构) DN16";
        }

        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("公称直径(mm)", _diameter.ToString());
            return dicProperty;
        }

        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            string strProperty;
            if (dicProperty.TryGetValue("公称直径(mm)", out strProperty))
            {
                // Writes the field without touching the name; an unparseable string makes TryParse
                // store 0.
                double.TryParse(strProperty, out _diameter);
            }
        }

        public override bool ModifyBySystem(AzSystemBase systemData)
        {
            // Fails when the base rejects the system or the system is not an
            // ElectricProjectSystem; a non-positive PipeDiameter makes the Diameter setter throw.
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
