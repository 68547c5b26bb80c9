/*
 * Groups paint material lists under one duct cross-section; CrossSection supplies the dictionary
 * key in AirDuctHangerPaintManagerB.
 */
namespace RaldaZa.AzBase3D.CalcParameter
{
    public class AirDuctHangerPaintCrossSectionB : NetExtension.DataEx.DataListManager<AirDuctHangerPaintMaterialB>
    {
        public AirDuctCrossSectionType CrossSection { get; set; }
        public AirDuctCrossSectionType _crossSection = AirDuctCrossSectionType.通用;
    }
}
