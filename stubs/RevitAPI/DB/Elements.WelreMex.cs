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
        internal Leader(XYZ end, XYZ elbow) { End = end; Elbow = elbow; }
        /// <summary>Where the leader points (its free end).</summary>
        public XYZ End { get; set; }
        public XYZ Elbow { get; set; }
    }

    /// <summary>An assembly: a group of member elements under an assembly type.</summary>
    public partial class AssemblyInstance : Element
    {
        /// <summary>The assemblies' category (OST_Assemblies; not among the stand-in's named categories).</summary>
        internal const BuiltInCategory Assemblies = (BuiltInCategory)(-2000267);
        internal AssemblyInstance() : base(Assemblies) { }
        internal readonly List<ElementId> Members = new List<ElementId>();
        public ElementId NamingCategoryId { get; internal set; } = ElementId.InvalidElementId;

        /// <summary>Makes an assembly of the elements under a new assembly type named after the naming category
        /// (inside a transaction).</summary>
        public static AssemblyInstance Create(Document document, ICollection<ElementId> assemblyMemberIds, ElementId namingCategoryId)
        {
            if (assemblyMemberIds == null || assemblyMemberIds.Count == 0) throw new Exceptions.ArgumentException("An assembly needs members.");
            var catName = document.Elements.Values.Select(e => e.Category).FirstOrDefault(c => c != null && c.Id == namingCategoryId)?.Name ?? "组合";
            var type = new AssemblyType();
            int n = 1;
            while (document.Elements.Values.OfType<AssemblyType>().Any(t => t.Name == catName + " " + n.ToString("000"))) n++;
            type.LoadName(catName + " " + n.ToString("000"));
            document.Add(type);
            var inst = new AssemblyInstance { NamingCategoryId = namingCategoryId };
            inst.LoadTypeId(type.Id);
            inst.Members.AddRange(assemblyMemberIds);
            return document.Add(inst);
        }

        public ICollection<ElementId> GetMemberIds() => Members.ToList();

        /// <summary>The name of the assembly's type; a name that another assembly type holds puts the assembly under
        /// that type.</summary>
        public string AssemblyTypeName
        {
            get => Document?.GetElement(GetTypeId())?.Name ?? "";
            set
            {
                var same = Document.Elements.Values.OfType<AssemblyType>().FirstOrDefault(t => t.Name == value && t.Id != GetTypeId());
                if (same != null) ChangeTypeId(same.Id);
                else Document.GetElement(GetTypeId()).Name = value;
            }
        }
        public override string Name { get => AssemblyTypeName; set => AssemblyTypeName = value; }
    }

    public enum AssemblyDetailViewOrientation
    {
        ElevationTop = 0, ElevationBottom = 1, ElevationLeft = 2, ElevationRight = 3, ElevationFront = 4, ElevationBack = 5,
        DetailSectionA = 6, DetailSectionB = 7, HorizontalDetail = 8
    }

    public partial class View
    {
        internal ElementId AssemblyOwnerId = ElementId.InvalidElementId;
        /// <summary>True for the views made for an assembly.</summary>
        public bool IsAssemblyView => AssemblyOwnerId != ElementId.InvalidElementId;
        public ElementId AssociatedAssemblyInstanceId => AssemblyOwnerId;
    }

    /// <summary>The views of an assembly (inside a transaction), named after the assembly's type.</summary>
    public static partial class AssemblyViewUtils
    {
        public static View3D Create3DOrthographic(Document document, ElementId assemblyInstanceId)
        {
            var a = Assembly(document, assemblyInstanceId);
            var v = new View3D { AssemblyOwnerId = a.Id };
            v.LoadName(ViewPlan.UniqueViewName(document, "三维视图: " + a.AssemblyTypeName));
            return document.Add(v);
        }

        public static ViewSection CreateDetailSection(Document document, ElementId assemblyInstanceId, AssemblyDetailViewOrientation direction)
        {
            var a = Assembly(document, assemblyInstanceId);
            var v = new ViewSection { AssemblyOwnerId = a.Id };
            v.LoadName(ViewPlan.UniqueViewName(document, direction + ": " + a.AssemblyTypeName));
            return document.Add(v);
        }

        private static AssemblyInstance Assembly(Document document, ElementId id) =>
            document.GetElement(id) as AssemblyInstance ?? throw new Exceptions.ArgumentException("The id is not an assembly instance.");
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

    public partial class View
    {
        public bool IsTemplate => false;
    }

    public partial class View3D
    {
        private bool _sectionBoxActive;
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

    public partial class MEPCurve
    {
        /// <summary>The system of the run: the runs connected to it, end to end.</summary>
        public MEPSystem MEPSystem
        {
            get
            {
                MEPSystem sys = this is Plumbing.Pipe ? new Plumbing.PipingSystem() : (MEPSystem)new Mechanical.MechanicalSystem();
                var seen = new HashSet<int>();
                var todo = new Stack<Element>(); todo.Push(this);
                while (todo.Count > 0)
                {
                    var e = todo.Pop();
                    if (!seen.Add(e.Id.IntegerValue)) continue;
                    sys.Network.Insert(e);
                    var cm = (e as MEPCurve)?.ConnectorManager ?? (e as FamilyInstance)?.MEPModel?.ConnectorManager;
                    if (cm == null) continue;
                    foreach (Connector c in cm.Connectors)
                        foreach (Connector o in c.AllRefs)
                            if (o.Owner != null) todo.Push(o.Owner);
                }
                return sys;
            }
        }
    }

    public partial class MEPSystem
    {
        internal readonly ElementSet Network = new ElementSet();
    }

    public partial class IndependentTag
    {
        /// <summary>The tag's label: the name of the element it tags.</summary>
        public string TagText => Document?.GetElement(TaggedLocalElementId)?.Name ?? "";
    }

    public partial class CurveElement
    {
        /// <summary>The line style the curve is drawn with (its category's style).</summary>
        public Element LineStyle
        {
            set { var old = _lineStyle; Document?.Journal(() => _lineStyle = old); _lineStyle = value; }
            get
            {
                if (_lineStyle != null) return _lineStyle;
                var cat = Category;
                return Document?.Elements.Values.OfType<GraphicsStyle>().FirstOrDefault(g => g.GraphicsStyleCategory == cat)
                       ?? Document?.Elements.Values.OfType<GraphicsStyle>().FirstOrDefault();
            }
        }
    }

    public partial class Dimension
    {
        private string _prefix = "";
        public string Prefix { get => _prefix; set { var o = _prefix; Document?.Journal(() => _prefix = o); _prefix = value; } }
    }

    public partial class Transform
    {
        /// <summary>The basis vectors by index: 0 X, 1 Y, 2 Z.</summary>
        [System.Runtime.CompilerServices.IndexerName("Basis")] public XYZ this[int index] { get => index == 0 ? BasisX : index == 1 ? BasisY : index == 2 ? BasisZ : throw new Exceptions.ArgumentOutOfRangeException(nameof(index)); set { if (index == 0) BasisX = value; else if (index == 1) BasisY = value; else if (index == 2) BasisZ = value; else throw new Exceptions.ArgumentOutOfRangeException(nameof(index)); } }
    }

    /// <summary>A sweep of a family: a profile family type swept along a path. The stand-in makes none itself; a
    /// family definition may hold them.</summary>
    public partial class Sweep : GenericForm
    {
        internal Sweep(Solid body, bool isSolid, FamilySymbolProfile profile) : base(body, isSolid) { ProfileSymbol = profile; }
        public FamilySymbolProfile ProfileSymbol { get; }
    }

    /// <summary>The profile of a sweep: a profile family type.</summary>
    public partial class FamilySymbolProfile
    {
        internal FamilySymbolProfile(FamilySymbol profile) { Profile = profile; }
        public FamilySymbol Profile { get; }
    }

    public static partial class LabelUtils
    {
        /// <summary>The name the host shows for a parameter group.</summary>
        public static string GetLabelFor(BuiltInParameterGroup parameterGroup) => parameterGroup.ToString();
    }
}

namespace Autodesk.Revit.DB.Plumbing
{
    public partial class PipingSystem
    {
        /// <summary>The runs and fittings of the system.</summary>
        public ElementSet PipingNetwork => Network;
    }
}

namespace Autodesk.Revit.DB
{
    public partial class View
    {
        /// <summary>The plane that sketching in the view (model lines, …) draws on.</summary>
        public SketchPlane SketchPlane { get; set; }
    }

    public partial class WallSweep
    {
        internal readonly List<ElementId> HostIds = new List<ElementId>();
        /// <summary>The walls that the sweep runs along.</summary>
        public IList<ElementId> GetHostIds() => HostIds.ToList();
    }
}
