// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Types the program names (in signatures, casts and type tests) without calling members of them yet.
namespace Autodesk.Revit.DB
{
    public partial class FormatOptions { }
    public partial class ExternalDefinitionCreationOptions { }
    public partial class FilterRule { }
    public partial class FamilyParameter { }
    public partial class RevitLinkType : ElementType { internal RevitLinkType() : base(BuiltInCategory.INVALID) { } }
    public partial class DimensionType : ElementType { internal DimensionType() : base(BuiltInCategory.INVALID) { } }
    public partial class SpotDimensionType : DimensionType { }
    public partial class ParameterFilterElement : FilterElement { internal ParameterFilterElement() { } }
    public partial class DirectShape : Element { internal DirectShape() : base(BuiltInCategory.OST_GenericModel) { } }
    public enum ACADVersion { Default = 0, R2000 = 1, R2004 = 2, R2007 = 3, R2010 = 4, R2013 = 5, R2018 = 6 }
}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class RailingType : ElementType { internal RailingType() : base(BuiltInCategory.OST_StairsRailing) { } }
}
