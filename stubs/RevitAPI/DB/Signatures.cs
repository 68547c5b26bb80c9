// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Types the program names (in signatures, casts and type tests) without calling members of them yet.
namespace Autodesk.Revit.DB
{
    public class FormatOptions { }
    public class ExternalDefinitionCreationOptions { }
    public class FilterRule { }
    public class FamilyParameter { }
    public class RevitLinkType : ElementType { internal RevitLinkType() : base(BuiltInCategory.INVALID) { } }
    public class DimensionType : ElementType { internal DimensionType() : base(BuiltInCategory.INVALID) { } }
    public class SpotDimensionType : DimensionType { }
    public class ParameterFilterElement : Element { internal ParameterFilterElement() : base(BuiltInCategory.INVALID) { } }
    public class DirectShape : Element { internal DirectShape() : base(BuiltInCategory.OST_GenericModel) { } }
    public enum ACADVersion { Default = 0 }
}

namespace Autodesk.Revit.DB.Architecture
{
    public class RailingType : ElementType { internal RailingType() : base(BuiltInCategory.OST_StairsRailing) { } }
}
