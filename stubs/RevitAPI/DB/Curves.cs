// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Curves: bound lines and circular arcs, and the lists that carry them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>A bound curve. Normalized parameters run 0..1 from start to end; raw parameters are
    /// lengths along a line and angles along an arc.</summary>
    public abstract partial class Curve : GeometryObject
    {
        internal const double ShortCurveTolerance = 0.00256; // feet; shorter curves are refused

        public abstract double Length { get; }
        public abstract XYZ GetEndPoint(int index);
        /// <summary>Point at <paramref name="parameter"/>; normalized 0..1 or raw (see class).</summary>
        public abstract XYZ Evaluate(double parameter, bool normalized);
        public abstract Curve CreateTransformed(Transform transform);
        /// <summary>Points along the curve, ends included (a line gives its two ends).</summary>
        public abstract IList<XYZ> Tessellate();
        /// <summary>Unit tangent at a normalized parameter.</summary>
        internal abstract XYZ TangentAt(double t);
        public Curve Clone() => CreateTransformed(Transform.Identity);
    }

    public partial class Line : Curve
    {
        private XYZ _p0, _p1;   // MakeBound trims them
        private Line(XYZ p0, XYZ p1) { _p0 = p0; _p1 = p1; }

        public static Line CreateBound(XYZ endpoint1, XYZ endpoint2)
        {
            if (endpoint1 == null || endpoint2 == null) throw new Exceptions.ArgumentNullException("endpoint");
            if (endpoint1.DistanceTo(endpoint2) < ShortCurveTolerance)
                throw new Exceptions.ArgumentsInconsistentException("Curve length is too small for Revit's tolerance.");
            return new Line(endpoint1, endpoint2);
        }

        public XYZ Direction => (_p1 - _p0).Normalize();
        public XYZ Origin => _p0;
        public override double Length => _p0.DistanceTo(_p1);
        public override XYZ GetEndPoint(int index) => index == 0 ? _p0 : index == 1 ? _p1
            : throw new Exceptions.ArgumentOutOfRangeException(nameof(index));
        public override XYZ Evaluate(double parameter, bool normalized) =>
            normalized ? _p0 + (_p1 - _p0) * parameter : _p0 + Direction * parameter;
        public override Curve CreateTransformed(Transform transform) => new Line(transform.OfPoint(_p0), transform.OfPoint(_p1));
        public override IList<XYZ> Tessellate() => new List<XYZ> { _p0, _p1 };
        internal override XYZ TangentAt(double t) => Direction;
    }

    public partial class Arc : Curve
    {
        private Arc(XYZ center, double radius, double a0, double a1, XYZ xAxis, XYZ yAxis)
        {
            Center = center; Radius = radius; _a0 = a0; _a1 = a1;
            XDirection = xAxis.Normalize(); YDirection = yAxis.Normalize(); Normal = XDirection.CrossProduct(YDirection).Normalize();
        }
        private double _a0, _a1;   // MakeBound trims them
        public XYZ Center { get; }
        public double Radius { get; }
        public XYZ Normal { get; }
        public XYZ XDirection { get; }
        public XYZ YDirection { get; }

        public static Arc Create(XYZ center, double radius, double startAngle, double endAngle, XYZ xAxis, XYZ yAxis)
        {
            if (radius <= 0 || endAngle <= startAngle) throw new Exceptions.ArgumentException("The arc is empty.");
            return new Arc(center, radius, startAngle, endAngle, xAxis, yAxis);
        }

        /// <summary>The arc from <paramref name="end0"/> to <paramref name="end1"/> through <paramref name="pointInArc"/>.</summary>
        public static Arc Create(XYZ end0, XYZ end1, XYZ pointInArc)
        {
            var a = end0; var b = pointInArc; var c = end1;
            var ab = b - a; var ac = c - a;
            var n = ab.CrossProduct(ac);
            if (n.GetLength() < 1e-9) throw new Exceptions.ArgumentException("The three points lie on one line.");
            // circumcentre of the triangle a, b, c
            var center = a + (n.CrossProduct(ab) * ac.DotProduct(ac) + ac.CrossProduct(n) * ab.DotProduct(ab)) / (2 * n.DotProduct(n));
            var radius = center.DistanceTo(a);
            var normal = n.Normalize();
            var x = (a - center).Normalize();
            var y = normal.CrossProduct(x).Normalize();
            var end = x.AngleOnPlaneTo(c - center, normal);
            return new Arc(center, radius, 0, end < 1e-12 ? 2 * Math.PI : end, x, y);
        }

        public override double Length => Radius * (_a1 - _a0);
        private XYZ At(double angle) => Center + XDirection * (Radius * Math.Cos(angle)) + YDirection * (Radius * Math.Sin(angle));
        public override XYZ GetEndPoint(int index) => index == 0 ? At(_a0) : index == 1 ? At(_a1)
            : throw new Exceptions.ArgumentOutOfRangeException(nameof(index));
        public override XYZ Evaluate(double parameter, bool normalized) => At(normalized ? _a0 + (_a1 - _a0) * parameter : parameter);
        public override Curve CreateTransformed(Transform t) =>
            new Arc(t.OfPoint(Center), Radius, _a0, _a1, t.OfVector(XDirection), t.OfVector(YDirection));
        public override IList<XYZ> Tessellate()
        {
            int n = Math.Max(2, (int)Math.Ceiling((_a1 - _a0) / (Math.PI / 24))); // one chord per 7.5 degrees
            return Enumerable.Range(0, n + 1).Select(i => At(_a0 + (_a1 - _a0) * i / n)).ToList();
        }
        internal override XYZ TangentAt(double t)
        {
            var a = _a0 + (_a1 - _a0) * t;
            return (YDirection * Math.Cos(a) - XDirection * Math.Sin(a)).Normalize();
        }
    }

    /// <summary>An ordered list of curves.</summary>
    public partial class CurveArray : IEnumerable
    {
        internal readonly List<Curve> Items = new List<Curve>();
        public void Append(Curve curve) => Items.Add(curve);
        public int Size => Items.Count;
        public Curve this[int index] { get => Items[index]; set => Items[index] = value; }
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    /// <summary>Curves that follow one another end to start.</summary>
    public partial class CurveLoop : IEnumerable<Curve>
    {
        internal readonly List<Curve> Items = new List<Curve>();
        public static CurveLoop Create(IList<Curve> curves)
        {
            var loop = new CurveLoop();
            foreach (var c in curves) loop.Append(c);
            return loop;
        }
        public void Append(Curve curve)
        {
            if (Items.Count > 0 && !Items[Items.Count - 1].GetEndPoint(1).IsAlmostEqualTo(curve.GetEndPoint(0), 1e-6))
                throw new Exceptions.ArgumentException("The curve does not start where the loop ends.");
            Items.Add(curve);
        }
        public IEnumerator<Curve> GetEnumerator() => Items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => Items.GetEnumerator();
    }
}
