/*
 * Defines an air conditioning unit as a point component limited to systems of the 空调风 speciality.
 * Values of other specialities are dropped by the setter without error. The constructor writes
 * base.SystemType directly to start at 排风. Loading runs the base InitComponentProperty and then
 * reapplies name, system type and 超高 here. Saving returns the base dictionary unchanged.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 表示空调机组类。
    /// </summary>
    public class AirCondtionUnit : PointComponent
    {
        /// <summary>
        /// 获取或设置构件隶属的系统类型。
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
                // A rejected value leaves the current system type in place, and no exception is
                // raised.
                if (ComponentMethod.GetSpecialityTypeBySystem(value) == AzSpecialityType.空调风)
                {
                    base.SystemType = value;
                }
            }
        }
        /// <summary>
        /// 构造函数。创建一个空调机组对象。
        /// </summary>
        public AirCondtionUnit()
            : base(AzComponentType.空调机组)
        {
            // The base property is used so the default 排风 does not pass through the speciality
            // check.
            base.SystemType = AzSystemType.排风;
        }

        /// <summary>
        /// 获取构件属性字符串。
        /// </summary>
        /// <returns>构件属性字符串。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            return base.GetComponentProperty();
        }

        /// <summary>
        /// 从构件属性字符串中初始化构件属性。
        /// </summary>
        /// <param name="dicProperty">用于初始化构件属性的字符串。参见GetComponentProperty函数的返回值类型。</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            if (dicProperty.ContainsKey("构件名称"))
            {
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Enum.Parse throws on unknown text. A known member from another speciality is
                // ignored by the setter.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }

            bool bAttribute;
            if (dicProperty.ContainsKey("超高") && Boolean.TryParse(dicProperty["超高"], out bAttribute))
            {
                SuperElevation = bAttribute;
            }
        }
    }
}
