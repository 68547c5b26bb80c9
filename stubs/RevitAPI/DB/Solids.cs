// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Element geometry: closed solids made of flat polygon faces (arcs are split into short chords; the ends of a
// sketch's body are one face bounded by all its loops), with their faces, edges, areas and volumes computed from the
// vertices.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public abstract partial class GeometryObject { }

    /// <summary>What an element's geometry is asked for with.</summary>
    public partial class Options
    {
        public bool ComputeReferences { get; set; }
    }

    /// <summary>The geometry of one element, in model coordinates.</summary>
    public partial class GeometryElement : GeometryObject, IEnumerable<GeometryObject>
    {
        internal readonly List<GeometryObject> Items = new List<GeometryObject>();
        internal GeometryElement(IEnumerable<GeometryObject> items) { Items.AddRange(items); }
        public IEnumerator<GeometryObject> GetEnumerator() => Items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => Items.GetEnumerator();
    }

    /// <summary>A closed polyhedron. Faces are flat polygons whose vertices run counterclockwise seen from outside.</summary>
    public partial class Solid : GeometryObject
    {
        internal readonly List<PlanarFace> FaceList = new List<PlanarFace>();
        internal readonly List<Edge> EdgeList = new List<Edge>();

        internal Solid(IEnumerable<IList<XYZ>> facePolygons) : this(facePolygons.Select(p => (IEnumerable<IList<XYZ>>)new[] { p })) { }

        /// <summary>A solid of faces each bounded by one or more polygons (rings; see PlanarFace.Rings).</summary>
        internal Solid(IEnumerable<IEnumerable<IList<XYZ>>> faceRings)
        {
            foreach (var rings in faceRings) FaceList.Add(new PlanarFace(this, rings));
            // each edge is shared by the two faces that run along it in opposite directions
            var open = new Dictionary<string, Edge>();
            foreach (var f in FaceList)
            foreach (var ring in f.Rings)
            {
                var loop = new EdgeArray();
                for (int i = 0; i < ring.Count; i++)
                {
                    var a = ring[i]; var b = ring[(i + 1) % ring.Count];
                    var key = Key(b) + "|" + Key(a);
                    if (open.TryGetValue(key, out var shared)) { shared.Faces[1] = f; open.Remove(key); loop.Append(shared); }
                    else
                    {
                        var e = new Edge(a, b); e.Faces[0] = f; EdgeList.Add(e); open[Key(a) + "|" + Key(b)] = e; loop.Append(e);
                    }
                }
                f.Loops.Append(loop);
            }
        }
        private static string Key(XYZ p) => $"{Math.Round(p.X, 6)},{Math.Round(p.Y, 6)},{Math.Round(p.Z, 6)}";

        /// <summary>The prism swept by a flat closed polygon along <paramref name="extrusion"/> (length and direction).</summary>
        internal static Solid Extrude(IList<XYZ> polygon, XYZ extrusion)
        {
            var pts = polygon.ToList();
            if (pts.Count > 1 && pts[0].IsAlmostEqualTo(pts[pts.Count - 1], 1e-9)) pts.RemoveAt(pts.Count - 1);
            var n = Plane.FromPoints(pts).Normal;
            if (n.DotProduct(extrusion) < 0) pts.Reverse();
            var faces = new List<IList<XYZ>>();
            var bottom = pts.ToList(); bottom.Reverse();
            faces.Add(bottom);
            faces.Add(pts.Select(p => p + extrusion).ToList());
            for (int i = 0; i < pts.Count; i++)
            {
                var a = pts[i]; var b = pts[(i + 1) % pts.Count];
                faces.Add(new List<XYZ> { a, b, b + extrusion, a + extrusion });
            }
            return new Solid(faces);
        }

        /// <summary>The solid swept by the flat closed polygons of one sketch (outlines, and holes inside them) along
        /// <paramref name="extrusion"/>: each end is one face holding every polygon, as the host makes a sketch's body.</summary>
        internal static Solid Extrude(IList<IList<XYZ>> polygons, XYZ extrusion)
        {
            var rings = polygons.Select(r => r.ToList()).ToList();
            foreach (var r in rings.Where(r => r.Count > 1 && r[0].IsAlmostEqualTo(r[r.Count - 1], 1e-9))) r.RemoveAt(r.Count - 1);
            // a polygon inside an odd number of others is a hole: it runs the other way
            var depth = rings.ToDictionary(r => r, r => rings.Count(o => o != r && Architecture.RoomBoundary.Inside(o.Select(p => new UV(p.X, p.Y)).ToList(), new UV(r[0].X, r[0].Y))));
            rings = rings.OrderBy(r => depth[r]).ToList();
            foreach (var r in rings)
                if ((Plane.FromPoints(r).Normal.DotProduct(extrusion) > 0) != (depth[r] % 2 == 0)) r.Reverse();
            var faces = new List<IEnumerable<IList<XYZ>>>
            {
                rings.Select(r => (IList<XYZ>)Enumerable.Reverse(r).ToList()).ToList(),
                rings.Select(r => (IList<XYZ>)r.Select(p => p + extrusion).ToList()).ToList()
            };
            foreach (var r in rings)
                for (int i = 0; i < r.Count; i++)
                {
                    var a = r[i]; var b = r[(i + 1) % r.Count];
                    faces.Add(new[] { (IList<XYZ>)new List<XYZ> { a, b, b + extrusion, a + extrusion } });
                }
            return new Solid(faces);
        }

        /// <summary>The closed chains of a sketch's curves, as they follow each other (all of them as one when they don't
        /// follow each other).</summary>
        internal static List<List<Curve>> Loops(IEnumerable<Curve> curves)
        {
            var all = curves.ToList();
            var loops = new List<List<Curve>>();
            List<Curve> chain = null; XYZ start = null, end = null;
            bool Touches(Curve c, XYZ p) => c.GetEndPoint(0).IsAlmostEqualTo(p, 1e-6) || c.GetEndPoint(1).IsAlmostEqualTo(p, 1e-6);
            foreach (var c in all)
            {
                if (chain == null) { chain = new List<Curve> { c }; loops.Add(chain); start = c.GetEndPoint(0); end = c.GetEndPoint(1); continue; }
                if (chain.Count == 1 && !Touches(c, end) && Touches(c, start)) { var s = start; start = end; end = s; }
                if (!Touches(c, end)) return new List<List<Curve>> { all };
                chain.Add(c);
                end = c.GetEndPoint(0).IsAlmostEqualTo(end, 1e-6) ? c.GetEndPoint(1) : c.GetEndPoint(0);
                if (end.IsAlmostEqualTo(start, 1e-6)) chain = null;
            }
            return loops;
        }

        /// <summary>The outline polygon of a closed chain of curves, arcs split into chords.</summary>
        internal static List<XYZ> Outline(IEnumerable<Curve> curves)
        {
            var pts = new List<XYZ>();
            foreach (var c in curves)
            {
                var t = c.Tessellate();
                if (pts.Count > 0 && pts[pts.Count - 1].IsAlmostEqualTo(t[t.Count - 1], 1e-6)) t = t.Reverse().ToList();
                foreach (var p in t)
                    if (pts.Count == 0 || !pts[pts.Count - 1].IsAlmostEqualTo(p, 1e-6)) pts.Add(p);
            }
            if (pts.Count > 1 && pts[0].IsAlmostEqualTo(pts[pts.Count - 1], 1e-6)) pts.RemoveAt(pts.Count - 1);
            return pts;
        }

        public FaceArray Faces { get { var a = new FaceArray(); foreach (var f in FaceList) a.Append(f); return a; } }
        public EdgeArray Edges { get { var a = new EdgeArray(); foreach (var e in EdgeList) a.Append(e); return a; } }
        public double SurfaceArea => FaceList.Sum(f => f.Area);

        /// <summary>Signed volume by the divergence theorem over the face triangles.</summary>
        public double Volume
        {
            get
            {
                double v = 0;
                foreach (var r in FaceList.SelectMany(f => f.Rings))
                    for (int i = 1; i + 1 < r.Count; i++)
                        v += r[0].DotProduct(r[i].CrossProduct(r[i + 1]));
                return v / 6;
            }
        }

        public BoundingBoxXYZ GetBoundingBox() => BoundingBoxXYZ.Of(FaceList.SelectMany(f => f.Vertices));
        internal IEnumerable<XYZ> Vertices => FaceList.SelectMany(f => f.Rings.SelectMany(r => r));
        internal XYZ Centroid { get { var v = Vertices.ToList(); return v.Aggregate(XYZ.Zero, (s, p) => s + p) / v.Count; } }

        internal Solid Transformed(Transform t) => new Solid(FaceList.Select(f => f.Rings.Select(r => (IList<XYZ>)r.Select(t.OfPoint).ToList())));

        /// <summary>Strictly inside (farther than <paramref name="tol"/> from every face): odd number of crossings of a skew ray.</summary>
        internal bool Contains(XYZ p, double tol = 1e-6)
        {
            if (FaceList.Any(f => Math.Abs(f.Plane.SignedDistanceTo(p)) <= tol && f.ContainsInPlane(p, -tol))) return false;
            var dir = new XYZ(0.5773502691, 0.5773526, 0.577345).Normalize();
            int hits = 0;
            foreach (var f in FaceList)
            {
                var denom = dir.DotProduct(f.Plane.Normal);
                if (Math.Abs(denom) < 1e-12) continue;
                var s = -f.Plane.SignedDistanceTo(p) / denom;
                if (s <= 0) continue;
                if (f.ContainsInPlane(p + dir * s, 0)) hits++;
            }
            return hits % 2 == 1;
        }

        /// <summary>True when the two solids share interior volume (touching faces do not count).</summary>
        internal bool Intersects(Solid other, double tol = 1e-6)
        {
            var a = GetBoundingBox(); var b = other.GetBoundingBox();
            if (a == null || b == null || !a.Overlaps(b, -tol)) return false;
            if (EdgesCross(this, other, tol) || EdgesCross(other, this, tol)) return true;
            return other.Contains(Centroid, tol) || Contains(other.Centroid, tol) ||
                   Vertices.Any(v => other.Contains(v, tol)) || other.Vertices.Any(v => Contains(v, tol));
        }

        private static bool EdgesCross(Solid s, Solid t, double tol)
        {
            foreach (var e in s.EdgeList)
                foreach (var f in t.FaceList)
                {
                    var d0 = f.Plane.SignedDistanceTo(e.P0); var d1 = f.Plane.SignedDistanceTo(e.P1);
                    if ((d0 > tol && d1 < -tol) || (d0 < -tol && d1 > tol))
                    {
                        var p = e.P0 + (e.P1 - e.P0) * (d0 / (d0 - d1));
                        if (f.ContainsInPlane(p, tol)) return true;
                    }
                }
            return false;
        }
    }

    public abstract partial class Face : GeometryObject
    {
        public abstract double Area { get; }
        public abstract XYZ Evaluate(UV params_);
        public abstract XYZ ComputeNormal(UV point);
        public EdgeArrayArray EdgeLoops => Loops;
        internal readonly EdgeArrayArray Loops = new EdgeArrayArray();
        public Reference Reference { get; internal set; }
    }

    /// <summary>A flat face. UV coordinates are lengths along <see cref="XVector"/> and <see cref="YVector"/> from
    /// <see cref="Origin"/>.</summary>
    public partial class PlanarFace : Face
    {
        internal readonly List<XYZ> Vertices;
        /// <summary>Every polygon that bounds the face, Vertices first; more than one on an end of a sketch's body
        /// (several outlines, holes: Solid.Extrude of polygons).</summary>
        internal readonly List<List<XYZ>> Rings;
        internal readonly Plane Plane;
        internal readonly Solid Owner;
        internal PlanarFace(Solid owner, IEnumerable<IList<XYZ>> rings)
        {
            Owner = owner;
            Rings = rings.Select(r => r.ToList()).ToList();
            Vertices = Rings[0];
            var n = Plane.FromPoints(Vertices).Normal; // Newell normal follows the vertex order
            var x = (Vertices[1] - Vertices[0]).Normalize();
            Plane = new Plane(x, n.CrossProduct(x), Vertices[0]);
        }
        public XYZ Origin => Plane.Origin;
        public XYZ XVector => Plane.XVec;
        public XYZ YVector => Plane.YVec;
        public XYZ FaceNormal => Plane.Normal;
        public override double Area => Rings.Sum(r => Math.Sign(Plane.Newell(r).DotProduct(FaceNormal)) * Plane.FromPointsNewellLength(r)) / 2;
        public override XYZ Evaluate(UV params_) => Origin + XVector * params_.U + YVector * params_.V;
        public override XYZ ComputeNormal(UV point) => FaceNormal;

        /// <summary>Whether a point of the face's plane lies inside the polygon, at least <paramref name="margin"/> from
        /// its boundary (a negative margin lets points on the boundary count).</summary>
        internal bool ContainsInPlane(XYZ p, double margin)
        {
            var q = p - Origin; double px = q.DotProduct(XVector), py = q.DotProduct(YVector);
            bool inside = false; double minDist = double.MaxValue;
            foreach (var ring in Rings)
            {
                var uv = ring.Select(v => { var d = v - Origin; return (x: d.DotProduct(XVector), y: d.DotProduct(YVector)); }).ToList();
                for (int i = 0, j = uv.Count - 1; i < uv.Count; j = i++)
                {
                    var (xi, yi) = uv[i]; var (xj, yj) = uv[j];
                    if ((yi > py) != (yj > py) && px < (xj - xi) * (py - yi) / (yj - yi) + xi) inside = !inside;
                    minDist = Math.Min(minDist, SegmentDistance(px, py, xi, yi, xj, yj));
                }
            }
            if (margin < 0 && minDist <= -margin) return true;
            return inside && minDist > margin;
        }
        private static double SegmentDistance(double px, double py, double ax, double ay, double bx, double by)
        {
            double dx = bx - ax, dy = by - ay, l2 = dx * dx + dy * dy;
            double t = l2 < 1e-18 ? 0 : Math.Max(0, Math.Min(1, ((px - ax) * dx + (py - ay) * dy) / l2));
            double ex = ax + t * dx - px, ey = ay + t * dy - py;
            return Math.Sqrt(ex * ex + ey * ey);
        }
    }

    public partial class Edge : GeometryObject
    {
        internal readonly XYZ P0, P1;
        internal readonly Face[] Faces = new Face[2];
        internal Edge(XYZ p0, XYZ p1) { P0 = p0; P1 = p1; }
        public Curve AsCurve() => Line.CreateBound(P0, P1);
        public double ApproximateLength => P0.DistanceTo(P1);
    }

    public partial class FaceArray : IEnumerable
    {
        internal readonly List<Face> Items = new List<Face>();
        public void Append(Face f) => Items.Add(f);
        public int Size => Items.Count;
        public Face this[int index] => Items[index];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public partial class EdgeArray : IEnumerable
    {
        internal readonly List<Edge> Items = new List<Edge>();
        public void Append(Edge e) => Items.Add(e);
        public int Size => Items.Count;
        public Edge this[int index] => Items[index];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public partial class EdgeArrayArray : IEnumerable
    {
        internal readonly List<EdgeArray> Items = new List<EdgeArray>();
        public void Append(EdgeArray a) => Items.Add(a);
        public int Size => Items.Count;
        public EdgeArray this[int index] => Items[index];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    /// <summary>A pointer to an element or to part of its geometry.</summary>
    public partial class Reference
    {
        public Reference(Element element) { ElementId = element.Id; }
        public ElementId ElementId { get; }
    }
}
