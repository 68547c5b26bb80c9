/*
 * Models a pipe system in the 水暖工程 category on top of AzSystemBase. It adds pipe material,
 * junction type, hanger diameter and four yes/no flags, and carries them through cloning, XML load
 * and XML save. Changing SpecialityType or SystemType calls UpdateMaterialBySystem, which moves
 * the material to the new type's predefined default only while it still equals the old type's
 * default, so a material the user picked survives type changes. Material changes made through the
 * property notify the SystemManager, while XML reads and default updates write the field directly
 * and send no notice.
 */
using RaldaZa.AzBase3D.AzTypeConvert;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.TypeConvert;
using System;
using System.ComponentModel;
using System.Xml;

namespace RaldaZa.AzBase3D.BaseData
{
    /// <summary>
    /// 给排水工程系统类。
    /// </summary>
    public class PlumbingProjectSystem : AzSystemBase
    {
        #region 构造函数
        /// <summary>构造函数。</summary>
        /// <param name="systemManager">对应的系统管理类。</param>
        /// <param name="systemName">系统名称。</param>
        /// <param name="id">系统ID。</param>
        public PlumbingProjectSystem(
            AzSystemManager systemManager, string systemName, int id = 0)
            : base(systemManager, systemName, id)
        { }

        /// <summary>克隆当前系统类。</summary>
        /// <returns>复制的系统对象。</returns>
        public override AzSystemBase Clone()
        {
            // The protected constructor first sets 给排水 and 给水, and CopyFrom then copies the
            // source's data over it.
            PlumbingProjectSystem otherSystem = new PlumbingProjectSystem();
            otherSystem.CopyFrom(this);
            return otherSystem;
        }

        /// <summary>以其他系统类的参数来覆盖当前系统的参数。</summary>
        /// <param name="otherSystem">要复制的系统对象。</param>
        public override void CopyFrom(AzSystemBase otherSystem)
        {
            // Base data is copied first. The fields below follow only when the source is itself a
            // PlumbingProjectSystem; otherwise they keep their current values.
            base.CopyFrom(otherSystem);
            if (otherSystem is PlumbingProjectSystem)
            {
                PlumbingProjectSystem systemHVAC =
                    (PlumbingProjectSystem)otherSystem;
                // Material goes through its setter, so it is trimmed, an empty source material
                // throws, and this system's SystemManager is notified if one is set.
                this.Material = systemHVAC._material;
                this.HangerDiameter = systemHVAC.HangerDiameter;
                this.IsPaint = systemHVAC.IsPaint;
                this.IsInsulate = systemHVAC.IsInsulate;
                this.IsHanger = systemHVAC.IsHanger;
                this.JunctionType = systemHVAC.JunctionType;
                this.WithProtectiveLayer = systemHVAC.WithProtectiveLayer;
                this._orderId = systemHVAC._orderId;
            }
        }

        /// <summary>移除。</summary>
        /// <param name="recursive">是否附带移除内部的构件、构件组或系统组。</param>
        public override void Remove(bool recursive = false)
        {
        }

        /// <summary>构造函数。</summary>
        /// <param name="systemManager">对应的系统管理类。</param>
        internal PlumbingProjectSystem(AzSystemManager systemManager)
            : base(systemManager, "未定义", 0)
        {
            this.ConvertToZeroSystem();
        }

        /// <summary>从XML文档中读取系统数据。</summary>
        /// <param name="nodeData">指定的XML文档节。</param>
        public override void ReadFromXml(XmlElement nodeData)
        {
            base.ReadFromXml(nodeData);
            // GetAttribute returns an empty string for a missing attribute, so these two fields
            // become empty in that case; they are set directly, bypassing the Material setter's
            // trim, empty check and notification.
            this._material = nodeData.GetAttribute("Material");
            this._junctionType = nodeData.GetAttribute("JunctionType");
            ushort temp;
            // The numeric and boolean settings keep their current values when an attribute is
            // missing or does not parse.
            if (ushort.TryParse(nodeData.GetAttribute("HangerDiameter"), out temp))
                this.HangerDiameter = temp;
            bool b;
            // bool.TryParse ignores case, so the "True" and "False" text written by WriteToXml
            // reads back correctly.
            if (bool.TryParse(nodeData.GetAttribute("IsHanger"), out b))
                this.IsHanger = b;
            if (bool.TryParse(nodeData.GetAttribute("IsPaint"), out b))
                this.IsPaint = b;
            if (bool.TryParse(nodeData.GetAttribute("WithProtectiveLayer"), out b))
                this.WithProtectiveLayer = b;
            if (bool.TryParse(nodeData.GetAttribute("IsInsulate"), out b))
                this.IsInsulate = b;
        }

        /// <summary>构造函数。</summary>
        protected PlumbingProjectSystem()
        {
            this.SetSpeciality(AzSpecialityType.给排水);
            // This assignment goes through the SystemType override, so the 钢塑管 default is replaced
            // only if it equals the predefined material of the type held before.
            this.SystemType = AzSystemType.给水;
        }

        /// <summary>当系统类型变化时更新材质信息。</summary>
        /// <param name="oldSystem">原系统类型。</param>
        /// <param name="newSystem">新系统类型。</param>
        protected void UpdateMaterialBySystem(AzSystemType oldSystem, AzSystemType newSystem)
        {
            // Example: if the old type's predefined material is A and _material is A, switching to
            // a type whose predefined material is B sets B; if the user had picked C, C stays. A
            // null or empty predefined material for the new type also leaves _material unchanged.
            if (ComponentMethod.GetSystemPredefineMaterial(oldSystem) != _material)
                return;
            string newMaterial = ComponentMethod.GetSystemPredefineMaterial(newSystem);
            if (!string.IsNullOrEmpty(newMaterial))
            {
                _material = newMaterial;
            }
        }

        /// <summary>将系统数据保存至XML节中。</summary>
        /// <param name="nodeParent">需要写入的系统类XML节。</param>
        /// <returns>返回写入的系统类XML节。</returns>
        protected internal override XmlElement WriteToXml(XmlElement nodeParent)
        {
            // The base writes its own node first and returns it, and these attributes are added to
            // that same element; booleans are written as "True" or "False".
            XmlElement nodeHVAC = base.WriteToXml(nodeParent);
            nodeHVAC.SetAttribute("Material", this.Material);
            nodeHVAC.SetAttribute("JunctionType", this.JunctionType);
            nodeHVAC.SetAttribute("HangerDiameter", this.HangerDiameter.ToString());
            nodeHVAC.SetAttribute("IsHanger", this.IsHanger.ToString());
            nodeHVAC.SetAttribute("IsPaint", this.IsPaint.ToString());
            nodeHVAC.SetAttribute("WithProtectiveLayer", this.WithProtectiveLayer.ToString());
            nodeHVAC.SetAttribute("IsInsulate", this.IsInsulate.ToString());
            nodeHVAC.SetAttribute("IsDelete", this.IsDelete.ToString());
            return nodeHVAC;
        }
        #endregion

        #region 属性
        /// <summary>获取或设置系统的专业类型, 通常由系统类型决定。</summary>
        [Category("常规")]
        [DisplayName("专业类型")]
        [Description("指示当前系统所属的专业类型，该值根据系统类型自动指定。")]
        [PropertyOrder(2)]
        public override AzSpecialityType SpecialityType
        {
            get { return base.SpecialityType; }
            set
            {
                if (value == this.SpecialityType)
                    return;
                // Only specialities whose category is 水暖工程 are allowed, and any other throws
                // before anything changes.
                if (ComponentMethod.GetSpecialityCategoryByType(value) !=
                    AzSpecialityCategory.水暖工程)
                    throw new Exception("专业“" + value.ToString() + "”不属于水暖工程！");

                // The old type is read before the base setter runs, so the update compares it with
                // whatever SystemType holds afterwards; equal types leave the material as it is.
                AzSystemType oldSystem = this.SystemType;
                base.SpecialityType = value;
                this.UpdateMaterialBySystem(oldSystem, this.SystemType);
            }
        }

        /// <summary>获取或设置系统的类型。</summary>
        [Category("常规")]
        [DisplayName("系统类型")]
        [Description("指示当前系统的类型。")]
        [PropertyOrder(3)]
        [TypeConverter(typeof(AzSystemConvert))]
        public override AzSystemType SystemType
        {
            get { return base.SystemType; }
            set
            {
                if (value == base.SystemType)
                    return;
                // Runs before the base setter so that this.SystemType still returns the old type.
                this.UpdateMaterialBySystem(this.SystemType, value);
                base.SystemType = value;
            }
        }

        /// <summary>获取或设置管道的材质信息。</summary>
        [DisplayName("材质")]
        [Description("指示当前系统所属的构件的材质信息。")]
        [TypeConverter(typeof(GeneralPipeMaterialList))]
        public virtual string Material
        {
            get { return _material; }
            set
            {
                // Text that is empty after trimming throws, so Material cannot be set to blank
                // through this setter.
                value = value.Trim();
                if (string.IsNullOrEmpty(value))
                    throw new Exception("管道材质不能为空！");
                _material = value;
                // The change event is raised only when a SystemManager is attached, and it is
                // raised even when the new value equals the old one.
                this.SystemManager?.OnProjectSystemChanged(
                    new EventArg.ProjectSystemChangedEventArgs(this,
                    ProjectSystemPropertyType.Material));
            }
        }

        /// <summary>获取或设置计算支架的管径。</summary>
        [DisplayName("支架管径")]
        [Description("指示计算管道支吊架的起始管径值。")]
        public ushort HangerDiameter { get; set; }

        /// <summary>获取或设置支吊架类型。</summary>
        [DisplayName("支架")]
        [Description("指示当前系统所属的管道是否考虑支吊架。")]
        [TypeConverter(typeof(YesNoConvert))]
        public bool IsHanger { get; set; }

        /// <summary>获取或设置管道的保温类型。</summary>
        [DisplayName("保温")]
        [Description("指示当前系统所属的管道是否考虑保温。")]
        [TypeConverter(typeof(YesNoConvert))]
        public bool IsInsulate { get; set; }

        /// <summary>是否考虑刷漆。</summary>
        [DisplayName("刷漆")]
        [Description("指示当前系统所属的管道是否考虑刷漆。")]
        [TypeConverter(typeof(YesNoConvert))]
        public bool IsPaint { get; set; }

        /// <summary>获取或设置管道的连接方式。</summary>
        [DisplayName("连接方式")]
        [Description("指示当前系统所属的管道的连接方式。")]
        [Browsable(false)]
        public string JunctionType
        {
            get { return _junctionType; }
            set { this._junctionType = value.Trim(); }
        }

        /// <summary>获取或设置是否加防属保护套。</summary>
        [DisplayName("带保护层")]
        [Description("指示当前系统所属的构件是否拥有保护层。")]
        [TypeConverter(typeof(YesNoConvert))]
        public bool WithProtectiveLayer { get; set; }
        #endregion

        #region 私有成员
        private string _junctionType = "";
        private ushort _orderId = 0;
        /// <summary>
        /// The starting material 钢塑管 is the first entry in GeneralPipeMaterialList, the converter
        /// that the Material property uses.
        /// </summary>
        private string _material = "钢塑管";

        #endregion
    }
}
