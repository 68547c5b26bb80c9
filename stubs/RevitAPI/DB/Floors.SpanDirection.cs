// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015's finishes (天棚, 楼地面: Decorate.NewDecorateFloor) set on a slab they have made: its span direction angle,
// set to 0 (kept as set; the body does not depend on it).
namespace Autodesk.Revit.DB
{
    public partial class Floor
    {
        /// <summary>The span direction angle (called from BindParameters).</summary>
        internal void BindAngleParameters()
        {
            AddBuiltIn(BuiltInParameter.STRUCTURAL_ROTATION_ANGLE, StorageType.Double, ParameterType.Angle, 0.0);
        }
    }
}
