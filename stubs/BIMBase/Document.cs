// Stand-in for the BIMBase platform's .NET SDK (BIMBaseCS), the host program that 058 runs in. Written from 058's
// callers: an in-memory document of objects — each with its key (class id, object id), class name, schema name,
// named values and, for graphic elements, its graphics (solids and polyfaces, see Geometry.cs) — and of storeys in
// storey lists per domain, the objects standing on a storey. The host itself (the platform's modelling) is not
// here: BPHost (stand-in only) is where a test or a starting program builds the document 058 then reads.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text.RegularExpressions;
using BIMBaseCS.BIMCore;
using BIMBaseCS.Core;
using BIMBaseCS.Data;
using BIMBaseCS.Geometry;

namespace BIMBaseCS
{
    public enum BPStatus
    {
        BP_OK = 0,
        Fail = 1
    }

    /// <summary>An object's key in its document: the id of its class and its own id.</summary>
    public partial class BPDataKey
    {
        public long classId;
        public long objectId;

        internal BPDataKey(long classId, long objectId) { this.classId = classId; this.objectId = objectId; }

        /// <summary>The key that getStringValue wrote (the two ids, hexadecimal with 0x, or decimal).</summary>
        public BPDataKey(string value)
        {
            var ids = Regex.Matches(value ?? "", @"0[xX][0-9A-Fa-f]+|\d+");
            if (ids.Count > 0) classId = Parse(ids[0].Value);
            if (ids.Count > 1) objectId = Parse(ids[1].Value);
        }

        private static long Parse(string s)
        {
            return s.StartsWith("0x", StringComparison.OrdinalIgnoreCase)
                ? long.Parse(s.Substring(2), NumberStyles.HexNumber, CultureInfo.InvariantCulture)
                : long.Parse(s, CultureInfo.InvariantCulture);
        }

        public string getStringValue() { return "0x" + classId.ToString("X") + ":0x" + objectId.ToString("X"); }

        public override bool Equals(object obj)
        {
            var k = obj as BPDataKey;
            return k != null && k.classId == classId && k.objectId == objectId;
        }

        public override int GetHashCode() { return classId.GetHashCode() * 31 + objectId.GetHashCode(); }
    }

    /// <summary>
    /// Stand-in only (the platform's own modelling builds the document): what a test or a starting program uses to
    /// make the document that 058 reads — a document made active, storeys, objects with values, and solids.
    /// </summary>
    public static partial class BPHost
    {
        /// <summary>A new empty document, made the application's active document.</summary>
        public static BPDocument NewActiveDocument(string projectFullPathName)
        {
            var doc = new BPDocument { ProjectPath = projectFullPathName ?? "" };
            ApplicationService.BPApplication.singleton().activeDocument = doc;
            return doc;
        }

        /// <summary>A storey added to the storey list of that name in the domain (both made when missing).</summary>
        public static BPStorey AddStorey(BPDocument doc, int domain, string listName, params object[] nameValuePairs)
        {
            var storey = new BPStorey();
            Add(doc, storey, null, nameValuePairs);
            BPStoreyManager mgr;
            if (!doc.StoreyManagers.TryGetValue(domain, out mgr)) doc.StoreyManagers[domain] = mgr = new BPStoreyManager();
            var list = mgr.Lists.Find(l => l.name == listName);
            if (list == null) mgr.Lists.Add(list = new BPStoreyList { name = listName });
            list.Storeys.Add(storey);
            return storey;
        }

        /// <summary>
        /// Adds the object to the document, on the storey (or none), with its class name (its type's name when
        /// empty), its schema name and its values given as name, value, name, value, ….
        /// </summary>
        public static T AddObject<T>(BPDocument doc, T obj, BPStorey storey, string className, string schemaName, params object[] nameValuePairs) where T : BPObject
        {
            if (!string.IsNullOrEmpty(className)) obj.ClassName = className;
            obj.SchemaName = schemaName ?? "";
            return Add(doc, obj, storey, nameValuePairs);
        }

        /// <summary>Graphics added to a graphic element.</summary>
        public static void AddGraphics(BPGraphicElement element, BPGraphics graphics) { element.Graphics.Add(graphics); }

        /// <summary>Graphics made of the solids (IGeSolidBase) and polyfaces (PolyfaceHandle).</summary>
        public static BPGraphics Graphics(params object[] solidsAndPolyfaces)
        {
            var g = new BPGraphics();
            foreach (var o in solidsAndPolyfaces)
            {
                if (!(o is IGeSolidBase) && !(o is PolyfaceHandle)) throw new ArgumentException("a solid or a polyface is wanted", nameof(solidsAndPolyfaces));
                g.Items.Add(o);
            }
            return g;
        }

        /// <summary>A straight curve between two points.</summary>
        public static IGeCurveBase Segment(GePoint3d start, GePoint3d end)
        {
            return IGeCurveBase.createSegment(new GeSegment3d { startPoint = start, endPoint = end });
        }

        /// <summary>A door, window or opening placed in the wall (or none) at the point, of that width and height.</summary>
        public static void Place(Archi.BPArchOpening opening, Archi.BPArchWall wall, GePoint3d origin, double width, double height)
        {
            opening.Wall = wall;
            opening.Origin = origin.Copy();
            opening.Width = width;
            opening.Height = height;
        }

        /// <summary>A wall's centre curve.</summary>
        public static void SetCenterCurve(Archi.BPArchWall wall, IGeCurveBase curve) { wall.CenterCurve = curve; }

        /// <summary>A beam's location line.</summary>
        public static void SetBaseLine(Struct.BPStructBeam beam, IGeCurveBase curve) { beam.BaseLine = curve; }

        /// <summary>The objects the user has selected, in place of the selection.</summary>
        public static void Select(BPDocument doc, params BPObject[] objects)
        {
            doc.selection.Objects.Clear();
            doc.selection.Objects.AddRange(objects);
        }

        /// <summary>The graphics of a pile cap's or an isolated foundation's foundation.</summary>
        public static void SetFoundation(BPGraphicElement element, BPGraphics graphics)
        {
            var cap = element as Struct.BPStructPileCap;
            if (cap != null) cap.Foundation = graphics;
            var iso = element as Struct.BPStructIsolatedFoundation;
            if (iso != null) iso.Foundation = graphics;
        }

        /// <summary>An extrusion of the closed profile (corner points, in order) along the vector.</summary>
        public static IGeSolidBase Extrusion(IList<GePoint3d> profile, GeVec3d vector)
        {
            var info = new GeExtrusionInfo { m_extrusionVector = vector };
            for (int i = 0; i < profile.Count; i++)
                info.m_baseCurve.Curves.Add(IGeCurveBase.createSegment(new GeSegment3d { startPoint = profile[i], endPoint = profile[(i + 1) % profile.Count] }));
            return new ExtrusionSolid(info);
        }

        /// <summary>A polyface of the points and the faces (1-based point indices, each face closed by a 0).</summary>
        public static PolyfaceHandle Polyface(IList<GePoint3d> points, IList<int> faceIndices)
        {
            var mesh = new PolyfaceHandle();
            foreach (var p in points) mesh.Pts.Add(p.Copy());
            mesh.Idx.AddRange(faceIndices);
            return mesh;
        }

        private static T Add<T>(BPDocument doc, T obj, BPStorey storey, object[] nameValuePairs) where T : BPObject
        {
            long classId;
            if (!doc.ClassIds.TryGetValue(obj.className, out classId)) doc.ClassIds[obj.className] = classId = doc.ClassIds.Count + 1;
            obj.Key = new BPDataKey(classId, ++doc.LastObjectId);
            obj.Storey = storey;
            for (int i = 0; i + 1 < (nameValuePairs?.Length ?? 0); i += 2)
                obj.Values[Convert.ToString(nameValuePairs[i], CultureInfo.InvariantCulture)] = new BPValue(nameValuePairs[i + 1]);
            doc.Objects.Add(obj);
            return obj;
        }
    }
}

namespace BIMBaseCS.Data
{
    /// <summary>A value of an object's property: text or a number.</summary>
    public partial class BPValue
    {
        private readonly object value;

        internal BPValue(object value) { this.value = value; }

        public string getString() { return Convert.ToString(value, CultureInfo.InvariantCulture) ?? ""; }

        public double getDouble()
        {
            double d;
            return value is string
                ? (double.TryParse((string)value, NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? d : 0)
                : Convert.ToDouble(value ?? 0, CultureInfo.InvariantCulture);
        }

        public int getInteger() { return (int)Math.Round(getDouble()); }
    }

    /// <summary>An object of the document: its key, class, schema and named values.</summary>
    public partial class BPObject
    {
        internal BPDataKey Key = new BPDataKey(0, 0);
        internal string ClassName;
        internal string SchemaName = "";
        internal BPStorey Storey;
        internal readonly Dictionary<string, BPValue> Values = new Dictionary<string, BPValue>();

        public BPDataKey dataKey { get { return Key; } }
        public long Id { get { return Key.objectId; } }
        public string className { get { return ClassName ?? GetType().Name; } }
        public string schemaName { get { return SchemaName; } }

        /// <summary>The object's name (its value under Tags.TAG_BP_NAME).</summary>
        public string Name
        {
            get
            {
                BPValue v;
                return Values.TryGetValue(Common.Tags.TAG_BP_NAME, out v) ? v.getString() : "";
            }
        }

        /// <summary>The value of that name; Nothing when the object has none. The key is not used.</summary>
        public BPValue getValue(string name, ref string key)
        {
            BPValue v;
            return name != null && Values.TryGetValue(name, out v) ? v : null;
        }
    }

    /// <summary>An object with graphics.</summary>
    public partial class BPGraphicElement : BPObject
    {
        internal readonly List<BPGraphics> Graphics = new List<BPGraphics>();

        /// <summary>The element's graphics; Fail when it has none.</summary>
        public BPStatus getGraphics(ref List<BPGraphics> graphics)
        {
            graphics = new List<BPGraphics>(Graphics);
            return Graphics.Count == 0 ? BPStatus.Fail : BPStatus.BP_OK;
        }
    }

    public static partial class BPGraphicElementUtil
    {
        /// <summary>The keys of the document's graphic elements.</summary>
        public static List<BPDataKey> getAllGraphicElements(BPDocument doc)
        {
            var keys = new List<BPDataKey>();
            foreach (var o in doc.Objects) if (o is BPGraphicElement) keys.Add(o.Key);
            return keys;
        }
    }

    public static partial class BPObjectUtil
    {
        /// <summary>The document's object with that key; Nothing when there is none.</summary>
        public static BPObject getObjFromData(BPDocument doc, BPDataKey key)
        {
            return doc.Objects.Find(o => o.Key.Equals(key));
        }
    }
}

namespace BIMBaseCS.Core
{
    /// <summary>A project: its objects and its storeys (storey managers per domain).</summary>
    public partial class BPDocument
    {
        internal string ProjectPath = "";
        internal long LastObjectId;
        internal readonly List<BPObject> Objects = new List<BPObject>();
        internal readonly Dictionary<string, long> ClassIds = new Dictionary<string, long>();
        internal readonly Dictionary<int, BPStoreyManager> StoreyManagers = new Dictionary<int, BPStoreyManager>();

        /// <summary>The objects the user has selected.</summary>
        public BPSelection selection { get; } = new BPSelection();
    }

    public partial class BPSelection
    {
        internal readonly List<BPObject> Objects = new List<BPObject>();

        public int count { get { return Objects.Count; } }
    }

    /// <summary>A set of geometries: solids and polyfaces.</summary>
    public partial class BPGraphics
    {
        public enum Type
        {
            TypeSolid = 1,
            BP_SOLID = 1,
            Solid = 1,
            TypePFaceHandle = 2,
            BP_POLYFACE = 2
        }

        internal readonly List<object> Items = new List<object>();

        public int size() { return Items.Count; }

        public Type getType(int index) { return Items[index] is PolyfaceHandle ? Type.TypePFaceHandle : Type.TypeSolid; }

        public IGeSolidBase getAsSolid(int index) { return Items[index] as IGeSolidBase; }

        public PolyfaceHandle getAsPolyface(int index) { return Items[index] as PolyfaceHandle; }

        public void addSolid(IGeSolidBase solid) { Items.Add(solid); }

        /// <summary>The box around all the geometries.</summary>
        public GeRange3d range
        {
            get
            {
                var pts = new List<GePoint3d>();
                foreach (var m in Meshes()) pts.AddRange(m.Pts);
                return GeRange3d.Of(pts);
            }
        }

        internal List<PolyfaceHandle> Meshes()
        {
            var list = new List<PolyfaceHandle>();
            foreach (var o in Items) list.Add(o as PolyfaceHandle ?? ((IGeSolidBase)o).Mesh());
            return list;
        }
    }

    public static partial class BPGraphicUtil
    {
        /// <summary>The volume of all the geometries together (each closed mesh's own volume, added).</summary>
        public static double getGraphicsVolume(BPGraphics graphics)
        {
            double v = 0;
            foreach (var m in graphics.Meshes()) v += m.Volume();
            return v;
        }
    }
}

namespace BIMBaseCS.SolidCore
{
    public static partial class BPMeshMeans
    {
        /// <summary>Each geometry as a polyface mesh (the tolerance is not used: the stand-in's faces are flat).</summary>
        public static List<PolyfaceHandle> convertToMesh(BPGraphics graphics, double tolerance) { return graphics.Meshes(); }
    }
}

namespace BIMBaseCS.BIMCore
{
    public partial class BPStorey : BPObject { }

    /// <summary>Storeys under one name (a standard).</summary>
    public partial class BPStoreyList
    {
        internal readonly List<BPStorey> Storeys = new List<BPStorey>();

        public string name = "";

        public List<BPStorey> GetStoreys() { return new List<BPStorey>(Storeys); }
    }

    /// <summary>The storey lists of one domain of the active document.</summary>
    public partial class BPStoreyManager
    {
        internal readonly List<BPStoreyList> Lists = new List<BPStoreyList>();

        /// <summary>The active document's manager of that domain (an empty one when the document has none).</summary>
        public static BPStoreyManager getStoreyManagerByDomain(int domain)
        {
            var doc = ApplicationService.BPApplication.singleton().activeDocument;
            BPStoreyManager mgr;
            return doc != null && doc.StoreyManagers.TryGetValue(domain, out mgr) ? mgr : new BPStoreyManager();
        }

        public List<BPStoreyList> GetStoreyLists() { return new List<BPStoreyList>(Lists); }
    }
}

namespace BIMBaseCS.Archi
{
    /// <summary>An element placed at a point in a wall (doors, windows, openings), of a width and a height.</summary>
    public partial class BPArchOpening : BPGraphicElement
    {
        internal GePoint3d Origin = new GePoint3d();
        internal BPArchWall Wall;

        public double Width { get; internal set; }
        public double Height { get; internal set; }

        public GePoint3d getPlacementOrigin() { return Origin.Copy(); }

        /// <summary>The wall the element stands in (Nothing, and Fail, when none).</summary>
        public BPStatus getRelationWall(ref BPArchWall wall)
        {
            wall = Wall;
            return Wall == null ? BPStatus.Fail : BPStatus.BP_OK;
        }

        /// <summary>The centre curve of the wall the element stands in (left as it is, and Fail, when none).</summary>
        public BPStatus getRelationWallCenterCurve(ref IGeCurveBase curve)
        {
            if (Wall == null || Wall.CenterCurve == null) return BPStatus.Fail;
            curve = Wall.CenterCurve;
            return BPStatus.BP_OK;
        }
    }

    public partial class BPArchDoor : BPArchOpening { }

    public partial class BPArchWindow : BPArchOpening { }

    public partial class BPArchWall : BPGraphicElement
    {
        internal IGeCurveBase CenterCurve;
    }
}

namespace BIMBaseCS.Struct
{
    public partial class BPStructBeam : BPGraphicElement
    {
        /// <summary>The beam's location line.</summary>
        public IGeCurveBase BaseLine { get; internal set; }
    }

    /// <summary>A pile cap; its foundation's graphics are kept apart from its own.</summary>
    public partial class BPStructPileCap : BPGraphicElement
    {
        internal BPGraphics Foundation;

        public BPGraphics getFoundation() { return Foundation; }
    }

    public partial class BPStructIsolatedFoundation : BPGraphicElement
    {
        internal BPGraphics Foundation;

        public BPGraphics getFoundation() { return Foundation; }
    }

    public static partial class SturctPublicFunc
    {
        /// <summary>The keys of the active document's objects that stand on the storey.</summary>
        public static List<BPDataKey> getKeysOfStorey(BPStorey storey)
        {
            var keys = new List<BPDataKey>();
            var doc = ApplicationService.BPApplication.singleton().activeDocument;
            if (doc != null) foreach (var o in doc.Objects) if (o.Storey == storey) keys.Add(o.Key);
            return keys;
        }
    }
}

namespace BIMBaseCS.Common
{
    /// <summary>The names under which objects keep their name and storey number.</summary>
    public static partial class Tags
    {
        public const string TAG_BP_NAME = "BP_NAME";
        public const string TAG_BP_STOREY_NUM = "BP_STOREY_NUM";
        public const string TAG_BP_STOREY_ABSOLUTE_NUM = "BP_STOREY_ABSOLUTE_NUM";
    }
}

namespace BIMBaseCS.ApplicationService
{
    /// <summary>The host application: one per process, with the open project as its active document.</summary>
    public partial class BPApplication
    {
        private static readonly BPApplication instance = new BPApplication();

        public static BPApplication singleton() { return instance; }

        /// <summary>The open project (Nothing until the host opens one, see BPHost).</summary>
        public BPDocument activeDocument
        {
            get { return instance.document; }
            internal set { instance.document = value; }
        }

        private BPDocument document;

        public string getCurOpenProjectFullPathName()
        {
            return activeDocument == null ? "" : activeDocument.ProjectPath;
        }
    }
}
