// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 066 CxFmRevitBase, 001 CxFmRevitLib and 030's CreateDetailElement call: making walls, beams on a line, hosted
// and face-based instances; the family name of a type and the layers of wall and floor types; mirroring; wall end
// joins; view kinds (plans, sections and elevations with their crop box, 3D views), grid types; family type
// parameters; and making a family from a family template (a model file): an extrusion on a sketch plane, types
// and length parameters of the family, which become the loaded family's types.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

namespace Autodesk.Revit.DB
{
    // ---------------------------------------------------------------- types: family names and layers
    public partial class ElementType
    {
        /// <summary>The family the type belongs to: a loadable family's name, or the system family as the host
        /// names it in its Chinese edition (基本墙, 楼板, 基础底板).</summary>
        public string FamilyName =>
            this is FamilySymbol s ? s.Family?.Name ?? ""
            : this is WallType ? "基本墙"
            : this is FloorType f ? (f.IsFoundationSlab ? "基础底板" : "楼板")
            : this is Mechanical.DuctType ? "矩形风管"   // the stand-in's ducts are rectangular (Mep.CADIntoBlocks.cs)
            : "";
    }

    public enum MaterialFunctionAssignment { None = 0, Structure = 1, Substrate = 2, Insulation = 3, Finish1 = 4, Finish2 = 5, Membrane = 100, StructuralDeck = 200 }

    public partial class CompoundStructureLayer
    {
        public CompoundStructureLayer() { }
        public double Width { get; set; }
        public MaterialFunctionAssignment Function { get; set; }
        public ElementId MaterialId { get; set; } = ElementId.InvalidElementId;
    }

    /// <summary>The layers of a wall, floor or foundation slab type; their widths add up to the type's thickness.</summary>
    public partial class CompoundStructure
    {
        internal readonly List<CompoundStructureLayer> Layers = new List<CompoundStructureLayer>();
        public IList<CompoundStructureLayer> GetLayers() => Layers.ToList();
        public void SetLayers(IList<CompoundStructureLayer> layers)
        {
            if (layers == null) throw new Exceptions.ArgumentNullException(nameof(layers));
            Layers.Clear();
            Layers.AddRange(layers);
        }
        public int LayerCount => Layers.Count;
        public int StructuralMaterialIndex { get; set; } = -1;
        public double GetWidth() => Layers.Sum(l => l.Width);
    }

    public partial class HostObjAttributes
    {
        private Parameter ThicknessParameter =>
            get_Parameter(this is WallType ? BuiltInParameter.WALL_ATTR_WIDTH_PARAM : BuiltInParameter.FLOOR_ATTR_DEFAULT_THICKNESS_PARAM);

        /// <summary>The type's layers: here one structural layer of the type's thickness (null for a type without one).</summary>
        public CompoundStructure GetCompoundStructure()
        {
            var p = ThicknessParameter;
            if (p == null) return null;
            var s = new CompoundStructure { StructuralMaterialIndex = 0 };
            s.Layers.Add(new CompoundStructureLayer { Width = p.AsDouble(), Function = MaterialFunctionAssignment.Structure });
            return s;
        }

        /// <summary>Gives the type these layers: its thickness becomes their total width (inside a transaction).</summary>
        public void SetCompoundStructure(CompoundStructure structure)
        {
            if (structure == null) throw new Exceptions.ArgumentNullException(nameof(structure));
            var p = ThicknessParameter ?? throw new Exceptions.InvalidOperationException("The type has no layers.");
            if (structure.GetWidth() <= 0) throw new Exceptions.ArgumentException("The layers have no thickness.");
            p.Set(structure.GetWidth());
        }
    }

    // ---------------------------------------------------------------- walls
    public partial class Wall
    {
        internal bool[] JoinAllowed = { true, true };

        /// <summary>A wall of the type along the curve on the level, <paramref name="height"/> high (its top unconnected)
        /// and offset from the level (inside a transaction).</summary>
        public static Wall Create(Document document, Curve curve, ElementId wallTypeId, ElementId levelId, double height, double offset, bool flip, bool structural)
        {
            if (document == null || curve == null) throw new Exceptions.ArgumentNullException(document == null ? nameof(document) : nameof(curve));
            if (!(document.GetElement(wallTypeId) is WallType)) throw new Exceptions.ArgumentException("The wall type is not a wall type of the document.");
            if (!(document.GetElement(levelId) is Level)) throw new Exceptions.ArgumentException("The level is not a level of the document.");
            if (height <= 0) throw new Exceptions.ArgumentException("The height must be positive.");
            var wall = new Wall(curve);
            wall.LoadTypeId(wallTypeId);
            document.Add(wall);
            wall.get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).Set(levelId);
            wall.get_Parameter(BuiltInParameter.WALL_BASE_OFFSET).Set(offset);
            wall.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).Set(height);
            return wall;
        }
    }

    public static partial class WallUtils
    {
        public static bool IsWallJoinAllowedAtEnd(Wall wall, int end) => wall.JoinAllowed[End(end)];
        public static void AllowWallJoinAtEnd(Wall wall, int end) => SetJoin(wall, end, true);
        public static void DisallowWallJoinAtEnd(Wall wall, int end) => SetJoin(wall, end, false);

        private static int End(int end) => end == 0 || end == 1 ? end : throw new Exceptions.ArgumentOutOfRangeException(nameof(end));
        private static void SetJoin(Wall wall, int end, bool allowed)
        {
            var i = End(end);
            var flags = (bool[])wall.JoinAllowed.Clone();
            wall.Document?.Journal(() => wall.JoinAllowed = flags);
            wall.JoinAllowed = (bool[])flags.Clone();
            wall.JoinAllowed[i] = allowed;
        }
    }

    // ---------------------------------------------------------------- mirroring
    public static partial class ElementTransformUtils
    {
        /// <summary>A mirrored copy of the element in the plane (a vertical plane for point-placed elements).</summary>
        public static void MirrorElement(Document document, ElementId elementToMirror, Plane plane)
        {
            var source = document.GetElement(elementToMirror) ?? throw new Exceptions.ArgumentException("The element is not in the document.");
            if (source.Location == null) throw new Exceptions.ArgumentException("The element cannot be mirrored.");
            var n = plane.Normal.Normalize();
            XYZ Reflect(XYZ p) => p - n * (2 * (p - plane.Origin).DotProduct(n));
            var copy = source.CloneShallow();
            copy.CopyStateFrom(source);
            document.Add(copy);
            if (copy.Location is LocationPoint lp)
            {
                var before = lp.Rotation;
                lp.Point = Reflect(lp.Point);
                // a direction at angle a goes to 2*phi + pi - a, phi being the plane normal's angle in plan
                var phi = Math.Atan2(n.Y, n.X);
                lp.Turn(2 * phi + Math.PI - 2 * before);
            }
            else if (copy.Location is LocationCurve lc)
            {
                var c = lc.Curve;
                lc.Curve = c is Arc ? (Curve)Arc.Create(Reflect(c.GetEndPoint(0)), Reflect(c.GetEndPoint(1)), Reflect(c.Evaluate(0.5, true)))
                    : Line.CreateBound(Reflect(c.GetEndPoint(0)), Reflect(c.GetEndPoint(1)));
            }
        }
    }

    // ---------------------------------------------------------------- views
    public enum ViewType { Undefined = 0, FloorPlan = 1, CeilingPlan = 2, Elevation = 3, ThreeD = 4, EngineeringPlan = 115, AreaPlan = 116, Section = 117, ProjectBrowser = 7, SystemBrowser = 12, DrawingSheet = 6, DraftingView = 10, Legend = 11, Schedule = 122 }

    public partial class View
    {
        internal BoundingBoxXYZ Crop;

        /// <summary>The kind of view: plans, 3D views, and sections or elevations after their type's family.</summary>
        public ViewType ViewType =>
            this is ViewPlan ? ((Document?.GetElement(GetTypeId()) as ViewFamilyType)?.ViewFamily == ViewFamily.StructuralPlan ? ViewType.EngineeringPlan : ViewType.FloorPlan)
            : this is View3D ? ViewType.ThreeD
            : this is ViewSection ? ((Document?.GetElement(GetTypeId()) as ViewFamilyType)?.ViewFamily == ViewFamily.Elevation ? ViewType.Elevation : ViewType.Section)
            : this is ViewSchedule ? ViewType.Schedule : this is ViewSheet ? ViewType.DrawingSheet
            : ViewType.Undefined;

        /// <summary>The box the view shows (null for a view without one).</summary>
        public BoundingBoxXYZ CropBox
        {
            get => Crop;
            set { var old = Crop; Document?.Journal(() => Crop = old); Crop = value; }
        }
    }

    public partial class ViewPlan
    {
        /// <summary>A plan of the level, of a floor-plan view type, named after the level (inside a transaction).</summary>
        public static ViewPlan Create(Document document, ElementId viewFamilyTypeId, ElementId levelId)
        {
            var vft = document.GetElement(viewFamilyTypeId) as ViewFamilyType;
            if (vft == null || (vft.ViewFamily != ViewFamily.FloorPlan && vft.ViewFamily != ViewFamily.CeilingPlan))
                throw new Exceptions.ArgumentException("The view type is not a plan view type.");
            var level = document.GetElement(levelId) as Level ?? throw new Exceptions.ArgumentException("The level is not a level of the document.");
            var plan = new ViewPlan(level);
            plan.LoadTypeId(viewFamilyTypeId);
            plan.LoadName(UniqueViewName(document, level.Name));
            return document.Add(plan);
        }

        internal static string UniqueViewName(Document document, string name)
        {
            var n = name; var i = 1;
            while (document.Elements.Values.OfType<View>().Any(v => v.Name == n)) n = name + "(" + i++ + ")";
            return n;
        }
    }

    public partial class ViewSection
    {
        /// <summary>A section or elevation of the view type showing the box (inside a transaction).</summary>
        public static ViewSection CreateSection(Document document, ElementId viewFamilyTypeId, BoundingBoxXYZ sectionBox)
        {
            var vft = document.GetElement(viewFamilyTypeId) as ViewFamilyType;
            if (vft == null || (vft.ViewFamily != ViewFamily.Section && vft.ViewFamily != ViewFamily.Elevation))
                throw new Exceptions.ArgumentException("The view type is not a section view type.");
            if (sectionBox == null) throw new Exceptions.ArgumentNullException(nameof(sectionBox));
            var view = new ViewSection();
            view.LoadTypeId(viewFamilyTypeId);
            view.Crop = sectionBox;
            view.LoadName(ViewPlan.UniqueViewName(document, vft.Name));
            return document.Add(view);
        }
    }

    public partial class View3D : View
    {
        /// <summary>An isometric 3D view of a 3D view type (inside a transaction).</summary>
        public static View3D CreateIsometric(Document document, ElementId viewFamilyTypeId)
        {
            var vft = document.GetElement(viewFamilyTypeId) as ViewFamilyType;
            if (vft == null || vft.ViewFamily != ViewFamily.ThreeDimensional) throw new Exceptions.ArgumentException("The view type is not a 3D view type.");
            var view = new View3D();
            view.LoadTypeId(viewFamilyTypeId);
            view.LoadName(ViewPlan.UniqueViewName(document, "{3D}"));
            return document.Add(view);
        }
    }

    public partial class Categories : IEnumerable
    {
        /// <summary>Every category of the host.</summary>
        public IEnumerator GetEnumerator() =>
            Enum.GetValues(typeof(BuiltInCategory)).Cast<BuiltInCategory>().Where(c => c != BuiltInCategory.INVALID).Select(Category.Of).GetEnumerator();
    }

    /// <summary>The type of grid lines (their heads and line style).</summary>
    public partial class GridType : ElementType
    {
        internal GridType() : base(BuiltInCategory.OST_Grids) { }
    }

    // ---------------------------------------------------------------- geometry
    public partial class FaceArray
    {
        public FaceArrayIterator ForwardIterator() => new FaceArrayIterator(Items.ToList());
    }

    public partial class FaceArrayIterator : IEnumerator
    {
        private readonly List<Face> _items;
        private int _at = -1;
        internal FaceArrayIterator(List<Face> items) { _items = items; }
        public bool MoveNext() => ++_at < _items.Count;
        public void Reset() => _at = -1;
        public object Current => _at >= 0 && _at < _items.Count ? _items[_at] : null;
    }

    public partial class PlanarFace
    {
        /// <summary>The face's boundary as loops of lines, one a ring (Rings): outlines counterclockwise seen against the
        /// face's normal, holes the other way.</summary>
        public IList<CurveLoop> GetEdgesAsCurveLoops() =>
            Rings.Select(r => CurveLoop.Create(r.Select((v, i) => (Curve)Line.CreateBound(v, r[(i + 1) % r.Count])).ToList())).ToList();
    }

    public abstract partial class Curve
    {
        /// <summary>The same curve run the other way.</summary>
        public Curve CreateReversed()
        {
            if (this is Line) return Line.CreateBound(GetEndPoint(1), GetEndPoint(0));
            if (this is Arc) return Arc.Create(GetEndPoint(1), GetEndPoint(0), Evaluate(0.5, true));
            if (this is HermiteSpline h) return HermiteSpline.Create(h.ControlPoints.Reverse().ToList(), false);
            throw new Exceptions.InvalidOperationException("Only lines, arcs and splines are reversed here.");
        }
    }

    public partial class Parameter
    {
        /// <summary>Sets the value from text as the user interface shows it (see AsValueString): lengths in millimetres,
        /// areas in square metres, volumes in cubic metres, angles in degrees; a unit after the number may be left
        /// out. False when the parameter holds no number or the text is none.</summary>
        public bool SetValueString(string valueString)
        {
            if (StorageType != StorageType.Double && StorageType != StorageType.Integer) return false;
            var m = System.Text.RegularExpressions.Regex.Match(valueString ?? "", @"^\s*([-+]?[0-9]*\.?[0-9]+(?:[eE][-+]?[0-9]+)?)");
            if (!m.Success) return false;
            var v = double.Parse(m.Groups[1].Value, System.Globalization.CultureInfo.InvariantCulture);
            if (StorageType == StorageType.Integer) return Set((int)Math.Round(v));
            switch (Definition.ParameterType)
            {
                case ParameterType.Length: v /= 304.8; break;
                case ParameterType.Area: v /= 0.09290304; break;
                case ParameterType.Volume: v /= 0.028316846592; break;
                case ParameterType.Angle: v *= Math.PI / 180; break;
            }
            return Set(v);
        }
    }

    // ---------------------------------------------------------------- family instances
    public partial class Family
    {
        /// <summary>The values a family type parameter of this family's types can take: the types of the family that
        /// its current value is a type of (empty when it holds no type).</summary>
        public ISet<ElementId> GetFamilyTypeParameterValues(ElementId parameterId)
        {
            var result = new HashSet<ElementId>();
            foreach (var sym in Document.Elements.Values.OfType<FamilySymbol>().Where(s => s.FamilyId == Id))
            {
                var p = sym.Params.Items.FirstOrDefault(q => q.Id == parameterId && q.StorageType == StorageType.ElementId);
                if (p == null) continue;
                if (Document.GetElement(p.AsElementId()) is FamilySymbol value)
                    foreach (var id in value.Family?.GetFamilySymbolIds() ?? new HashSet<ElementId>()) result.Add(id);
            }
            return result;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Document
    {
        /// <summary>A line-based instance along the curve: a beam (or brace) referenced to the level.</summary>
        public FamilyInstance NewFamilyInstance(Curve curve, FamilySymbol symbol, Level level, StructuralType structuralType)
        {
            if (curve == null || symbol == null) throw new Exceptions.ArgumentNullException(curve == null ? "curve" : "symbol");
            if (!symbol.IsActive) throw new Exceptions.ArgumentException("The symbol is not active.");
            var fi = new FamilyInstance(symbol, structuralType);
            fi.Location = new LocationCurve(curve) { Owner = fi };
            fi.TakeFamilyParameters(symbol);
            _doc.Add(fi);
            var reference = fi.get_Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM);
            if (reference != null) { if (level != null) reference.Set(level.Id); }
            else if (level != null) fi.LoadLevel(level.Id);
            return fi;
        }

        /// <summary>An instance at the point in a host (a door or window in a wall), on the level.</summary>
        public FamilyInstance NewFamilyInstance(XYZ location, FamilySymbol symbol, Element host, Level level, StructuralType structuralType)
        {
            if (location == null || symbol == null || host == null) throw new Exceptions.ArgumentNullException(location == null ? "location" : symbol == null ? "symbol" : "host");
            if (!symbol.IsActive) throw new Exceptions.ArgumentException("The symbol is not active.");
            if (host.Document != _doc) throw new Exceptions.ArgumentException("The host is not in this document.");
            var fi = new FamilyInstance(symbol, structuralType) { HostId = host.Id };
            fi.Location = new LocationPoint(location) { Owner = fi };
            if (level != null) fi.LoadLevel(level.Id);
            return _doc.Add(fi);
        }

        /// <summary>A line-based instance on a face, along the line (which lies on the face).</summary>
        public FamilyInstance NewFamilyInstance(Face face, Line position, FamilySymbol symbol)
        {
            if (face == null || position == null || symbol == null) throw new Exceptions.ArgumentNullException(face == null ? "face" : position == null ? "position" : "symbol");
            if (!symbol.IsActive) throw new Exceptions.ArgumentException("The symbol is not active.");
            if (face is PlanarFace pf && (Math.Abs((position.GetEndPoint(0) - pf.Origin).DotProduct(pf.FaceNormal)) > 1e-6 ||
                                          Math.Abs((position.GetEndPoint(1) - pf.Origin).DotProduct(pf.FaceNormal)) > 1e-6))
                throw new Exceptions.ArgumentException("The line does not lie on the face.");
            var fi = new FamilyInstance(symbol, StructuralType.NonStructural);
            if (face.Reference != null) fi.HostId = face.Reference.ElementId;
            fi.Location = new LocationCurve(position) { Owner = fi };
            return _doc.Add(fi);
        }
    }
}
