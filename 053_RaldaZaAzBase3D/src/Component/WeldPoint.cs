//******************************************************************
// 方法说明：焊接点
//******************************************************************
using System;
using System.Collections.Generic;

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;
    using System.ComponentModel;

    /// <summary>
    /// 焊接点
    /// </summary>
    public class WeldPoint : PointComponent
    {
        /// <summary>
        /// 构件所属的系统类型
        /// </summary>
        /// <value><c>WeldPoint</c> 的系统类型</value>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get { return base.SystemType; }
            // Stores a value only when its category is 电气工程. Any other system type is ignored and
            // the previous one stays.
            set { if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程) base.SystemType = value; }
        }

        /// <summary>
        /// 指示焊接点的焊接位置信息。
        /// </summary>
        /// <value>返回焊接点的焊接位置。</value>
        [Category("位置")]
        [DisplayName("安装位置")]
        [Description("指示焊接点的焊接位置信息，一般取柱与圈梁、桩与圈梁。")]
        public string Location
        {
            get { return _location; }
            // Trims the input, so assigning null throws a NullReferenceException.
            set { _location = value.Trim(); }
        }
        /// <summary>
        /// Default location, used until the setter or InitComponentProperty supplies another.
        /// </summary>
        private string _location = "柱与圈梁";

        /// <summary>
        /// 构造函数
        /// 焊接点
        /// </summary>
        public WeldPoint() : base(AzComponentType.焊接点)
        {
            // Writes base.SystemType so that the initial 防雷接地 value is set without going through
            // the filter above.
            base.SystemType = AzSystemType.防雷接地;
        }

        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Builds a new five-key dictionary holding 安装位置 instead of a material. 超高 is written
            // as bool text for a later round trip.
            Dictionary<string, string> dicResult = new Dictionary<string, string>
            {
                {"构件名称", Name },
                {"构件类型", ComponentType.ToString() },
                {"系统类型", SystemType.ToString() },
                {"安装位置", Location },
                {"超高", SuperElevation.ToString() },
            };
            return dicResult;
        }
        /// <summary>
        /// 初始化构件属性。
        /// </summary>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // Each key is applied only when present. 构件类型 is not read back, because the
            // constructor fixes it.
            if (dicProperty.ContainsKey("构件名称"))
            {
                Name = dicProperty["构件名称"];
            }
            if (dicProperty.ContainsKey("系统类型"))
            {
                // Enum.Parse throws on a name outside AzSystemType. A parsed non-electrical value
                // is then dropped by the filtering setter.
                SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
            }
            if (dicProperty.ContainsKey("安装位置"))
            {
                // Goes to the field directly, so the text is not trimmed as the Location setter
                // would trim it.
                _location = dicProperty["安装位置"];
            }
            if (dicProperty.ContainsKey("超高") && bool.TryParse(dicProperty["超高"], out var blnResult))
            {
                // Only a valid bool string changes SuperElevation; any other text leaves it
                // unchanged.
                SuperElevation = blnResult;
            }
        }
    }
}
