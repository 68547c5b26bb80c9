// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The rebar hook type that 019 RebarFunc's bar-creation records hold (RvtRebarCreateTypeData).
namespace Autodesk.Revit.DB.Structure
{
    public partial class RebarHookType : ElementType { internal RebarHookType() : base(BuiltInCategory.OST_Rebar) { } }
}
