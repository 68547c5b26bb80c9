// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Points, vectors, transforms, planes and boxes. Lengths are in feet (the host's internal unit), angles in radians.
using System;
using System.Globalization;

namespace Autodesk.Revit.DB
{
    /// <summary>A point or vector in model space.</summary>
    public partial class XYZ
    {
        internal const double Tolerance = 1e-9;
        public XYZ() { }
        public XYZ(double x, double y, double z) { X = x; Y = y; Z = z; }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public static XYZ Zero { get; } = new XYZ(0, 0, 0);
        public static XYZ BasisX { get; } = new XYZ(1, 0, 0);
        public static XYZ BasisY { get; } = new XYZ(0, 1, 0);
        public static XYZ BasisZ { get; } = new XYZ(0, 0, 1);

        public double GetLength() => Math.Sqrt(X * X + Y * Y + Z * Z);
        public XYZ Normalize() { var l = GetLength(); return l < Tolerance ? Zero : new XYZ(X / l, Y / l, Z / l); }
        public double DotProduct(XYZ o) => X * o.X + Y * o.Y + Z * o.Z;
        public XYZ CrossProduct(XYZ o) => new XYZ(Y * o.Z - Z * o.Y, Z * o.X - X * o.Z, X * o.Y - Y * o.X);
        public double DistanceTo(XYZ o) => (this - o).GetLength();
        public bool IsZeroLength() => GetLength() < Tolerance;
        public bool IsAlmostEqualTo(XYZ o) => IsAlmostEqualTo(o, 1e-9);
        public bool IsAlmostEqualTo(XYZ o, double tolerance) => DistanceTo(o) <= tolerance;

        /// <summary>Unsigned angle between the two vectors, 0 to pi.</summary>
        public double AngleTo(XYZ o)
        {
            var d = GetLength() * o.GetLength();
            if (d < Tolerance) return 0;
            var c = Math.Max(-1.0, Math.Min(1.0, DotProduct(o) / d));
            return Math.Acos(c);
        }

        /// <summary>Angle from this vector to <paramref name="right"/>, both projected on the plane of <paramref name="normal"/>,
        /// measured counterclockwise about the normal, 0 to 2 pi.</summary>
        public double AngleOnPlaneTo(XYZ right, XYZ normal)
        {
            var n = normal.Normalize();
            var a = this - n * DotProduct(n);
            var b = right - n * right.DotProduct(n);
            var ang = Math.Atan2(a.CrossProduct(b).DotProduct(n), a.DotProduct(b));
            return ang < 0 ? ang + 2 * Math.PI : ang;
        }

        public static XYZ operator +(XYZ a, XYZ b) => new XYZ(a.X + b.X, a.Y + b.Y, a.Z + b.Z);
        public static XYZ operator -(XYZ a, XYZ b) => new XYZ(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
        public static XYZ operator -(XYZ a) => new XYZ(-a.X, -a.Y, -a.Z);
        public static XYZ operator *(XYZ a, double f) => new XYZ(a.X * f, a.Y * f, a.Z * f);
        public static XYZ operator *(double f, XYZ a) => a * f;
        public static XYZ operator /(XYZ a, double f) => new XYZ(a.X / f, a.Y / f, a.Z / f);

        public override string ToString() =>
            string.Format(CultureInfo.InvariantCulture, "({0:0.000000000}, {1:0.000000000}, {2:0.000000000})", X, Y, Z);
    }

    /// <summary>A 2D parameter pair on a face.</summary>
    public partial class UV
    {
        public UV() { }
        public UV(double u, double v) { U = u; V = v; }
        public double U { get; }
        public double V { get; }
    }

    /// <summary>A rigid transform: three basis vectors and an origin.</summary>
    public partial class Transform
    {
        public Transform(Transform source)
        {
            BasisX = source.BasisX; BasisY = source.BasisY; BasisZ = source.BasisZ; Origin = source.Origin;
        }
        private Transform(XYZ bx, XYZ by, XYZ bz, XYZ origin) { BasisX = bx; BasisY = by; BasisZ = bz; Origin = origin; }

        public XYZ BasisX { get; set; }
        public XYZ BasisY { get; set; }
        public XYZ BasisZ { get; set; }
        public XYZ Origin { get; set; }
        public static Transform Identity => new Transform(XYZ.BasisX, XYZ.BasisY, XYZ.BasisZ, XYZ.Zero);

        public static Transform CreateTranslation(XYZ v) => new Transform(XYZ.BasisX, XYZ.BasisY, XYZ.BasisZ, v);

        /// <summary>Turn by <paramref name="angle"/> about an axis through <paramref name="point"/> (right-hand rule).</summary>
        public static Transform CreateRotationAtPoint(XYZ axis, double angle, XYZ point)
        {
            var k = axis.Normalize();
            XYZ Rot(XYZ v) // Rodrigues' formula
                => v * Math.Cos(angle) + k.CrossProduct(v) * Math.Sin(angle) + k * (k.DotProduct(v) * (1 - Math.Cos(angle)));
            var bx = Rot(XYZ.BasisX); var by = Rot(XYZ.BasisY); var bz = Rot(XYZ.BasisZ);
            var origin = point - (bx * point.X + by * point.Y + bz * point.Z);
            return new Transform(bx, by, bz, origin);
        }

        public XYZ OfVector(XYZ v) => BasisX * v.X + BasisY * v.Y + BasisZ * v.Z;
        public XYZ OfPoint(XYZ p) => Origin + OfVector(p);
    }

    /// <summary>An infinite plane given by an origin and two in-plane directions.</summary>
    public partial class Plane
    {
        public Plane(XYZ normal, XYZ origin)
        {
            Normal = normal.Normalize();
            Origin = origin;
            var seed = Math.Abs(Normal.Z) < 0.9 ? XYZ.BasisZ : XYZ.BasisX;
            XVec = seed.CrossProduct(Normal).Normalize();
            if (Math.Abs(Normal.Z) > 0.9) XVec = Normal.Z > 0 ? XYZ.BasisX : -XYZ.BasisX;
            YVec = Normal.CrossProduct(XVec).Normalize();
        }
        internal Plane(XYZ xVec, XYZ yVec, XYZ origin)
        {
            XVec = xVec.Normalize(); YVec = yVec.Normalize(); Origin = origin; Normal = XVec.CrossProduct(YVec).Normalize();
        }
        public XYZ Normal { get; }
        public XYZ Origin { get; }
        public XYZ XVec { get; }
        public XYZ YVec { get; }
        internal double SignedDistanceTo(XYZ p) => (p - Origin).DotProduct(Normal);

        /// <summary>The plane through a closed, flat set of curves (their first three independent points).</summary>
        /// <summary>Newell's vector of a closed polygon: normal times twice its area (non-convex polygons too).</summary>
        internal static XYZ Newell(System.Collections.Generic.IList<XYZ> pts)
        {
            var n = XYZ.Zero;
            for (int k = 0; k < pts.Count; k++)
            {
                var p = pts[k]; var q = pts[(k + 1) % pts.Count];
                n += new XYZ((p.Y - q.Y) * (p.Z + q.Z), (p.Z - q.Z) * (p.X + q.X), (p.X - q.X) * (p.Y + q.Y));
            }
            return n;
        }
        internal static double FromPointsNewellLength(System.Collections.Generic.IList<XYZ> pts) => Newell(pts).GetLength();

        /// <summary>The plane of a flat closed polygon; its normal follows the vertex order.</summary>
        internal static Plane FromPoints(System.Collections.Generic.IList<XYZ> pts)
        {
            if (pts.Count < 3) throw new Exceptions.ArgumentException("At least three points are needed for a plane.");
            var n = Newell(pts);
            if (n.IsZeroLength()) throw new Exceptions.ArgumentException("The curves do not span a plane.");
            var plane = new Plane(n, pts[0]);
            foreach (var p in pts)
                if (Math.Abs(plane.SignedDistanceTo(p)) > 1e-6) throw new Exceptions.ArgumentException("The curves are not planar.");
            return plane;
        }
    }

    /// <summary>An axis-aligned box in the coordinates of <see cref="Transform"/>.</summary>
    public partial class BoundingBoxXYZ
    {
        public BoundingBoxXYZ() { Min = XYZ.Zero; Max = XYZ.Zero; Transform = Transform.Identity; }
        public XYZ Min { get; set; }
        public XYZ Max { get; set; }
        public Transform Transform { get; set; }

        internal static BoundingBoxXYZ Of(System.Collections.Generic.IEnumerable<XYZ> pts)
        {
            double x0 = double.MaxValue, y0 = double.MaxValue, z0 = double.MaxValue;
            double x1 = double.MinValue, y1 = double.MinValue, z1 = double.MinValue;
            bool any = false;
            foreach (var p in pts)
            {
                any = true;
                x0 = Math.Min(x0, p.X); y0 = Math.Min(y0, p.Y); z0 = Math.Min(z0, p.Z);
                x1 = Math.Max(x1, p.X); y1 = Math.Max(y1, p.Y); z1 = Math.Max(z1, p.Z);
            }
            return any ? new BoundingBoxXYZ { Min = new XYZ(x0, y0, z0), Max = new XYZ(x1, y1, z1) } : null;
        }

        internal bool Overlaps(BoundingBoxXYZ o, double tol = 1e-9) =>
            Min.X <= o.Max.X + tol && o.Min.X <= Max.X + tol && Min.Y <= o.Max.Y + tol && o.Min.Y <= Max.Y + tol &&
            Min.Z <= o.Max.Z + tol && o.Min.Z <= Max.Z + tol;
    }
}
