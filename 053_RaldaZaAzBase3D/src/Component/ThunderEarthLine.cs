/*
 * Defines the lightning grounding wire line component, which defaults to the 防雷接地 system, allows
 * later changes only within the 電气工程 speciality, and inherits property saving and loading from
 * LineComponent.
 */
using System.Collections.Generic;
using RaldaZa.AzBase3D.AzTypeConvert;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.Component
{
    public class ThunderEarthLine : LineComponent
    {
        #region 属性

        [Category("通用设置")]
        [Description("指示构件所属的系统类型")]
        [DisplayName("系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.电气工程)
                    base.SystemType = value;
            }
        }

        #endregion

        public ThunderEarthLine()
            : base(AzComponentType.防雷接地线)
        {
            // The system is set on the base property, which skips the override's filter, and the
            // name defaults to the component type's text alone.
            base.SystemType = AzSystemType.防雷接地;
            Name = ComponentType.ToString();
        }

        public override Dictionary<string, string> GetComponentProperty()
        {
            return base.GetComponentProperty();
        }

        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            base.InitComponentProperty(dicProperty);
        }
    }
}
