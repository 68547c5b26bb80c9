/*
 * Creates an air vent preset as a 500 by 500 outlet with a matching name, in the 送风 system, with
 * diameter 0.
 */
using RaldaZa.AzBase3D.Component;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 风口类。
    /// </summary>
    public class AirVent : AirDuctSizeBaseComponent
    {
        #region 构造函数
        /// <summary>
        /// 风口类的构造函数
        /// </summary>
        public AirVent()
            : base(AzComponentType.风口)
        {
            Name = "风口 500*500";
            SystemType = AzSystemType.送风;
            SetWidth(500);
            SetHeight(500);
            SetDiameter(0);
        }
        #endregion
    }
}
