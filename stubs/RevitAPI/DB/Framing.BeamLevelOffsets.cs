// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015's 梁合并 (MergeBeamClass) reads of a beam and 056's GeometryClass.NewBeam sets on the beam it places: the
// beam's level (its reference level, under the name the level of other instances has), its y/z and start/end offsets
// (0 until set) and one more offset that NewBeam zeroes by its number (-1152365).
namespace Autodesk.Revit.DB
{
    public partial class FamilyInstance
    {
        /// <summary>A beam's level and offsets (called from BindParameters).</summary>
        internal void BindBeamOffsetParameters()
        {
            AddBuiltIn(BuiltInParameter.FAMILY_LEVEL_PARAM, StorageType.ElementId, ParameterType.Invalid, ElementId.InvalidElementId, true,
                () => IdOf(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM));
            foreach (var bip in new[] { BuiltInParameter.YZ_OFFSET_VALUE, BuiltInParameter.STRUCTURAL_BEAM_END_Y_OFFSET_PARAM,
                                        BuiltInParameter.STRUCTURAL_BEAM_END_Z_OFFSET_PARAM, BuiltInParameter.START_JAMB_EXTERNAL_OFFSET,
                                        BuiltInParameter.END_JAMB_EXTERNAL_OFFSET })
                AddBuiltIn(bip, StorageType.Double, ParameterType.Length, 0.0);
            AddBuiltIn((BuiltInParameter)(-1152365), StorageType.Integer, ParameterType.Integer, 0);
        }
    }
}
