/*
 * Models an equalizing ring as a line component. The constructor sets a default name, a unit of 米
 * and the 防雷接地 system. The system type changes only when the new system belongs to the 电气工程
 * category. The unit is written to and read from the string property dictionary under the key
 * 计量单位.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using RaldaZa.AzBase3D.AzTypeConvert;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component.Renderer.Geometry;
using RaldaZa.NetExtension;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    ///     防雷接地工程中的“均压环”构件
    /// </summary>
    public class EqualizingRing : LineComponent
    {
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
                // A system outside the electrical category is ignored without an exception, and
                // the previous system type is kept.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) ==
                    AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }
        /// <summary>
        ///     计量单位
        /// </summary>
        [Category("其它")]
        [DisplayName("均压环")]
        [Description("指示均压环构件的计量单位。")]
        public EqualizingRingUnit Unit { get; set; }

        /// <summary>
        ///     创建一个空的构件对象
        /// </summary>
        public EqualizingRing() : base(AzComponentType.均压环)
        {
            base.Name = "均压环 40*4镀锌扁钢";
            this.Unit = EqualizingRingUnit.米;
            // Writes through base.SystemType, so the category filter in the override above is not
            // applied to this default.
            base.SystemType = AzSystemType.防雷接地;
        }

        /// <summary>
        ///     获取构成该构件各属性的字符串值
        /// </summary>
        /// <returns>构成构件各属性值的字符串列表</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicResult = base.GetComponentProperty();
            // Dictionary.Add throws if the base dictionary already holds a 计量单位 key.
            dicResult.Add("计量单位", this.Unit.ToString());
            return dicResult;
        }

        /// <summary>
        ///     初始化构件属性值
        /// </summary>
        /// <param name="dicProperty">构件属性默认值列表</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            // If the key is missing or the text does not parse as an EqualizingRingUnit, Unit
            // keeps its current value. Enum.TryParse also accepts numeric text, so "0" parses as
            // well as a member name.
            if (dicProperty.TryGetValue("计量单位", out string vTmp) &&
                Enum.TryParse(vTmp, out EqualizingRingUnit vEnum))
            {
                this.Unit = vEnum;
            }
        }
    }
}
