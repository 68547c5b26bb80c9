// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// A wall's top constraint (WALL_HEIGHT_TYPE) under the name the Chinese edition shows, 顶部约束: 069's wall conversion
// (wallChangleClass) looks it up by that name to tie the walls it draws to the level above.
namespace Autodesk.Revit.DB
{
    public partial class Wall
    {
        /// <summary>Names the top constraint 顶部约束 (called from BindParameters).</summary>
        internal void NameTopConstraintParameter() => Params.Find(BuiltInParameter.WALL_HEIGHT_TYPE).Definition.Name = "顶部约束";
    }
}
