//******************************************************************
// 方法说明：接地跨接线
//******************************************************************
using System;
using System.Collections.Generic;
using RaldaZa.NetExtension;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 接地跨接线
    /// </summary>
    public class EarthingJumper : PointComponent
    {
        /// <summary>
        /// 构件所属的系统类型
        /// </summary>
        /// <value><c>EarthingJumper</c> 的系统类型</value>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get { return base.SystemType; }
            // Only system types whose speciality category is 电气工程 are stored. Other values are
            // ignored silently, leaving the previous system type in place.
            set { if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程) base.SystemType = value; }
        }

        /// <summary>
        /// 指示等电位的制作材料。
        /// </summary>
        [Category("其它")]
        [DisplayName("材质")]
        [Description("指示等电位的制作材料。")]
        public string Material
        {
            get { return _material; }
            // Trims the text before storing it, so a null assignment throws a
            // NullReferenceException.
            set { _material = value.Trim(); }
        }
        /// <summary>
        /// Starts empty, so GetComponentProperty reports an empty 材质 until a material is set.
        /// </summary>
        private string _material = "";

        /// <summary>
        /// 构造函数
        /// 接地跨接线
        /// </summary>
        public EarthingJumper() : base(AzComponentType.接地跨接线)
        {
            // Assigning base.SystemType bypasses the electrical filter in this class's setter to
            // set the initial 防雷接地 value.
            base.SystemType = AzSystemType.防雷接地;
        }

        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Returns a fresh dictionary of five entries without calling the base method.
            // SuperElevation becomes "True" or "False", the form bool.TryParse accepts when the
            // dictionary is loaded again.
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
            // Keys are handled independently: any key that is absent leaves its member as it was.
            // 构件类型 is not restored, since the constructor already fixes the component type.
            if (dicProperty.ContainsKey("构件名称"))
            {
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // An unknown enum name makes Enum.Parse throw. A parsed value outside 电气工程 is then
                // silently rejected by the SystemType setter.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }
            if (dicProperty.ContainsKey("材质"))
            {
                // Written to the field, bypassing the Material setter, so leading and trailing
                // spaces are kept.
                _material = dicProperty["材质"];
            }
            // Applied only when the text parses as a bool; otherwise the current SuperElevation
            // stays.
            if (dicProperty.ContainsKey("超高") && bool.TryParse(dicProperty["超高"], out var blnResult))
            {
                SuperElevation = blnResult;
            }
        }
    }
}
