// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Additions for 017 ComPropertyLib: the phase of a 3D view (VIEW_PHASE, an element id; the name check sets it to
// the invalid id before it collects the view's elements).
namespace Autodesk.Revit.DB
{
    public partial class View3D
    {
        internal View3D() { BindParameters(); }
        internal override void BindParameters() { AddBuiltIn(BuiltInParameter.VIEW_PHASE, StorageType.ElementId, ParameterType.Invalid, ElementId.InvalidElementId); BindSectionBoxParameters(); }
    }
}
