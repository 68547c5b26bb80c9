// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 069 CADIntoLibIxreVik calls: a face's triangulation, whether a connector's run is still in the document, the
// transaction's modal-failure flag, the routing preferences (fitting rules) of a run type, pipe segments, a new pipe,
// a face's parameter box and derivatives, the parameter bindings and shared-parameter file name it reads and sets, a
// host's bottom faces, an instance's type geometry and a filled region's geometry (069's area cut and merge read its
// face).
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public abstract partial class Face
    {
        /// <summary>The face as triangles: a fan from the first corner of its outer loop (flat faces are convex
        /// or star-shaped from that corner here); a cylindrical face gives its own bands.</summary>
        public Mesh Triangulate()
        {
            if (this is CylindricalFace c) return c.Triangulate();
            var pts = this is PlanarFace pf ? pf.Vertices
                : Loops.Items.Count > 0 ? Loops.Items[0].Items.Select(e => e.P0).ToList() : new List<XYZ>();
            var m = new Mesh();
            for (int i = 1; i + 1 < pts.Count; i++) m.Points.AddRange(new[] { pts[0], pts[i], pts[i + 1] });
            return m;
        }

        /// <summary>How the curve meets the face (Overlap when it crosses it).</summary>
        public SetComparisonResult Intersect(Curve curve) => Intersect(curve, out _);

        /// <summary>The face at the point: Origin on it, BasisX and BasisY its tangents along U and V (central
        /// differences of Evaluate), BasisZ its normal; none normalized.</summary>
        public Transform ComputeDerivatives(UV point)
        {
            const double h = 1e-6;
            var t = Transform.Identity;
            t.Origin = Evaluate(point);
            t.BasisX = (Evaluate(new UV(point.U + h, point.V)) - Evaluate(new UV(point.U - h, point.V))) / (2 * h);
            t.BasisY = (Evaluate(new UV(point.U, point.V + h)) - Evaluate(new UV(point.U, point.V - h))) / (2 * h);
            t.BasisZ = ComputeNormal(point);
            return t;
        }
    }

    public partial class Connector
    {
        /// <summary>False once the run or fitting that owns the connector is gone with its document.</summary>
        public bool IsValidObject => Owner != null && Owner.IsValidObject;
    }

    public partial class FailureHandlingOptions
    {
        internal bool ForcedModalHandling = true;
        public FailureHandlingOptions SetForcedModalHandling(bool forcedModal) { ForcedModalHandling = forcedModal; return this; }
    }

    public enum RoutingPreferenceRuleGroupType
    {
        Undefined = -1, Segments = 0, Elbows = 1, Junctions = 2, Crosses = 3, Transitions = 4, Unions = 5,
        MechanicalJoints = 6, TransitionsRectangularToRound = 7, TransitionsRectangularToOval = 8, TransitionsOvalToRound = 9, Caps = 10
    }

    /// <summary>A size range that a rule applies to.</summary>
    public partial class PrimarySizeCriterion
    {
        public PrimarySizeCriterion(double minimumSize, double maximumSize) { MinimumSize = minimumSize; MaximumSize = maximumSize; }
        public double MinimumSize { get; set; }
        public double MaximumSize { get; set; }
    }

    /// <summary>One fitting or segment rule: the part type it uses and the sizes it applies to.</summary>
    public partial class RoutingPreferenceRule
    {
        internal readonly List<PrimarySizeCriterion> Criteria = new List<PrimarySizeCriterion>();
        public RoutingPreferenceRule(ElementId meppartId, string description) { MEPPartId = meppartId; Description = description; }
        public ElementId MEPPartId { get; }
        public string Description { get; }
        public int NumberOfCriteria => Criteria.Count;
        public void AddCriterion(PrimarySizeCriterion criterion) => Criteria.Add(criterion);
    }

    /// <summary>The rules of a run type, in order within each group.</summary>
    public partial class RoutingPreferenceManager
    {
        internal readonly Dictionary<RoutingPreferenceRuleGroupType, List<RoutingPreferenceRule>> Groups =
            new Dictionary<RoutingPreferenceRuleGroupType, List<RoutingPreferenceRule>>();
        private List<RoutingPreferenceRule> Group(RoutingPreferenceRuleGroupType g) =>
            Groups.TryGetValue(g, out var l) ? l : (Groups[g] = new List<RoutingPreferenceRule>());
        public int GetNumberOfRules(RoutingPreferenceRuleGroupType groupType) => Group(groupType).Count;
        public RoutingPreferenceRule GetRule(RoutingPreferenceRuleGroupType groupType, int index) => Group(groupType)[index];
        public void AddRule(RoutingPreferenceRuleGroupType groupType, RoutingPreferenceRule rule, int index) =>
            Group(groupType).Insert(System.Math.Max(0, System.Math.Min(index, Group(groupType).Count)), rule);
        public void AddRule(RoutingPreferenceRuleGroupType groupType, RoutingPreferenceRule rule) => Group(groupType).Add(rule);
        public void RemoveRule(RoutingPreferenceRuleGroupType groupType, int index) => Group(groupType).RemoveAt(index);
    }

    public partial class Connector
    {
        /// <summary>The connectors of the run or fitting that owns this one.</summary>
        public ConnectorManager ConnectorManager => (Owner as MEPCurve)?.ConnectorManager ?? (Owner as FamilyInstance)?.MEPModel?.ConnectorManager;
    }

    /// <summary>The type of a run (pipe, duct, cable tray): its routing preferences.</summary>
    public partial class MEPCurveType : ElementType
    {
        internal MEPCurveType(BuiltInCategory category) : base(category) { }
        public RoutingPreferenceManager RoutingPreferenceManager { get; } = new RoutingPreferenceManager();
    }

    /// <summary>A segment of pipe (material and sizes) that pipe types' rules name.</summary>
    public partial class Segment : Element
    {
        internal Segment() : base(BuiltInCategory.INVALID) { }
    }

    public partial class PipeSegment : Segment { }

    public partial class UV
    {
        public static UV operator +(UV a, UV b) => new UV(a.U + b.U, a.V + b.V);
        public static UV operator /(UV a, double d) => new UV(a.U / d, a.V / d);
    }

    public partial class PlanarFace
    {
        /// <summary>The face's extent in its own UV coordinates (lengths along XVector and YVector from Origin).</summary>
        public BoundingBoxUV GetBoundingBox()
        {
            var uv = Vertices.Select(v => { var d = v - Origin; return (u: d.DotProduct(XVector), v: d.DotProduct(YVector)); }).ToList();
            return new BoundingBoxUV(uv.Min(p => p.u), uv.Min(p => p.v), uv.Max(p => p.u), uv.Max(p => p.v));
        }
    }

    public partial class InstanceBinding : ElementBinding { }

    public partial class BindingMap
    {
        /// <summary>The binding of the definition; null when it is not bound.</summary>
        public Binding Item(Definition key) => Items.FirstOrDefault(i => i.Key == key).Value;
        /// <summary>Binds the definition (false when it is bound already).</summary>
        public bool Insert(Definition key, Binding item, BuiltInParameterGroup parameterGroup)
        {
            if (key == null || item == null || Items.Any(i => i.Key == key)) return false;
            Items.Add(new KeyValuePair<Definition, Binding>(key, item));
            return true;
        }
        /// <summary>Binds the definition anew with the item (false when it is not bound: Insert binds it).</summary>
        public bool ReInsert(Definition key, Binding item, BuiltInParameterGroup parameterGroup)
        {
            int i = Items.FindIndex(p => p.Key == key);
            if (item == null || i < 0) return false;
            Items[i] = new KeyValuePair<Definition, Binding>(key, item);
            return true;
        }
    }

    public static partial class HostObjectUtils
    {
        /// <summary>References to the bottom faces of the host (the faces of its body that face down).</summary>
        public static IList<Reference> GetBottomFaces(HostObject hostObject)
        {
            if (hostObject == null) throw new Exceptions.ArgumentNullException(nameof(hostObject));
            var result = new List<Reference>();
            foreach (var solid in hostObject.BuildGeometry().OfType<Solid>())
                foreach (var face in solid.FaceList.Where(f => f.FaceNormal.Z < -1e-6))
                {
                    var r = new Reference(hostObject) { Target = face, ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_SURFACE };
                    face.Reference = r;
                    result.Add(r);
                }
            return result;
        }
    }

    public partial class GeometryInstance
    {
        /// <summary>The type's geometry in its own coordinates.</summary>
        public GeometryElement GetSymbolGeometry() => SymbolGeometry;
    }

    public partial class Categories
    {
        public Category Item(BuiltInCategory categoryId) => get_Item(categoryId);
    }

    public partial class FilledRegion
    {
        /// <summary>The region's geometry as the host gives it: a flat face on its outline (the first loop), with a
        /// reference to it. The stand-in's faces are single polygons, so the region's holes are not in it.</summary>
        internal override IEnumerable<GeometryObject> BuildGeometry()
        {
            if (Boundaries.Count == 0) yield break;
            var solid = new Solid(new List<IList<XYZ>> { Solid.Outline(Boundaries[0]) });
            foreach (var face in solid.FaceList)
                face.Reference = new Reference(this) { Target = face, ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_SURFACE };
            yield return solid;
        }
    }

    /// <summary>Whether a string can name an object: not empty, and none of the characters that names may not hold.</summary>
    public static class NamingUtils
    {
        public static bool IsValidName(string name) => !string.IsNullOrEmpty(name) && name.IndexOfAny("\\:{}[]|;<>?`~".ToCharArray()) < 0;
    }
}

namespace Autodesk.Revit.DB.Plumbing
{
    public partial class Pipe
    {
        /// <summary>A new pipe between the points on the level, of the pipe type and the piping system type.</summary>
        public static Pipe Create(Document document, ElementId systemTypeId, ElementId pipeTypeId, ElementId levelId, XYZ startPoint, XYZ endPoint)
        {
            var pipe = new Pipe(Line.CreateBound(startPoint, endPoint)) { SystemTypeId = systemTypeId };
            pipe.LoadTypeId(pipeTypeId);
            pipe.LoadLevel(levelId);
            pipe.BindShownSizeNames(document);
            return document.Add(pipe);
        }
        internal ElementId SystemTypeId;
    }
}

namespace Autodesk.Revit.ApplicationServices
{
    public partial class Application
    {
        /// <summary>The path of the shared parameter file that the add-ins set.</summary>
        public string SharedParametersFilename { get; set; } = "";
    }
}
