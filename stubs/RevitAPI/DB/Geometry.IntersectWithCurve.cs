// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015's 手动断梁 needs of Solid.IntersectWithCurve: a piece of the curve that runs along the solid's boundary (the
// beam's line on the top face of the box between the two cut lines) lies in the solid, as the host counts it.
using System;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class Solid
    {
        /// <summary>Whether the point lies on one of the solid's faces (called from IntersectWithCurve).</summary>
        internal bool OnBoundary(XYZ p, double tol = 1e-6) =>
            FaceList.Any(f => Math.Abs(f.Plane.SignedDistanceTo(p)) <= tol && f.ContainsInPlane(p, -tol));
    }
}
