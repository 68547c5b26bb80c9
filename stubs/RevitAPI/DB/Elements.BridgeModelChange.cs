// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 036 BridgeModelChange calls: curve derivatives, raw parameters, trimming and references to an element's curve;
// splines through points; planes and rotations; in a family document reference points, curves by points, model
// lines, reference planes and forms (loft, swept blend, blend, free-form solids) with their bodies; solids swept along
// a path through profiles, and the difference of nested solids; model lines, revision clouds and railings in a
// project; face-hosted and free point-placed instances; top faces of floors; base points; parameter bindings.
//
// A form's body is a closed polyhedron: its profiles (closed loops of curves, arcs split into chords) are resampled to
// one number of vertices and joined section to section along the path. Along a path each section keeps its place in
// the frame of the path: the tangent, the horizontal normal (Z x tangent, right of the direction of travel, or X for
// a vertical tangent) and the up vector between them. A family's definition (the family document last loaded) gives
// its types their geometry (the curves and form bodies drawn in it) and its instances a GeometryInstance of it, placed
// by the instance's point and turn.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Structure;

namespace Autodesk.Revit.DB
{
    // ---------------------------------------------------------------- curves
    public abstract partial class Curve
    {
        /// <summary>The element whose curve this is (a model line, a curve by points), for its reference.</summary>
        internal Element OwnerElement;

        public double ApproximateLength => Length;

        /// <summary>A reference to the curve of its element; null for a curve that belongs to no element.</summary>
        public Reference Reference => OwnerElement == null ? null : new Reference(OwnerElement) { Target = this, ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_LINEAR };

        /// <summary>The raw parameter at a normalized one (0 start, 1 end).</summary>
        public double ComputeRawParameter(double normalizedParameter) =>
            EndParameter(0) + (EndParameter(1) - EndParameter(0)) * normalizedParameter;

        /// <summary>The point (Origin) and the first (BasisX) and second (BasisY) derivatives at the parameter, with
        /// BasisZ their cross product. For a normalized parameter the first derivative is as long as the curve.</summary>
        public Transform ComputeDerivatives(double parameter, bool normalized)
        {
            var t = normalized ? parameter : (parameter - EndParameter(0)) / (EndParameter(1) - EndParameter(0));
            var scale = normalized ? Length : Length / (EndParameter(1) - EndParameter(0));
            var d1 = DirectionAt(t) * scale;
            var d2 = XYZ.Zero;
            if (this is Arc arc)
            {
                var p = Evaluate(t, true);
                d2 = (arc.Center - p).Normalize() * (scale * scale / arc.Radius);
            }
            var result = Transform.Identity;
            result.Origin = Evaluate(parameter, normalized);
            result.BasisX = d1; result.BasisY = d2; result.BasisZ = d1.CrossProduct(d2);
            return result;
        }

        /// <summary>The unit tangent at a normalized parameter (a spline's: the tangent of its piece there).</summary>
        internal virtual XYZ DirectionAt(double t) => TangentAt(Math.Max(0, Math.Min(1, t)));

        /// <summary>Keeps the piece of the curve between the two raw parameters.</summary>
        public void MakeBound(double startParameter, double endParameter)
        {
            if (endParameter <= startParameter) throw new Exceptions.ArgumentException("The end parameter must follow the start parameter.");
            Trim(startParameter, endParameter);
            Unbound = false;
        }
        internal abstract void Trim(double startParameter, double endParameter);
    }

    public partial class Line
    {
        internal override void Trim(double s0, double s1)
        {
            var d = Direction; var o = _p0;
            _p0 = o + d * s0; _p1 = o + d * s1;
        }
    }

    public partial class Arc
    {
        internal override void Trim(double a0, double a1) { _a0 = a0; _a1 = a1; }
    }

    public partial class HermiteSpline
    {
        /// <summary>A spline through the points; a periodic one returns to its first point.</summary>
        public static HermiteSpline Create(IList<XYZ> controlPoints, bool periodic)
        {
            if (controlPoints == null) throw new Exceptions.ArgumentNullException(nameof(controlPoints));
            var pts = controlPoints.ToList();
            if (periodic && pts.Count > 1) pts.Add(pts[0]);
            return new HermiteSpline(pts);
        }

        internal override XYZ DirectionAt(double t)
        {
            var s = Math.Max(0, Math.Min(1, t)) * Length;
            for (int i = 1; i < _points.Count; i++)
            {
                var l = _points[i - 1].DistanceTo(_points[i]);
                if (l < 1e-12) continue;
                if (s <= l || i == _points.Count - 1) return (_points[i] - _points[i - 1]) / l;
                s -= l;
            }
            return XYZ.BasisX;
        }

        internal override void Trim(double s0, double s1)
        {
            var kept = new List<XYZ> { Evaluate(s0, false) };
            double along = 0;
            for (int i = 1; i < _points.Count; i++)
            {
                along += _points[i - 1].DistanceTo(_points[i]);
                if (along > s0 + 1e-9 && along < s1 - 1e-9) kept.Add(_points[i]);
            }
            kept.Add(Evaluate(s1, false));
            _points.Clear(); _points.AddRange(kept);
        }
    }

    public partial class NurbSpline
    {
        internal override void Trim(double s0, double s1) =>
            throw new Exceptions.InvalidOperationException("NURBS splines are not trimmed here.");
    }

    public partial class Ellipse
    {
        internal override void Trim(double a0, double a1) =>
            throw new Exceptions.InvalidOperationException("Ellipses are not trimmed here.");
    }

    /// <summary>A helix round a cylinder (only tested for by the program).</summary>
    public partial class CylindricalHelix : Curve
    {
        private CylindricalHelix() { }
        public override double Length => 0;
        public override XYZ GetEndPoint(int index) => XYZ.Zero;
        public override XYZ Evaluate(double parameter, bool normalized) => XYZ.Zero;
        public override Curve CreateTransformed(Transform transform) => this;
        public override IList<XYZ> Tessellate() => new List<XYZ>();
        internal override XYZ TangentAt(double t) => XYZ.BasisX;
        internal override IntersectionResult Nearest(XYZ point) => new IntersectionResult(XYZ.Zero, 0, point.GetLength());
        internal override void Trim(double s0, double s1) { }
    }

    public partial class CurveLoop
    {
        /// <summary>Whether the loop does not end where it starts.</summary>
        public bool IsOpen() => Items.Count == 0 || !Items[Items.Count - 1].GetEndPoint(1).IsAlmostEqualTo(Items[0].GetEndPoint(0), 1e-6);
    }

    public partial class CurveLoop
    {
        /// <summary>A copy of the loop moved by the transform.</summary>
        public static CurveLoop CreateViaTransform(CurveLoop loop, Transform transform) =>
            Create(loop.Items.Select(c => c.CreateTransformed(transform)).ToList());
    }

    public partial class FailureMessageAccessor
    {
        /// <summary>The caption of the failure's default resolution: its kind (empty when it has none).</summary>
        public string GetDefaultResolutionCaption() => Resolutions.Count == 0 ? "" : Resolutions[0].ToString();
    }

    public partial class SketchPlane
    {
        /// <summary>A sketch plane on the referenced level (the horizontal plane at its elevation) or reference plane.</summary>
        public static SketchPlane Create(Document document, Reference planarReference)
        {
            var e = document?.GetElement(planarReference) ?? throw new Exceptions.ArgumentException("The reference is to no element of the document.");
            if (e is Level level) return Create(document, new Plane(XYZ.BasisZ, new XYZ(0, 0, level.Elevation)));
            if (e is ReferencePlane rp) return Create(document, rp.GetPlane());
            throw new Exceptions.ArgumentException("The reference is not to a plane.");
        }
    }

    public partial class IntersectionResult
    {
        /// <summary>For a point projected onto a face: its place on the face.</summary>
        public UV UVPoint { get; internal set; }
    }

    public partial class Plane
    {
        public static Plane CreateByNormalAndOrigin(XYZ normal, XYZ origin) => new Plane(normal, origin);
        public static Plane CreateByOriginAndBasis(XYZ origin, XYZ basisX, XYZ basisY) => new Plane(basisX, basisY, origin);
        /// <summary>The plane through three points: X from the first to the second, the normal X x (third - first).</summary>
        public static Plane CreateByThreePoints(XYZ point1, XYZ point2, XYZ point3)
        {
            var x = point2 - point1; var n = x.CrossProduct(point3 - point1);
            if (n.IsZeroLength()) throw new Exceptions.ArgumentException("The three points lie on one line.");
            return new Plane(x, n.CrossProduct(x), point1);
        }
    }

    public partial class Transform
    {
        /// <summary>Turn by <paramref name="angle"/> about an axis through the origin.</summary>
        public static Transform CreateRotation(XYZ axis, double angle) => CreateRotationAtPoint(axis, angle, XYZ.Zero);
    }

    // ---------------------------------------------------------------- family content
    /// <summary>A point in a family that curves are drawn through.</summary>
    public partial class ReferencePoint : Element
    {
        private XYZ _position;
        internal ReferencePoint(XYZ position) : base(BuiltInCategory.OST_ReferencePoints) { _position = position; }
        public XYZ Position
        {
            get => _position;
            set { var old = _position; Document?.Journal(() => _position = old); _position = value; }
        }
    }

    public partial class ReferencePointArray : IEnumerable
    {
        internal readonly List<ReferencePoint> Items = new List<ReferencePoint>();
        public ReferencePointArray() { }
        public void Append(ReferencePoint referencePoint) => Items.Add(referencePoint);
        public void Clear() => Items.Clear();
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public ReferencePoint this[int index] => Items[index];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    /// <summary>An element that is a curve (a model line, a curve through reference points).</summary>
    public abstract partial class CurveElement : Element
    {
        internal CurveElement(BuiltInCategory category) : base(category) { }
        internal abstract Curve CurveOf();
        /// <summary>The element's curve, with a reference to it.</summary>
        public Curve GeometryCurve { get { var c = CurveOf().Clone(); c.OwnerElement = this; return c; } }
        internal override IEnumerable<GeometryObject> BuildGeometry() { yield return GeometryCurve; }
    }

    /// <summary>A model line: a curve drawn on a sketch plane.</summary>
    public partial class ModelCurve : CurveElement
    {
        private Curve _curve;
        internal ModelCurve(Curve curve, SketchPlane sketchPlane) : base(BuiltInCategory.OST_Lines) { _curve = curve; SketchPlane = sketchPlane; }
        internal override Curve CurveOf() => _curve;
        public SketchPlane SketchPlane { get; }
    }

    /// <summary>A curve through reference points: a line through two, a spline through more.</summary>
    public partial class CurveByPoints : CurveElement
    {
        private readonly List<ElementId> _points;
        internal CurveByPoints(IEnumerable<ReferencePoint> points) : base(BuiltInCategory.OST_GenericModel) { _points = points.Select(p => p.Id).ToList(); }
        public ReferencePointArray GetPoints()
        {
            var a = new ReferencePointArray();
            foreach (var id in _points) if (Document?.GetElement(id) is ReferencePoint p) a.Append(p);
            return a;
        }
        internal override Curve CurveOf()
        {
            var pts = GetPoints().Items.Select(p => p.Position).ToList();
            return pts.Count == 2 ? (Curve)Line.CreateBound(pts[0], pts[1]) : new HermiteSpline(pts);
        }
    }

    public partial class ModelCurveArray : IEnumerable
    {
        internal readonly List<ModelCurve> Items = new List<ModelCurve>();
        public ModelCurveArray() { }
        public void Append(ModelCurve modelCurve) => Items.Add(modelCurve);
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public ModelCurve this[int index] => Items[index];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public partial class ReferenceArrayArray : IEnumerable
    {
        internal readonly List<ReferenceArray> Items = new List<ReferenceArray>();
        public ReferenceArrayArray() { }
        public void Append(ReferenceArray referenceArray) => Items.Add(referenceArray);
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public ReferenceArray this[int index] => Items[index];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    /// <summary>A form of a family (loft, swept blend, blend, free-form solid): a solid body, or a void.</summary>
    public partial class GenericForm : Element
    {
        internal Solid Body;
        internal GenericForm(Solid body, bool isSolid) : base(BuiltInCategory.OST_GenericModel) { Body = body; IsSolid = isSolid; }
        public bool IsSolid { get; }
        internal override IEnumerable<GeometryObject> BuildGeometry() { if (Body != null && IsSolid) yield return Body; }
    }

    public partial class Blend : GenericForm
    {
        internal Blend(Solid body, bool isSolid) : base(body, isSolid) { BindParameters(); }
    }

    /// <summary>A family's solid of any shape, made from a solid.</summary>
    public partial class FreeFormElement : GenericForm
    {
        private FreeFormElement(Solid body) : base(body, true) { }
        /// <summary>A free-form element of the solid in a family document (inside a transaction).</summary>
        public static FreeFormElement Create(Document document, Solid solid)
        {
            if (document == null || solid == null) throw new Exceptions.ArgumentNullException(document == null ? nameof(document) : nameof(solid));
            if (!document.IsFamilyDocument) throw new Exceptions.ArgumentException("Free-form elements are made in a family document.");
            return document.Add(new FreeFormElement(solid));
        }
    }

    // ---------------------------------------------------------------- solids along paths
    /// <summary>A pair of profile vertices to join (the program passes none: vertices are paired by their order).</summary>
    public partial class VertexPair { }

    public static partial class GeometryCreationUtilities
    {
        /// <summary>The profile loops (drawn in the plane normal to the path at the attachment point) swept along the
        /// path; the first loop is the outline.</summary>
        public static Solid CreateSweptGeometry(CurveLoop sweepPath, int pathAttachmentCrvIdx, double pathAttachmentParam, IList<CurveLoop> profileLoops)
        {
            if (sweepPath == null || profileLoops == null || profileLoops.Count == 0) throw new Exceptions.ArgumentException("A sweep needs a path and a profile.");
            var path = Sweeps.Chain(sweepPath);
            var attach = sweepPath.Items[pathAttachmentCrvIdx].Evaluate(pathAttachmentParam, false);
            var at = Sweeps.NearestOnPolyline(path, attach);
            var section = Sweeps.Local(Solid.Outline(profileLoops[0]), Sweeps.Frame(path, at));
            return Sweeps.Along(path, new List<(double, List<(double, double)>)> { (0, section), (1, section) });
        }

        /// <summary>The profiles, each at its raw parameter on the path (in the plane normal to the path there),
        /// blended one into the next along the path between them.</summary>
        public static Solid CreateSweptBlendGeometry(Curve pathCurve, IList<double> pathParams, IList<CurveLoop> profileLoops, IList<VertexPair> vertexPairs)
        {
            if (pathCurve == null || pathParams == null || profileLoops == null) throw new Exceptions.ArgumentNullException(pathCurve == null ? nameof(pathCurve) : pathParams == null ? nameof(pathParams) : nameof(profileLoops));
            if (profileLoops.Count < 2 || profileLoops.Count != pathParams.Count)
                throw new Exceptions.ArgumentException("A swept blend needs one profile for each of at least two path parameters.");
            var path = Sweeps.Sample(pathCurve);
            var total = Sweeps.PolylineLength(path);
            var sections = new List<(double, List<(double, double)>)>();
            for (int i = 0; i < pathParams.Count; i++)
            {
                var t = (pathParams[i] - pathCurve.GetEndParameter(0)) / (pathCurve.GetEndParameter(1) - pathCurve.GetEndParameter(0));
                var s = Math.Max(0, Math.Min(1, t)) * total;
                sections.Add((s / total, Sweeps.Local(Solid.Outline(profileLoops[i]), Sweeps.Frame(path, s))));
            }
            sections.Sort((a, b) => a.Item1.CompareTo(b.Item1));
            return Sweeps.Along(path, sections);
        }
    }

    public enum BooleanOperationsType { Union = 0, Difference = 1, Intersect = 2 }

    public static partial class BooleanOperationsUtils
    {
        /// <summary>The difference of two solids when the second lies inside the first (a hollow): the first solid with
        /// the second as a void; the intersection with a convex solid (Solids.RebarFunc.cs). Other cases are not computed
        /// here.</summary>
        public static Solid ExecuteBooleanOperation(Solid solid0, Solid solid1, BooleanOperationsType booleanType)
        {
            if (solid0 == null || solid1 == null) throw new Exceptions.ArgumentNullException(solid0 == null ? nameof(solid0) : nameof(solid1));
            if (booleanType == BooleanOperationsType.Intersect) return IntersectWithConvex(solid0, solid1);
            if (booleanType != BooleanOperationsType.Difference)
                throw new Exceptions.InvalidOperationException("Only the difference of nested solids is computed here.");
            if (!solid1.Vertices.All(v => solid0.Contains(v, 1e-9)))
                throw new Exceptions.InvalidOperationException("Failed to perform the Boolean operation: the solids are not nested.");
            var faces = solid0.FaceList.Select(f => (IList<XYZ>)f.Vertices.ToList()).ToList();
            faces.AddRange(solid1.FaceList.Select(f => (IList<XYZ>)Enumerable.Reverse(f.Vertices).ToList()));
            return new Solid(faces);
        }
    }

    /// <summary>Polyhedra through sections along a path.</summary>
    internal static class Sweeps
    {
        /// <summary>A curve as a polyline (arcs in chords, splines through their points).</summary>
        internal static List<XYZ> Sample(Curve c) => c.Tessellate().ToList();

        internal static List<XYZ> Chain(IEnumerable<Curve> curves)
        {
            var pts = new List<XYZ>();
            foreach (var c in curves)
                foreach (var p in c.Tessellate())
                    if (pts.Count == 0 || !pts[pts.Count - 1].IsAlmostEqualTo(p, 1e-9)) pts.Add(p);
            return pts;
        }

        internal static double PolylineLength(List<XYZ> pts) => Enumerable.Range(1, pts.Count - 1).Sum(i => pts[i - 1].DistanceTo(pts[i]));

        /// <summary>The point, tangent, right (horizontal normal) and up of the polyline at length s along it.</summary>
        internal static (XYZ o, XYZ t, XYZ x, XYZ y) Frame(List<XYZ> path, double s)
        {
            int seg = 1; double rest = s;
            for (; seg < path.Count - 1; seg++)
            {
                var l = path[seg - 1].DistanceTo(path[seg]);
                if (rest <= l) break;
                rest -= l;
            }
            var a = path[seg - 1]; var b = path[seg];
            var t = (b - a).Normalize();
            var o = a + t * rest;
            var x = t.CrossProduct(XYZ.BasisZ);
            x = x.IsZeroLength() ? XYZ.BasisX : x.Normalize();
            var y = x.CrossProduct(t).Normalize();
            return (o, t, x, y);
        }

        internal static double NearestOnPolyline(List<XYZ> path, XYZ p)
        {
            double best = double.MaxValue, at = 0, start = 0;
            for (int i = 1; i < path.Count; i++)
            {
                var l = path[i - 1].DistanceTo(path[i]);
                if (l < 1e-12) continue;
                var d = (path[i] - path[i - 1]) / l;
                var s = Math.Max(0, Math.Min(l, (p - path[i - 1]).DotProduct(d)));
                var dist = (path[i - 1] + d * s).DistanceTo(p);
                if (dist < best) { best = dist; at = start + s; }
                start += l;
            }
            return at;
        }

        /// <summary>The polygon in the frame's right/up coordinates, counter-clockwise about the tangent (clockwise
        /// in right/up, as right x up is the tangent reversed).</summary>
        internal static List<(double, double)> Local(List<XYZ> polygon, (XYZ o, XYZ t, XYZ x, XYZ y) f)
        {
            var uv = polygon.Select(p => ((p - f.o).DotProduct(f.x), (p - f.o).DotProduct(f.y))).ToList();
            double area = 0;
            for (int i = 0; i < uv.Count; i++) { var a = uv[i]; var b = uv[(i + 1) % uv.Count]; area += a.Item1 * b.Item2 - b.Item1 * a.Item2; }
            if (area > 0) uv.Reverse();
            return uv;
        }

        /// <summary>The polygon with n vertices spread evenly along its outline, from its first vertex.</summary>
        private static List<(double, double)> Resample(List<(double, double)> poly, int n)
        {
            if (poly.Count == n) return poly;
            var lens = new List<double> { 0 };
            for (int i = 0; i < poly.Count; i++)
            {
                var a = poly[i]; var b = poly[(i + 1) % poly.Count];
                lens.Add(lens[i] + Math.Sqrt((b.Item1 - a.Item1) * (b.Item1 - a.Item1) + (b.Item2 - a.Item2) * (b.Item2 - a.Item2)));
            }
            var total = lens[poly.Count];
            var result = new List<(double, double)>();
            int seg = 0;
            for (int k = 0; k < n; k++)
            {
                var s = total * k / n;
                while (seg < poly.Count - 1 && lens[seg + 1] < s) seg++;
                var a = poly[seg]; var b = poly[(seg + 1) % poly.Count];
                var l = lens[seg + 1] - lens[seg];
                var r = l < 1e-12 ? 0 : (s - lens[seg]) / l;
                result.Add((a.Item1 + (b.Item1 - a.Item1) * r, a.Item2 + (b.Item2 - a.Item2) * r));
            }
            return result;
        }

        /// <summary>The solid through the sections (each at a fraction 0..1 of the path's length, in path coordinates):
        /// between two sections each vertex moves linearly from the one to the other; a section stands at every
        /// point of the path between the first and the last.</summary>
        internal static Solid Along(List<XYZ> path, List<(double at, List<(double, double)> poly)> sections)
        {
            var total = PolylineLength(path);
            int n = sections.Max(s => s.poly.Count);
            var polys = sections.Select(s => Resample(s.poly, n)).ToList();
            // the stations: every section and every path vertex between the first and the last section
            var stations = new List<double>();
            double along = 0;
            stations.Add(0);
            for (int i = 1; i < path.Count; i++) { along += path[i - 1].DistanceTo(path[i]); stations.Add(along); }
            double first = sections[0].at * total, last = sections[sections.Count - 1].at * total;
            var use = stations.Where(s => s > first + 1e-9 && s < last - 1e-9).Concat(sections.Select(s => s.at * total)).Distinct().OrderBy(s => s).ToList();
            var rings = new List<List<XYZ>>();
            foreach (var s in use)
            {
                int k = 0;
                while (k < sections.Count - 2 && sections[k + 1].at * total < s) k++;
                double s0 = sections[k].at * total, s1 = sections[Math.Min(k + 1, sections.Count - 1)].at * total;
                var r = s1 - s0 < 1e-12 ? 0 : (s - s0) / (s1 - s0);
                var p0 = polys[k]; var p1 = polys[Math.Min(k + 1, sections.Count - 1)];
                var f = Frame(path, s);
                rings.Add(Enumerable.Range(0, n).Select(j =>
                {
                    var u = p0[j].Item1 + (p1[j].Item1 - p0[j].Item1) * r;
                    var v = p0[j].Item2 + (p1[j].Item2 - p0[j].Item2) * r;
                    return f.o + f.x * u + f.y * v;
                }).ToList());
            }
            if (rings.Count < 2) throw new Exceptions.ArgumentException("The sections do not span a piece of the path.");
            var faces = new List<IList<XYZ>>();
            var startCap = rings[0].ToList(); startCap.Reverse();
            faces.Add(startCap);
            faces.Add(rings[rings.Count - 1].ToList());
            for (int i = 0; i + 1 < rings.Count; i++)
                for (int j = 0; j < n; j++)
                {
                    XYZ a = rings[i][j], b = rings[i][(j + 1) % n], c = rings[i + 1][(j + 1) % n], d = rings[i + 1][j];
                    if ((b - a).CrossProduct(c - a).GetLength() > 1e-12) faces.Add(new List<XYZ> { a, b, c });
                    if ((c - a).CrossProduct(d - a).GetLength() > 1e-12) faces.Add(new List<XYZ> { a, c, d });
                }
            return new Solid(faces);
        }

        /// <summary>The closed loops of the referenced curves (each reference array one loop).</summary>
        internal static List<XYZ> LoopOf(Document doc, ReferenceArray refs) => Solid.Outline(CurvesOf(doc, refs));

        internal static List<Curve> CurvesOf(Document doc, ReferenceArray refs) =>
            refs.Items.Select(r => r.Target as Curve ?? (doc.GetElement(r) as CurveElement)?.GeometryCurve)
                .Where(c => c != null).ToList();

        internal static bool IsClosed(List<Curve> curves) =>
            curves.Count > 0 && CurveLoopEnds(curves).first.IsAlmostEqualTo(CurveLoopEnds(curves).last, 1e-6);

        private static (XYZ first, XYZ last) CurveLoopEnds(List<Curve> curves)
        {
            var pts = Chain(curves);
            return (pts[0], pts[pts.Count - 1]);
        }
    }

    // ---------------------------------------------------------------- families: types and geometry from the definition
    public partial class Family
    {
        /// <summary>What the family's definition draws: its curves and the bodies of its solid forms.</summary>
        internal List<GeometryObject> DefinitionGeometry() =>
            Definition == null ? new List<GeometryObject>()
                : Definition.Elements.Values.Where(e => e is CurveElement || e is GenericForm).SelectMany(e => e.BuildGeometry()).ToList();
    }

    public partial class FamilySymbol
    {
        /// <summary>The type's geometry: its family's definition, in the family's own coordinates.</summary>
        internal override IEnumerable<GeometryObject> BuildGeometry() => Family?.DefinitionGeometry() ?? new List<GeometryObject>();
    }

    public partial class FamilyInstance
    {
        /// <summary>The type's geometry placed at the instance (its point and turn), when the family has a definition.</summary>
        internal IEnumerable<GeometryObject> DefinitionInstance()
        {
            var sym = Symbol;
            if (sym?.Family == null || sym.Family.DefinitionGeometry().Count == 0) yield break;
            var place = Transform.Identity;
            if (Location is LocationPoint lp)
            {
                place = Transform.CreateRotationAtPoint(XYZ.BasisZ, lp.Rotation, XYZ.Zero);
                place.Origin = lp.Point;
            }
            yield return new GeometryInstance(sym, place);
        }
    }

    public partial class Document
    {
        /// <summary>After a family document has been loaded as a new family of this document: the family's types, as
        /// the family document's types (or one type named after the family when it has none), with their values.</summary>
        internal void AddLoadedTypes(Family family, Document familyDocument)
        {
            var types = familyDocument.Elements.Values.OfType<FamilySymbol>().ToList();
            if (types.Count == 0)
            {
                var only = new FamilySymbol(family);
                only.LoadName(family.Name);
                Place(only, NextId);
                return;
            }
            foreach (var t in types)
            {
                var s = (FamilySymbol)t.CloneShallow();
                s.CopyStateFrom(t);
                s.FamilyId = family.Id;
                Place(s, NextId);
            }
        }

        /// <summary>In a family document made from the family's definition: the family's types, with the values the
        /// project's types of that family hold.</summary>
        internal void TakeTypesFrom(Family projectFamily)
        {
            var manager = FamilyManager;
            manager.TypeList.Clear();
            foreach (var s in Elements.Values.OfType<FamilySymbol>())
            {
                var projectType = projectFamily?.Document?.Elements.Values.OfType<FamilySymbol>().FirstOrDefault(p => p.FamilyId == projectFamily.Id && p.Name == s.Name);
                if (projectType != null)
                    foreach (var p in s.Params.Items.Where(q => q.BuiltIn == BuiltInParameter.INVALID))
                    {
                        var v = projectType.LookupParameter(p.Definition.Name);
                        if (v != null && v.StorageType == p.StorageType) p.Load(v.Value);
                    }
                manager.TypeList.Add(new FamilyType(s));
            }
        }

        /// <summary>Tells the application that a family has been loaded into this document.</summary>
        internal void FamilyLoaded(Family family) => Application?.RaiseFamilyLoadedIntoDocument(this, family);
    }

    public partial class FamilyType
    {
        /// <summary>The family parameter's number in this type; none when it holds no number.</summary>
        public double? AsDouble(FamilyParameter familyParameter)
        {
            var p = Symbol.LookupParameter(familyParameter?.Definition?.Name ?? "");
            return p != null && (p.StorageType == StorageType.Double || p.StorageType == StorageType.Integer) ? p.AsDouble() : (double?)null;
        }

        /// <summary>The family parameter's value in this type as the user interface shows it.</summary>
        public string AsValueString(FamilyParameter familyParameter) =>
            Symbol.LookupParameter(familyParameter?.Definition?.Name ?? "")?.AsValueString();
    }

    public partial class FamilyManager
    {
        public IList<FamilyParameter> GetParameters() => List.ToList();
    }

    public partial class Document
    {
        /// <summary>Closes the document, saving a changed project first.</summary>
        public bool Close() => Close(true);

        /// <summary>The project's parameter bindings (none are made in this host).</summary>
        public BindingMap ParameterBindings { get; } = new BindingMap();
    }

    // ---------------------------------------------------------------- parameter bindings
    public abstract partial class Binding { }
    public abstract partial class ElementBinding : Binding { }

    /// <summary>Binds a parameter to types of the categories.</summary>
    public partial class TypeBinding : ElementBinding
    {
        internal TypeBinding(CategorySet categories) { Categories = categories; }
        public CategorySet Categories { get; }
    }

    public partial class BindingMap
    {
        internal readonly List<KeyValuePair<Definition, Binding>> Items = new List<KeyValuePair<Definition, Binding>>();
        internal BindingMap() { }
        public DefinitionBindingMapIterator ForwardIterator() => new DefinitionBindingMapIterator(Items.ToList());
    }

    /// <summary>Walks a binding map: MoveNext first, then Key is the definition and Current its binding.</summary>
    public partial class DefinitionBindingMapIterator
    {
        private readonly List<KeyValuePair<Definition, Binding>> _items;
        private int _at = -1;
        internal DefinitionBindingMapIterator(List<KeyValuePair<Definition, Binding>> items) { _items = items; }
        public bool MoveNext() => ++_at < _items.Count;
        public Definition Key => _items[_at].Key;
        public object Current => _items[_at].Value;
    }

    public partial class CategorySet
    {
        public bool Contains(Category item) => Items.Contains(item);
    }

    // ---------------------------------------------------------------- filters
    /// <summary>Elements whose bounding box lies inside the outline.</summary>
    public partial class BoundingBoxIsInsideFilter : ElementQuickFilter
    {
        private readonly Outline _outline;
        public BoundingBoxIsInsideFilter(Outline outline) { _outline = outline; }
        internal override bool Passes(Element e)
        {
            var b = e.get_BoundingBox(null);
            return b != null && b.Min.X >= _outline.MinimumPoint.X && b.Max.X <= _outline.MaximumPoint.X &&
                   b.Min.Y >= _outline.MinimumPoint.Y && b.Max.Y <= _outline.MaximumPoint.Y &&
                   b.Min.Z >= _outline.MinimumPoint.Z && b.Max.Z <= _outline.MaximumPoint.Z;
        }
    }

    /// <summary>Elements that pass either filter.</summary>
    public partial class LogicalOrFilter : ElementLogicalFilter
    {
        private readonly ElementFilter _a, _b;
        public LogicalOrFilter(ElementFilter filter1, ElementFilter filter2) { _a = filter1; _b = filter2; }
        internal override bool Passes(Element e) => _a.Passes(e) || _b.Passes(e);
    }

    public abstract partial class ElementLogicalFilter : ElementFilter { }

    /// <summary>Elements of the category.</summary>
    public partial class ElementCategoryFilter : ElementQuickFilter
    {
        private readonly BuiltInCategory _category;
        public ElementCategoryFilter(BuiltInCategory category) { _category = category; }
        internal override bool Passes(Element e) => e.Category?.BuiltIn == _category;
    }

    // ---------------------------------------------------------------- imported drawings
    public partial class Category
    {
        /// <summary>A layer of an imported drawing: a subcategory named after it.</summary>
        internal Category(string name) { Id = ElementId.InvalidElementId; Name = name; }
    }

    public partial class ImportInstance
    {
        private List<GeometryObject> _drawing;

        /// <summary>The drawing's lines, polylines and arcs (an ASCII DXF file: LINE, LWPOLYLINE, POLYLINE with its
        /// VERTEXes, ARC, CIRCLE) in the drawing's own coordinates, its numbers read as millimetres; each piece carries
        /// the graphics style of its layer (a style per layer, made when the drawing is first read). A binary file
        /// (DWG) gives none.</summary>
        internal List<GeometryObject> Drawing()
        {
            if (_drawing != null) return _drawing;
            _drawing = new List<GeometryObject>();
            if (string.IsNullOrEmpty(FilePath) || !System.IO.File.Exists(FilePath)) return _drawing;
            var lines = System.IO.File.ReadAllLines(FilePath);
            if (lines.Length == 0 || lines[0].Trim() != "0") return _drawing;
            var styles = new Dictionary<string, GraphicsStyle>();
            ElementId StyleOf(string layer)
            {
                if (!styles.TryGetValue(layer, out var s))
                {
                    s = new GraphicsStyle(new Category(layer));
                    s.LoadName(layer);
                    Document.Place(s, Document.NextId);
                    styles[layer] = s;
                }
                return s.Id;
            }
            var pairs = new List<(int code, string value)>();
            for (int i = 0; i + 1 < lines.Length; i += 2)
                if (int.TryParse(lines[i].Trim(), out var code)) pairs.Add((code, lines[i + 1].Trim()));
            const double mm = 1 / 304.8;
            double D(string v) => double.Parse(v, System.Globalization.CultureInfo.InvariantCulture);
            bool inEntities = false;
            List<XYZ> vertices = null; string polyLayer = null; bool polyClosed = false;
            for (int i = 0; i < pairs.Count; i++)
            {
                if (pairs[i].code == 2 && i > 0 && pairs[i - 1].value == "SECTION") inEntities = pairs[i].value == "ENTITIES";
                if (!inEntities || pairs[i].code != 0) continue;
                var kind = pairs[i].value;
                var fields = new List<(int code, string value)>();
                for (int j = i + 1; j < pairs.Count && pairs[j].code != 0; j++) fields.Add(pairs[j]);
                string layer = fields.FirstOrDefault(f => f.code == 8).value ?? "0";
                double F(int code, double fallback = 0) { var f = fields.FirstOrDefault(x => x.code == code); return f.value == null ? fallback : D(f.value); }
                GeometryObject piece = null;
                switch (kind)
                {
                    case "LINE":
                        var a = new XYZ(F(10), F(20), F(30)) * mm; var b = new XYZ(F(11), F(21), F(31)) * mm;
                        if (a.DistanceTo(b) >= Curve.ShortCurveTolerance) piece = Line.CreateBound(a, b);
                        break;
                    case "LWPOLYLINE":
                        var z = F(38);
                        var xs = fields.Where(f => f.code == 10).Select(f => D(f.value)).ToList();
                        var ys = fields.Where(f => f.code == 20).Select(f => D(f.value)).ToList();
                        var pts = xs.Zip(ys, (x, y) => new XYZ(x, y, z) * mm).ToList();
                        if (((int)F(70) & 1) != 0 && pts.Count > 0) pts.Add(pts[0]);
                        if (pts.Count > 1) piece = new PolyLine(pts);
                        break;
                    case "POLYLINE":
                        vertices = new List<XYZ>(); polyLayer = layer; polyClosed = ((int)F(70) & 1) != 0;
                        break;
                    case "VERTEX":
                        vertices?.Add(new XYZ(F(10), F(20), F(30)) * mm);
                        break;
                    case "SEQEND":
                        if (vertices != null && vertices.Count > 1)
                        {
                            if (polyClosed) vertices.Add(vertices[0]);
                            var pl = new PolyLine(vertices) { GraphicsStyleId = StyleOf(polyLayer) };
                            _drawing.Add(pl);
                        }
                        vertices = null;
                        break;
                    case "ARC":
                    case "CIRCLE":
                        var c = new XYZ(F(10), F(20), F(30)) * mm; var r = F(40) * mm;
                        double s0 = kind == "ARC" ? F(50) * Math.PI / 180 : 0, s1 = kind == "ARC" ? F(51) * Math.PI / 180 : 2 * Math.PI;
                        if (s1 <= s0) s1 += 2 * Math.PI;
                        if (r > 0) { var arc = Arc.Create(c, r, s0, s1, XYZ.BasisX, XYZ.BasisY); if (kind == "CIRCLE") arc.MakeUnbound(); piece = arc; }   // a circle imports as an unbound arc
                        break;
                }
                if (piece != null) { piece.GraphicsStyleId = StyleOf(layer); _drawing.Add(piece); }
            }
            return _drawing;
        }

        /// <summary>The drawing placed in the model by the import's transform: one instance of it (Import.DrawingGeometry.cs).</summary>
        internal override IEnumerable<GeometryObject> BuildGeometry()
        {
            if (Drawing().Count > 0) yield return new GeometryInstance(new ImportSymbol(this), GetTransform());
        }
    }

    public partial class Reference
    {
        /// <summary>A reference to a point on the element as a pick gives it (there is no pointer here): on an
        /// imported drawing its first piece, in the drawing's own coordinates, at the piece's start; on another
        /// element its first curve; else the element itself.</summary>
        internal static Reference PointOn(Element e)
        {
            GeometryObject target = null; XYZ at = null;
            if (e is ImportInstance imp)
            {
                target = imp.Drawing().FirstOrDefault();
                var first = target is Curve c ? c.GetEndPoint(0) : (target as PolyLine)?.Points[0];
                if (first != null) at = imp.GetTransform().OfPoint(first);
            }
            else
            {
                target = e.BuildGeometry().OfType<Curve>().FirstOrDefault();
                at = (target as Curve)?.GetEndPoint(0);
            }
            return new Reference(e) { Target = target, GlobalPoint = at, ElementReferenceType = target == null ? ElementReferenceType.REFERENCE_TYPE_NONE : ElementReferenceType.REFERENCE_TYPE_LINEAR };
        }
    }

    // ---------------------------------------------------------------- project elements
    public static partial class ElementTransformUtils
    {
        /// <summary>Moves the element by the vector.</summary>
        public static void MoveElement(Document document, ElementId elementToMove, XYZ translation)
        {
            var e = document.GetElement(elementToMove) ?? throw new Exceptions.ArgumentException("The element is not in the document.");
            Move(e, Transform.CreateTranslation(translation), 0);
        }
    }

    /// <summary>The faces of host objects that references point at.</summary>
    public static partial class HostObjectUtils
    {
        /// <summary>References to the top faces of the host (the faces of its body that face up).</summary>
        public static IList<Reference> GetTopFaces(HostObject hostObject)
        {
            if (hostObject == null) throw new Exceptions.ArgumentNullException(nameof(hostObject));
            var result = new List<Reference>();
            foreach (var solid in hostObject.BuildGeometry().OfType<Solid>())
                foreach (var face in solid.FaceList.Where(f => f.FaceNormal.Z > 1e-6))
                {
                    var r = new Reference(hostObject) { Target = face, ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_SURFACE };
                    face.Reference = r;
                    result.Add(r);
                }
            return result;
        }
    }

    /// <summary>A roof extruded from a profile (only tested for by the program).</summary>
    public partial class ExtrusionRoof : RoofBase
    {
        internal ExtrusionRoof() { }
    }

    /// <summary>A revision of the project.</summary>
    public partial class Revision : Element
    {
        private Revision() : base(BuiltInCategory.OST_Revisions) { }
        public static Revision Create(Document document) => document.Add(new Revision());
    }

    /// <summary>A cloud drawn round curves in a view, marking a revision.</summary>
    public partial class RevisionCloud : Element
    {
        internal readonly List<Curve> Sketch;
        private RevisionCloud(IEnumerable<Curve> curves) : base(BuiltInCategory.OST_RevisionClouds) { Sketch = curves.ToList(); }
        public ElementId RevisionId { get; private set; }
        public IList<Curve> GetSketchCurves() => Sketch.ToList();
        public static RevisionCloud Create(Document document, View view, ElementId revisionId, IList<Curve> curves)
        {
            if (view == null || curves == null || curves.Count == 0) throw new Exceptions.ArgumentException("A revision cloud needs a view and curves.");
            if (!(document.GetElement(revisionId) is Revision)) throw new Exceptions.ArgumentException("The revision is not in the document.");
            return document.Add(new RevisionCloud(curves) { RevisionId = revisionId, OwnerViewId = view.Id });
        }
    }

}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class Railing
    {
        internal readonly List<Curve> Path = new List<Curve>();
        private ElementId _hostId = ElementId.InvalidElementId;

        /// <summary>The element the railing stands on.</summary>
        public ElementId HostId
        {
            get => _hostId;
            set { var old = _hostId; Document?.Journal(() => _hostId = old); _hostId = value; }
        }

        public IList<Curve> GetPath() => Path.ToList();

        /// <summary>A railing of the type along the curves, on the level (inside a transaction).</summary>
        public static Railing Create(Document document, CurveLoop curveLoop, ElementId railingTypeId, ElementId baseLevelId)
        {
            if (curveLoop == null || curveLoop.Items.Count == 0) throw new Exceptions.ArgumentException("The railing's path is empty.");
            if (!(document.GetElement(railingTypeId) is RailingType)) throw new Exceptions.ArgumentException("The railing type is not in the document.");
            var r = new Railing();
            r.Path.AddRange(curveLoop.Items);
            r.LoadTypeId(railingTypeId);
            r.AddBuiltIn(BuiltInParameter.STAIRS_RAILING_BASE_LEVEL_PARAM, StorageType.ElementId, ParameterType.Invalid, baseLevelId);
            return document.Add(r);
        }

        internal override IEnumerable<GeometryObject> BuildGeometry() => Path;
    }
}

namespace Autodesk.Revit.DB.Events
{
    public partial class FamilyLoadedIntoDocumentEventArgs : EventArgs
    {
        internal FamilyLoadedIntoDocumentEventArgs(Document document, Family family) { Document = document; FamilyName = family.Name; NewFamilyId = family.Id; }
        public Document Document { get; }
        public string FamilyName { get; }
        public ElementId NewFamilyId { get; }
    }
}

namespace Autodesk.Revit.ApplicationServices
{
    public partial class Application
    {
        public event EventHandler<DB.Events.FamilyLoadedIntoDocumentEventArgs> FamilyLoadedIntoDocument;
        internal void RaiseFamilyLoadedIntoDocument(Document document, Family family) =>
            Raise(FamilyLoadedIntoDocument, new DB.Events.FamilyLoadedIntoDocumentEventArgs(document, family));
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Application
    {
        public XYZ NewXYZ(double x, double y, double z) => new XYZ(x, y, z);
    }

    public partial class Document
    {
        /// <summary>A point-placed instance with no level (its elevation is the point's).</summary>
        public FamilyInstance NewFamilyInstance(XYZ location, FamilySymbol symbol, StructuralType structuralType)
        {
            if (location == null || symbol == null) throw new Exceptions.ArgumentNullException(location == null ? "location" : "symbol");
            if (!symbol.IsActive) throw new Exceptions.ArgumentException("The symbol is not active.");
            var fi = new FamilyInstance(symbol, structuralType);
            fi.Location = new LocationPoint(location) { Owner = fi };
            return _doc.Add(fi);
        }

        /// <summary>An instance on the face the reference points at, at the point, its X along the direction (a zero
        /// direction leaves it unturned).</summary>
        public FamilyInstance NewFamilyInstance(Reference reference, XYZ location, XYZ referenceDirection, FamilySymbol symbol)
        {
            if (reference == null || location == null || symbol == null) throw new Exceptions.ArgumentNullException(reference == null ? "reference" : location == null ? "location" : "symbol");
            if (!symbol.IsActive) throw new Exceptions.ArgumentException("The symbol is not active.");
            if (!(reference.Target is Face)) throw new Exceptions.ArgumentException("The reference is not to a face.");
            var turn = referenceDirection == null || referenceDirection.IsZeroLength() ? 0 : XYZ.BasisX.AngleOnPlaneTo(referenceDirection, XYZ.BasisZ);
            var fi = new FamilyInstance(symbol, StructuralType.NonStructural) { HostId = reference.ElementId };
            fi.Location = new LocationPoint(location, turn) { Owner = fi };
            var host = _doc.GetElement(reference.ElementId);
            if (host != null && host.LevelId != ElementId.InvalidElementId) fi.LoadLevel(host.LevelId);
            return _doc.Add(fi);
        }

        public ModelCurve NewModelCurve(Curve geometryCurve, SketchPlane sketchPlane) => Curves.Model(_doc, geometryCurve, sketchPlane);

        public ModelCurveArray NewModelCurveArray(CurveArray geometryCurveArray, SketchPlane sketchPlane) => Curves.Models(_doc, geometryCurveArray, sketchPlane);
    }

    internal static class Curves
    {
        internal static ModelCurve Model(DB.Document doc, Curve curve, SketchPlane sketchPlane)
        {
            if (curve == null || sketchPlane == null) throw new Exceptions.ArgumentNullException(curve == null ? "geometryCurve" : "sketchPlane");
            var plane = sketchPlane.GetPlane();
            if (curve.Tessellate().Any(p => Math.Abs(plane.SignedDistanceTo(p)) > 1e-6))
                throw new Exceptions.ArgumentException("The curve does not lie in the sketch plane.");
            return doc.Add(curve is Line ? new ModelLine(curve.Clone(), sketchPlane) : curve is Arc ? new ModelArc(curve.Clone(), sketchPlane) : new ModelCurve(curve.Clone(), sketchPlane));
        }

        internal static ModelCurveArray Models(DB.Document doc, CurveArray curves, SketchPlane sketchPlane)
        {
            if (curves == null) throw new Exceptions.ArgumentNullException("geometryCurveArray");
            var a = new ModelCurveArray();
            foreach (Curve c in curves) a.Append(Model(doc, c, sketchPlane));
            return a;
        }
    }

    public partial class FamilyItemFactory
    {
        public ReferencePoint NewReferencePoint(XYZ worldPosition)
        {
            if (worldPosition == null) throw new Exceptions.ArgumentNullException(nameof(worldPosition));
            return _doc.Add(new ReferencePoint(worldPosition));
        }

        /// <summary>A curve through the reference points (at least two).</summary>
        public CurveByPoints NewCurveByPoints(ReferencePointArray points)
        {
            if (points == null || points.Size < 2) throw new Exceptions.ArgumentException("A curve by points needs two points.");
            if (points.Items.Any(p => p.Document != _doc)) throw new Exceptions.ArgumentException("The points are not in this family.");
            return _doc.Add(new CurveByPoints(points.Items));
        }

        public ModelCurve NewModelCurve(Curve curve, SketchPlane sketchPlane) => Curves.Model(_doc, curve, sketchPlane);

        public ModelCurveArray NewModelCurveArray(CurveArray curveArray, SketchPlane sketchPlane) => Curves.Models(_doc, curveArray, sketchPlane);

        /// <summary>A reference plane through the bubble and free ends, its plane holding the cut vector.</summary>
        public ReferencePlane NewReferencePlane(XYZ bubbleEnd, XYZ freeEnd, XYZ cutVec, View pView)
        {
            if (bubbleEnd == null || freeEnd == null || cutVec == null) throw new Exceptions.ArgumentNullException(bubbleEnd == null ? "bubbleEnd" : freeEnd == null ? "freeEnd" : "cutVec");
            if ((freeEnd - bubbleEnd).CrossProduct(cutVec).IsZeroLength()) throw new Exceptions.ArgumentException("The cut vector runs along the plane's line.");
            return _doc.Add(new ReferencePlane(bubbleEnd, freeEnd, cutVec));
        }

        /// <summary>A form lofted through the profiles (each a reference array of curves, in order); a solid when every
        /// profile is a closed loop, else a surface without a body.</summary>
        public GenericForm NewLoftForm(bool isSolid, ReferenceArrayArray profiles)
        {
            if (profiles == null || profiles.Size < 2) throw new Exceptions.ArgumentException("A loft needs two profiles.");
            var curves = profiles.Items.Select(r => Sweeps.CurvesOf(_doc, r)).ToList();
            Solid body = null;
            if (curves.All(Sweeps.IsClosed))
            {
                var centres = curves.Select(c => { var o = Solid.Outline(c); return o.Aggregate(XYZ.Zero, (s, p) => s + p) / o.Count; }).ToList();
                var path = new List<XYZ>();
                foreach (var c in centres) if (path.Count == 0 || !path[path.Count - 1].IsAlmostEqualTo(c, 1e-9)) path.Add(c);
                if (path.Count < 2) throw new Exceptions.ArgumentException("The profiles of a loft lie on top of one another.");
                var total = Sweeps.PolylineLength(path);
                double along = 0;
                var sections = new List<(double, List<(double, double)>)>();
                for (int i = 0; i < curves.Count; i++)
                {
                    if (i > 0) along += centres[i - 1].DistanceTo(centres[i]);
                    sections.Add((along / total, Sweeps.Local(Solid.Outline(curves[i]), Sweeps.Frame(path, along))));
                }
                body = Sweeps.Along(path, sections);
            }
            return _doc.Add(new GenericForm(body, isSolid));
        }

        /// <summary>A form swept along the path (its curves in order) through one profile, or blended between two
        /// (at the path's start and end); the profiles are closed loops drawn across the path.</summary>
        public GenericForm NewSweptBlendForm(bool isSolid, ReferenceArray path, ReferenceArrayArray profiles)
        {
            if (path == null || profiles == null || profiles.Size == 0) throw new Exceptions.ArgumentException("A swept blend needs a path and a profile.");
            var pathPts = Sweeps.Chain(Sweeps.CurvesOf(_doc, path));
            if (pathPts.Count < 2) throw new Exceptions.ArgumentException("The path is empty.");
            var loops = profiles.Items.Select(r => Sweeps.CurvesOf(_doc, r)).ToList();
            if (!loops.All(Sweeps.IsClosed)) throw new Exceptions.ArgumentException("A profile is not closed.");
            var total = Sweeps.PolylineLength(pathPts);
            var first = Sweeps.Local(Solid.Outline(loops[0]), Sweeps.Frame(pathPts, Sweeps.NearestOnPolyline(pathPts, Solid.Outline(loops[0])[0])));
            var last = loops.Count > 1 ? Sweeps.Local(Solid.Outline(loops[loops.Count - 1]), Sweeps.Frame(pathPts, total)) : first;
            var body = Sweeps.Along(pathPts, new List<(double, List<(double, double)>)> { (0, first), (1, last) });
            return _doc.Add(new GenericForm(body, isSolid));
        }

        /// <summary>A blend from the base profile (on the sketch plane) to the top profile.</summary>
        public Blend NewBlend(bool isSolid, CurveArray topProfile, CurveArray baseProfile, SketchPlane sketchPlane)
        {
            if (topProfile == null || baseProfile == null || sketchPlane == null) throw new Exceptions.ArgumentNullException(topProfile == null ? "topProfile" : baseProfile == null ? "baseProfile" : "sketchPlane");
            var bottom = Solid.Outline(baseProfile.Items); var top = Solid.Outline(topProfile.Items);
            var c0 = bottom.Aggregate(XYZ.Zero, (s, p) => s + p) / bottom.Count;
            var c1 = top.Aggregate(XYZ.Zero, (s, p) => s + p) / top.Count;
            var up = sketchPlane.GetPlane().Normal;
            var height = (c1 - c0).DotProduct(up);
            if (Math.Abs(height) < 1e-9) throw new Exceptions.ArgumentException("The top profile lies in the base profile's plane.");
            var path = new List<XYZ> { c0, c0 + up * height };
            var body = Sweeps.Along(path, new List<(double, List<(double, double)>)>
                { (0, Sweeps.Local(bottom, Sweeps.Frame(path, 0))), (1, Sweeps.Local(top, Sweeps.Frame(path, Math.Abs(height)))) });
            return _doc.Add(new Blend(body, isSolid));
        }
    }
}
