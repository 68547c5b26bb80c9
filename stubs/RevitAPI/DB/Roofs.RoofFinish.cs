// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015's roof finish (屋面: Decorate.NewRoofForRoom) reads and sets: a room's height (from its level up to its top,
// the next level above, read only) and a footprint roof's slope-defining flag (kept as set; the roof stays flat).
namespace Autodesk.Revit.DB.Architecture
{
    public partial class Room
    {
        /// <summary>The room's height (called from BindParameters).</summary>
        internal void BindHeightParameter()
        {
            AddBuiltIn(BuiltInParameter.ROOM_HEIGHT, StorageType.Double, ParameterType.Length, null, true,
                () => { var (bottom, top) = HeightRange(); return top - bottom; });
        }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class FootPrintRoof
    {
        /// <summary>Whether the roof's footprint defines a slope (called from BindParameters): 0, flat.</summary>
        internal void BindSlopeParameter()
        {
            AddBuiltIn(BuiltInParameter.ROOF_ATTR_DEFINES_SLOPE_PARAM, StorageType.Integer, ParameterType.YesNo, 0);
        }
    }
}
