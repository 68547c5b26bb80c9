/*
 * Holds the hanger factor rows for one duct material and cross-section type. Its optional keyword
 * is the fallback match AirDuctHangerManagerB.Calculate uses when the material name differs. The
 * cross-section type is fixed at construction.
 */
using RaldaZa.NetExtension;
using System;

namespace RaldaZa.AzBase3D.CalcParameter
{
    public class AirDuctHangerMaterialB : NetExtension.DataEx.DataListManager<AirDuctHangerDataB>
    {
        private string _material = "";
        private string _keyword = "";
        private readonly AirDuctCrossSectionType _crossSectionType = AirDuctCrossSectionType.通用;

        public AirDuctCrossSectionType CrossSectionType { get { return _crossSectionType; } }

        public string Material
        {
            get
            {
                return _material;
            }
            set
            {
                // Blank or whitespace-only names are rejected, and other names are stored trimmed.
                if (string.IsNullOrWhiteSpace(value)) throw new Exception("风管材质不能为空！");
                _material = value.Trim();
            }
        }

        public string Keyword
        {
            get { return _keyword; }
            set
            {
                // A blank keyword is stored as empty, so it takes part in matching as an empty
                // string.
                if (string.IsNullOrWhiteSpace(value))
                    _keyword = "";
                else
                    _keyword = value.Trim();
            }
        }
        public AirDuctHangerMaterialB(AirDuctCrossSectionType crossSectionType)
        {
            _crossSectionType = crossSectionType;
        }
        public override string ToString()
        {
            return _material + "," + _keyword + "[" + this.Item.Count + "]";
        }
    }
}
