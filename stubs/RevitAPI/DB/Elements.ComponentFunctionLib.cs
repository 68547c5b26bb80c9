// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 056 ComponentFunctionLib calls: materials, fill patterns, slab edges, openings, selection and parameter filters,
// room filters, the stairs and MEP system classes it collects, wall side faces, copies of several elements, extrusions
// of curve loops, the part of a curve inside a solid, the line where two flat faces meet, and the array edits
// (Insert, Clear). Slab-shape points and the openings' profiles are kept on their elements; they don't change the
// bodies (as with geometry joins).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class Material : Element
    {
        internal Material() : base(BuiltInCategory.INVALID) { }
        /// <summary>A new material of the name (inside a transaction); the name must be free.</summary>
        public static ElementId Create(Document document, string name)
        {
            if (document.Elements.Values.OfType<Material>().Any(m => m.Name == name))
                throw new Exceptions.ArgumentException("The name is already in use.");
            var m = new Material();
            m.LoadName(name);
            return document.Add(m).Id;
        }
        private Color _color = new Color(127, 127, 127);
        private int _transparency;
        public Color Color { get => _color; set { var old = _color; Document?.Journal(() => _color = old); _color = value; } }
        public int Transparency
        {
            get => _transparency;
            set
            {
                if (value < 0 || value > 100) throw new Exceptions.ArgumentOutOfRangeException(nameof(value));
                var old = _transparency; Document?.Journal(() => _transparency = old); _transparency = value;
            }
        }
    }

    public enum StructuralMaterialType { Undefined = 0, Steel = 1, Concrete = 2, PrecastConcrete = 3, Wood = 4, Other = 5, Generic = 6, Aluminum = 7 }
    public enum ShellLayerType { Exterior = 0, Interior = 1 }
    public enum FillPatternTarget { Drafting = 0, Model = 1 }
    public enum FillPatternHostOrientation { ToView = 0, ToHost = 1, AlignToHost = 2 }



    /// <summary>A hatch pattern of parallel lines (angle in radians, spacings in feet).</summary>
    public partial class FillPattern
    {
        public FillPattern(string name, FillPatternTarget target, FillPatternHostOrientation hostOrientation, double angle, double spacing1, double spacing2)
        {
            Name = name; Target = target; HostOrientation = hostOrientation; Angle = angle; Spacing1 = spacing1; Spacing2 = spacing2;
        }
        public FillPatternTarget Target { get; }
        public FillPatternHostOrientation HostOrientation { get; }
        internal double Angle, Spacing1, Spacing2;
    }

    public partial class FilledRegionType
    {
        private int _lineWeight = 1;
        public int LineWeight { get => _lineWeight; set { var old = _lineWeight; Document?.Journal(() => _lineWeight = old); _lineWeight = value; } }
    }

    public partial class SlabEdgeType : ElementType { internal SlabEdgeType() : base(BuiltInCategory.INVALID) { } }

    /// <summary>A sweep along edges of a host (slab edges, fascias).</summary>
    public partial class HostedSweep : HostObject { internal HostedSweep(BuiltInCategory category) : base(category) { } }
    public partial class SlabEdge : HostedSweep { internal SlabEdge() : base(BuiltInCategory.OST_EdgeSlab) { } }

    /// <summary>The sketch of a sketch-based element (only tested for).</summary>
    public partial class Sketch : Element
    {
        internal Sketch() : base(BuiltInCategory.INVALID) { }
        /// <summary>The sketch's closed loops.</summary>
        public CurveArrArray Profile { get; } = new CurveArrArray();
    }

    /// <summary>A model line; its curve is drawn on a sketch plane.</summary>
    public partial class ModelLine : ModelCurve { internal ModelLine(Curve curve, SketchPlane plane) : base(curve, plane) { } }

    /// <summary>An opening cut in a host by a profile (kept on the element; the host's body is not cut here).</summary>
    public partial class Opening : Element
    {
        internal Opening(Element host, IEnumerable<Curve> profile) : base(BuiltInCategory.INVALID)
        { Host = host; BoundaryCurves = new CurveArray(); foreach (var c in profile) BoundaryCurves.Append(c); }
        public Element Host { get; }
        public CurveArray BoundaryCurves { get; }
        internal override bool DependsOn(ElementId id) => base.DependsOn(id) || Host?.Id == id;
    }

    /// <summary>A named set of elements kept for selecting them again.</summary>
    public partial class SelectionFilterElement : Element
    {
        internal readonly List<ElementId> Ids = new List<ElementId>();
        internal SelectionFilterElement() : base(BuiltInCategory.INVALID) { }
        public static SelectionFilterElement Create(Document document, string name)
        {
            var s = new SelectionFilterElement(); s.LoadName(name); return document.Add(s);
        }
        public void AddSet(ICollection<ElementId> ids) { foreach (var id in ids) if (!Ids.Contains(id)) Ids.Add(id); }
        public ICollection<ElementId> GetElementIds() => Ids.Where(i => Document?.GetElement(i) != null).ToList();
    }

    public partial class ParameterFilterElement
    {
        internal readonly List<ElementId> Categories = new List<ElementId>();
        public ICollection<ElementId> GetCategories() => Categories.ToList();
        internal ElementFilter Filter;
        /// <summary>The rule filter the view filter holds (null when it has none).</summary>
        public ElementFilter GetElementFilter() => Filter;
    }

    public partial class ElementCategoryFilter
    {
        public ElementCategoryFilter(ElementId categoryId) : this((BuiltInCategory)categoryId.IntegerValue) { }
    }

    public abstract partial class ElementFilter
    {
        public bool PassesElement(Element element) => Passes(element);
    }

    /// <summary>Elements that pass both filters.</summary>
    public partial class LogicalAndFilter : ElementLogicalFilter
    {
        private readonly ElementFilter _a, _b;
        public LogicalAndFilter(ElementFilter filter1, ElementFilter filter2) { _a = filter1; _b = filter2; }
        internal override bool Passes(Element e) => _a.Passes(e) && _b.Passes(e);
    }


    public partial class Transaction
    {
        public bool HasStarted() => GetStatus() == TransactionStatus.Started;
        public bool HasEnded() => GetStatus() == TransactionStatus.Committed || GetStatus() == TransactionStatus.RolledBack;
    }


    public partial class Level
    {
        public double ProjectElevation => Elevation;
    }

    public partial class View
    {
        internal bool RevealHidden;
        public void EnableRevealHiddenMode() => RevealHidden = true;
    }

    public partial class TextNote
    {
        /// <summary>The note's up direction: Y turned by its rotation.</summary>
        public XYZ UpDirection { get { var a = ((LocationPoint)Location).Rotation; return new XYZ(-Math.Sin(a), Math.Cos(a), 0); } }
        /// <summary>The type-object form of releases before 2016 (as TextNoteType).</summary>
        public TextNoteType Symbol => TextNoteType;
    }

    public partial class CurveArray
    {
        public void Insert(Curve curve, int index) => Items.Insert(index, curve);
        public void Clear() => Items.Clear();
        public bool IsEmpty => Items.Count == 0;
    }

    public partial class CurveArrArray
    {
        public void Insert(CurveArray curves, int index) => Items.Insert(index, curves);
        public void Clear() => Items.Clear();
    }

    public partial class EdgeArrayArray
    {
        public void Clear() => Items.Clear();
    }

    public partial class CurveLoop
    {
        /// <summary>Whether the loop's curves lie in one plane.</summary>
        public bool HasPlane()
        {
            var pts = Items.SelectMany(c => c.Tessellate()).ToList();
            if (pts.Count < 3) return false;
            var n = Plane.FromPoints(pts).Normal;
            if (n.GetLength() < 1e-9) return false;
            return pts.All(p => Math.Abs((p - pts[0]).DotProduct(n)) < 1e-6);
        }
    }

    public partial class Wall
    {
        /// <summary>A wall of the type with the closed profile (its base line is the profile's lowest side, its height the
        /// profile's height; the outline is kept as a straight wall of that height).</summary>
        public static Wall Create(Document document, IList<Curve> profile, ElementId wallTypeId, ElementId levelId, bool structural)
        {
            if (profile == null || profile.Count == 0) throw new Exceptions.ArgumentException("The profile is empty.");
            var pts = profile.SelectMany(c => c.Tessellate()).ToList();
            double minZ = pts.Min(p => p.Z), maxZ = pts.Max(p => p.Z);
            var bottom = profile.Where(c => Math.Abs(c.GetEndPoint(0).Z - minZ) < 1e-6 && Math.Abs(c.GetEndPoint(1).Z - minZ) < 1e-6)
                                .OrderByDescending(c => c.Length).FirstOrDefault()
                         ?? throw new Exceptions.ArgumentException("The profile has no bottom side.");
            var level = document.GetElement(levelId) as Level ?? throw new Exceptions.ArgumentException("The level is not a level of the document.");
            return Create(document, bottom, wallTypeId, levelId, maxZ - minZ, minZ - level.Elevation, false, structural);
        }

        /// <summary>A wall of the document's first wall type along the curve, as high as the next level up (or 10 ft).</summary>
        public static Wall Create(Document document, Curve curve, ElementId levelId, bool structural)
        {
            var type = document.Elements.Values.OfType<WallType>().FirstOrDefault() ?? throw new Exceptions.ArgumentException("The document has no wall type.");
            var level = document.GetElement(levelId) as Level ?? throw new Exceptions.ArgumentException("The level is not a level of the document.");
            var above = document.Elements.Values.OfType<Level>().Where(l => l.Elevation > level.Elevation + 1e-9).OrderBy(l => l.Elevation).FirstOrDefault();
            return Create(document, curve, type.Id, levelId, above != null ? above.Elevation - level.Elevation : 10, 0, false, structural);
        }
    }

    public partial class Floor
    {
        private SlabShapeEditor _shapeEditor;
        public SlabShapeEditor SlabShapeEditor => _shapeEditor ?? (_shapeEditor = new SlabShapeEditor(this));
    }

    /// <summary>The points drawn on a slab's top to shape it (kept; the body stays flat here).</summary>
    public partial class SlabShapeEditor
    {
        private readonly Floor _floor;
        internal readonly List<SlabShapeVertex> Points = new List<SlabShapeVertex>();
        internal SlabShapeEditor(Floor floor) { _floor = floor; }
        public SlabShapeVertex DrawPoint(XYZ location)
        {
            var v = new SlabShapeVertex(location);
            Doc?.Journal(() => Points.Remove(v));
            Points.Add(v);
            return v;
        }
        public bool IsEnabled => Points.Count > 0;
    }

    public partial class SlabShapeVertex
    {
        internal SlabShapeVertex(XYZ position) { Position = position; }
        public XYZ Position { get; }
    }

    public static partial class ElementTransformUtils
    {
        /// <summary>Copies of the elements moved by the translation (their ids, in the order given).</summary>
        public static ICollection<ElementId> CopyElements(Document document, ICollection<ElementId> elementsToCopy, XYZ translation)
        {
            var result = new List<ElementId>();
            foreach (var id in elementsToCopy) result.AddRange(CopyElement(document, id, translation));
            return result;
        }
    }

    public static partial class HostObjectUtils
    {
        /// <summary>References to a wall's side faces: the vertical faces along its location line on the exterior side
        /// (the wall's orientation) or the interior side.</summary>
        public static IList<Reference> GetSideFaces(HostObject hostObject, ShellLayerType side)
        {
            if (hostObject == null) throw new Exceptions.ArgumentNullException(nameof(hostObject));
            var result = new List<Reference>();
            if (!(hostObject is Wall wall) || !(((LocationCurve)wall.Location).Curve is Curve curve)) return result;
            foreach (var solid in hostObject.BuildGeometry().OfType<Solid>())
                foreach (var face in solid.FaceList.Where(f => Math.Abs(f.FaceNormal.Z) < 1e-6))
                {
                    var c = face.Vertices.Aggregate(XYZ.Zero, (s, p) => s + p) / face.Vertices.Count;
                    var proj = curve.Project(new XYZ(c.X, c.Y, curve.GetEndPoint(0).Z));
                    if (proj == null) continue;
                    var d = curve.ComputeDerivatives(proj.Parameter, false).BasisX;
                    d = new XYZ(d.X, d.Y, 0).Normalize();
                    var outward = new XYZ(d.Y, -d.X, 0); // the wall's orientation: right of its direction
                    var along = face.FaceNormal.DotProduct(d);
                    if (Math.Abs(along) > 1e-6) continue; // an end face
                    var onExterior = face.FaceNormal.DotProduct(outward) > 0;
                    if (onExterior != (side == ShellLayerType.Exterior)) continue;
                    var r = new Reference(hostObject) { Target = face, ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_SURFACE };
                    face.Reference = r;
                    result.Add(r);
                }
            return result;
        }
    }

    public static partial class GeometryCreationUtilities
    {
        /// <summary>The solid swept by flat closed loops along the direction by the distance: the first loop is the
        /// outline, the others holes in it.</summary>
        public static Solid CreateExtrusionGeometry(IList<CurveLoop> profileLoops, XYZ extrusionDir, double extrusionDist)
        {
            if (profileLoops == null || profileLoops.Count == 0) throw new Exceptions.ArgumentException("There is no profile loop.");
            if (extrusionDist <= 0) throw new Exceptions.ArgumentException("The distance must be positive.");
            var v = extrusionDir.Normalize() * extrusionDist;
            var solid = Solid.Extrude(Solid.Outline(profileLoops[0]), v);
            foreach (var hole in profileLoops.Skip(1))
                solid = BooleanOperationsUtils.ExecuteBooleanOperation(solid, Solid.Extrude(Solid.Outline(hole), v), BooleanOperationsType.Difference);
            return solid;
        }
    }

    public enum SolidCurveIntersectionMode { CurveSegmentsInside = 0, CurveSegmentsOutside = 1 }

    public partial class SolidCurveIntersectionOptions
    {
        public SolidCurveIntersectionMode ResultType { get; set; } = SolidCurveIntersectionMode.CurveSegmentsInside;
    }

    public partial class SolidCurveIntersection : IEnumerable<Curve>
    {
        public IEnumerator<Curve> GetEnumerator() => Pieces.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => Pieces.GetEnumerator();
    }

    public enum FaceIntersectionFaceResult { NonIntersecting = 0, Intersecting = 1, Failure = 2 }

    public abstract partial class Face
    {
        /// <summary>Where two flat faces meet: the part of their planes' line that lies in both.</summary>
        public FaceIntersectionFaceResult Intersect(Face face, out Curve result)
        {
            result = null;
            if (!(this is PlanarFace a) || !(face is PlanarFace b)) return FaceIntersectionFaceResult.Failure;
            var dir = a.FaceNormal.CrossProduct(b.FaceNormal);
            if (dir.GetLength() < 1e-9) return FaceIntersectionFaceResult.NonIntersecting;
            dir = dir.Normalize();
            // a point on both planes: along a's plane, perpendicular to the line, onto b's plane
            var inA = a.FaceNormal.CrossProduct(dir);
            var den = b.FaceNormal.DotProduct(inA);
            if (Math.Abs(den) < 1e-12) return FaceIntersectionFaceResult.NonIntersecting;
            var p = a.Origin + inA * (b.FaceNormal.DotProduct(b.Origin - a.Origin) / den);
            var ra = a.SpanOn(p, dir); var rb = b.SpanOn(p, dir);
            if (ra == null || rb == null) return FaceIntersectionFaceResult.NonIntersecting;
            double lo = Math.Max(ra.Value.lo, rb.Value.lo), hi = Math.Min(ra.Value.hi, rb.Value.hi);
            if (hi - lo < 1e-6) return FaceIntersectionFaceResult.NonIntersecting;
            result = Line.CreateBound(p + dir * lo, p + dir * hi);
            return FaceIntersectionFaceResult.Intersecting;
        }
    }

    public partial class PlanarFace
    {
        /// <summary>The range of t for which p + dir·t (a line in the face's plane) lies in the polygon (first to last crossing).</summary>
        internal (double lo, double hi)? SpanOn(XYZ p, XYZ dir)
        {
            var ts = new List<double>();
            for (int i = 0; i < Vertices.Count; i++)
            {
                XYZ u = Vertices[i], w = Vertices[(i + 1) % Vertices.Count], e = w - u;
                var n = dir.CrossProduct(e);
                var nn = n.DotProduct(n);
                if (nn < 1e-18) continue;
                var s = (u - p).CrossProduct(e).DotProduct(n) / nn;       // along the line
                var r = (u - p).CrossProduct(dir).DotProduct(n) / nn;     // along the edge
                if (r >= -1e-9 && r <= 1 + 1e-9) ts.Add(s);
            }
            if (ts.Count < 2) return null;
            return (ts.Min(), ts.Max());
        }
    }
}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class Stairs : Element { internal Stairs() : base(BuiltInCategory.OST_Stairs) { } }

    /// <summary>Rooms (elements of the Room class).</summary>
    public partial class RoomFilter : ElementSlowFilter
    {
        public RoomFilter() { }
        internal override bool Passes(Element e) => e is Room;
    }
}

namespace Autodesk.Revit.DB.Electrical
{
    public partial class ElectricalSystem : MEPSystem { }
}

namespace Autodesk.Revit.DB.Plumbing
{
    public partial class PipingSystem : MEPSystem { }
}

namespace Autodesk.Revit.DB.Mechanical
{
    public partial class MechanicalSystem : MEPSystem { }
}

namespace Autodesk.Revit.Creation
{
    using Autodesk.Revit.DB;

    public partial class Document
    {
        /// <summary>An opening in the host (a floor, roof or wall) with the closed profile.</summary>
        public Opening NewOpening(Element hostElement, CurveArray profile, bool bPerpendicularFace)
        {
            if (hostElement == null || profile == null) throw new Exceptions.ArgumentNullException(hostElement == null ? nameof(hostElement) : nameof(profile));
            return _doc.Add(new Opening(hostElement, profile.Items));
        }
    }

    public partial class Application
    {
        public CurveLoopsProfile NewCurveLoopsProfile(CurveArrArray curves) => new CurveLoopsProfile(curves);
    }

    public partial class FamilyItemFactory
    {
        /// <summary>An alignment (locking two references together) in the view.</summary>
        public Dimension NewAlignment(View view, Reference reference1, Reference reference2)
        {
            var refs = new ReferenceArray(); refs.Append(reference1); refs.Append(reference2);
            return _doc.Add(new Dimension(view, null, refs) { OwnerViewId = view.Id });
        }

        /// <summary>A linear dimension of the references along the line in the view.</summary>
        public Dimension NewDimension(View view, Line line, ReferenceArray references)
        {
            return _doc.Add(new Dimension(view, line, references) { OwnerViewId = view.Id });
        }
    }
}

namespace Autodesk.Revit.DB
{
    /// <summary>A sweep profile made of closed loops of curves.</summary>
    public abstract partial class SweepProfile { }
    public partial class CurveLoopsProfile : SweepProfile
    {
        internal CurveLoopsProfile(CurveArrArray profile) { Profile = profile; }
        public CurveArrArray Profile { get; set; }
    }

    public partial class Dimension
    {
        private FamilyParameter _label;
        /// <summary>The family parameter the dimension drives.</summary>
        public FamilyParameter FamilyLabel { get => _label; set { var old = _label; Document?.Journal(() => _label = old); _label = value; } }
    }
}
