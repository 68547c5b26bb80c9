// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 047 PeltaTia calls on curves: unbounding, end parameters, the nearest point on a curve, curve-curve
// intersection, splines (seen only in type tests), and vector scaling.
// An unbound line is the infinite line through its two points; an unbound arc is its whole circle.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>How two curves (as point sets) compare.</summary>
    public enum SetComparisonResult { LeftEmpty = 2, RightEmpty = 4, BothEmpty = 8, Subset = 16, Superset = 32, Overlap = 64, Disjoint = 128, Equal = 256 }

    /// <summary>A point found on a curve: where it is, its raw parameter on the curve and how far it lies from
    /// the point that was projected.</summary>
    public partial class IntersectionResult
    {
        internal IntersectionResult(XYZ point, double parameter, double distance) { XYZPoint = point; Parameter = parameter; Distance = distance; }
        public XYZ XYZPoint { get; }
        public double Parameter { get; }
        public double Distance { get; }
    }

    public partial class IntersectionResultArray : IEnumerable
    {
        internal readonly List<IntersectionResult> Items = new List<IntersectionResult>();
        public IntersectionResultArray() { }
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public IntersectionResult this[int index] => Items[index];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public abstract partial class Curve
    {
        private const double Tol = 1e-9;
        internal bool Unbound;

        public bool IsBound => !Unbound;
        public void MakeUnbound() => Unbound = true;

        /// <summary>The raw parameter of an end: a length along a line, an angle along an arc.</summary>
        public double GetEndParameter(int index)
        {
            if (index < 0 || index > 1) throw new Exceptions.ArgumentOutOfRangeException(nameof(index));
            return EndParameter(index);
        }
        internal virtual double EndParameter(int index) => index == 0 ? 0 : Length;

        /// <summary>The shortest distance from the point to the curve.</summary>
        public double Distance(XYZ point) => Project(point).Distance;

        /// <summary>The point of the curve nearest to <paramref name="point"/>.</summary>
        public IntersectionResult Project(XYZ point)
        {
            if (point == null) throw new Exceptions.ArgumentNullException(nameof(point));
            return Nearest(point);
        }
        internal abstract IntersectionResult Nearest(XYZ point);

        public SetComparisonResult Intersect(Curve curve) => Intersect(curve, out _);

        /// <summary>Where this curve meets <paramref name="curve"/> (the array Nothing when they share no point): Disjoint when nowhere, Overlap with the meeting
        /// points when they cross or touch, and for two lines on one straight line Equal, Subset (this one lies within
        /// the other), Superset or Overlap (they share a piece; no points are given).</summary>
        public SetComparisonResult Intersect(Curve curve, out IntersectionResultArray resultArray)
        {
            // no meeting points: no array (callers such as 015's BeamToColumnClass test the array for Nothing)
            var r = IntersectPoints(curve, out resultArray);
            if (resultArray.IsEmpty) resultArray = null;
            return r;
        }

        private SetComparisonResult IntersectPoints(Curve curve, out IntersectionResultArray resultArray)
        {
            if (curve == null) throw new Exceptions.ArgumentNullException(nameof(curve));
            resultArray = new IntersectionResultArray();
            if (this is Line a && curve is Line b) return LineLine(a, b, resultArray);
            if (this is HermiteSpline || curve is HermiteSpline)
                throw new Exceptions.InvalidOperationException("Intersections with splines are not computed here.");
            // a line or an arc against an arc: candidate points on the first curve's circle or line, kept when
            // they lie on both curves
            var candidates = this is Arc arc1 && curve is Arc arc2 ? CircleCircle(arc1, arc2)
                : this is Arc arcA ? LineCircle((Line)curve, arcA) : LineCircle((Line)this, (Arc)curve);
            foreach (var p in candidates)
                if (Nearest(p).Distance < 1e-6 && curve.Nearest(p).Distance < 1e-6 && !resultArray.Items.Any(r => r.XYZPoint.IsAlmostEqualTo(p, 1e-6)))
                    resultArray.Items.Add(new IntersectionResult(p, Nearest(p).Parameter, 0));
            return resultArray.IsEmpty ? SetComparisonResult.Disjoint : SetComparisonResult.Overlap;
        }

        private static SetComparisonResult LineLine(Line a, Line b, IntersectionResultArray result)
        {
            XYZ pa = a.Origin, da = a.Direction, pb = b.Origin, db = b.Direction;
            var cross = da.CrossProduct(db);
            if (cross.GetLength() < 1e-9)
            {
                // parallel: apart, or on one straight line
                if ((pb - pa).CrossProduct(da).GetLength() > 1e-6) return SetComparisonResult.Disjoint;
                if (a.Unbound && b.Unbound) return SetComparisonResult.Equal;
                double Along(XYZ p) => (p - pa).DotProduct(da);
                double a0 = a.Unbound ? double.NegativeInfinity : 0, a1 = a.Unbound ? double.PositiveInfinity : a.Length;
                double b0 = b.Unbound ? double.NegativeInfinity : Math.Min(Along(b.GetEndPoint(0)), Along(b.GetEndPoint(1)));
                double b1 = b.Unbound ? double.PositiveInfinity : Math.Max(Along(b.GetEndPoint(0)), Along(b.GetEndPoint(1)));
                const double t = 1e-6;
                if (a1 < b0 - t || b1 < a0 - t) return SetComparisonResult.Disjoint;
                if (Math.Abs(a1 - b1) <= t && Math.Abs(a0 - b0) <= t) return SetComparisonResult.Equal;
                if (Math.Abs(a1 - b0) <= t || Math.Abs(b1 - a0) <= t)
                {
                    // end to end: one shared point
                    result.Items.Add(new IntersectionResult(Math.Abs(a1 - b0) <= t ? a.Evaluate(a1, false) : a.Evaluate(a0, false), Math.Abs(a1 - b0) <= t ? a1 : a0, 0));
                    return SetComparisonResult.Overlap;
                }
                if (a0 >= b0 - t && a1 <= b1 + t) return SetComparisonResult.Subset;
                if (b0 >= a0 - t && b1 <= a1 + t) return SetComparisonResult.Superset;
                return SetComparisonResult.Overlap;
            }
            // closest points of the two straight lines; they meet when those coincide
            var w = pa - pb;
            double aa = da.DotProduct(da), bb = da.DotProduct(db), cc = db.DotProduct(db), dd = da.DotProduct(w), ee = db.DotProduct(w);
            var den = aa * cc - bb * bb;
            var sa = (bb * ee - cc * dd) / den;
            var sb = (aa * ee - bb * dd) / den;
            var qa = pa + da * sa; var qb = pb + db * sb;
            if (qa.DistanceTo(qb) > 1e-6) return SetComparisonResult.Disjoint;
            if (!a.Unbound && (sa < -1e-6 || sa > a.Length + 1e-6)) return SetComparisonResult.Disjoint;
            var sbFromStart = (qa - b.GetEndPoint(0)).DotProduct(db);
            if (!b.Unbound && (sbFromStart < -1e-6 || sbFromStart > b.Length + 1e-6)) return SetComparisonResult.Disjoint;
            result.Items.Add(new IntersectionResult(qa, sa, 0));
            return SetComparisonResult.Overlap;
        }

        /// <summary>Points where the straight line meets the arc's circle (within its plane).</summary>
        private static IEnumerable<XYZ> LineCircle(Line line, Arc arc)
        {
            var n = arc.Normal; var d = line.Direction; var p = line.Origin;
            var dn = d.DotProduct(n);
            if (Math.Abs(dn) > 1e-9)
            {
                // crosses the plane once
                yield return p + d * ((arc.Center - p).DotProduct(n) / dn);
                yield break;
            }
            if (Math.Abs((p - arc.Center).DotProduct(n)) > 1e-6) yield break;
            var f = p - arc.Center;
            double b = f.DotProduct(d), c = f.DotProduct(f) - arc.Radius * arc.Radius, disc = b * b - c;
            if (disc < -1e-12) yield break;
            var s = Math.Sqrt(Math.Max(0, disc));
            yield return p + d * (-b - s);
            if (s > 1e-9) yield return p + d * (-b + s);
        }

        /// <summary>Points where two circles in one plane meet.</summary>
        private static IEnumerable<XYZ> CircleCircle(Arc a, Arc b)
        {
            if (a.Normal.CrossProduct(b.Normal).GetLength() > 1e-9 || Math.Abs((b.Center - a.Center).DotProduct(a.Normal)) > 1e-6) yield break;
            var dv = b.Center - a.Center; var dist = dv.GetLength();
            if (dist < 1e-9 || dist > a.Radius + b.Radius + 1e-9 || dist < Math.Abs(a.Radius - b.Radius) - 1e-9) yield break;
            var ex = dv / dist; var ey = a.Normal.CrossProduct(ex);
            var x = (dist * dist + a.Radius * a.Radius - b.Radius * b.Radius) / (2 * dist);
            var h = Math.Sqrt(Math.Max(0, a.Radius * a.Radius - x * x));
            yield return a.Center + ex * x + ey * h;
            if (h > 1e-9) yield return a.Center + ex * x - ey * h;
        }
    }

    public partial class Line
    {
        internal override IntersectionResult Nearest(XYZ point)
        {
            var s = (point - _p0).DotProduct(Direction);
            if (!Unbound) s = Math.Max(0, Math.Min(Length, s));
            var q = _p0 + Direction * s;
            return new IntersectionResult(q, s, q.DistanceTo(point));
        }
    }

    public partial class Arc
    {
        internal override double EndParameter(int index) => index == 0 ? _a0 : _a1;

        internal override IntersectionResult Nearest(XYZ point)
        {
            var v = point - Center;
            var inPlane = v - Normal * v.DotProduct(Normal);
            var angle = inPlane.GetLength() < 1e-12 ? _a0 : Math.Atan2(inPlane.DotProduct(YDirection), inPlane.DotProduct(XDirection));
            if (!Unbound)
            {
                // bring the angle into the arc's range, or take the nearer end
                while (angle < _a0 - 1e-12) angle += 2 * Math.PI;
                while (angle > _a0 + 2 * Math.PI) angle -= 2 * Math.PI;
                if (angle > _a1) angle = At(_a0).DistanceTo(point) <= At(_a1).DistanceTo(point) ? _a0 : _a1;
            }
            var q = At(angle);
            return new IntersectionResult(q, angle, q.DistanceTo(point));
        }
    }

    /// <summary>A spline through control points (the program only tests for it and reads its ends); drawn as the
    /// polyline through its points.</summary>
    public partial class HermiteSpline : Curve
    {
        private readonly List<XYZ> _points;
        internal HermiteSpline(IList<XYZ> controlPoints)
        {
            if (controlPoints == null || controlPoints.Count < 2) throw new Exceptions.ArgumentException("A spline needs two points.");
            _points = controlPoints.ToList();
        }
        public IList<XYZ> ControlPoints => _points.ToList();
        public override double Length => Enumerable.Range(1, _points.Count - 1).Sum(i => _points[i - 1].DistanceTo(_points[i]));
        public override XYZ GetEndPoint(int index) => index == 0 ? _points[0] : index == 1 ? _points[_points.Count - 1]
            : throw new Exceptions.ArgumentOutOfRangeException(nameof(index));
        public override XYZ Evaluate(double parameter, bool normalized)
        {
            var s = normalized ? parameter * Length : parameter;
            for (int i = 1; i < _points.Count; i++)
            {
                var l = _points[i - 1].DistanceTo(_points[i]);
                if (s <= l || i == _points.Count - 1) return _points[i - 1] + (_points[i] - _points[i - 1]).Normalize() * s;
                s -= l;
            }
            return _points[_points.Count - 1];
        }
        public override Curve CreateTransformed(Transform transform) => new HermiteSpline(_points.Select(transform.OfPoint).ToList());
        public override IList<XYZ> Tessellate() => _points.ToList();
        internal override XYZ TangentAt(double t)
        {
            var i = Math.Max(1, Math.Min(_points.Count - 1, (int)Math.Ceiling(t * (_points.Count - 1))));
            return (_points[i] - _points[i - 1]).Normalize();
        }
        internal override IntersectionResult Nearest(XYZ point)
        {
            IntersectionResult best = null; double start = 0;
            for (int i = 1; i < _points.Count; i++)
            {
                var l = _points[i - 1].DistanceTo(_points[i]);
                if (l < 1e-12) continue;
                var d = (_points[i] - _points[i - 1]) / l;
                var s = Math.Max(0, Math.Min(l, (point - _points[i - 1]).DotProduct(d)));
                var q = _points[i - 1] + d * s;
                if (best == null || q.DistanceTo(point) < best.Distance) best = new IntersectionResult(q, start + s, q.DistanceTo(point));
                start += l;
            }
            return best ?? new IntersectionResult(_points[0], 0, _points[0].DistanceTo(point));
        }
    }

    public partial class XYZ
    {
        public XYZ Multiply(double value) => this * value;
    }
}
