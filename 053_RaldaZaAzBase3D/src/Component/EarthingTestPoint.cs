//******************************************************************
// 方法说明：避雷网接地测试点
//******************************************************************
using System;
using System.Collections.Generic;
using RaldaZa.NetExtension;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 避雷网接地测试点
    /// </summary>
    public class EarthingTestPoint : PointComponent
    {
        /// <summary>
        /// 构件所属的系统类型
        /// </summary>
        /// <value><c>EarthingTestPoint</c> 的系统类型</value>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get { return base.SystemType; }
            // The setter lets a value through only if its category, per
            // GetSpecialityCategoryBySystem, is 电气工程. Anything else is discarded without error.
            set { if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程) base.SystemType = value; }
        }

        /// <summary>
        /// 指示接地测试点的制作材料。
        /// </summary>
        [Category("其它")]
        [DisplayName("材质")]
        [Description("指示接地测试点的制作材料。")]
        public string Material
        {
            get { return _material; }
            // Trim is called on the incoming text, so assigning null throws a
            // NullReferenceException.
            set { _material = value.Trim(); }
        }
        /// <summary>
        /// Empty by default, so the 材质 entry is an empty string until a material is set.
        /// </summary>
        private string _material = "";


        /// <summary>
        /// 构造函数
        /// 避雷网接地测试点
        /// </summary>
        public EarthingTestPoint() : base(AzComponentType.避雷网接地测试点)
        {
            // Sets the initial 防雷接地 value on the base property, skipping the category check in the
            // override above.
            base.SystemType = AzSystemType.防雷接地;
        }

        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Creates the property dictionary from scratch with five keys. 超高 is stored as bool
            // text that InitComponentProperty can parse back.
            Dictionary<string, string> dicResult = new Dictionary<string, string>
            {
                {"构件名称", Name },
                {"构件类型", ComponentType.ToString() },
                {"系统类型", SystemType.ToString() },
                {"材质", Material },
                {"超高", SuperElevation.ToString() },
            };
            return dicResult;
        }
        /// <summary>
        /// 初始化构件属性。
        /// </summary>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // Each entry is read only if present, and missing entries leave members untouched. The
            // 构件类型 entry produced by GetComponentProperty is not consumed, as the type is fixed at
            // construction.
            if (dicProperty.ContainsKey("构件名称"))
            {
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Enum.Parse throws for a name that is not in AzSystemType. A parsed value outside
                // 电气工程 is then dropped by the filtering setter.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }
            if (dicProperty.ContainsKey("材质"))
            {
                // Stored directly in the field, so the text is not trimmed the way the Material
                // setter would trim it.
                _material = dicProperty["材质"];
            }
            // An entry that bool.TryParse cannot read is ignored, and SuperElevation is left as it
            // was.
            if (dicProperty.ContainsKey("超高") && bool.TryParse(dicProperty["超高"], out var blnResult))
            {
                SuperElevation = blnResult;
            }
        }
    }
}
