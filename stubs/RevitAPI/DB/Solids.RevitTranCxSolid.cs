// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 059 RevitTranCxSolid calls: the curved and ruled faces it converts (their axis and origin, a cylinder's
// triangulation), and the edge loops walked with an iterator. The stand-in's bodies are polyhedra, so it makes no
// curved or ruled faces itself; they exist so the conversion code that reads them compiles.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>A face on a cone: apex <see cref="Origin"/>, axis <see cref="Axis"/>, half-angle <see cref="HalfAngle"/>.</summary>
    public partial class ConicalFace : Face
    {
        internal ConicalFace(XYZ origin, XYZ axis, double halfAngle) { Origin = origin; Axis = axis.Normalize(); HalfAngle = halfAngle; }
        public XYZ Origin { get; }
        public XYZ Axis { get; }
        public double HalfAngle { get; }
        public override double Area => 0;
        // U is the angle round the axis, V the distance from the apex along it
        public override XYZ Evaluate(UV params_)
        {
            var (x, y) = Frame(Axis);
            var r = params_.V * Math.Tan(HalfAngle);
            return Origin + Axis * params_.V + (x * Math.Cos(params_.U) + y * Math.Sin(params_.U)) * r;
        }
        public override XYZ ComputeNormal(UV point)
        {
            var (x, y) = Frame(Axis);
            var radial = x * Math.Cos(point.U) + y * Math.Sin(point.U);
            return (radial * Math.Cos(HalfAngle) - Axis * Math.Sin(HalfAngle)).Normalize();
        }
        internal static (XYZ, XYZ) Frame(XYZ axis)
        {
            var x = (Math.Abs(axis.Z) < 0.9 ? new XYZ(0, 0, 1) : new XYZ(1, 0, 0)).CrossProduct(axis).Normalize();
            return (x, axis.CrossProduct(x));
        }
    }

    /// <summary>A face on a cylinder of radius <see cref="Radius"/> round the line through <see cref="Origin"/> along <see cref="Axis"/>.</summary>
    public partial class CylindricalFace : Face
    {
        internal CylindricalFace(XYZ origin, XYZ axis, double radius) { Origin = origin; Axis = axis.Normalize(); Radius = radius; }
        public XYZ Origin { get; }
        public XYZ Axis { get; }
        public double Radius { get; }
        public override double Area => 0;
        public override XYZ Evaluate(UV params_)
        {
            var (x, y) = ConicalFace.Frame(Axis);
            return Origin + Axis * params_.V + (x * Math.Cos(params_.U) + y * Math.Sin(params_.U)) * Radius;
        }
        public override XYZ ComputeNormal(UV point)
        {
            var (x, y) = ConicalFace.Frame(Axis);
            return x * Math.Cos(point.U) + y * Math.Sin(point.U);
        }
        /// <summary>A band of the cylinder one unit high, in 16 strips of two triangles each (counter-clockwise seen
        /// from outside).</summary>
        public Mesh Triangulate()
        {
            var m = new Mesh();
            const int n = 16;
            for (int i = 0; i < n; i++)
            {
                double u0 = 2 * Math.PI * i / n, u1 = 2 * Math.PI * (i + 1) / n;
                XYZ a = Evaluate(new UV(u0, 0)), b = Evaluate(new UV(u1, 0)), c = Evaluate(new UV(u1, 1)), d = Evaluate(new UV(u0, 1));
                m.Points.AddRange(new[] { a, b, c, a, c, d });
            }
            return m;
        }
    }

    /// <summary>A ruled face between two curves; only its edge loops are read.</summary>
    public partial class RuledFace : Face
    {
        internal RuledFace(Curve first, Curve second) { First = first; Second = second; }
        internal Curve First { get; }
        internal Curve Second { get; }
        public override double Area => 0;
        public override XYZ Evaluate(UV params_)
        {
            var p = First.Evaluate(params_.U, true); var q = Second.Evaluate(params_.U, true);
            return p + (q - p) * params_.V;
        }
        public override XYZ ComputeNormal(UV point)
        {
            const double h = 1e-4;
            var du = Evaluate(new UV(Math.Min(1, point.U + h), point.V)) - Evaluate(new UV(Math.Max(0, point.U - h), point.V));
            var dv = Evaluate(new UV(point.U, Math.Min(1, point.V + h))) - Evaluate(new UV(point.U, Math.Max(0, point.V - h)));
            return du.CrossProduct(dv).Normalize();
        }
    }

    public partial class EdgeArrayArray
    {
        public EdgeArrayArrayIterator ForwardIterator() => new EdgeArrayArrayIterator(Items.ToList());
    }

    public partial class EdgeArrayArrayIterator : IEnumerator
    {
        private readonly List<EdgeArray> _items;
        private int _at = -1;
        internal EdgeArrayArrayIterator(List<EdgeArray> items) { _items = items; }
        public bool MoveNext() => ++_at < _items.Count;
        public void Reset() => _at = -1;
        public object Current => _at >= 0 && _at < _items.Count ? _items[_at] : null;
    }
}
