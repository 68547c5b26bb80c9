/*
 * Defines water and fire-protection components: pump, tank, extinguisher, sprinkler and hydrant.
 * The pump, tank, extinguisher and sprinkler override SystemType so that a value is stored only
 * when ComponentMethod.GetSpecialityCategoryBySystem places it under 水暖工程; other values are
 * dropped without an error. Each constructor sets its default system directly on the base. The
 * pump, tank and hydrant add their own fields to the dictionary from GetComponentProperty and read
 * them back under the same keys in InitComponentProperty.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 水泵类
    /// </summary>
    public class WaterPump : PointComponent
    {
        /// <summary>
        /// 获取或设置构件所属的系统类型
        /// </summary>
        [Category("通用设置")]
        [Description("指示构件所属的系统类型")]
        [DisplayName("系统类型")]
        public override AzSystemType SystemType
        {
            get { return base.SystemType; }
            set
            {
                // A value outside 水暖工程 is ignored, so the previous system type stays.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.水暖工程)
                {
                    base.SystemType = value;
                }
            }
        }
        /// <summary>
        /// 获取或设置设备的重量
        /// </summary>
        [Browsable(true)]
        [Category("其它"), DisplayName("水泵设备的重量，单位：吨")]
        [Description("设备重量(t)")]
        public double Weight
        {
            // Negative weights are ignored and the old value is kept; other values are rounded to
            // five decimals, e.g. 0.1234567 becomes 0.12346.
            set { _weight = value < 0 ? _weight : Math.Round(value, 5); }
            get { return _weight; }
        }
        private double _weight = 0.05;// 设备重量(t)
        #region 构造函数
        /// <summary>
        /// 初始化WaterPump类的新实例
        /// </summary>
        public WaterPump() : base(AzComponentType.水泵)
        {
            // Assigned on base, so the override's category filter is not consulted for the
            // default.
            base.SystemType = AzSystemType.消防;
        }
        #endregion
        #region 公开成员 --方法
        /// <summary>
        /// 获取构件属性数据(字段说明)
        /// </summary>
        /// <returns>返回构件属性数据</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            var property = base.GetComponentProperty();
            // Dictionary.Add throws ArgumentException if the base dictionary already holds this
            // key.
            property.Add("设备重量(t)", Weight.ToString());
            return property;
        }
        /// <summary>
        /// 初始化构件属性字段值
        /// </summary>
        /// <param name="dicProperty">属性字段信息</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            if (dicProperty.ContainsKey("设备重量(t)"))
            {
                // TryParse writes straight into the field, so the Weight setter's sign check and
                // rounding are skipped; text that does not parse sets the weight to 0.
                double.TryParse(dicProperty["设备重量(t)"], out _weight);
            }
        }
        #endregion
    }
    /// <summary>
    /// 水箱类
    /// </summary>
    public class WaterTank : PointComponent
    {
        #region 公开属性
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get { return base.SystemType; }
            set
            {
                // Same filter as WaterPump: systems outside 水暖工程 are ignored.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.水暖工程)
                {
                    base.SystemType = value;
                }
            }
        }
        /// <summary>
        /// 水箱设备的规格形状信息
        /// </summary>
        [Category("其它"), DisplayName("规格形状")]
        [Description("水箱设备的规格形状信息")]
        public string ModelShape
        {
            // The shape text is trimmed on assignment.
            set { _modelShape = value.Trim(); }
            get { return _modelShape; }
        }
        /// <summary>
        /// 水箱设备的体积，单位：m³
        /// </summary>
        [Category("尺寸")]
        [Description("水箱设备的体积，单位:m³"), DisplayName("体积(m³)")]
        public double Volume
        {
            // Same rule as WaterPump.Weight: negatives are ignored, and other values are rounded
            // to five decimals.
            set { _volume = value < 0 ? _volume : Math.Round(value, 5); }
            get { return _volume; }
        }
        #endregion
        #region 私有字段
        private string _modelShape = "";  //规格形状
        private double _volume = 0;  //体积(m³)
        #endregion
        #region 构造函数
        /// <summary>
        /// 初始化类的新实例
        /// </summary>
        public WaterTank() : base(AzComponentType.水箱)
        {
            base.SystemType = AzSystemType.消防;
        }
        #endregion
        #region 公开方法
        /// <summary>
        /// 获取构件属性数据(字段说明)
        /// </summary>
        /// <returns>返回构件属性数据</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            Dictionary<string, string> dicProperty = base.GetComponentProperty();
            dicProperty.Add("规格形状", ModelShape);
            dicProperty.Add("体积(m³)", Volume.ToString());
            return dicProperty;
        }
        /// <summary>
        /// 初始化构件属性字段值
        /// </summary>
        /// <param name="dicProperty">属性字段信息</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            //规格形状
            if (dicProperty.ContainsKey("规格形状"))
            {
                // Assigned to the field, so this text is not trimmed the way the setter would trim
                // it.
                _modelShape = dicProperty["规格形状"];
            }
            //体积
            if (dicProperty.ContainsKey("体积(m³)"))
            {
                // As with the pump weight, text that does not parse sets the volume to 0, with no
                // sign check or rounding.
                double.TryParse(dicProperty["体积(m³)"], out _volume);
            }
        }
        #endregion
    }

    /// <summary>
    /// 灭火器
    /// </summary>
    public class FireExtinguisher : PointComponent
    {
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get { return base.SystemType; }
            set
            {
                // Same 水暖工程 filter as the other components here.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.水暖工程)
                {
                    base.SystemType = value;
                }
            }
        }
        public FireExtinguisher() : base(AzComponentType.灭火器)
        {
            base.SystemType = AzSystemType.消防;
        }
    }

    /// <summary>
    /// 喷淋头类
    /// </summary>
    public class Sprinkler : CaliberBaseComponent
    {
        [Category("通用设置")]
        [DisplayName("系统类型")]
        [Description("构件所属的系统类型")]
        public override AzSystemType SystemType
        {
            get { return base.SystemType; }
            set
            {
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.水暖工程)
                {
                    base.SystemType = value;
                }
            }
        }
        public Sprinkler() : base(AzComponentType.喷淋头, 15)
        {
            // The sprinkler defaults to the 喷淋 system, while the other components here default to
            // 消防; its display name is then set explicitly.
            base.SystemType = AzSystemType.喷淋;
            this.SetComponentName("喷淋头 Φ15");
        }
    }

    /// <summary>
    /// 消火栓类
    /// </summary>
    public class FireHydrant : CaliberBaseComponent
    {
        #region 公开属性
        /// <summary>
        /// 消火栓安装位置
        /// </summary>
        [Category("其它"), DisplayName("安装位置")]
        [Description("消火栓安装位置")]
        [DefaultValue("室外地上")]
        [TypeConverter(typeof(RaldaZa.AzBase3D.AzTypeConvert.HydrantLocationList))]
        public string Location
        {
            get { return _location; }
            // The setter trims. The DefaultValue attribute matches the field's initial 室外地上, so a
            // property grid shows the value as unchanged until it is edited.
            set { _location = value.Trim(); }
        }
        /// <summary>
        /// 消火栓安装方式
        /// </summary>
        [Category("其它"), DisplayName("安装方式")]
        [Description("消火栓安装方式")]
        [DefaultValue("明装")]
        [TypeConverter(typeof(RaldaZa.AzBase3D.AzTypeConvert.DeviceInstallTypeList))]
        public string InstallType
        {
            get { return _installType; }
            // The setter trims; the DefaultValue 明装 matches the field's initial value.
            set { _installType = value.Trim(); }
        }
        #endregion
        #region 私有字段
        private string _location = "室外地上";//安装位置
        private string _installType = "明装";//安装方式
        #endregion
        #region 构造函数
        /// <summary>
        /// 初始化类的新实例
        /// </summary>
        public FireHydrant() : base(AzComponentType.消火栓, 20)
        {
            // FireHydrant has no SystemType override, so the 水暖工程 filter used by the other
            // components does not apply to it.
            base.SystemType = AzSystemType.消防;
        }
        #endregion
        #region 公开方法
        /// <summary>
        /// 获取构件属性数据(字段说明)
        /// </summary>
        /// <returns>返回构件属性数据</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            var property = base.GetComponentProperty();
            // As with the pump, Add throws if the base dictionary already holds either key.
            property.Add("安装位置", Location);
            property.Add("安装方式", InstallType);
            return property;
        }
        /// <summary>
        /// 初始化构件属性字段值
        /// </summary>
        /// <param name="dicProperty">属性字段信息</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
            if (dicProperty.ContainsKey("安装位置"))
            {
                // Values are restored through the properties, so they are trimmed, unlike the
                // tank's shape field.
                this.Location = dicProperty["安装位置"];
            }
            if (dicProperty.ContainsKey("安装方式"))
            {
                this.InstallType = dicProperty["安装方式"];
            }
        }
        #endregion
    }
}
