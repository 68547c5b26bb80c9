// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The element base and the plain elements: levels, grids, views, text, data storage, groups, project information.
// Named indexed properties (Parameter, Geometry, BoundingBox) come in both forms: e.Parameter(x) for Visual Basic
// and e.get_Parameter(x) for C# and Visual Basic.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class Element
    {
        internal ParameterStore Params = new ParameterStore();
        private string _name = "";
        private ElementId _typeId = ElementId.InvalidElementId;

        internal Element(BuiltInCategory category) { Category = Category.Of(category); }

        public Document Document { get; internal set; }
        public ElementId Id { get; internal set; } = ElementId.InvalidElementId;
        public string UniqueId { get; internal set; }
        public Category Category { get; internal set; }
        public virtual ElementId LevelId => ElementId.InvalidElementId;
        public ElementId OwnerViewId { get; internal set; } = ElementId.InvalidElementId;
        public Location Location { get; internal set; }

        public virtual string Name
        {
            get => _name;
            set { var old = _name; Document?.Journal(() => _name = old); _name = value; }
        }
        internal void LoadName(string name) => _name = name;

        public ElementId GetTypeId() => _typeId;
        public ElementId ChangeTypeId(ElementId typeId)
        {
            var old = _typeId; Document?.Journal(() => _typeId = old); _typeId = typeId;
            return typeId;
        }
        internal void LoadTypeId(ElementId typeId) => _typeId = typeId;

        // --- parameters
        public ParameterSet Parameters { get { var s = new ParameterSet(); s.Items.AddRange(Params.Items); return s; } }
        public Parameter LookupParameter(string name) => Params.Find(name);
        public Parameter get_Parameter(BuiltInParameter parameterId) => Params.Find(parameterId);
        public Parameter Parameter(BuiltInParameter parameterId) => Params.Find(parameterId);
        /// <summary>The by-name form of releases before 2015.</summary>
        public Parameter get_Parameter(string name) => Params.Find(name);
        public Parameter Parameter(string name) => Params.Find(name);

        /// <summary>Adds a parameter of the program's own (by name), or replaces one of the same name.</summary>
        internal Parameter AddParameter(string name, StorageType storage, ParameterType type, object value) =>
            Params.Add(new Parameter(this, name, BuiltInParameter.INVALID, storage, type, value));
        internal Parameter AddBuiltIn(BuiltInParameter bip, StorageType storage, ParameterType type, object value,
                                      bool readOnly = false, Func<object> get = null, Action<object> set = null) =>
            Params.Add(new Parameter(this, bip.ToString(), bip, storage, type, value, readOnly, get, set));
        internal double DoubleOf(BuiltInParameter bip, double fallback = 0) => Params.Find(bip)?.AsDouble() ?? fallback;
        internal ElementId IdOf(BuiltInParameter bip) => Params.Find(bip)?.AsElementId() ?? ElementId.InvalidElementId;

        // --- geometry
        /// <summary>The element's geometry objects in model coordinates (solids for bodies, curves for lines).</summary>
        internal virtual IEnumerable<GeometryObject> BuildGeometry() => Enumerable.Empty<GeometryObject>();

        public GeometryElement get_Geometry(Options options)
        {
            var items = BuildGeometry().ToList();
            if (options != null && options.ComputeReferences) // with references, as dimensions and spot elevations need
                foreach (var f in items.OfType<Solid>().SelectMany(s => s.FaceList).Where(f => f.Reference == null)) f.Reference = new Reference(this) { Target = f, ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_SURFACE };
            return items.Count == 0 ? null : new GeometryElement(items);
        }
        public GeometryElement Geometry(Options options) => get_Geometry(options);

        /// <summary>The box round the element's geometry in model coordinates; null for an element without extent.</summary>
        public BoundingBoxXYZ get_BoundingBox(View view) => BoundingBoxXYZ.Of(ExtentPoints());
        public BoundingBoxXYZ BoundingBox(View view) => get_BoundingBox(view);

        internal virtual IEnumerable<XYZ> ExtentPoints()
        {
            foreach (var g in BuildGeometry())
            {
                if (g is Solid s) foreach (var p in s.Vertices) yield return p;
                else if (g is Curve c) foreach (var p in c.Tessellate()) yield return p;
            }
        }

        /// <summary>Whether deleting element <paramref name="id"/> deletes this one too.</summary>
        internal virtual bool DependsOn(ElementId id) => _typeId == id || LevelId == id;
    }

    public partial class ElementType : Element
    {
        internal ElementType(BuiltInCategory category) : base(category)
        {
            AddBuiltIn(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM, StorageType.String, ParameterType.Text, "", readOnly: true, get: () => FamilyName);
            AddBuiltIn(BuiltInParameter.ELEM_FAMILY_PARAM, StorageType.String, ParameterType.Text, "", readOnly: true, get: () => FamilyName);
            BindTypeNames();   // Elements.TypeNames.cs
        }

        /// <summary>A copy of this type, with its parameters, under a new name.</summary>
        public ElementType Duplicate(string name)
        {
            if (Document.Elements.Values.OfType<ElementType>().Any(t => t.GetType() == GetType() && t.Name == name))
                throw new Exceptions.ArgumentException("The name is already in use.");
            var copy = (ElementType)CloneShallow();
            copy.CopyStateFrom(this);
            copy.LoadName(name);
            return Document.Add(copy);
        }
    }

    public partial class Element
    {
        internal Element CloneShallow() => (Element)MemberwiseClone();

        /// <summary>After <see cref="CloneShallow"/>: own parameters, location and storage with the same values.</summary>
        internal virtual void CopyStateFrom(Element source)
        {
            UniqueId = null;
            Document = null;
            Params = new ParameterStore();
            if (source.Location is LocationPoint lp) Location = new LocationPoint(lp.Point, lp.Rotation) { Owner = this };
            else if (source.Location is LocationCurve lc) Location = new LocationCurve(lc.Curve) { Owner = this };
            foreach (var p in source.Params.Items)
                if (p.BuiltIn == BuiltInParameter.INVALID)
                    Params.Add(new Parameter(this, p.Definition.Name, BuiltInParameter.INVALID, p.StorageType, p.Definition.ParameterType, p.Value));
            BindParameters();
            foreach (var p in source.Params.Items)
                if (p.BuiltIn != BuiltInParameter.INVALID && Params.Find(p.BuiltIn) == null)
                    Params.Add(new Parameter(this, p.Definition.Name, p.BuiltIn, p.StorageType, p.Definition.ParameterType, p.Value, p.IsReadOnly));
                else if (p.BuiltIn != BuiltInParameter.INVALID && !p.IsReadOnly) Params.Find(p.BuiltIn).Load(p.Value);
            Entities = source.Entities.ToDictionary(kv => kv.Key, kv => kv.Value.Copy());
        }

        /// <summary>Creates the built-in parameters that show the element's own state (overridden per kind).</summary>
        internal virtual void BindParameters() { }
    }

    public abstract partial class Location
    {
        internal Element Owner;
    }

    public partial class LocationPoint : Location
    {
        private XYZ _point;
        private double _rotation;
        internal LocationPoint(XYZ point, double rotation = 0) { _point = point; _rotation = rotation; }
        public XYZ Point
        {
            get => _point;
            set { var old = _point; Owner?.Document?.Journal(() => _point = old); _point = value; }
        }
        /// <summary>Turn about the vertical, radians.</summary>
        public double Rotation => _rotation;
        internal void Turn(double angle) { var old = _rotation; Owner?.Document?.Journal(() => _rotation = old); _rotation += angle; }
    }

    public partial class LocationCurve : Location
    {
        private Curve _curve;
        internal LocationCurve(Curve curve) { _curve = curve; }
        public Curve Curve
        {
            get => _curve;
            set { var old = _curve; Owner?.Document?.Journal(() => _curve = old); _curve = value; }
        }
    }

    public partial class Level : Element
    {
        private double _elevation;
        internal Level() : base(BuiltInCategory.OST_Levels) { BindParameters(); }

        public double Elevation
        {
            get => _elevation;
            set { var old = _elevation; Document?.Journal(() => _elevation = old); _elevation = value; }
        }
        internal void LoadElevation(double e) => _elevation = e;
        internal override void BindParameters()
        {
            AddBuiltIn(BuiltInParameter.LEVEL_ELEV, StorageType.Double, ParameterType.Length, null, false,
                       () => Elevation, v => Elevation = (double)v);
            AddBuiltIn(BuiltInParameter.LEVEL_IS_BUILDING_STORY, StorageType.Integer, ParameterType.YesNo, 1);
        }

        public static Level Create(Document document, double elevation)
        {
            var n = document.Elements.Values.OfType<Level>().Count() + 1;
            while (document.Elements.Values.OfType<Level>().Any(l => l.Name == "Level " + n)) n++;
            var level = new Level();
            level.LoadName("Level " + n);
            level._elevation = elevation;
            return document.Add(level);
        }

        public Reference GetPlaneReference() => new Reference(this);
        /// <summary>The property form of releases before 2016.</summary>
        public Reference PlaneReference => GetPlaneReference();
        internal override bool DependsOn(ElementId id) => false;
    }

    /// <summary>A grid line, straight or arced, with a bottom and top elevation.</summary>
    public partial class Grid : Element
    {
        private double _bottom, _top;
        internal Grid(Curve curve) : base(BuiltInCategory.OST_Grids) { Curve = curve; }
        public Curve Curve { get; internal set; }
        internal double Bottom => _bottom;
        internal double Top => _top;

        public static Grid Create(Document document, Line line) => Make(document, line);
        public static Grid Create(Document document, Arc arc) => Make(document, arc);

        /// <summary>A new grid is numbered after the grids there are, and spans the levels there are.</summary>
        internal static Grid Make(Document document, Curve curve)
        {
            var grid = new Grid(curve);
            var n = document.Elements.Values.OfType<Grid>().Count() + 1;
            while (document.Elements.Values.OfType<Grid>().Any(g => g.Name == n.ToString())) n++;
            grid.LoadName(n.ToString());
            grid.LoadExtents(curve.GetEndPoint(0).Z, curve.GetEndPoint(0).Z);
            document.Add(grid);
            grid.SpanLevels(false);
            return grid;
        }

        internal void LoadExtents(double bottom, double top) { _bottom = bottom; _top = top; }

        public void SetVerticalExtents(double bottom, double top)
        {
            if (bottom >= top) throw new Exceptions.ArgumentException("The bottom must lie below the top.");
            var (b, t) = (_bottom, _top);
            Document.Journal(() => { _bottom = b; _top = t; });
            _bottom = bottom; _top = top;
        }

        /// <summary>Stretches the grid from the lowest to the highest level of the document.</summary>
        public void Maximize3DExtents() => SpanLevels(true);
        /// <summary>The form of releases before 2016.</summary>
        public void ExtendToAllLevels() => SpanLevels(true);

        /// <summary>From the lowest to the highest level; <paramref name="widen"/> keeps what lies beyond them.</summary>
        private void SpanLevels(bool widen)
        {
            var levels = Document.Elements.Values.OfType<Level>().Select(l => l.Elevation).ToList();
            if (levels.Count == 0) return;
            if (!widen) { _bottom = levels.Min(); _top = levels.Max(); return; }
            var (b, t) = (_bottom, _top);
            Document.Journal(() => { _bottom = b; _top = t; });
            _bottom = Math.Min(levels.Min(), _bottom);
            _top = Math.Max(levels.Max(), _top);
        }

        internal override IEnumerable<GeometryObject> BuildGeometry() { yield return Curve; }
        internal override IEnumerable<XYZ> ExtentPoints()
        {
            foreach (var p in Curve.Tessellate()) { yield return new XYZ(p.X, p.Y, _bottom); yield return new XYZ(p.X, p.Y, _top); }
        }
    }

    public partial class ProjectInfo : Element
    {
        internal ProjectInfo() : base(BuiltInCategory.OST_ProjectInformation) { }
    }

    /// <summary>An element that holds only extensible-storage data.</summary>
    public partial class DataStorage : Element
    {
        internal DataStorage() : base(BuiltInCategory.INVALID) { }
        public static DataStorage Create(Document document) => document.Add(new DataStorage());
    }

    public partial class GroupType : ElementType
    {
        internal GroupType() : base(BuiltInCategory.OST_IOSModelGroups) { }
    }

    public partial class Group : Element
    {
        internal readonly List<ElementId> Members = new List<ElementId>();
        internal Group() : base(BuiltInCategory.OST_IOSModelGroups) { }
        public IList<ElementId> GetMemberIds() => Members.ToList();
    }

    public enum ViewFamily { Invalid = 0, FloorPlan = 1, CeilingPlan = 2, Elevation = 3, Section = 4, ThreeDimensional = 5, StructuralPlan = 6 }

    public partial class View : Element
    {
        internal readonly HashSet<int> HiddenCategories = new HashSet<int>();
        internal View() : base(BuiltInCategory.OST_Views) { BindScaleParameter(); }
        public bool CanBePrinted => true;

        /// <summary>Shows or hides a category in this view.</summary>
        public void SetVisibility(Category category, bool visible)
        {
            var id = category.Id.IntegerValue;
            var was = !HiddenCategories.Contains(id);
            Document.Journal(() => { if (was) HiddenCategories.Remove(id); else HiddenCategories.Add(id); });
            if (visible) HiddenCategories.Remove(id); else HiddenCategories.Add(id);
        }
    }

    public partial class ViewPlan : View
    {
        internal ViewPlan(Level level) { GenLevel = level; }
        public Level GenLevel { get; }
        internal override bool DependsOn(ElementId id) => base.DependsOn(id) || GenLevel?.Id == id;
    }

    public partial class ViewFamilyType : ElementType
    {
        internal ViewFamilyType(ViewFamily family) : base(BuiltInCategory.INVALID) { ViewFamily = family; }
        public ViewFamily ViewFamily { get; }
    }

    public enum TextAlignFlags { TEF_ALIGN_LEFT = 64, TEF_ALIGN_RIGHT = 128, TEF_ALIGN_CENTER = 256, TEF_ALIGN_TOP = 512, TEF_ALIGN_BOTTOM = 1024, TEF_ALIGN_MIDDLE = 2048 }
    public enum HorizontalTextAlignment { Left = 0, Center = 1, Right = 2 }

    public partial class TextNoteType : ElementType
    {
        internal TextNoteType() : base(BuiltInCategory.OST_TextNotes) { }
    }

    public partial class TextNoteOptions
    {
        public TextNoteOptions() { }
        public TextNoteOptions(ElementId typeId) { TypeId = typeId; }
        public ElementId TypeId { get; set; } = ElementId.InvalidElementId;
        public double Rotation { get; set; }
        public HorizontalTextAlignment HorizontalAlignment { get; set; } = HorizontalTextAlignment.Left;
    }

    public partial class TextElement : Element
    {
        internal TextElement() : base(BuiltInCategory.OST_TextNotes) { }
        private string _text = "";
        public string Text
        {
            get => _text;
            set { var old = _text; Document?.Journal(() => _text = old); _text = value; }
        }
        internal void LoadText(string text) => _text = text;
        public XYZ Coord => ((LocationPoint)Location).Point;
    }

    public partial class TextNote : TextElement
    {
        internal HorizontalTextAlignment Alignment;

        /// <summary>A note in view <paramref name="viewId"/>; the options give its type, turn and alignment.</summary>
        public static TextNote Create(Document document, ElementId viewId, XYZ position, string text, TextNoteOptions options)
        {
            if (!(document.GetElement(viewId) is View)) throw new Exceptions.ArgumentException("The view id is not a view.");
            var typeId = options.TypeId;
            if (!(document.GetElement(typeId) is TextNoteType))
                typeId = document.Elements.Values.OfType<TextNoteType>().FirstOrDefault()?.Id
                         ?? throw new Exceptions.ArgumentException("The document has no text note type.");
            var note = new TextNote { OwnerViewId = viewId, Alignment = options.HorizontalAlignment };
            note.Location = new LocationPoint(position, options.Rotation) { Owner = note };
            note.LoadText(text);
            note.LoadTypeId(typeId);
            return document.Add(note);
        }

        /// <summary>The type-object form of releases before 2016.</summary>
        public TextNoteType TextNoteType
        {
            get => (TextNoteType)Document.GetElement(GetTypeId());
            set => ChangeTypeId(value.Id);
        }
        internal override bool DependsOn(ElementId id) => base.DependsOn(id) || OwnerViewId == id;
    }

    public partial class ReferencePlane : Element
    {
        private readonly XYZ _bubbleEnd, _freeEnd, _cutVec;
        internal ReferencePlane(XYZ bubbleEnd, XYZ freeEnd, XYZ cutVec) : base(BuiltInCategory.OST_ReferencePlanes)
        { _bubbleEnd = bubbleEnd; _freeEnd = freeEnd; _cutVec = cutVec; }
        public Plane GetPlane() => new Plane((_freeEnd - _bubbleEnd).Normalize(), _cutVec.Normalize(), _bubbleEnd);
        /// <summary>The property form of releases before 2016.</summary>
        public Plane Plane => GetPlane();
    }

    public enum TagMode { TM_ADDBY_CATEGORY = 0, TM_ADDBY_MULTICATEGORY = 1, TM_ADDBY_MATERIAL = 2 }
    public enum TagOrientation { Horizontal = 0, Vertical = 1 }

    /// <summary>A tag of one element in one view.</summary>
    public partial class IndependentTag : Element
    {
        internal IndependentTag(ElementId tagged, XYZ head, bool leader, TagOrientation orientation) : base(BuiltInCategory.OST_GenericAnnotation)
        { TaggedLocalElementId = tagged; TagHeadPosition = head; HasLeader = leader; TagOrientation = orientation; }
        public readonly ElementId TaggedLocalElementId;
        public XYZ TagHeadPosition { get; set; }
        public bool HasLeader { get; set; }
        public TagOrientation TagOrientation { get; set; }
        internal override bool DependsOn(ElementId id) => base.DependsOn(id) || OwnerViewId == id || TaggedLocalElementId == id;
    }

    public partial class Color
    {
        public Color(byte red, byte green, byte blue) { Red = red; Green = green; Blue = blue; }
        public byte Red { get; }
        public byte Green { get; }
        public byte Blue { get; }
    }

    /// <summary>Overrides of how elements show in a view; a plain value holder.</summary>
    public partial class OverrideGraphicSettings
    {
        public Color CutFillColor { get; private set; }
        public Color ProjectionFillColor { get; private set; }
        public ElementId ProjectionFillPatternId { get; private set; } = ElementId.InvalidElementId;
        public ElementId CutFillPatternId { get; private set; } = ElementId.InvalidElementId;
        public OverrideGraphicSettings SetCutFillColor(Color color) { CutFillColor = color; return this; }
        public OverrideGraphicSettings SetProjectionFillColor(Color color) { ProjectionFillColor = color; return this; }
        public OverrideGraphicSettings SetProjectionFillPatternId(ElementId id) { ProjectionFillPatternId = id; return this; }
        public OverrideGraphicSettings SetCutFillPatternId(ElementId id) { CutFillPatternId = id; return this; }
    }

    public enum FilledRegionBackground { Transparent = 0, Opaque = 1 }

    public partial class FilledRegionType : ElementType
    {
        internal FilledRegionType() : base(BuiltInCategory.OST_FilledRegion) { }
        private FilledRegionBackground _background;
        private Color _color = new Color(0, 0, 0);
        private ElementId _fillPatternId = ElementId.InvalidElementId;
        public FilledRegionBackground Background { get => _background; set { var o = _background; Document?.Journal(() => _background = o); _background = value; } }
        public Color Color { get => _color; set { var o = _color; Document?.Journal(() => _color = o); _color = value; } }
        public ElementId FillPatternId { get => _fillPatternId; set { var o = _fillPatternId; Document?.Journal(() => _fillPatternId = o); _fillPatternId = value; } }
    }

    /// <summary>What a model file says about itself, read without opening it.</summary>
    public partial class BasicFileInfo
    {
        private BasicFileInfo(string version) { SavedInVersion = version; }
        public string SavedInVersion { get; }
        public static BasicFileInfo Extract(string file) => new BasicFileInfo(ModelFile.ReadVersion(file));
    }

    /// <summary>One side of a room's boundary: a curve and the element that makes it.</summary>
    public partial class BoundarySegment
    {
        private readonly Document _doc;
        private readonly Curve _curve;
        internal BoundarySegment(Document doc, Curve curve, ElementId elementId) { _doc = doc; _curve = curve; ElementId = elementId; }
        public Curve GetCurve() => _curve;
        public ElementId ElementId { get; }
        /// <summary>The forms of releases before 2016.</summary>
        public Curve Curve => _curve;
        public Element Element => _doc.GetElement(ElementId);
    }
}
