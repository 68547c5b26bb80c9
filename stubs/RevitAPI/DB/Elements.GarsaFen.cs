// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015 GarsaFen reads of a wall: which way its exterior faces (Orientation), in plan, square to its location line
// at the middle: to the left of the line's direction (the side a wall drawn clockwise shows outward).
namespace Autodesk.Revit.DB
{
    public partial class Wall
    {
        public XYZ Orientation
        {
            get
            {
                var curve = (Location as LocationCurve)?.Curve;
                if (curve == null) return XYZ.BasisY;
                var t = curve.TangentAt(0.5);
                return XYZ.BasisZ.CrossProduct(new XYZ(t.X, t.Y, 0)).Normalize();
            }
        }
    }
}

namespace Autodesk.Revit.DB
{
    /// <summary>Which line of a wall its location line is (the wall's WALL_KEY_REF_PARAM), by number.</summary>
    public enum WallLocationLine { WallCenterline = 0, CoreCenterline = 1, FinishFaceExterior = 2, FinishFaceInterior = 3, CoreExterior = 4, CoreInterior = 5 }
}
