//******************************************************************
// 方法说明：接地极
//******************************************************************
using System;
using System.Collections.Generic;
using RaldaZa.NetExtension;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 接地极
    /// </summary>
    public class EarthElectrode : PointComponent
    {
        /// <summary>
        /// 构件所属的系统类型
        /// </summary>
        /// <value><c>EarthElectrode</c> 的系统类型</value>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get { return base.SystemType; }
            // A value is kept only when GetSpecialityCategoryBySystem places it in 电气工程. Any other
            // system type is dropped without error and the current value stays.
            set { if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程) base.SystemType = value; }
        }

        /// <summary>
        /// 指示接地极的制作材料。
        /// </summary>
        [Category("其它")]
        [DisplayName("材质")]
        [Description("指示接地极的制作材料，一般为角钢、钢管、圆钢、铜板。")]
        public string Material
        {
            get { return _material; }
            // The input is trimmed before it is stored, so passing null throws a
            // NullReferenceException.
            set { _material = value.Trim(); }
        }
        /// <summary>
        /// Default material, used until the setter or InitComponentProperty supplies another one.
        /// </summary>
        private string _material = "钢管";

        /// <summary>
        /// 构造函数
        /// 接地极
        /// </summary>
        public EarthElectrode() : base(AzComponentType.接地极)
        {
            // Writes the base property directly, so the starting 防雷接地 value does not pass through
            // the electrical-only setter above.
            base.SystemType = AzSystemType.防雷接地;
        }

        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Builds a new dictionary of five keys rather than extending a base result. 超高 is
            // written as "True" or "False", which bool.TryParse in InitComponentProperty reads
            // back.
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
            // Every key is optional, and a missing key leaves the matching member unchanged. 构件类型
            // is written by GetComponentProperty but is not read here, because the constructor
            // fixes it.
            if (dicProperty.ContainsKey("构件名称"))
            {
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Enum.Parse throws on a name that is not an AzSystemType member. A valid name
                // outside 电气工程 then reaches the filtering setter and is ignored.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }
            if (dicProperty.ContainsKey("材质"))
            {
                // Goes straight to the field, so unlike the Material setter this text is not
                // trimmed.
                _material = dicProperty["材质"];
            }
            // A 超高 entry that is not valid bool text is skipped, and SuperElevation keeps its
            // current value.
            if (dicProperty.ContainsKey("超高") && bool.TryParse(dicProperty["超高"], out var blnResult))
            {
                SuperElevation = blnResult;
            }
        }
    }
}
