/*
 * Models a lightning-protection network as a line component whose lay type is inferred from
 * keywords in the name when Name is assigned. A name containing 折板 gives 沿折板, and a name
 * containing 混凝土 or 砼 gives 沿混凝土块. Any other name leaves the lay type unchanged. The system type
 * accepts only electrical systems, and the lay type is written to and read from the property
 * dictionary under 敷设方式.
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
    ///     防雷接地工程中的“避雷网”构件
    /// </summary>
    public class ThunderProtectNetwork : LineComponent
    {
        /// <summary>
        /// 构件的名称
        /// </summary>
        [Category("通用设置")]
        [Description("与构件关联的名称标识文本")]
        [DisplayName("构件名称")]
        public override string Name
        {
            get => base.Name;
            set
            {
                base.Name = value;
                // The test is made on the value the base stored. A name containing both keywords
                // yields 沿折板, because that branch is checked first.
                if (base.Name.Contains("折板"))
                {
                    this.LayType = "沿折板";
                }
                else if (base.Name.Contains("混凝土") || base.Name.Contains("砼"))
                {
                    this.LayType = "沿混凝土块";
                }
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
                // A non-electrical system is ignored, and the previous system type stays.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) ==
                    AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 避雷网的敷设方式
        /// </summary>
        [Category("其它")]
        [DisplayName("敷设方式")]
        [Description("指示避雷网敷设方式，从沿折板、沿混凝土块中取值。")]
        [TypeConverter(typeof(ThunderNetworkLayTypeList))]
        [DefaultValue("沿折板")]
        public string LayType
        {
            get => this._layType;
            // Whitespace is trimmed from the value, which must not be null.
            set => this._layType = value.Trim();
        }


        /// <summary>
        /// 避雷网的敷设方式
        /// </summary>
        private string _layType = "沿折板";

        /// <summary>
        ///     创建一个空的构件对象
        /// </summary>
        public ThunderProtectNetwork() : base(AzComponentType.避雷网)
        {
            // Assigned through base.Name, so the keyword inference is not run and LayType keeps
            // its 沿折板 field default.
            base.Name = "避雷网 φ12镀锌圆钢";
            base.SystemType = AzSystemType.防雷接地;
        }

        /// <summary>
        ///     获取构成该构件各属性的字符串值
        /// </summary>
        /// <returns>构成构件各属性值的字符串列表</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicResult = base.GetComponentProperty();
            dicResult.Add("敷设方式", this.LayType);
            return dicResult;
        }

        /// <summary>
        ///     初始化构件属性值
        /// </summary>
        /// <param name="dicProperty">构件属性默认值列表</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            // This runs after base.InitComponentProperty, so an explicit 敷设方式 entry wins over any
            // lay type inferred by the Name setter earlier in the same call.
            if (dicProperty.TryGetValue("敷设方式", out string vTmp))
            {
                this.LayType = vTmp;
            }
        }
    }
}
