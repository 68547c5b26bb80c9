// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Stable representations of references to a face or an edge of an element's body (015's 选面装饰 finds the picked
// face among the element's faces by comparing them). An element's body is built anew each time its geometry is asked
// for, so a face or edge is named by its place among the body's faces (then edges), after the element's geometry
// objects, and found again by its corners.
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class Reference
    {
        /// <summary>The place of <paramref name="target"/> in the element's geometry: a geometry object's own index, a
        /// face's or edge's index after them (faces, then edges, of its solids); -1 when it is not found.</summary>
        internal static int GeometryIndex(Element e, GeometryObject target)
        {
            var items = e.BuildGeometry().ToList();
            var i = items.IndexOf(target);
            if (i >= 0 || !(target is PlanarFace || target is Edge)) return i;
            var pieces = Pieces(items);
            for (var k = 0; k < pieces.Count; k++)
                if (SamePiece(pieces[k], target)) return items.Count + k;
            return -1;
        }

        /// <summary>The geometry object at <paramref name="index"/> as <see cref="GeometryIndex"/> counts (null: none).</summary>
        internal static GeometryObject GeometryAt(Element e, int index)
        {
            var items = e.BuildGeometry().ToList();
            if (index < items.Count) return items.ElementAtOrDefault(index);
            foreach (var f in items.OfType<Solid>().SelectMany(s => s.FaceList).Where(f => f.Reference == null))
                f.Reference = new Reference(e) { Target = f, ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_SURFACE };
            return Pieces(items).ElementAtOrDefault(index - items.Count);
        }

        private static List<GeometryObject> Pieces(List<GeometryObject> items)
        {
            var solids = items.OfType<Solid>().ToList();
            return solids.SelectMany(s => s.FaceList).Cast<GeometryObject>().Concat(solids.SelectMany(s => s.EdgeList)).ToList();
        }

        private static bool SamePiece(GeometryObject a, GeometryObject b)
        {
            if (a is PlanarFace fa && b is PlanarFace fb)
                return fa.Vertices.Count == fb.Vertices.Count && fa.Vertices.Zip(fb.Vertices, (p, q) => p.IsAlmostEqualTo(q, 1e-9)).All(x => x);
            if (a is Edge ea && b is Edge eb) return ea.P0.IsAlmostEqualTo(eb.P0, 1e-9) && ea.P1.IsAlmostEqualTo(eb.P1, 1e-9);
            return false;
        }
    }
}
