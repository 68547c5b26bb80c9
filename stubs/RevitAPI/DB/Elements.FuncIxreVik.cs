// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 024 FuncIxreVik calls: linked or imported CAD drawings (ImportInstance, the DWG import options, the link's
// path in the model's transmission data), graphics styles (the drawing's layers) and the visibility of geometry,
// faces projected on and cut by lines, view-temporary isolation, dimensions with their references, rebar shapes with
// their default hooks, rebar in an area/path system, and analytical-model selectors. An imported drawing is kept as
// the file it names; its lines are read as the import's geometry in Elements.BridgeModelChange.cs (ASCII DXF only).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public enum ImportUnit { Default = 0, Inch = 1, Foot = 2, Centimeter = 3, Millimeter = 4, Meter = 5, Decimeter = 6 }
    public enum ImportColorMode { Inverted = 0, Preserved = 1, BlackAndWhite = 2 }
    public enum ImportPlacement { Origin = 0, Centered = 1, Shared = 2, Site = 3 }

    /// <summary>The options of a DWG import or link.</summary>
    public partial class DWGImportOptions
    {
        public ImportColorMode ColorMode { get; set; } = ImportColorMode.Inverted;
        public double CustomScale { get; set; }
        public bool OrientToView { get; set; } = true;
        public ImportPlacement Placement { get; set; } = ImportPlacement.Centered;
        public bool ThisViewOnly { get; set; }
        public ImportUnit Unit { get; set; } = ImportUnit.Default;
        public bool VisibleLayersOnly { get; set; }
    }

    /// <summary>A CAD drawing imported or linked into the model: the file, where it sits (the import transform) and
    /// the level it was imported on.</summary>
    public partial class ImportInstance : Instance
    {
        internal string FilePath;
        internal Transform Placement = Transform.Identity;
        internal ImportInstance() : base(BuiltInCategory.INVALID) { }
        public Transform GetTransform() => new Transform(Placement);
        public Transform GetTotalTransform() => GetTransform();
        public bool IsLinked { get; internal set; }
    }

    /// <summary>A line style or a drawing layer; its category carries the name.</summary>
    public partial class GraphicsStyle : Element
    {
        internal GraphicsStyle(Category styleCategory) : base(BuiltInCategory.INVALID) { GraphicsStyleCategory = styleCategory; }
        public Category GraphicsStyleCategory { get; }
        public GraphicsStyleType GraphicsStyleType { get; internal set; } = GraphicsStyleType.Projection;
    }
    public enum GraphicsStyleType { Projection = 0, Cut = 1 }

    public enum Visibility { Invisible = 0, Visible = 1, VisibilityMask = 3 }

    public abstract partial class GeometryObject
    {
        /// <summary>Whether two variables hold the same object (a = Nothing tests for none).</summary>
        public static bool operator ==(GeometryObject a, GeometryObject b) => ReferenceEquals(a, b);
        public static bool operator !=(GeometryObject a, GeometryObject b) => !ReferenceEquals(a, b);
        public override bool Equals(object obj) => ReferenceEquals(this, obj);
        public override int GetHashCode() => System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(this);
        /// <summary>The style (for a drawing: the layer) the object is drawn with.</summary>
        public ElementId GraphicsStyleId { get; internal set; } = ElementId.InvalidElementId;
        public Visibility Visibility { get; internal set; } = Visibility.Visible;
    }

    /// <summary>A chain of straight segments through its points.</summary>
    public partial class PolyLine : GeometryObject
    {
        internal readonly List<XYZ> Points;
        internal PolyLine(IEnumerable<XYZ> points) { Points = points.ToList(); }
        public static PolyLine Create(IList<XYZ> coordinates) => new PolyLine(coordinates);
        public IList<XYZ> GetCoordinates() => Points.ToList();
        public PolyLine GetTransformed(Transform transform) => new PolyLine(Points.Select(transform.OfPoint)) { GraphicsStyleId = GraphicsStyleId, Visibility = Visibility };
        public int NumberOfCoordinates => Points.Count;
    }

    /// <summary>An elliptical arc: centre, the two radii along XDirection and YDirection, from parameter a0 to a1
    /// (radians).</summary>
    public partial class Ellipse : Curve
    {
        private readonly double _a0, _a1;
        internal Ellipse(XYZ center, double radiusX, double radiusY, XYZ xDirection, XYZ yDirection, double a0, double a1)
        { Center = center; RadiusX = radiusX; RadiusY = radiusY; XDirection = xDirection.Normalize(); YDirection = yDirection.Normalize(); _a0 = a0; _a1 = a1; }
        public XYZ Center { get; }
        public double RadiusX { get; }
        public double RadiusY { get; }
        public XYZ XDirection { get; }
        public XYZ YDirection { get; }
        private XYZ At(double a) => Center + XDirection * (RadiusX * Math.Cos(a)) + YDirection * (RadiusY * Math.Sin(a));
        public override double Length { get { var p = Tessellate(); double l = 0; for (int i = 1; i < p.Count; i++) l += p[i - 1].DistanceTo(p[i]); return l; } }
        public override XYZ GetEndPoint(int index) => At(index == 0 ? _a0 : _a1);
        public override XYZ Evaluate(double parameter, bool normalized) => At(normalized ? _a0 + (_a1 - _a0) * parameter : parameter);
        public override Curve CreateTransformed(Transform t) =>
            new Ellipse(t.OfPoint(Center), RadiusX, RadiusY, t.OfVector(XDirection), t.OfVector(YDirection), _a0, _a1);
        public override IList<XYZ> Tessellate() => Enumerable.Range(0, 33).Select(i => At(_a0 + (_a1 - _a0) * i / 32)).ToList();
        internal override IntersectionResult Nearest(XYZ point) => NearestOnChain(Tessellate(), point);
        /// <summary>The nearest point of the chain through the tessellated points.</summary>
        internal static IntersectionResult NearestOnChain(IList<XYZ> pts, XYZ point)
        {
            IntersectionResult best = null; double start = 0;
            for (int i = 1; i < pts.Count; i++)
            {
                var l = pts[i - 1].DistanceTo(pts[i]);
                if (l < 1e-12) continue;
                var d = (pts[i] - pts[i - 1]) / l;
                var t = Math.Max(0, Math.Min(l, (point - pts[i - 1]).DotProduct(d)));
                var q = pts[i - 1] + d * t;
                if (best == null || q.DistanceTo(point) < best.Distance) best = new IntersectionResult(q, start + t, q.DistanceTo(point));
                start += l;
            }
            return best ?? new IntersectionResult(pts[0], 0, pts[0].DistanceTo(point));
        }
        internal override XYZ TangentAt(double t)
        {
            double a = _a0 + (_a1 - _a0) * t;
            return (XDirection * (-RadiusX * Math.Sin(a)) + YDirection * (RadiusY * Math.Cos(a))).Normalize();
        }
    }

    /// <summary>A spline through its control points (drawn here as the chain through them).</summary>
    public partial class NurbSpline : Curve
    {
        internal readonly List<XYZ> Points;
        internal NurbSpline(IEnumerable<XYZ> controlPoints) { Points = controlPoints.ToList(); }
        public IList<XYZ> CtrlPoints => Points.ToList();
        public override double Length => Enumerable.Range(1, Points.Count - 1).Sum(i => Points[i - 1].DistanceTo(Points[i]));
        public override XYZ GetEndPoint(int index) => index == 0 ? Points[0] : Points[Points.Count - 1];
        public override XYZ Evaluate(double parameter, bool normalized)
        {
            double t = normalized ? parameter : parameter / Math.Max(Length, 1e-12);
            double target = Math.Max(0, Math.Min(1, t)) * Length, run = 0;
            for (int i = 1; i < Points.Count; i++)
            {
                double d = Points[i - 1].DistanceTo(Points[i]);
                if (run + d >= target && d > 0) return Points[i - 1] + (Points[i] - Points[i - 1]) * ((target - run) / d);
                run += d;
            }
            return Points[Points.Count - 1];
        }
        public override Curve CreateTransformed(Transform t) => new NurbSpline(Points.Select(t.OfPoint));
        public override IList<XYZ> Tessellate() => Points.ToList();
        internal override IntersectionResult Nearest(XYZ point) => Ellipse.NearestOnChain(Points, point);
        internal override XYZ TangentAt(double t)
        {
            var a = Evaluate(Math.Max(0, t - 1e-3), true); var b = Evaluate(Math.Min(1, t + 1e-3), true);
            return (b - a).Normalize();
        }
    }

    /// <summary>A triangulated surface.</summary>
    public partial class Mesh : GeometryObject
    {
        internal readonly List<XYZ> Points = new List<XYZ>();
        public IList<XYZ> Vertices => Points.Where((p, i) => !Points.Take(i).Any(q => q.IsAlmostEqualTo(p))).ToList();  // each corner once
        public int NumTriangles => Points.Count / 3;
    }

    public partial class Options
    {
        public bool IncludeNonVisibleObjects { get; set; }
        public View View { get; set; }
    }

    public partial class Transform
    {
        /// <summary>This transform applied after <paramref name="right"/> (points first go through right).</summary>
        public Transform Multiply(Transform right) =>
            new Transform(BasisX * right.BasisX.X + BasisY * right.BasisX.Y + BasisZ * right.BasisX.Z,
                          BasisX * right.BasisY.X + BasisY * right.BasisY.Y + BasisZ * right.BasisY.Z,
                          BasisX * right.BasisZ.X + BasisY * right.BasisZ.Y + BasisZ * right.BasisZ.Z,
                          OfPoint(right.Origin));
    }

    public partial class XYZ
    {
        public XYZ Subtract(XYZ source) => this - source;
    }

    public enum ElementReferenceType { REFERENCE_TYPE_NONE = 0, REFERENCE_TYPE_LINEAR = 1, REFERENCE_TYPE_SURFACE = 2, REFERENCE_TYPE_FOREIGN = 3, REFERENCE_TYPE_INSTANCE = 4, REFERENCE_TYPE_CUT_EDGE = 5, REFERENCE_TYPE_MESH = 6 }

    public partial class Reference
    {
        /// <summary>The picked point, for a reference to a point on an element.</summary>
        public XYZ GlobalPoint { get; internal set; }
        public ElementReferenceType ElementReferenceType { get; internal set; } = ElementReferenceType.REFERENCE_TYPE_NONE;
        /// <summary>The piece of the element's geometry referred to, if any.</summary>
        internal GeometryObject Target;
    }

    public partial class Element
    {
        /// <summary>The piece of this element's geometry that the reference points at (Nothing for the element itself).</summary>
        public GeometryObject GetGeometryObjectFromReference(Reference reference) =>
            reference != null && reference.ElementId == Id ? reference.Target : null;
        /// <summary>Whether the element can be hidden in the view: any element that is not a view.</summary>
        public bool CanBeHidden(View view) => !(this is View);
    }

    /// <summary>Named subcategories of a category (for a drawing: its layers).</summary>
    public partial class CategoryNameMap : IEnumerable
    {
        internal readonly SortedDictionary<string, Category> Items = new SortedDictionary<string, Category>();
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public bool Contains(string key) => Items.ContainsKey(key);
        public IEnumerator GetEnumerator() => Items.Values.GetEnumerator();
    }

    public partial class Category
    {
        private readonly CategoryNameMap _sub = new CategoryNameMap();
        private readonly HashSet<int> _hiddenIn = new HashSet<int>();
        public CategoryNameMap SubCategories => _sub;
        /// <summary>The colour lines of the category are drawn with (for a drawing's layer: the layer's colour).</summary>
        public Color LineColor { get; set; } = new Color(0, 0, 0);
        /// <summary>Whether the category shows in the view: c.Visible(view) = False hides it there.</summary>
        [System.Runtime.CompilerServices.IndexerName("Visible")]
        public bool this[View view]
        {
            get => view == null || !_hiddenIn.Contains(view.Id.IntegerValue);
            set { if (view == null) return; if (value) _hiddenIn.Remove(view.Id.IntegerValue); else _hiddenIn.Add(view.Id.IntegerValue); }
        }
    }

    public enum TemporaryViewMode { TemporaryHideIsolate = 0, RevealHiddenElements = 1, WorksharingDisplay = 2, TemporaryViewProperties = 3 }

    public partial class View
    {
        private HashSet<int> _isolated;
        /// <summary>The level of a plan view; Nothing for other views.</summary>
        public Level GenLevel => (this as ViewPlan)?.GenLevel;
        /// <summary>The direction towards the viewer: up for plans, otherwise the view's own direction.</summary>
        public XYZ ViewDirection => this is ViewPlan ? XYZ.BasisZ : (ViewDirectionOf ?? XYZ.BasisZ);
        internal XYZ ViewDirectionOf;
        /// <summary>Shows only these elements in the view until the temporary mode is switched off.</summary>
        public void IsolateElementsTemporary(ICollection<ElementId> elementIds) => _isolated = new HashSet<int>(elementIds.Select(i => i.IntegerValue));
        public void DisableTemporaryViewMode(TemporaryViewMode mode) { if (mode == TemporaryViewMode.TemporaryHideIsolate) _isolated = null; }
        public bool IsInTemporaryViewMode(TemporaryViewMode mode) => mode == TemporaryViewMode.TemporaryHideIsolate && _isolated != null;
    }

    public partial class ReferencePlane
    {
        public XYZ BubbleEnd => _bubbleEnd;
        public XYZ FreeEnd => _freeEnd;
    }

    public partial class ReferenceArray : IEnumerable
    {
        internal readonly List<Reference> Items = new List<Reference>();
        public ReferenceArray() { }
        public void Append(Reference reference) => Items.Add(reference);
        public void Clear() => Items.Clear();
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public Reference this[int index] => Items[index];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public partial class Dimension
    {
        internal Dimension(View view, Line curve, ReferenceArray references) : this(DimensionShape.Linear)
        { Curve = curve; foreach (Reference r in references) References.Append(r); OwnerViewIdOf = view?.Id; }
        internal ElementId OwnerViewIdOf;
        public ReferenceArray References { get; } = new ReferenceArray();
        public Curve Curve { get; }
    }

    public partial class DirectShape
    {
        internal readonly List<GeometryObject> Shape = new List<GeometryObject>();
        public void AppendShape(IList<GeometryObject> pieces) => Shape.AddRange(pieces);
        public void SetShape(IList<GeometryObject> shape) { Shape.Clear(); Shape.AddRange(shape); }
        internal override IEnumerable<GeometryObject> BuildGeometry() => Shape;
    }

    public abstract partial class Face
    {
        /// <summary>The point of the face nearest to <paramref name="point"/> in the face's surface, or Nothing when the
        /// foot of the perpendicular falls outside the face.</summary>
        public IntersectionResult Project(XYZ point)
        {
            if (!(this is PlanarFace pf)) return null;
            var foot = point - pf.FaceNormal * (point - pf.Origin).DotProduct(pf.FaceNormal);
            if (!pf.ContainsInPlane(foot, -1e-6)) return null;
            return new IntersectionResult(foot, 0, point.DistanceTo(foot)) { UVPoint = new UV((foot - pf.Origin).DotProduct(pf.XVector), (foot - pf.Origin).DotProduct(pf.YVector)) };
        }

        /// <summary>Where the curve (a line) meets the face: Overlap with the point, Disjoint when it misses.</summary>
        public SetComparisonResult Intersect(Curve curve, out IntersectionResultArray results)
        {
            results = new IntersectionResultArray();
            if (!(this is PlanarFace pf) || !(curve is Line)) return SetComparisonResult.Disjoint;
            XYZ p0 = curve.GetEndPoint(0), p1 = curve.GetEndPoint(1);
            double d0 = (p0 - pf.Origin).DotProduct(pf.FaceNormal), d1 = (p1 - pf.Origin).DotProduct(pf.FaceNormal);
            if (Math.Abs(d0 - d1) < 1e-12) return SetComparisonResult.Disjoint;
            double t = d0 / (d0 - d1);
            if (curve.IsBound && (t < -1e-9 || t > 1 + 1e-9)) return SetComparisonResult.Disjoint;
            var hit = p0 + (p1 - p0) * t;
            if (!pf.ContainsInPlane(hit, -1e-6)) return SetComparisonResult.Disjoint;
            results.Items.Add(new IntersectionResult(hit, t, 0));
            return SetComparisonResult.Overlap;
        }

        /// <summary>The face's boundary loops as closed chains of lines, outer loop first.</summary>
        public IList<CurveLoop> GetEdgesAsCurveLoops()
        {
            var loops = new List<CurveLoop>();
            foreach (EdgeArray loop in Loops)
            {
                // an edge runs one way for one of its faces: each one is turned to start where the one before ends
                var chain = new List<Curve>();
                foreach (var e in loop.Items)
                {
                    var c = e.AsCurve();
                    if (chain.Count > 0 && !chain[chain.Count - 1].GetEndPoint(1).IsAlmostEqualTo(c.GetEndPoint(0), 1e-6))
                    {
                        if (chain.Count == 1 && (chain[0].GetEndPoint(0).IsAlmostEqualTo(c.GetEndPoint(0), 1e-6) || chain[0].GetEndPoint(0).IsAlmostEqualTo(c.GetEndPoint(1), 1e-6)))
                            chain[0] = chain[0].CreateReversed();
                        if (!chain[chain.Count - 1].GetEndPoint(1).IsAlmostEqualTo(c.GetEndPoint(0), 1e-6)) c = c.CreateReversed();
                    }
                    chain.Add(c);
                }
                loops.Add(CurveLoop.Create(chain));
            }
            if (loops.Count == 0 && this is PlanarFace pf && pf.Vertices.Count > 2)
                loops.Add(CurveLoop.Create(pf.Vertices.Select((v, i) => (Curve)Line.CreateBound(v, pf.Vertices[(i + 1) % pf.Vertices.Count])).ToList()));
            return loops;
        }
    }

    public partial class Parameter
    {
        /// <summary>Whether the parameter is a shared one (from a shared-parameter file); the model's own are not.</summary>
        public bool IsShared { get; internal set; }
    }

    /// <summary>The types of ceilings and roofs (044 ElevationLib reads their thickness).</summary>
    public partial class CeilingType : HostObjAttributes { internal CeilingType() : base(BuiltInCategory.OST_Ceilings) { } }
    public partial class RoofType : HostObjAttributes { internal RoofType() : base(BuiltInCategory.OST_Roofs) { } }

    /// <summary>A panel of a curtain wall or system.</summary>
    public partial class Panel : FamilyInstance { internal Panel() : base(BuiltInCategory.INVALID) { } }

    /// <summary>A sweep (or reveal) along a wall.</summary>
    public partial class WallSweep : Element
    {
        internal WallSweep() : base(BuiltInCategory.INVALID) { }
    }

    // ---- the files a model refers to
    public partial class ModelPath
    {
        internal readonly string Path;
        internal ModelPath(string path) { Path = path ?? ""; }
        public bool Empty => Path.Length == 0;
    }

    public static partial class ModelPathUtils
    {
        public static ModelPath ConvertUserVisiblePathToModelPath(string userVisiblePath) => new ModelPath(userVisiblePath);
        public static string ConvertModelPathToUserVisiblePath(ModelPath path) => path?.Path ?? "";
    }

    public enum ExternalFileReferenceType { CADLink = 0, DWFMarkup = 1, DecalReference = 2, KeynoteTable = 3, RevitLink = 4, AssemblyCodeTable = 5 }

    public partial class ExternalFileReference
    {
        private readonly ModelPath _path;
        internal ExternalFileReference(ExternalFileReferenceType type, string path) { ExternalFileReferenceType = type; _path = new ModelPath(path); }
        public ExternalFileReferenceType ExternalFileReferenceType { get; }
        public ModelPath GetPath() => _path;
        public ModelPath GetAbsolutePath() => _path;
    }

    /// <summary>What a saved model refers to outside itself: the CAD files linked into it.</summary>
    public partial class TransmissionData
    {
        private readonly Dictionary<int, ExternalFileReference> _refs = new Dictionary<int, ExternalFileReference>();
        private TransmissionData() { }

        /// <summary>The links of the model at <paramref name="path"/>, if it is open in this session (the CAD files
        /// imported into it); Nothing for a model that isn't.</summary>
        public static TransmissionData ReadTransmissionData(ModelPath path)
        {
            var doc = Autodesk.Revit.ApplicationServices.Application.OpenDocuments()
                .FirstOrDefault(d => string.Equals(d.PathName, path?.Path, StringComparison.OrdinalIgnoreCase));
            if (doc == null) return null;
            var data = new TransmissionData();
            foreach (var imp in doc.Elements.Values.OfType<ImportInstance>())
                data._refs[imp.Id.IntegerValue] = new ExternalFileReference(ExternalFileReferenceType.CADLink, imp.FilePath);
            return data;
        }
        public ICollection<ElementId> GetAllExternalFileReferenceIds() => _refs.Keys.Select(k => new ElementId(k)).ToList();
        public ExternalFileReference GetLastSavedReferenceData(ElementId elemId) =>
            elemId != null && _refs.TryGetValue(elemId.IntegerValue, out var r) ? r : null;
    }

    public partial class Document
    {
        /// <summary>Imports the DWG/DXF file into the view: an ImportInstance on the view's level, holding the file
        /// (its geometry: the lines of an ASCII DXF, Elements.BridgeModelChange.cs), of a type named after the file.
        /// False when the file isn't there.</summary>
        public bool Import(string file, DWGImportOptions options, View pDBView, out ElementId elementId)
        {
            elementId = ElementId.InvalidElementId;
            if (string.IsNullOrEmpty(file) || !System.IO.File.Exists(file)) return false;
            // a full path is kept as the user gave it (with its \ separators), as the host keeps it
            var imp = new ImportInstance { FilePath = System.IO.Path.IsPathRooted(file) ? file : System.IO.Path.GetFullPath(file), IsLinked = false };
            var type = new CADLinkType();
            type.LoadName(file.Substring(Math.Max(file.LastIndexOf('/'), file.LastIndexOf('\\')) + 1));   // as on Windows: after the last \ or /
            Add(type);
            imp.LoadTypeId(type.Id);
            Add(imp); imp.Category = imp.DrawingCategory();
            var level = (pDBView as ViewPlan)?.GenLevel;
            imp.AddBuiltIn(BuiltInParameter.IMPORT_BASE_LEVEL, StorageType.ElementId, ParameterType.Invalid, level?.Id ?? ElementId.InvalidElementId, true);
            elementId = imp.Id;
            return true;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Document
    {
        /// <summary>A linear dimension in the view along the line, between the references.</summary>
        public DB.Dimension NewDimension(DB.View view, DB.Line line, DB.ReferenceArray references)
        {
            if (line == null || references == null) throw new Exceptions.ArgumentNullException(line == null ? "line" : "references");
            if (references.Size < 2) throw new Exceptions.ArgumentException("A dimension needs two references.");
            var dim = new DB.Dimension(view, line, references);
            dim.TakeLinearDefaults(_doc);
            _doc.Add(dim);
            return dim;
        }
    }
}

namespace Autodesk.Revit.DB.Structure
{
    /// <summary>The side a hook turns to, seen along the bar from its start.</summary>
    public enum RebarHookOrientation { Right = -1, Left = 1 }

    /// <summary>A rebar shape: its centre-line curves as the browser draws them, and the hook angle and side it gives
    /// its two ends unless a bar sets them.</summary>
    public partial class RebarShape : ElementType
    {
        internal readonly RebarHookOrientation[] DefaultHooks = { RebarHookOrientation.Left, RebarHookOrientation.Left };
        internal readonly int[] DefaultHookAngles = { 0, 0 };
        internal readonly List<Curve> BrowserCurves = new List<Curve>();
        internal RebarShape() : base(BuiltInCategory.OST_Rebar) { }

        public IList<Curve> GetCurvesForBrowser() => BrowserCurves.Select(c => c.CreateTransformed(Transform.Identity)).ToList();

        /// <summary>The default hook angle (degrees, 0 for no hook) of end 0 (start) or 1 (end).</summary>
        public int GetDefaultHookAngle(int iEnd)
        {
            if (iEnd != 0 && iEnd != 1) throw new Exceptions.ArgumentOutOfRangeException("iEnd");
            return DefaultHookAngles[iEnd];
        }

        /// <summary>The default hook side of end 0 (start) or 1 (end).</summary>
        public RebarHookOrientation GetDefaultHookOrientation(int iEnd)
        {
            if (iEnd != 0 && iEnd != 1) throw new Exceptions.ArgumentOutOfRangeException("iEnd");
            return DefaultHooks[iEnd];
        }
    }

    public partial class Rebar
    {
        /// <summary>The number of bars the layout places.</summary>
        public int NumberOfBarPositions => Count;
        internal ElementId HostId = ElementId.InvalidElementId;
        /// <summary>The element the bar is placed in.</summary>
        public ElementId GetHostId() => HostId;
    }

    public enum AnalyticalCurveSelector { StartPoint = 0, EndPoint = 1, WholeCurve = 2 }

    /// <summary>Which part of an analytical curve a reference is wanted for.</summary>
    public partial class AnalyticalModelSelector
    {
        public AnalyticalModelSelector(Curve curve) { Curve = curve; }
        public AnalyticalModelSelector() { }
        public Curve Curve { get; }
        public AnalyticalCurveSelector CurveSelector { get; set; } = AnalyticalCurveSelector.WholeCurve;
    }

    /// <summary>A bar of an area or path reinforcement system.</summary>
    public partial class RebarInSystem : Element
    {
        internal RebarInSystem() : base(BuiltInCategory.OST_Rebar) { }
        public ElementId RebarShapeId { get; internal set; } = ElementId.InvalidElementId;
    }
}
