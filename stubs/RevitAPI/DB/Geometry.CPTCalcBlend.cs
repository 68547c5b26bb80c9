// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 058 CPTCalc's solid reading (CalcGeometry3D.GetSolidsFromGeometryObject, which rebuilds a solid of negative
// volume from its two caps) calls: the blend of two flat closed loops into one solid.
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public static partial class GeometryCreationUtilities
    {
        /// <summary>The solid between two flat closed loops of as many corners: each corner of the first loop is joined
        /// to one of the second, from the corner nearest the first loop's start, both loops taken the same way round.
        /// The vertex pairs name no corners here (the callers pass none).</summary>
        public static Solid CreateBlendGeometry(CurveLoop profileLoop0, CurveLoop profileLoop1, ICollection<VertexPair> vertexPairs)
        {
            if (profileLoop0 == null || profileLoop1 == null) throw new Exceptions.ArgumentNullException(profileLoop0 == null ? nameof(profileLoop0) : nameof(profileLoop1));
            var p0 = Solid.Outline(profileLoop0);
            var p1 = Solid.Outline(profileLoop1);
            if (p0.Count < 3 || p0.Count != p1.Count)
                throw new Exceptions.ArgumentException("The two profiles need the same number of corners.");
            if (Plane.Newell(p0).DotProduct(Plane.Newell(p1)) < 0) p1.Reverse();
            int start = Enumerable.Range(0, p1.Count).OrderBy(i => p1[i].DistanceTo(p0[0])).First();
            p1 = p1.Skip(start).Concat(p1.Take(start)).ToList();
            int n = p0.Count;
            var faces = new List<IList<XYZ>>();
            var cap0 = p0.ToList(); cap0.Reverse();
            faces.Add(cap0);
            faces.Add(p1.ToList());
            for (int j = 0; j < n; j++)
            {
                XYZ a = p0[j], b = p0[(j + 1) % n], c = p1[(j + 1) % n], d = p1[j];
                if ((b - a).CrossProduct(c - a).GetLength() > 1e-12) faces.Add(new List<XYZ> { a, b, c });
                if ((c - a).CrossProduct(d - a).GetLength() > 1e-12) faces.Add(new List<XYZ> { a, c, d });
            }
            var solid = new Solid(faces);
            // loops whose order points away from the second one give the faces inside out
            if (solid.Volume < 0) solid = new Solid(faces.Select(f => (IList<XYZ>)Enumerable.Reverse(f).ToList()));
            return solid;
        }
    }
}
