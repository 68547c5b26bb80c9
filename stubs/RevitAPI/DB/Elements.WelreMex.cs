// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 040 WelreMex calls: assemblies (instances and their types), annotation symbols with their leaders.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>A placed annotation symbol (a generic-annotation family instance in a view).</summary>
    public partial class AnnotationSymbol : FamilyInstance
    {
        internal AnnotationSymbol(FamilySymbol symbol) : base(symbol, Structure.StructuralType.NonStructural) { }
    }

    /// <summary>A leader line of an annotation.</summary>
    public partial class Leader
    {
    }

    /// <summary>An assembly: a group of member elements under an assembly type.</summary>
    public partial class AssemblyInstance : Element
    {
        /// <summary>The assemblies' category (OST_Assemblies; not among the stand-in's named categories).</summary>
        internal const BuiltInCategory Assemblies = (BuiltInCategory)(-2000267);
        internal AssemblyInstance() : base(Assemblies) { }
    }

    public partial class AssemblyType : ElementType
    {
        internal AssemblyType() : base(AssemblyInstance.Assemblies) { }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class FamilyInstance
    {
        private double Turn => (Location as LocationPoint)?.Rotation ?? 0;
        /// <summary>The instance's X direction (its "hand"): X turned by its rotation.</summary>
        public XYZ HandOrientation => new XYZ(Math.Cos(Turn), Math.Sin(Turn), 0);
        /// <summary>The direction the instance faces: Y turned by its rotation.</summary>
        public XYZ FacingOrientation => new XYZ(-Math.Sin(Turn), Math.Cos(Turn), 0);
    }

    public partial class MEPCurve
    {
        /// <summary>The level the run is drawn on.</summary>
        public Level ReferenceLevel => Document?.GetElement(LevelId) as Level;
    }

    public partial class Document
    {
        /// <summary>Loads a family file without asking for the family back.</summary>
        public bool LoadFamily(string filename) => LoadFamily(filename, out Family _);
    }

    public partial class View3D
    {
        private bool _sectionBoxActive;
        public bool IsTemplate => false;
        public bool IsSectionBoxActive { get => _sectionBoxActive; set { var o = _sectionBoxActive; Document?.Journal(() => _sectionBoxActive = o); _sectionBoxActive = value; } }
    }

    public partial class TextNote
    {
        /// <summary>The form of releases before 2016: the text note type given by id.</summary>
        public static TextNote Create(Document document, ElementId viewId, XYZ position, string text, ElementId typeId) =>
            Create(document, viewId, position, text, new TextNoteOptions(typeId));
        /// <summary>The note's reading direction: X turned by its rotation.</summary>
        public XYZ BaseDirection { get { var a = ((LocationPoint)Location).Rotation; return new XYZ(Math.Cos(a), Math.Sin(a), 0); } }
    }

    public static partial class SolidUtils
    {
        public static Solid CreateTransformed(Solid solid, Transform transform) => solid.Transformed(transform);
    }

    public partial class Solid
    {
        /// <summary>The mean of the solid's vertices.</summary>
        public XYZ ComputeCentroid() => Centroid;
    }

    public partial class Category
    {
        public static Category GetCategory(Document document, BuiltInCategory categoryId) => Of(categoryId);
    }

    public partial class OverrideGraphicSettings
    {
        public Color CutLineColor { get; private set; }
        public OverrideGraphicSettings SetCutLineColor(Color color) { CutLineColor = color; return this; }
    }

    /// <summary>What a ray cast finds: the element face it meets first and how far along the ray.</summary>
    public partial class ReferenceWithContext
    {
        private readonly Reference _reference;
        internal ReferenceWithContext(Reference reference, double proximity) { _reference = reference; Proximity = proximity; }
        public double Proximity { get; }
        public Reference GetReference() => _reference;
    }

    public enum FindReferenceTarget { Element = 0, Mesh = 1, Edge = 2, Curve = 3, Face = 4, All = 5 }

    /// <summary>Casts rays against the faces of the model's elements that pass the filter (the view is not used
    /// to hide anything: elements' own bodies are hit).</summary>
    public partial class ReferenceIntersector
    {
        private readonly ElementFilter _filter;
        private readonly View3D _view;
        public ReferenceIntersector(ElementFilter filter, FindReferenceTarget targetType, View3D view3d) { _filter = filter; _view = view3d; }

        public IList<ReferenceWithContext> Find(XYZ origin, XYZ direction)
        {
            var doc = _view.Document;
            var dir = direction.Normalize();
            var ray = Line.CreateBound(origin, origin + dir * 1e5);
            var hits = new List<ReferenceWithContext>();
            var elems = _filter == null ? doc.Elements.Values.ToList() : new FilteredElementCollector(doc).WherePasses(_filter).ToElements().ToList();
            foreach (var e in elems)
            {
                var geo = e.get_Geometry(new Options());
                if (geo == null) continue;
                foreach (var s in Solids(geo))
                    foreach (Face f in s.Faces)
                        if (f.Intersect(ray, out var r) == SetComparisonResult.Overlap && r != null)
                            foreach (IntersectionResult x in r)
                                hits.Add(new ReferenceWithContext(new Reference(e), origin.DistanceTo(x.XYZPoint)));
            }
            return hits.OrderBy(h => h.Proximity).ToList();
        }

        public ReferenceWithContext FindNearest(XYZ origin, XYZ direction) => Find(origin, direction).FirstOrDefault();

        private static IEnumerable<Solid> Solids(GeometryElement geo)
        {
            foreach (GeometryObject g in geo)
            {
                if (g is Solid s) yield return s;
                else if (g is GeometryInstance gi) foreach (var x in Solids(gi.GetInstanceGeometry())) yield return x;
            }
        }
    }
}
