// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// A wall's location line (WALL_KEY_REF_PARAM, a WallLocationLine number): 015's 选面装饰 sets it on the finish walls it
// places. Kept as set: the wall stays where it is (its location curve is its centre line here).
namespace Autodesk.Revit.DB
{
    public partial class Wall
    {
        /// <summary>The location line (called from BindParameters): the centre line.</summary>
        internal void BindLocationLineParameter() =>
            AddBuiltIn(BuiltInParameter.WALL_KEY_REF_PARAM, StorageType.Integer, ParameterType.Integer, (int)WallLocationLine.WallCenterline);
    }
}
