// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015's lintels, ring beams and window sills (过梁, 圈梁, 窗台: AutoGLEx, AutoQLEx, AutoCTEx) read and set: a wall's
// 结构 (structural) flag, which a Chinese host names so and shows as 是/否, and a beam's justification and offset
// parameters, which the program sets once it has placed the beam (kept as set; the beam's body still hangs under its
// line).
namespace Autodesk.Revit.DB
{
    public partial class Wall
    {
        /// <summary>The structural flag (called from BindParameters): 0 for a plain (architectural) wall.</summary>
        internal void BindStructuralParameter()
        {
            var p = Params.Add(new Parameter(this, "结构", BuiltInParameter.WALL_STRUCTURAL_SIGNIFICANT, StorageType.Integer, ParameterType.YesNo, 0));
            p.ValueText = () => p.AsInteger() == 1 ? "是" : "否";
        }
    }

    public partial class FamilyInstance
    {
        /// <summary>A beam's justifications and offsets (called from BindParameters).</summary>
        internal void BindJustificationParameters()
        {
            foreach (var bip in new[] { BuiltInParameter.YZ_JUSTIFICATION, BuiltInParameter.Y_JUSTIFICATION, BuiltInParameter.Z_JUSTIFICATION,
                                        BuiltInParameter.START_Y_JUSTIFICATION, BuiltInParameter.START_Z_JUSTIFICATION,
                                        BuiltInParameter.END_Y_JUSTIFICATION, BuiltInParameter.END_Z_JUSTIFICATION })
                AddBuiltIn(bip, StorageType.Integer, ParameterType.Integer, 0);
            AddBuiltIn(BuiltInParameter.Y_OFFSET_VALUE, StorageType.Double, ParameterType.Length, 0.0);
            AddBuiltIn(BuiltInParameter.Z_OFFSET_VALUE, StorageType.Double, ParameterType.Length, 0.0);
        }
    }
}
