// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Rebar: a set of centre-line curves in a plane, laid out as one bar or as a number of bars at a spacing along the
// plane's normal; scaling to a box maps the curves' extent in their plane onto the box.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB.Structure
{
    public enum MultiplanarOption { IncludeOnlyPlanarCurves = 0, IncludeAllMultiplanarCurves = 1 }
    internal enum RebarLayoutRule { Single = 0, FixedNumber = 1, MaximumSpacing = 2, NumberWithSpacing = 3, MinimumClearSpacing = 4 }

    public partial class Rebar : Element
    {
        internal List<Curve> Curves = new List<Curve>();
        private XYZ _normal = XYZ.BasisZ;
        private ElementId _shapeId = ElementId.InvalidElementId;
        internal RebarLayoutRule Layout = RebarLayoutRule.Single;
        internal int Count = 1;
        internal double Spacing;
        internal Rebar() : base(BuiltInCategory.OST_Rebar) { BindParameters(); }

        public XYZ Normal => _normal;
        public ElementId RebarShapeId
        {
            get => _shapeId;
            set { var o = _shapeId; Document?.Journal(() => _shapeId = o); _shapeId = value; }
        }

        /// <summary>The bar's centre line (hooks and bend radii are not modelled).</summary>
        public IList<Curve> GetCenterlineCurves(bool adjustForSelfIntersection, bool suppressHooks, bool suppressBendRadius, MultiplanarOption multiplanarOption) =>
            Curves.Select(c => c.Clone()).ToList();

        public void SetLayoutAsSingle() => SetLayout(RebarLayoutRule.Single, 1, 0);
        public void SetLayoutAsNumberWithSpacing(int numberOfBarPositions, double spacing, bool barsOnNormalSide, bool includeFirstBar, bool includeLastBar)
        {
            if (numberOfBarPositions < 1 || spacing <= 0) throw new Exceptions.ArgumentOutOfRangeException("numberOfBarPositions");
            SetLayout(RebarLayoutRule.NumberWithSpacing, numberOfBarPositions, spacing);
        }
        private void SetLayout(RebarLayoutRule rule, int count, double spacing)
        {
            var (r, c, s) = (Layout, Count, Spacing);
            Document?.Journal(() => { Layout = r; Count = c; Spacing = s; });
            Layout = rule; Count = count; Spacing = spacing;
        }

        public void ScaleToBox(XYZ origin, XYZ xVec, XYZ yVec) => Scale(origin, xVec, yVec, 0);
        public void ScaleToBoxFor3D(XYZ origin, XYZ xVec, XYZ yVec, double height) => Scale(origin, xVec, yVec, height);

        private void Scale(XYZ origin, XYZ xVec, XYZ yVec, double height)
        {
            var pts = Curves.SelectMany(c => c.Tessellate()).ToList();
            if (pts.Count == 0) return;
            var e1 = (Curves[0].GetEndPoint(1) - Curves[0].GetEndPoint(0)).Normalize();
            var e2 = _normal.CrossProduct(e1).Normalize();
            double Span(IEnumerable<double> v, out double min) { var l = v.ToList(); min = l.Min(); return Math.Max(l.Max() - min, 1e-12); }
            var s1 = Span(pts.Select(p => p.DotProduct(e1)), out var m1);
            var s2 = Span(pts.Select(p => p.DotProduct(e2)), out var m2);
            var s3 = Span(pts.Select(p => p.DotProduct(_normal)), out var m3);
            var newNormal = xVec.CrossProduct(yVec).Normalize();
            XYZ Map(XYZ p) => origin + xVec * ((p.DotProduct(e1) - m1) / s1) + yVec * ((p.DotProduct(e2) - m2) / s2)
                              + (height > 0 && s3 > 1e-9 ? newNormal * (height * (p.DotProduct(_normal) - m3) / s3) : XYZ.Zero);
            var mapped = Curves.Select(c => c is Arc ? (Curve)Arc.Create(Map(c.GetEndPoint(0)), Map(c.GetEndPoint(1)), Map(c.Evaluate(0.5, true)))
                                                     : Line.CreateBound(Map(c.GetEndPoint(0)), Map(c.GetEndPoint(1)))).ToList();
            var (oc, on) = (Curves, _normal);
            Document?.Journal(() => { Curves = oc; _normal = on; });
            Curves = mapped; _normal = newNormal;
        }
    }

    public partial class RebarBarType : ElementType { internal RebarBarType() : base(BuiltInCategory.OST_Rebar) { } }
    public partial class RebarCoupler : Element { internal RebarCoupler() : base(BuiltInCategory.OST_Rebar) { } }
    public partial class ReinforcementData { internal ReinforcementData() { } }
    public enum RebarCouplerError { None = 0 }
}
