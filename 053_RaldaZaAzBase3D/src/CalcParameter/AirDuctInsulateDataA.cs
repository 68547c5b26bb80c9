/*
 * Wraps a formula parameter, built from the given math symbols with an empty second base argument,
 * and ties it to a duct cross-section type fixed at construction.
 */
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.CalcParameter
{
    public class AirDuctInsulateDataA : CalcFormulaParam
    {
        private readonly AirDuctCrossSectionType _crossSectionType = AirDuctCrossSectionType.通用;

        public AirDuctCrossSectionType CrossSectionType
        {
            get { return _crossSectionType; }
        }

        public AirDuctInsulateDataA(AirDuctCrossSectionType crossSectionType, MathSymbol[] symbols)
            : base(symbols,"")
        {
            _crossSectionType = crossSectionType;
        }
    }
}
