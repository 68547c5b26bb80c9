// Stand-in for the BIMBase platform's .NET SDK (BIMBaseCS): the geometry the host hands to 058 — points, vectors,
// ranges, curves, and the solids and polyface meshes that make up an element's graphics. Written from 058's callers.
// A solid here is an extrusion of a closed profile (its base curves) along a vector; a polyface is points with
// faces given as 1-based point indices, each face closed by a 0 (the form 058 reads back). Arcs in profiles are
// split into short segments for meshes and volumes.
using System;
using System.Collections.Generic;

namespace BIMBaseCS.Geometry
{
    public partial class GePoint3d
    {
        public double x, y, z;

        public GePoint3d() { }
        public GePoint3d(double x, double y, double z) { this.x = x; this.y = y; this.z = z; }

        public static GePoint3d operator +(GePoint3d p, GeVec3d v) { return new GePoint3d(p.x + v.x, p.y + v.y, p.z + v.z); }

        internal GePoint3d Copy() { return new GePoint3d(x, y, z); }
    }

    public partial class GeVec3d
    {
        public double x, y, z;

        public GeVec3d() { }
        public GeVec3d(double x, double y, double z) { this.x = x; this.y = y; this.z = z; }
    }

    /// <summary>An axis-parallel box: its lowest and highest corner.</summary>
    public partial class GeRange3d
    {
        public GePoint3d low = new GePoint3d(), high = new GePoint3d();

        public static GeRange3d create(GePoint3d point1, GePoint3d point2)
        {
            return new GeRange3d
            {
                low = new GePoint3d(Math.Min(point1.x, point2.x), Math.Min(point1.y, point2.y), Math.Min(point1.z, point2.z)),
                high = new GePoint3d(Math.Max(point1.x, point2.x), Math.Max(point1.y, point2.y), Math.Max(point1.z, point2.z))
            };
        }

        internal static GeRange3d Of(IEnumerable<GePoint3d> points)
        {
            GeRange3d r = null;
            foreach (var p in points)
            {
                if (r == null) { r = create(p, p); continue; }
                r.low = new GePoint3d(Math.Min(r.low.x, p.x), Math.Min(r.low.y, p.y), Math.Min(r.low.z, p.z));
                r.high = new GePoint3d(Math.Max(r.high.x, p.x), Math.Max(r.high.y, p.y), Math.Max(r.high.z, p.z));
            }
            return r ?? create(new GePoint3d(), new GePoint3d());
        }
    }

    /// <summary>A straight segment between two points.</summary>
    public partial class GeSegment3d
    {
        internal GePoint3d startPoint = new GePoint3d(), endPoint = new GePoint3d();

        /// <summary>A segment of zero length at the origin.</summary>
        public static GeSegment3d createByZero() { return new GeSegment3d(); }
    }

    /// <summary>A curve; the stand-in's curves are segments, given by their points.</summary>
    public abstract partial class IGeCurveBase
    {
        internal abstract List<GePoint3d> Points();

        public static IGeCurveBase createSegment(GeSegment3d segment) { return new SegmentCurve(segment.startPoint.Copy(), segment.endPoint.Copy()); }

        internal sealed partial class SegmentCurve : IGeCurveBase
        {
            internal readonly GePoint3d Start, End;
            internal SegmentCurve(GePoint3d start, GePoint3d end) { Start = start; End = end; }
            internal override List<GePoint3d> Points() { return new List<GePoint3d> { Start, End }; }
        }
    }

    /// <summary>Curves that follow each other (a profile or a path).</summary>
    public partial class GeCurveArray
    {
        internal readonly List<IGeCurveBase> Curves = new List<IGeCurveBase>();

        /// <summary>The points along the curves, a point shared by two curves taken once.</summary>
        internal List<GePoint3d> Points()
        {
            var pts = new List<GePoint3d>();
            foreach (var c in Curves)
                foreach (var p in c.Points())
                {
                    var last = pts.Count > 0 ? pts[pts.Count - 1] : null;
                    if (last == null || Math.Abs(last.x - p.x) + Math.Abs(last.y - p.y) + Math.Abs(last.z - p.z) > 1e-9) pts.Add(p);
                }
            if (pts.Count > 2)
            {
                GePoint3d a = pts[0], b = pts[pts.Count - 1];
                if (Math.Abs(a.x - b.x) + Math.Abs(a.y - b.y) + Math.Abs(a.z - b.z) <= 1e-9) pts.RemoveAt(pts.Count - 1);
            }
            return pts;
        }
    }

    /// <summary>An extrusion: the base curves (a closed profile) and the vector they are moved along.</summary>
    public partial class GeExtrusionInfo
    {
        public GeCurveArray m_baseCurve = new GeCurveArray();
        public GeVec3d m_extrusionVector = new GeVec3d();
    }

    /// <summary>A swept body's path.</summary>
    public partial class GeSweptBodyInfo
    {
        public GeCurveArray m_path = new GeCurveArray();
    }

    /// <summary>A solid. The stand-in's solids are extrusions.</summary>
    public abstract partial class IGeSolidBase
    {
        public enum GeSolidBaseType
        {
            Extrusion,
            Swept_Body
        }

        public abstract GeSolidBaseType solidType { get; }

        /// <summary>The extrusion's profile and vector; Nothing for a solid of another kind.</summary>
        public virtual GeExtrusionInfo getGeExtrusionInfo() { return null; }

        /// <summary>The swept body's path; Nothing for a solid of another kind.</summary>
        public virtual GeSweptBodyInfo getGeSweptBodyInfo() { return null; }

        /// <summary>The solid's surface as a closed polyface mesh.</summary>
        internal abstract PolyfaceHandle Mesh();
    }

    internal sealed partial class ExtrusionSolid : IGeSolidBase
    {
        internal readonly GeExtrusionInfo Info;

        internal ExtrusionSolid(GeExtrusionInfo info) { Info = info; }

        public override GeSolidBaseType solidType { get { return GeSolidBaseType.Extrusion; } }

        public override GeExtrusionInfo getGeExtrusionInfo() { return Info; }

        /// <summary>Bottom, top and one side face per profile edge, each turned outward.</summary>
        internal override PolyfaceHandle Mesh()
        {
            var prof = Info.m_baseCurve.Points();
            var v = Info.m_extrusionVector;
            int n = prof.Count;
            var mesh = new PolyfaceHandle();
            if (n < 3) return mesh;
            foreach (var p in prof) mesh.Pts.Add(p.Copy());
            foreach (var p in prof) mesh.Pts.Add(p + v);
            // Newell normal of the profile: facing along the vector means the bottom must be reversed
            double nx = 0, ny = 0, nz = 0;
            for (int i = 0; i < n; i++)
            {
                GePoint3d a = prof[i], b = prof[(i + 1) % n];
                nx += (a.y - b.y) * (a.z + b.z); ny += (a.z - b.z) * (a.x + b.x); nz += (a.x - b.x) * (a.y + b.y);
            }
            bool along = nx * v.x + ny * v.y + nz * v.z > 0;
            var bottom = new List<int>(); var top = new List<int>();
            for (int i = 0; i < n; i++) { bottom.Add(i + 1); top.Add(n + i + 1); }
            if (along) bottom.Reverse(); else top.Reverse();
            mesh.AddFace(bottom);
            mesh.AddFace(top);
            for (int i = 0; i < n; i++)
            {
                int j = (i + 1) % n;
                var side = new List<int> { i + 1, j + 1, n + j + 1, n + i + 1 };
                if (!along) side.Reverse();
                mesh.AddFace(side);
            }
            return mesh;
        }
    }

    /// <summary>A polyface mesh: points, and faces as 1-based point indices, each face closed by a 0.</summary>
    public partial class PolyfaceHandle
    {
        internal readonly List<GePoint3d> Pts = new List<GePoint3d>();
        internal readonly List<int> Idx = new List<int>();

        public List<GePoint3d> getPoints()
        {
            var list = new List<GePoint3d>();
            foreach (var p in Pts) list.Add(p.Copy());
            return list;
        }

        public List<int> getPointsIdx() { return new List<int>(Idx); }

        internal void AddFace(List<int> face)
        {
            Idx.AddRange(face);
            Idx.Add(0);
        }

        /// <summary>The volume the closed mesh holds (the divergence theorem over its faces).</summary>
        internal double Volume()
        {
            double v = 0;
            var face = new List<GePoint3d>();
            foreach (int i in Idx)
            {
                if (i != 0) { face.Add(Pts[Math.Abs(i) - 1]); continue; }
                for (int k = 1; k + 1 < face.Count; k++)
                {
                    GePoint3d a = face[0], b = face[k], c = face[k + 1];
                    v += a.x * (b.y * c.z - b.z * c.y) - a.y * (b.x * c.z - b.z * c.x) + a.z * (b.x * c.y - b.y * c.x);
                }
                face.Clear();
            }
            return Math.Abs(v) / 6;
        }
    }
}
