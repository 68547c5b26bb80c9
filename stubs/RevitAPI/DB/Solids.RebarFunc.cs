// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 019 RebarFunc's section views (CxToolClass: a member's solids cut by a box swept from the cut's rectangle)
// call: the intersection of a solid with a convex solid. The solid is clipped by each face plane of the convex one in
// turn; the faces it is clipped along are closed by caps chained from the cut edges. A face lying in a clipping plane
// is kept when it faces out of the convex solid (and that plane then gets no cap of its own).
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public static partial class BooleanOperationsUtils
    {
        private const double ClipTol = 1e-9;

        /// <summary>solid0 ∩ solid1 for a convex solid1; a solid with no faces (volume 0) when they don't meet.</summary>
        internal static Solid IntersectWithConvex(Solid solid0, Solid solid1)
        {
            var centre = solid1.Centroid;
            foreach (var f in solid1.FaceList)
                if (solid1.Vertices.Any(v => Outward(f.Plane, centre, v) > 1e-7))
                    throw new Exceptions.InvalidOperationException("Only the intersection with a convex solid is computed here.");
            var faces = solid0.FaceList.Select(f => f.Vertices.ToList()).ToList();
            foreach (var cut in solid1.FaceList)
            {
                faces = Clip(faces, cut.Plane, centre);
                if (faces.Count == 0) break;
            }
            return new Solid(faces.Select(f => (IList<XYZ>)f));
        }

        /// <summary>Signed distance of p from the plane, positive on the side away from the convex solid's centre.</summary>
        private static double Outward(Plane plane, XYZ centre, XYZ p)
        {
            var d = plane.SignedDistanceTo(p);
            return plane.SignedDistanceTo(centre) > 0 ? -d : d;
        }

        private static List<List<XYZ>> Clip(List<List<XYZ>> faces, Plane plane, XYZ centre)
        {
            var result = new List<List<XYZ>>();
            var capEdges = new List<(XYZ a, XYZ b)>();
            var outN = plane.SignedDistanceTo(centre) > 0 ? -plane.Normal : plane.Normal;
            bool coplanarKept = false;
            foreach (var face in faces)
            {
                var d = face.Select(p => Outward(plane, centre, p)).ToList();
                if (d.All(x => Math.Abs(x) <= ClipTol))
                {
                    // a face in the clipping plane: it bounds the result only where it faces out
                    if (Plane.FromPoints(face).Normal.DotProduct(outN) > 0) { result.Add(face); coplanarKept = true; }
                    continue;
                }
                if (d.All(x => x <= ClipTol)) { result.Add(face); continue; }
                if (d.All(x => x >= -ClipTol)) continue;
                var poly = new List<XYZ>();
                for (int i = 0; i < face.Count; i++)
                {
                    int j = (i + 1) % face.Count;
                    if (d[i] <= ClipTol) poly.Add(face[i]);
                    if ((d[i] < -ClipTol && d[j] > ClipTol) || (d[i] > ClipTol && d[j] < -ClipTol))
                        poly.Add(face[i] + (face[j] - face[i]) * (d[i] / (d[i] - d[j])));
                }
                poly = Dedupe(poly);
                if (poly.Count < 3) continue;
                result.Add(poly);
                for (int i = 0; i < poly.Count; i++)
                {
                    var a = poly[i]; var b = poly[(i + 1) % poly.Count];
                    if (Math.Abs(Outward(plane, centre, a)) <= 1e-7 && Math.Abs(Outward(plane, centre, b)) <= 1e-7)
                        capEdges.Add((b, a)); // the cap runs along the cut edge the other way
                }
            }
            if (!coplanarKept) result.AddRange(Chain(capEdges));
            return result;
        }

        private static List<XYZ> Dedupe(List<XYZ> poly)
        {
            var r = new List<XYZ>();
            foreach (var p in poly) if (r.Count == 0 || !r[r.Count - 1].IsAlmostEqualTo(p, 1e-9)) r.Add(p);
            if (r.Count > 1 && r[0].IsAlmostEqualTo(r[r.Count - 1], 1e-9)) r.RemoveAt(r.Count - 1);
            return r;
        }

        /// <summary>The cut edges joined end to start into closed loops (each a cap face).</summary>
        private static IEnumerable<List<XYZ>> Chain(List<(XYZ a, XYZ b)> edges)
        {
            var left = edges.ToList();
            while (left.Count > 0)
            {
                var loop = new List<XYZ> { left[0].a };
                var end = left[0].b;
                left.RemoveAt(0);
                while (!end.IsAlmostEqualTo(loop[0], 1e-7))
                {
                    int k = left.FindIndex(e => e.a.IsAlmostEqualTo(end, 1e-7));
                    if (k < 0) break;
                    loop.Add(end);
                    end = left[k].b;
                    left.RemoveAt(k);
                }
                loop = Dedupe(loop);
                if (loop.Count >= 3) yield return loop;
            }
        }
    }
}
