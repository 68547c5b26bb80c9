/*
 * Defines the lightning down-lead line component, which defaults to the 防雷接地 system and accepts
 * only system types in the 电气工程 speciality; property saving and loading fall through to
 * LineComponent unchanged.
 */
using System.Collections.Generic;
using RaldaZa.AzBase3D.AzTypeConvert;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.Component
{
    public class GroundDownLead : LineComponent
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

        public GroundDownLead()
            : base(AzComponentType.避雷引下线)
        {
            // Set on the base property, so the speciality check in the override is not run; the
            // default name is the component type text plus a fixed suffix.
            base.SystemType = AzSystemType.防雷接地;
            Name = ComponentType.ToString() + "(沿建筑主筋)";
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
