//******************************************************************
// 方法说明：等电位连接
//******************************************************************
using System;
using System.Collections.Generic;
using RaldaZa.NetExtension;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 等电位连接
    /// </summary>
    public class EquipotentialConnection : PointComponent
    {
        /// <summary>
        /// 构件所属的系统类型
        /// </summary>
        /// <value><c>EquipotentialConnection</c> 的系统类型</value>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get { return base.SystemType; }
            // A value is stored only when its speciality category is 电气工程. Every other system type
            // is silently ignored.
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
            // Calls Trim on the input, so null cannot be assigned without a
            // NullReferenceException.
            set { _material = value.Trim(); }
        }
        /// <summary>
        /// Empty until set, so a new instance reports an empty 材质 entry.
        /// </summary>
        private string _material = "";

        /// <summary>
        /// 构造函数
        /// 等电位连接
        /// </summary>
        public EquipotentialConnection() : base(AzComponentType.等电位连接)
        {
            // Uses the base property to set the initial 防雷接地 value, bypassing this class's
            // category filter.
            base.SystemType = AzSystemType.防雷接地;
        }

        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Builds a standalone dictionary of five keys instead of extending a base result. 超高
            // is written in bool text form, which InitComponentProperty parses back.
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
            // Each key is applied only if present, and missing keys leave current values alone.
            // 构件类型 is not read back, because the constructor sets it.
            if (dicProperty.ContainsKey("构件名称"))
            {
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Enum.Parse throws on a name that is not an AzSystemType member. A parsed
                // non-electrical value is then discarded by the filtering setter.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }
            if (dicProperty.ContainsKey("材质"))
            {
                // Assigned to the field directly, so the text is kept exactly as given, without
                // trimming.
                _material = dicProperty["材质"];
            }
            // Skipped when the text is not a valid bool, so SuperElevation keeps its current
            // value.
            if (dicProperty.ContainsKey("超高") && bool.TryParse(dicProperty["超高"], out var blnResult))
            {
                SuperElevation = blnResult;
            }
        }
    }
}
