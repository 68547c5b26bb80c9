//******************************************************************
// 方法说明：等电位箱
//******************************************************************
using System;
using System.Collections.Generic;

namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;
    using System.ComponentModel;
    using System.ComponentModel.Design;

    /// <summary>
    /// 等电位箱
    /// </summary>
    public class EquipotentialBox : PointComponent
    {
        /// <summary>
        /// 构件所属的系统类型
        /// </summary>
        /// <value><see cref="EquipotentialBox"/> 的系统类型</value>
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get { return base.SystemType; }
            // Only electrical system types, as classified by GetSpecialityCategoryBySystem, are
            // accepted. Other values are ignored and the old value remains.
            set { if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程) base.SystemType = value; }
        }

        /// <summary>
        /// 指示等电位箱的安装方式。
        /// </summary>
        [Category("其它")]
        [DisplayName("安装方式")]
        [Description("指示等电位箱的安装方式。")]
        [TypeConverter(typeof(AzTypeConvert.DeviceInstallTypeList))]
        [DefaultValue("暗装")]
        public string InstallType
        {
            get { return _installType; }
            // Trims the value before storing it, so a null value throws a NullReferenceException.
            set { _installType = value.Trim(); }
        }
        /// <summary>
        /// Matches the DefaultValue attribute above, so a property grid treats 暗装 as the unchanged
        /// default and can reset the property back to it.
        /// </summary>
        private string _installType = "暗装";

        /// <summary>
        /// 构造函数
        /// 等电位箱
        /// </summary>
        public EquipotentialBox() : base(AzComponentType.等电位箱)
        {
            // Writes base.SystemType directly, so the initial 防雷接地 value is set without going
            // through the electrical-only setter.
            base.SystemType = AzSystemType.防雷接地;
        }

        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Returns a new five-key dictionary. It holds 安装方式 instead of a material, and 超高 as
            // "True" or "False" text for a later round trip.
            Dictionary<string, string> dicResult = new Dictionary<string, string>
            {
                {"构件名称", Name },
                {"构件类型", ComponentType.ToString() },
                {"系统类型", SystemType.ToString() },
                {"安装方式", InstallType },
                {"超高", SuperElevation.ToString() },
            };
            return dicResult;
        }
        /// <summary>
        /// 初始化构件属性。
        /// </summary>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // Reused as the out target for each TryGetValue lookup; its starting value is
            // overwritten by every successful lookup.
            string strValue = "";

            // TryGetValue fetches and tests each key in one lookup. A missing key leaves the
            // corresponding member unchanged.
            if (dicProperty.TryGetValue("构件名称", out strValue))
            {
                Name = strValue;
            }
            if (dicProperty.TryGetValue("系统类型", out strValue))
            {
                // The text is converted by the Parse<AzSystemType> extension, and the result then
                // passes through the filtering SystemType setter.
                SystemType = strValue.Parse<AzSystemType>();
            }
            if (dicProperty.TryGetValue("安装方式", out strValue))
            {
                // Written to the field, so unlike the InstallType setter the text is not trimmed.
                _installType = strValue;
            }

            // Unlike the other keys, 超高 is read with ContainsKey and the indexer. It is applied
            // only when the text parses as a bool.
            if (dicProperty.ContainsKey("超高") && bool.TryParse(dicProperty["超高"], out var blnResult))
            {
                SuperElevation = blnResult;
            }
        }
    }
}
