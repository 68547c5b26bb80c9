/*
 * Defines the grounding strap line component with a fixed default name and the 防雷接地 system,
 * restricting later system changes to the 电气工程 speciality and leaving property saving and loading
 * to LineComponent.
 */
using System.Collections.Generic;
using RaldaZa.AzBase3D.AzTypeConvert;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.Component
{
    public class GroundStrap : LineComponent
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

        public GroundStrap()
            : base(AzComponentType.接地母线)
        {
            // The name is assigned before the system type; the system is set on the base property,
            // which skips the speciality filter of the override.
            Name = "接地母线(室内,明敷)40*4镀锌扁钢";
            base.SystemType = AzSystemType.防雷接地;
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
