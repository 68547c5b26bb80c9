// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 069's expansion-joint conversion (ExpansionJointChange) sets on the beam it places for a joint: its start and end
// level offsets (起点标高偏移 / 终点标高偏移, the slab's height at the joint's ends), 0 until set.
namespace Autodesk.Revit.DB
{
    public partial class FamilyInstance
    {
        /// <summary>A beam's start and end level offsets (called from BindParameters).</summary>
        internal void BindBeamElevationParameters()
        {
            Params.Add(new Parameter(this, "起点标高偏移", BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION, StorageType.Double, ParameterType.Length, 0.0));
            Params.Add(new Parameter(this, "终点标高偏移", BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION, StorageType.Double, ParameterType.Length, 0.0));
        }
    }
}
