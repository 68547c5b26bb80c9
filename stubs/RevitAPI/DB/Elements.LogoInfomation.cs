// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 068 LogoInfomation calls: sheets, detail curves drawn in a view, view display styles, and the host's DWG
// export (a view's detail curves and text notes written as an ASCII DXF drawing, the stand-in's drawing format).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace Autodesk.Revit.DB
{
    public enum DisplayStyle { Undefined = -1, Wireframe = 1, HLR = 2, Shading = 3, ShadingWithEdges = 4, Rendering = 5, Realistic = 6, FlatColors = 7, RealisticWithEdges = 8 }

    public partial class View
    {
        public DisplayStyle DisplayStyle { get; set; } = DisplayStyle.HLR;
    }

    /// <summary>A sheet: a view that holds other views (through viewports) under a title block.</summary>
    public partial class ViewSheet : View
    {
        internal ViewSheet() { BindIssueDate(); }   // ModelFile.Sheets.cs
        public string SheetNumber { get; set; } = "";
        /// <summary>A new sheet with an instance of the title block type (inside a transaction).</summary>
        public static ViewSheet Create(Document document, ElementId titleBlockTypeId)
        {
            if (document == null) throw new Exceptions.ArgumentNullException(nameof(document));
            var sheet = document.Add(new ViewSheet());
            var n = document.Elements.Values.OfType<ViewSheet>().Count();
            sheet.SheetNumber = "J" + n.ToString(CultureInfo.InvariantCulture);
            sheet.Name = "未命名";
            if (titleBlockTypeId != null && titleBlockTypeId != ElementId.InvalidElementId
                && document.GetElement(titleBlockTypeId) is FamilySymbol tb)
            {
                var fi = new FamilyInstance(tb, Structure.StructuralType.NonStructural);
                fi.OwnerViewId = sheet.Id;
                document.Add(fi);
            }
            return sheet;
        }
    }

    /// <summary>A line drawn in one view only.</summary>
    public partial class DetailCurve : CurveElement
    {
        internal DetailCurve(View view, Curve curve) : base(BuiltInCategory.OST_Lines) { Location = new LocationCurve(curve) { Owner = this }; OwnerViewId = view?.Id ?? ElementId.InvalidElementId; }
        internal override Curve CurveOf() => ((LocationCurve)Location).Curve;
    }
    public partial class DetailLine : DetailCurve { internal DetailLine(View v, Curve c) : base(v, c) { } }
    public partial class DetailArc : DetailCurve { internal DetailArc(View v, Curve c) : base(v, c) { } }

    public enum ExportUnit { Default = 0, Inch = 1, Foot = 2, Millimeter = 3, Centimeter = 4, Meter = 5 }

    /// <summary>The options of a DWG export.</summary>
    public partial class DWGExportOptions
    {
        public bool MergedViews { get; set; }
        public bool ExportingAreas { get; set; }
        public ACADVersion FileVersion { get; set; } = ACADVersion.Default;
        public ExportUnit TargetUnit { get; set; } = ExportUnit.Default;
        public bool SharedCoords { get; set; }
        public string LayerMapping { get; set; } = "";
    }


    public enum ViewDuplicateOption { Duplicate = 0, AsDependent = 1, WithDetailing = 2 }
    public enum LeaderEndCondition { Attached = 0, Free = 1 }

    public partial class View
    {
        private readonly Dictionary<int, OverrideGraphicSettings> _overrides = new Dictionary<int, OverrideGraphicSettings>();
        private int _scale = 100;
        internal XYZ UpDirectionOf;
        /// <summary>The view's up direction: the model's Y in a plan, else Z (or Y when looking straight down).</summary>
        public XYZ UpDirection => UpDirectionOf ?? (this is ViewPlan || Math.Abs(ViewDirection.Z) > 0.99 ? XYZ.BasisY : XYZ.BasisZ);
        /// <summary>The view's right direction: up × view direction.</summary>
        public XYZ RightDirection => this is ViewPlan ? XYZ.BasisX : UpDirection.CrossProduct(ViewDirection).Normalize();
        public int Scale
        {
            get => _scale;
            set { if (value < 1) throw new Exceptions.ArgumentOutOfRangeException(nameof(value)); var o = _scale; Document?.Journal(() => _scale = o); _scale = value; }
        }
        public ViewDetailLevel DetailLevel { get; set; } = ViewDetailLevel.Coarse;
        public bool CropBoxVisible { get; set; } = true;
        public bool CropBoxActive { get; set; }
        public bool SupportsRevealConstraints => this is ViewPlan || this is ViewSection;
        /// <summary>The name shown in the project browser.</summary>
        public string Title => Name;

        public void SetElementOverrides(ElementId elementId, OverrideGraphicSettings overrideGraphicSettings)
        {
            var k = elementId.IntegerValue;
            var had = _overrides.TryGetValue(k, out var old);
            Document?.Journal(() => { if (had) _overrides[k] = old; else _overrides.Remove(k); });
            _overrides[k] = new OverrideGraphicSettings(overrideGraphicSettings);
        }
        public OverrideGraphicSettings GetElementOverrides(ElementId elementId) =>
            _overrides.TryGetValue(elementId.IntegerValue, out var o) ? new OverrideGraphicSettings(o) : new OverrideGraphicSettings();

        /// <summary>The temporary isolation made permanent: every other element of the view is hidden.</summary>
        public void ConvertTemporaryHideIsolateToPermanent()
        {
            if (_isolated == null) return;
            var hide = Document.Elements.Values.Where(e => !(e is View) && !(e is ElementType) && !_isolated.Contains(e.Id.IntegerValue)
                                                          && (e.OwnerViewId == ElementId.InvalidElementId || e.OwnerViewId == Id)).Select(e => e.Id).ToList();
            _isolated = null;
            HideElements(hide);
        }

        /// <summary>A copy of the view under a new name (with its detail elements for WithDetailing).</summary>
        public ElementId Duplicate(ViewDuplicateOption duplicateOption)
        {
            var copy = (View)CloneShallow();
            copy.CopyStateFrom(this); copy.HiddenElements = new HashSet<int>(HiddenElements); copy.TemporaryHidden = new HashSet<int>(TemporaryHidden);
            copy.Id = ElementId.InvalidElementId; copy.UniqueId = null;
            var names = new HashSet<string>(Document.Elements.Values.OfType<View>().Select(v => v.Name));
            var n = 1; string name;
            do name = Name + " 副本 " + n++; while (names.Contains(name));
            copy.LoadName(name);
            Document.Add(copy);
            if (duplicateOption == ViewDuplicateOption.WithDetailing)
                foreach (var d in Document.Elements.Values.Where(e => e.OwnerViewId == Id).ToList())
                {
                    var dc = d.CloneShallow(); dc.CopyStateFrom(d); dc.Id = ElementId.InvalidElementId; dc.UniqueId = null; dc.OwnerViewId = copy.Id;
                    Document.Add(dc);
                }
            return copy.Id;
        }

        public ViewCropRegionShapeManager GetCropRegionShapeManager() => new ViewCropRegionShapeManager(this);
    }

    /// <summary>The shape of a view's crop region: the crop box's rectangle in the view plane unless set.</summary>
    public partial class ViewCropRegionShapeManager
    {
        private readonly View _view;
        internal ViewCropRegionShapeManager(View view) { _view = view; }
        public bool CanHaveShape => true;
        public bool ShapeSet => _view.CropShapeOf != null;
        public IList<CurveLoop> GetCropShape()
        {
            if (_view.CropShapeOf != null) return new List<CurveLoop> { _view.CropShapeOf };
            var b = _view.CropBox;
            if (b == null) return new List<CurveLoop>();
            var t = b.Transform ?? Transform.Identity;
            var pts = new[] { new XYZ(b.Min.X, b.Min.Y, b.Max.Z), new XYZ(b.Max.X, b.Min.Y, b.Max.Z), new XYZ(b.Max.X, b.Max.Y, b.Max.Z), new XYZ(b.Min.X, b.Max.Y, b.Max.Z) }.Select(t.OfPoint).ToList();
            var loop = new CurveLoop();
            for (int i = 0; i < 4; i++) loop.Append(Line.CreateBound(pts[i], pts[(i + 1) % 4]));
            return new List<CurveLoop> { loop };
        }
        /// <summary>A shape is valid when it is one closed loop of at least three curves.</summary>
        public bool IsCropRegionShapeValid(CurveLoop boundary)
        {
            var c = boundary?.Cast<Curve>().ToList();
            if (c == null || c.Count < 3) return false;
            for (int i = 0; i < c.Count; i++)
                if (!c[i].GetEndPoint(1).IsAlmostEqualTo(c[(i + 1) % c.Count].GetEndPoint(0))) return false;
            return true;
        }
        public void SetCropShape(CurveLoop boundary)
        {
            if (!IsCropRegionShapeValid(boundary)) throw new Exceptions.ArgumentException("The boundary is not a valid crop shape.");
            var o = _view.CropShapeOf; _view.Document?.Journal(() => _view.CropShapeOf = o); _view.CropShapeOf = boundary;
        }
        public void RemoveCropRegionShape() { var o = _view.CropShapeOf; _view.Document?.Journal(() => _view.CropShapeOf = o); _view.CropShapeOf = null; }
    }

    public partial class View { internal CurveLoop CropShapeOf; }

    public partial class View3D
    {
        public bool IsLocked { get; private set; }
        public void SaveOrientationAndLock() => IsLocked = true;
    }

    public partial class ViewSection
    {
        public bool AreAnalyticalModelCategoriesHidden { get; set; }
        /// <summary>A callout of the parent view showing the box between the two corners (inside a transaction).</summary>
        public static View CreateCallout(Document document, ElementId parentViewId, ElementId viewFamilyTypeId, XYZ point1, XYZ point2)
        {
            var parent = document.GetElement(parentViewId) as View ?? throw new Exceptions.ArgumentException("The parent is not a view.");
            View v;
            if (parent is ViewPlan vp) v = new ViewPlan(vp.GenLevel);
            else v = new ViewSection { ViewDirectionOf = parent.ViewDirection };
            v.LoadTypeId(viewFamilyTypeId ?? parent.GetTypeId());
            v.Crop = new BoundingBoxXYZ { Min = new XYZ(Math.Min(point1.X, point2.X), Math.Min(point1.Y, point2.Y), Math.Min(point1.Z, point2.Z)), Max = new XYZ(Math.Max(point1.X, point2.X), Math.Max(point1.Y, point2.Y), Math.Max(point1.Z, point2.Z)) };
            v.LoadName(parent.Name + " 详图 " + (document.Elements.Values.OfType<View>().Count() + 1).ToString(CultureInfo.InvariantCulture));
            v.Scale = parent.Scale;
            return document.Add(v);
        }
    }

    public partial class BoundingBoxUV
    {
        public BoundingBoxUV() { Min = new UV(0, 0); Max = new UV(0, 0); }
        public BoundingBoxUV(double minU, double minV, double maxU, double maxV) { Min = new UV(minU, minV); Max = new UV(maxU, maxV); }
        public UV Min { get; set; }
        public UV Max { get; set; }
    }

    public partial class ViewSheet
    {
        /// <summary>The sheet's paper outline (an A1 sheet, in feet).</summary>
        public BoundingBoxUV Outline => new BoundingBoxUV(0, 0, 841 / 304.8, 594 / 304.8);
        public ISet<ElementId> GetAllPlacedViews() =>
            new HashSet<ElementId>(Document.Elements.Values.OfType<Viewport>().Where(p => p.SheetId == Id).Select(p => p.ViewId));
        public ICollection<ElementId> GetAllViewports() =>
            Document.Elements.Values.OfType<Viewport>().Where(p => p.SheetId == Id).Select(p => p.Id).ToList();
    }

    /// <summary>A view placed on a sheet; a view stands on one sheet at most.</summary>
    public partial class Viewport : Element
    {
        internal Viewport() : base(BuiltInCategory.OST_Viewports) { }
        public ElementId SheetId { get; private set; }
        public ElementId ViewId { get; private set; }
        private XYZ _center;
        public XYZ GetBoxCenter() => _center;
        public void SetBoxCenter(XYZ newCenterPoint) { var o = _center; Document?.Journal(() => _center = o); _center = newCenterPoint; }
        public static bool CanAddViewToSheet(Document document, ElementId viewSheetId, ElementId viewId) =>
            document.GetElement(viewSheetId) is ViewSheet && document.GetElement(viewId) is View v && !(v is ViewSheet)
            && !document.Elements.Values.OfType<Viewport>().Any(p => p.ViewId == viewId);
        public static Viewport Create(Document document, ElementId viewSheetId, ElementId viewId, XYZ point)
        {
            if (!CanAddViewToSheet(document, viewSheetId, viewId)) throw new Exceptions.ArgumentException("The view can't be added to the sheet.");
            var p = new Viewport { SheetId = viewSheetId, ViewId = viewId, _center = point, OwnerViewId = viewSheetId };
            return document.Add(p);
        }
    }

    public partial class Edge
    {
        /// <summary>The point at the normalized parameter along the edge.</summary>
        public XYZ Evaluate(double param) => P0 + (P1 - P0) * param;
        public Face GetFace(int index) => index == 0 || index == 1 ? Faces[index] : throw new Exceptions.ArgumentOutOfRangeException(nameof(index));
        private ElementId OwnerId => Faces.FirstOrDefault(f => f?.Reference != null)?.Reference.ElementId ?? ElementId.InvalidElementId;
        /// <summary>A reference to the edge, on the element of its faces.</summary>
        public Reference Reference => new Reference(OwnerId) { Target = this, ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_LINEAR };
        public Reference GetEndPointReference(int index) => new Reference(OwnerId) { Target = this, GlobalPoint = index == 0 ? P0 : P1 };
    }

    public abstract partial class Curve
    {
        /// <summary>Whether the curve is periodic: a full circle or ellipse.</summary>
        public bool IsCyclic => (this is Arc || this is Ellipse) && !IsBound;
        public Reference GetEndPointReference(int index) => new Reference(OwnerElement?.Id ?? ElementId.InvalidElementId) { Target = this, GlobalPoint = GetEndPoint(index) };
    }

    public partial class Line
    {
        /// <summary>An endless line through the origin along the direction.</summary>
        public static Line CreateUnbound(XYZ origin, XYZ direction)
        {
            var d = direction.Normalize();
            var l = new Line(origin, origin + d);
            l.MakeUnbound();
            return l;
        }
    }

    public partial class XYZ
    {
        public XYZ Negate() => new XYZ(-X, -Y, -Z);
    }

    public partial class Transform
    {
        /// <summary>The inverse of the (rigid or affine) transform.</summary>
        public Transform Inverse
        {
            get
            {
                double a = BasisX.X, b = BasisY.X, c = BasisZ.X, d = BasisX.Y, e = BasisY.Y, f = BasisZ.Y, g = BasisX.Z, h = BasisY.Z, i = BasisZ.Z;
                double det = a * (e * i - f * h) - b * (d * i - f * g) + c * (d * h - e * g);
                if (Math.Abs(det) < 1e-12) throw new Exceptions.InvalidOperationException("The transform is not invertible.");
                // rows of the inverse matrix
                var r0 = new XYZ((e * i - f * h) / det, (c * h - b * i) / det, (b * f - c * e) / det);
                var r1 = new XYZ((f * g - d * i) / det, (a * i - c * g) / det, (c * d - a * f) / det);
                var r2 = new XYZ((d * h - e * g) / det, (b * g - a * h) / det, (a * e - b * d) / det);
                var t = new Transform(Identity) { BasisX = new XYZ(r0.X, r1.X, r2.X), BasisY = new XYZ(r0.Y, r1.Y, r2.Y), BasisZ = new XYZ(r0.Z, r1.Z, r2.Z) };
                var o = t.OfVector(Origin);
                t.Origin = new XYZ(-o.X, -o.Y, -o.Z);
                return t;
            }
        }
    }

    public static partial class ElementTransformUtils
    {
        public static void MoveElements(Document document, ICollection<ElementId> elementsToMove, XYZ translation)
        {
            foreach (var id in elementsToMove) MoveElement(document, id, translation);
        }
        public static void RotateElements(Document document, ICollection<ElementId> elementsToRotate, Line axis, double angle)
        {
            foreach (var id in elementsToRotate) RotateElement(document, id, axis, angle);
        }
    }

    public partial class Dimension
    {
        private string _override = "";
        /// <summary>The measured length (feet) of a linear dimension: the spread of its referenced points along its
        /// line; Nothing when fewer than two references give a point.</summary>
        public double? Value
        {
            get
            {
                var line = Curve as Line;
                var pts = References.Cast<Reference>().Select(r => r.GlobalPoint).Where(p => p != null).ToList();
                if (line == null || pts.Count < 2) return null;
                var ts = pts.Select(p => (p - line.Origin).DotProduct(line.Direction)).ToList();
                return ts.Max() - ts.Min();
            }
        }
        public string ValueString => Value.HasValue ? Math.Round(Value.Value * 304.8).ToString(CultureInfo.InvariantCulture) : "";
        public string ValueOverride
        {
            get => _override;
            set { var o = _override; Document?.Journal(() => _override = o); _override = value ?? ""; }
        }
        public DimensionType DimensionType => Document?.GetElement(GetTypeId()) as DimensionType;
        public DimensionSegmentArray Segments
        {
            get
            {
                var arr = new DimensionSegmentArray();
                var line = Curve as Line;
                var pts = References.Cast<Reference>().Select(r => r.GlobalPoint).Where(p => p != null).ToList();
                if (line == null || pts.Count < 3) return arr;
                var ts = pts.Select(p => (p - line.Origin).DotProduct(line.Direction)).OrderBy(t => t).ToList();
                for (int k = 1; k < ts.Count; k++) arr.Items.Add(new DimensionSegment(ts[k] - ts[k - 1]));
                return arr;
            }
        }
        public int NumberOfSegments => Segments.Size;
    }

    public partial class DimensionSegment
    {
        internal DimensionSegment(double value) { Value = value; }
        public double? Value { get; }
        public string ValueOverride { get; set; } = "";
    }

    public partial class DimensionSegmentArray : IEnumerable
    {
        internal readonly List<DimensionSegment> Items = new List<DimensionSegment>();
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public DimensionSegment this[int index] => Items[index];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public partial class FormatOptions
    {
        public FormatOptions() { }
        public bool UseDefault { get; set; } = true;
        public double Accuracy { get; set; } = 1;
    }

    public partial class DimensionType
    {
        private FormatOptions _units = new FormatOptions(), _alternate = new FormatOptions();
        public FormatOptions GetUnitsFormatOptions() => _units;
        public void SetUnitsFormatOptions(FormatOptions formatOptions) => _units = formatOptions;
        public FormatOptions GetAlternateUnitsFormatOptions() => _alternate;
        public void SetAlternateUnitsFormatOptions(FormatOptions formatOptions) => _alternate = formatOptions;
    }

    public partial class OverrideGraphicSettings
    {
        public OverrideGraphicSettings() { }
        public OverrideGraphicSettings(OverrideGraphicSettings other)
        {
            if (other == null) return;
            CutFillColor = other.CutFillColor; ProjectionFillColor = other.ProjectionFillColor;
            ProjectionFillPatternId = other.ProjectionFillPatternId; CutFillPatternId = other.CutFillPatternId;
            ProjectionLineColor = other.ProjectionLineColor; Transparency = other.Transparency;
            CutLineColor = other.CutLineColor; CutLineWeight = other.CutLineWeight;
            ProjectionLinePatternId = other.ProjectionLinePatternId; CutLinePatternId = other.CutLinePatternId; IsProjectionFillPatternVisible = other.IsProjectionFillPatternVisible; IsSurfaceBackgroundPatternVisible = other.IsSurfaceBackgroundPatternVisible;
        }
        public Color ProjectionLineColor { get; private set; }
        public int Transparency { get; private set; }
        public OverrideGraphicSettings SetProjectionLineColor(Color color) { ProjectionLineColor = color; return this; }
        public OverrideGraphicSettings SetSurfaceTransparency(int transparency)
        {
            if (transparency < 0 || transparency > 100) throw new Exceptions.ArgumentOutOfRangeException(nameof(transparency));
            Transparency = transparency; return this;
        }
    }

    public partial class Document
    {
        /// <summary>Nothing to bring up to date here: every change takes effect at once.</summary>
        public void Regenerate() { }
        /// <summary>The file name without its folder (and without .rvt), or the project's default name.</summary>
        public string Title => string.IsNullOrEmpty(PathName) ? "项目1" : Path.GetFileNameWithoutExtension(PathName);
    }

    public partial class Element
    {
        /// <summary>Whether the element is hidden in the view (by itself or by its category).</summary>
        public bool IsHidden(View view) =>
            view != null && (view.HiddenElements.Contains(Id.IntegerValue) || Category != null && view.HiddenCategories.Contains(Category.Id.IntegerValue));
        public ElementId AssemblyInstanceId => Document?.Elements.Values.OfType<AssemblyInstance>().FirstOrDefault(a => a.Members.Contains(Id))?.Id ?? ElementId.InvalidElementId;
        public static ChangeType GetChangeTypeElementAddition() => ChangeType.Addition;
        public static ChangeType GetChangeTypeGeometry() => ChangeType.Geometry;
    }

    public partial class ChangeType
    {
        private readonly string _kind;
        private ChangeType(string kind) { _kind = kind; }
        internal static readonly ChangeType Addition = new ChangeType("addition"), Geometry = new ChangeType("geometry");
        public override string ToString() => _kind;
    }

    /// <summary>The host's list of updaters and what triggers them. The stand-in keeps the list; the host or a test
    /// calls an updater's Execute itself.</summary>
    public static partial class UpdaterRegistry
    {
        private static readonly Dictionary<Guid, IUpdater> Updaters = new Dictionary<Guid, IUpdater>();
        private static readonly Dictionary<Guid, List<KeyValuePair<ElementFilter, ChangeType>>> Triggers = new Dictionary<Guid, List<KeyValuePair<ElementFilter, ChangeType>>>();
        public static void RegisterUpdater(IUpdater updater, bool isOptional)
        {
            var g = updater.GetUpdaterId().GetGUID();
            if (Updaters.ContainsKey(g)) throw new Exceptions.ArgumentException("The updater is already registered.");
            Updaters[g] = updater; Triggers[g] = new List<KeyValuePair<ElementFilter, ChangeType>>();
        }
        public static void RegisterUpdater(IUpdater updater) => RegisterUpdater(updater, false);
        public static bool IsUpdaterRegistered(UpdaterId id) => Updaters.ContainsKey(id.GetGUID());
        public static void UnregisterUpdater(UpdaterId id) { Updaters.Remove(id.GetGUID()); Triggers.Remove(id.GetGUID()); }
        public static void AddTrigger(UpdaterId id, ElementFilter filter, ChangeType change)
        {
            if (!Triggers.TryGetValue(id.GetGUID(), out var l)) throw new Exceptions.ArgumentException("The updater is not registered.");
            l.Add(new KeyValuePair<ElementFilter, ChangeType>(filter, change));
        }
        public static void RemoveAllTriggers(UpdaterId id) { if (Triggers.TryGetValue(id.GetGUID(), out var l)) l.Clear(); }
        internal static int TriggerCount(UpdaterId id) => Triggers.TryGetValue(id.GetGUID(), out var l) ? l.Count : 0;
    }

    public partial class Reference
    {
        internal Reference(ElementId id) { ElementId = id; }
        /// <summary>A string naming the element (by unique id) and, for a reference to a piece of it, the piece's index
        /// among the element's geometry.</summary>
        public string ConvertToStableRepresentation(Document document)
        {
            var e = document.GetElement(ElementId);
            var s = e?.UniqueId ?? ElementId.ToString();
            if (Target != null && e != null)
            {
                var i = GeometryIndex(e, Target);   // a face or edge of a body too (Geometry.FaceReferences.cs)
                if (i >= 0) s += ":" + i.ToString(CultureInfo.InvariantCulture);
            }
            return s;
        }
        public static Reference ParseFromStableRepresentation(Document document, string representation)
        {
            var parts = (representation ?? "").Split(':');
            var e = document.GetElement(parts[0]) ?? throw new Exceptions.ArgumentException("The representation names no element of the document.");
            var r = new Reference(e);
            if (parts.Length > 1 && int.TryParse(parts[parts.Length - 1], out var i)) r.Target = GeometryAt(e, i);
            return r;
        }
    }

    public partial class FilledRegion
    {
        internal List<CurveLoop> Boundaries = new List<CurveLoop>();
        public IList<CurveLoop> GetBoundaries() => Boundaries.ToList();
    }

    public partial class SolidCurveIntersectionOptions { public SolidCurveIntersectionOptions() { } }

    /// <summary>The pieces of a line inside a solid.</summary>
    public partial class SolidCurveIntersection
    {
        internal readonly List<Curve> Pieces = new List<Curve>();
        public int SegmentCount => Pieces.Count;
        public Curve GetCurveSegment(int index) => Pieces[index];
    }

    public partial class Solid
    {
        /// <summary>The pieces of the line inside the solid, by where it crosses the faces.</summary>
        public SolidCurveIntersection IntersectWithCurve(Curve curve, SolidCurveIntersectionOptions options)
        {
            var res = new SolidCurveIntersection();
            var p0 = curve.GetEndPoint(0); var p1 = curve.GetEndPoint(1);
            var ts = new List<double> { 0, 1 };
            foreach (Face f in Faces)
                if (f.Intersect(curve, out var r) == SetComparisonResult.Overlap && r != null)
                    foreach (IntersectionResult x in r) ts.Add((x.XYZPoint - p0).DotProduct(p1 - p0) / Math.Max((p1 - p0).DotProduct(p1 - p0), 1e-18));
            ts = ts.Where(t => t >= -1e-9 && t <= 1 + 1e-9).Distinct().OrderBy(t => t).ToList();
            for (int i = 1; i < ts.Count; i++)
            {
                var a = p0 + (p1 - p0) * ts[i - 1]; var b = p0 + (p1 - p0) * ts[i];
                if (a.DistanceTo(b) < 1e-6) continue;
                if (Contains((a + b) / 2) || OnBoundary((a + b) / 2)) res.Pieces.Add(Line.CreateBound(a, b));   // Geometry.IntersectWithCurve.cs
            }
            return res;
        }
    }

    public partial class FilteredElementCollector
    {
        public FilteredElementCollector OfCategoryId(ElementId categoryId) => OfCategory((BuiltInCategory)categoryId.IntegerValue);
    }

    public abstract partial class Location
    {
        /// <summary>Moves the owner element by the vector.</summary>
        public bool Move(XYZ translation)
        {
            if (Owner?.Document == null) return false;
            ElementTransformUtils.MoveElement(Owner.Document, Owner.Id, translation);
            return true;
        }
    }

    public partial class ElementClassFilter : ElementQuickFilter
    {
        private readonly Type _type;
        public ElementClassFilter(Type type) { _type = type; }
        public ElementClassFilter(Type type, bool inverted) { _type = type; Inverted = inverted; }
        public bool Inverted { get; }
        internal override bool Passes(Element element) => _type.IsInstanceOfType(element) != Inverted;
    }

    /// <summary>Elements of any of the classes given (or of a class derived from one).</summary>
    public partial class ElementMulticlassFilter : ElementQuickFilter
    {
        private readonly List<Type> _types;
        public ElementMulticlassFilter(IList<Type> typeList) { _types = typeList.ToList(); }
        internal override bool Passes(Element element) => _types.Any(t => t.IsInstanceOfType(element));
    }

    public partial class ExclusionFilter : ElementQuickFilter
    {
        private readonly HashSet<int> _ids;
        public ExclusionFilter(ICollection<ElementId> idsToExclude) { _ids = new HashSet<int>(idsToExclude.Select(i => i.IntegerValue)); }
        internal override bool Passes(Element element) => !_ids.Contains(element.Id.IntegerValue);
    }

    public partial class FillPattern
    {
        public FillPattern(string name, bool solid) { Name = name; IsSolidFill = solid; }
        public string Name { get; }
        public bool IsSolidFill { get; }
    }

    /// <summary>A fill pattern of the document.</summary>
    public partial class FillPatternElement : Element
    {
        private FillPattern _pattern;
        internal FillPatternElement(FillPattern pattern) : base(BuiltInCategory.INVALID) { _pattern = pattern; LoadName(pattern.Name); }
        public FillPattern GetFillPattern() => _pattern;
        public static FillPatternElement Create(Document document, FillPattern fillPattern) => document.Add(new FillPatternElement(fillPattern));
    }

    /// <summary>A project-browser organization (how views and sheets are grouped).</summary>
    public partial class BrowserOrganization : Element
    {
        internal BrowserOrganization() : base(BuiltInCategory.INVALID) { }
    }

    public partial class IndependentTag
    {
        public LeaderEndCondition LeaderEndCondition { get; set; } = LeaderEndCondition.Attached;
    }

    public partial class DWGExportOptions
    {
        public bool HideReferencePlane { get; set; }
        public bool HideScopeBox { get; set; }
        public bool HideUnreferenceViewTags { get; set; }
    }

    public partial class Element
    {
        /// <summary>Gives the elements the type (inside a transaction); the ids of those that took it.</summary>
        public static IDictionary<ElementId, ElementId> ChangeTypeId(Document document, ICollection<ElementId> elementIds, ElementId typeId)
        {
            var done = new Dictionary<ElementId, ElementId>();
            foreach (var id in elementIds)
            {
                var e = document.GetElement(id);
                if (e == null) continue;
                var old = e.ChangeTypeId(typeId);
                done[id] = old;
            }
            return done;
        }
    }

    /// <summary>An elevation marker: up to four elevation views looking in from its four sides.</summary>
    public partial class ElevationMarker : Element
    {
        internal ElevationMarker() : base(BuiltInCategory.OST_Viewers) { }
        internal XYZ Origin;
        internal int ScaleOf;
        private readonly ElementId[] _views = new ElementId[4];
        public int MaximumViewCount => 4;
        public int CurrentViewCount => _views.Count(v => v != null);
        public bool IsAvailableIndex(int index) => index >= 0 && index < 4 && _views[index] == null;
        public ElementId GetViewId(int index) => _views[index] ?? ElementId.InvalidElementId;
        public static ElevationMarker CreateElevationMarker(Document document, ElementId viewFamilyTypeId, XYZ origin, int initialViewScale)
        {
            var m = new ElevationMarker { Origin = origin, ScaleOf = initialViewScale };
            m.LoadTypeId(viewFamilyTypeId);
            return document.Add(m);
        }
        /// <summary>The elevation at the index: its view direction (towards the viewer) is +X turned by index quarter
        /// turns (0 east, 1 north, 2 west, 3 south).</summary>
        public ViewSection CreateElevation(Document document, ElementId planViewId, int index)
        {
            if (!IsAvailableIndex(index)) throw new Exceptions.ArgumentException("The index is taken or not 0 to 3.");
            var a = index * Math.PI / 2;
            var v = new ViewSection { ViewDirectionOf = new XYZ(Math.Cos(a), Math.Sin(a), 0) };
            v.LoadTypeId(GetTypeId());
            v.LoadName("立面 " + (document.Elements.Values.OfType<ViewSection>().Count() + 1).ToString(CultureInfo.InvariantCulture));
            document.Add(v);
            v.Scale = ScaleOf > 0 ? ScaleOf : 100;
            _views[index] = v.Id;
            return v;
        }
    }

    public partial class CurveLoop
    {
        /// <summary>The plane of a flat loop (through its points); an error for a loop that is not flat.</summary>
        public Plane GetPlane()
        {
            if (!HasPlane()) throw new Exceptions.InvalidOperationException("The curve loop is not planar.");
            return Plane.FromPoints(Items.SelectMany(c => c.Tessellate()).ToList());
        }
    }

    /// <summary>A part: a piece divided off one or more source elements.</summary>
    public partial class Part : Element
    {
        internal readonly List<ElementId> SourceIds = new List<ElementId>();
        internal Part() : base(BuiltInCategory.OST_Parts) { }
        public ICollection<ElementId> GetSourceElementIds() => SourceIds.ToList();
    }

    public partial class Dimension
    {
        /// <summary>Whether a dimension element can be measured from (a linear dimension along a line), in the form the
        /// program calls.</summary>
        public static bool CanBeReferenced(Element element) => element is Dimension d && d.Curve is Line;
    }

    public partial class Document
    {
        /// <summary>The host's DWG export: each view's detail lines, arcs and text notes (for a sheet, also those of the
        /// views placed on it) written to <c>folder/name[-view].dwg</c> as an ASCII DXF drawing (in mm), the
        /// stand-in's only drawing format.</summary>
        public bool Export(string folder, string name, ICollection<ElementId> views, DWGExportOptions options)
        {
            if (folder == null || name == null || views == null) throw new Exceptions.ArgumentNullException(folder == null ? nameof(folder) : name == null ? nameof(name) : nameof(views));
            if (!Directory.Exists(folder)) throw new Exceptions.ArgumentException("The folder does not exist.");
            var list = views.ToList();
            if (list.Count == 0) return false;
            var merged = options?.MergedViews ?? false;
            for (int i = 0; i < list.Count; i++)
            {
                var v = GetElement(list[i]) as View;
                if (v == null) return false;
                var file = Path.Combine(folder, list.Count == 1 || merged ? name : name + "-" + v.Name);
                if (!file.EndsWith(".dwg", StringComparison.OrdinalIgnoreCase)) file += ".dwg";
                File.WriteAllText(file, DxfOfView(v));
            }
            return true;
        }

        private string DxfOfView(View v)
        {
            const double mm = 304.8;
            var ic = CultureInfo.InvariantCulture;
            var sb = new StringBuilder();
            void Pair(int code, object value) => sb.Append(code).Append('\n').Append(Convert.ToString(value, ic)).Append('\n');
            Pair(0, "SECTION"); Pair(2, "ENTITIES");
            // a sheet shows its own annotations and those of the views placed on it
            var shown = new HashSet<ElementId> { v.Id };
            if (v is ViewSheet sheet) shown.UnionWith(sheet.GetAllPlacedViews());
            foreach (var e in Elements.Values.Where(x => shown.Contains(x.OwnerViewId) && !(x is Viewport)).ToList())
            {
                if (e is CurveElement ce)
                {
                    var c = ce.GeometryCurve;
                    if (c is Arc a)
                    {
                        Pair(0, "ARC"); Pair(8, "0");
                        Pair(10, a.Center.X * mm); Pair(20, a.Center.Y * mm); Pair(30, 0.0); Pair(40, a.Radius * mm);
                        double s = Math.Atan2(a.GetEndPoint(0).Y - a.Center.Y, a.GetEndPoint(0).X - a.Center.X) * 180 / Math.PI;
                        double t = Math.Atan2(a.GetEndPoint(1).Y - a.Center.Y, a.GetEndPoint(1).X - a.Center.X) * 180 / Math.PI;
                        if (a.Normal.Z < 0) { var x = s; s = t; t = x; }
                        Pair(50, s); Pair(51, t);
                    }
                    else if (c != null)
                    {
                        var p = c.GetEndPoint(0); var q = c.GetEndPoint(1);
                        Pair(0, "LINE"); Pair(8, "0");
                        Pair(10, p.X * mm); Pair(20, p.Y * mm); Pair(30, 0.0); Pair(11, q.X * mm); Pair(21, q.Y * mm); Pair(31, 0.0);
                    }
                }
                else if (e is TextNote tn)
                {
                    Pair(0, "TEXT"); Pair(8, "0");
                    Pair(10, tn.Coord.X * mm); Pair(20, tn.Coord.Y * mm); Pair(30, 0.0); Pair(40, 3.5); Pair(1, tn.Text ?? "");
                }
            }
            Pair(0, "ENDSEC"); Pair(0, "EOF");
            return sb.ToString();
        }
    }
}

namespace Autodesk.Revit.DB.Structure
{
    public partial class RebarInSystem
    {
        internal ElementId HostId = ElementId.InvalidElementId;
        public ElementId GetHostId() => HostId;
        internal bool Solid, Unobscured;
        public void SetSolidInView(DB.View3D view, bool solid) => Solid = solid;
        public void SetUnobscuredInView(DB.View view, bool unobscured) => Unobscured = unobscured;
    }

    public partial class Rebar
    {
        internal bool Solid, Unobscured;
        public void SetSolidInView(DB.View3D view, bool solid) => Solid = solid;
        public bool IsSolidInView(DB.View3D view) => Solid;
        public void SetUnobscuredInView(DB.View view, bool unobscured) => Unobscured = unobscured;
        public bool IsUnobscuredInView(DB.View view) => Unobscured;
    }

}

namespace Autodesk.Revit.ApplicationServices
{
    public partial class Application
    {
        /// <summary>The add-in whose code runs now (the host sets it around each call into an add-in).</summary>
        public DB.AddInId ActiveAddInId { get; set; }
    }
}

namespace Autodesk.Revit.Creation
{
    using Autodesk.Revit.DB;
    public partial class Document
    {
        /// <summary>A linear dimension of the references along the line in the view, of the dimension type.</summary>
        public Dimension NewDimension(View view, Line line, ReferenceArray references, DimensionType dimensionType)
        {
            var d = NewDimension(view, line, references);
            if (dimensionType != null) d.ChangeTypeId(dimensionType.Id);
            return d;
        }

        /// <summary>A view-specific instance (an annotation or title block) at the point in the view.</summary>
        public FamilyInstance NewFamilyInstance(XYZ origin, FamilySymbol symbol, View specView)
        {
            if (origin == null || symbol == null || specView == null) throw new Exceptions.ArgumentNullException(origin == null ? "origin" : symbol == null ? "symbol" : "specView");
            var fi = new FamilyInstance(symbol, DB.Structure.StructuralType.NonStructural) { OwnerViewId = specView.Id };
            fi.Location = new LocationPoint(origin) { Owner = fi };
            fi.TakeFamilyParameters(symbol);
            return _doc.Add(fi);
        }

        /// <summary>A line or arc drawn in the view only (inside a transaction).</summary>
        public DetailCurve NewDetailCurve(View view, Curve geometryCurve)
        {
            if (view == null || geometryCurve == null) throw new Exceptions.ArgumentNullException(view == null ? "view" : "geometryCurve");
            DetailCurve dc = geometryCurve is Arc ? (DetailCurve)new DetailArc(view, geometryCurve) : new DetailLine(view, geometryCurve);
            return _doc.Add(dc);
        }
    }
}
