// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 019 RebarFunc's section views (CxToolClass.GetTransformCoordinate) call on Transform: the product of two
// transforms and the reflection in a plane.
namespace Autodesk.Revit.DB
{
    public partial class Transform
    {
        /// <summary>left * right: right applied first, then left (as Multiply).</summary>
        public static Transform operator *(Transform left, Transform right) => left.Multiply(right);

        /// <summary>The mirror image in <paramref name="plane"/>: p' = p - 2((p - origin)·n)n.</summary>
        public static Transform CreateReflection(Plane plane)
        {
            var n = plane.Normal.Normalize();
            XYZ Ref(XYZ v) => v - n * (2 * v.DotProduct(n));
            return new Transform(Ref(XYZ.BasisX), Ref(XYZ.BasisY), Ref(XYZ.BasisZ), n * (2 * plane.Origin.DotProduct(n)));
        }
    }
}
