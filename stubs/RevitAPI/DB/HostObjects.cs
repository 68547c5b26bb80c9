// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Walls, floors, roofs, ceilings, wall foundations and rooms, each with a body built from its shape:
// a wall is its location line widened by the type's width and raised from base to top; a floor is its outline
// lowered by the type's thickness from the level (plus offset); a foundation hangs under its wall.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class HostObject : Element
    {
        internal HostObject(BuiltInCategory category) : base(category) { }
        internal Level LevelElement(BuiltInParameter bip) => Document?.GetElement(IdOf(bip)) as Level;
        internal double Elevation(BuiltInParameter levelParam, BuiltInParameter offsetParam) =>
            (LevelElement(levelParam)?.Elevation ?? 0) + DoubleOf(offsetParam);
    }

    public partial class HostObjAttributes : ElementType
    {
        internal HostObjAttributes(BuiltInCategory category) : base(category) { }
    }

    public partial class WallType : HostObjAttributes
    {
        internal WallType() : base(BuiltInCategory.OST_Walls) { BindParameters(); }
        internal override void BindParameters() =>
            AddBuiltIn(BuiltInParameter.WALL_ATTR_WIDTH_PARAM, StorageType.Double, ParameterType.Length, 0.0);
        public double Width => DoubleOf(BuiltInParameter.WALL_ATTR_WIDTH_PARAM);
    }

    /// <summary>A wall on a location line. Base: level + offset; top: the top level + offset, or the base plus the
    /// unconnected height when no top level is set.</summary>
    public partial class Wall : HostObject
    {
        internal Wall(Curve line) : base(BuiltInCategory.OST_Walls)
        {
            Location = new LocationCurve(line) { Owner = this };
            BindParameters();
        }
        internal override void BindParameters()
        {
            AddBuiltIn(BuiltInParameter.WALL_BASE_CONSTRAINT, StorageType.ElementId, ParameterType.Invalid, ElementId.InvalidElementId);
            AddBuiltIn(BuiltInParameter.WALL_BASE_OFFSET, StorageType.Double, ParameterType.Length, 0.0);
            AddBuiltIn(BuiltInParameter.WALL_HEIGHT_TYPE, StorageType.ElementId, ParameterType.Invalid, ElementId.InvalidElementId);
            AddBuiltIn(BuiltInParameter.WALL_TOP_OFFSET, StorageType.Double, ParameterType.Length, 0.0);
            AddBuiltIn(BuiltInParameter.WALL_USER_HEIGHT_PARAM, StorageType.Double, ParameterType.Length, 0.0);
            AddBuiltIn(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING, StorageType.Integer, ParameterType.YesNo, 1); BindStructuralParameter(); BindLocationLineParameter(); NameTopConstraintParameter();   // Walls.LocationLine.cs, Walls.TopConstraint.cs
            BindExtensionParameter();   // Parameters.ChineseNames.cs
            AddBuiltIn(BuiltInParameter.ELEM_TYPE_PARAM, StorageType.ElementId, ParameterType.Invalid, ElementId.InvalidElementId, readOnly: true, get: () => GetTypeId());   // 056 GetWallMaterials: the wall's type
        }
        public override ElementId LevelId => IdOf(BuiltInParameter.WALL_BASE_CONSTRAINT);
        public WallType WallType => Document?.GetElement(GetTypeId()) as WallType;
        public double Width => WallType?.Width ?? 0;
        internal double BaseZ => Elevation(BuiltInParameter.WALL_BASE_CONSTRAINT, BuiltInParameter.WALL_BASE_OFFSET);
        internal double TopZ => LevelElement(BuiltInParameter.WALL_HEIGHT_TYPE) is Level top
            ? top.Elevation + DoubleOf(BuiltInParameter.WALL_TOP_OFFSET)
            : BaseZ + DoubleOf(BuiltInParameter.WALL_USER_HEIGHT_PARAM);

        internal override IEnumerable<GeometryObject> BuildGeometry()
        {
            var curve = ((LocationCurve)Location).Curve;
            double w = Width, h = TopZ - BaseZ;
            if (w <= 0 || h <= 0) yield break;
            var flat = curve.CreateTransformed(Transform.CreateTranslation(new XYZ(0, 0, BaseZ - curve.GetEndPoint(0).Z)));
            yield return Solid.Extrude(Band(flat, w), new XYZ(0, 0, h));
        }

        /// <summary>The plan outline of a curve widened to <paramref name="width"/> (half each side).</summary>
        internal static List<XYZ> Band(Curve curve, double width)
        {
            var pts = curve.Tessellate();
            var left = new List<XYZ>(); var right = new List<XYZ>();
            for (int i = 0; i < pts.Count; i++)
            {
                var t = curve.TangentAt((double)i / (pts.Count - 1));
                var side = XYZ.BasisZ.CrossProduct(t).Normalize() * (width / 2);
                left.Add(pts[i] + side); right.Add(pts[i] - side);
            }
            right.Reverse();
            return right.Concat(left).ToList();
        }
    }

    public partial class FloorType : HostObjAttributes
    {
        internal FloorType() : base(BuiltInCategory.OST_Floors) { BindParameters(); }
        internal override void BindParameters()
        {
            AddBuiltIn(BuiltInParameter.FLOOR_ATTR_DEFAULT_THICKNESS_PARAM, StorageType.Double, ParameterType.Length, 0.0);
            AddBuiltIn(BuiltInParameter.FLOOR_ATTR_MATERIAL_PARAM, StorageType.ElementId, ParameterType.Invalid, ElementId.InvalidElementId);
            BindThicknessParameter();   // Parameters.ChineseNames.cs
        }
        public bool IsFoundationSlab { get; internal set; }
    }

    public partial class CeilingAndFloor : HostObject
    {
        internal CeilingAndFloor(BuiltInCategory category) : base(category) { }
    }

    /// <summary>A slab: its outline at the level (plus offset) is its top face, its type's thickness goes down.</summary>
    public partial class Floor : CeilingAndFloor
    {
        internal readonly List<Curve> Profile = new List<Curve>();
        internal Floor(IEnumerable<Curve> profile) : base(BuiltInCategory.OST_Floors) { Profile.AddRange(profile); BindParameters(); }
        internal override void BindParameters()
        {
            AddBuiltIn(BuiltInParameter.LEVEL_PARAM, StorageType.ElementId, ParameterType.Invalid, ElementId.InvalidElementId);
            AddBuiltIn(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM, StorageType.Double, ParameterType.Length, 0.0);
            // the slab's thickness: its type's (read only)
            AddBuiltIn(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM, StorageType.Double, ParameterType.Length, 0.0, true,
                () => FloorType?.DoubleOf(BuiltInParameter.FLOOR_ATTR_DEFAULT_THICKNESS_PARAM) ?? 0.0);
            BindAngleParameters();
        }
        public override ElementId LevelId => IdOf(BuiltInParameter.LEVEL_PARAM);
        public FloorType FloorType => Document?.GetElement(GetTypeId()) as FloorType;
        internal double TopZ => Elevation(BuiltInParameter.LEVEL_PARAM, BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM);

        internal override IEnumerable<GeometryObject> BuildGeometry()
        {
            var t = FloorType?.DoubleOf(BuiltInParameter.FLOOR_ATTR_DEFAULT_THICKNESS_PARAM) ?? 0;
            if (t <= 0 || Profile.Count == 0) yield break;
            var loops = Solid.Loops(Profile);   // a sketch of several outlines (or with holes): one body, its top one face
            if (loops.Count > 1)
            {
                yield return Solid.Extrude(loops.Select(l => (IList<XYZ>)Solid.Outline(l).Select(p => new XYZ(p.X, p.Y, TopZ)).ToList()).ToList(), new XYZ(0, 0, -t));
                yield break;
            }
            var outline = Solid.Outline(Profile).Select(p => new XYZ(p.X, p.Y, TopZ)).ToList();
            yield return Solid.Extrude(outline, new XYZ(0, 0, -t));
        }
    }

    public partial class Ceiling : CeilingAndFloor
    {
        internal Ceiling() : base(BuiltInCategory.OST_Ceilings) { }
    }

    public partial class RoofBase : HostObject
    {
        internal RoofBase() : base(BuiltInCategory.OST_Roofs) { }
    }

    public partial class FootPrintRoof : RoofBase { }

    /// <summary>The names of releases before 2014's rename (continuous footing); the newer names derive from them.</summary>
    public partial class ContFootingType : HostObjAttributes
    {
        internal ContFootingType() : base(BuiltInCategory.OST_StructuralFoundation) { BindParameters(); }
        internal override void BindParameters()
        {
            AddBuiltIn(BuiltInParameter.WALL_ATTR_WIDTH_PARAM, StorageType.Double, ParameterType.Length, 0.0);
            AddBuiltIn(BuiltInParameter.STRUCTURAL_FOUNDATION_THICKNESS, StorageType.Double, ParameterType.Length, 0.0);
        }
    }

    public partial class WallFoundationType : ContFootingType { }

    public partial class ContFooting : HostObject
    {
        internal ContFooting() : base(BuiltInCategory.OST_StructuralFoundation) { BindParameters(); }
        public ElementId WallId { get; internal set; } = ElementId.InvalidElementId;
        internal Wall Wall => Document?.GetElement(WallId) as Wall;
        internal double Thickness => (Document?.GetElement(GetTypeId()) as ContFootingType)?.DoubleOf(BuiltInParameter.STRUCTURAL_FOUNDATION_THICKNESS) ?? 0;
        internal override void BindParameters() =>
            AddBuiltIn(BuiltInParameter.STRUCTURAL_ELEVATION_AT_BOTTOM, StorageType.Double, ParameterType.Length, null, true,
                       () => Wall == null ? 0.0 : Wall.BaseZ - Thickness);
        internal override bool DependsOn(ElementId id) => base.DependsOn(id) || WallId == id;

        /// <summary>Under the wall: the type's width, from the wall's base down by the type's thickness.</summary>
        internal override IEnumerable<GeometryObject> BuildGeometry()
        {
            var type = Document?.GetElement(GetTypeId()) as ContFootingType;
            var wall = Wall;
            if (wall == null || type == null) yield break;
            var w = type.DoubleOf(BuiltInParameter.WALL_ATTR_WIDTH_PARAM);
            if (w <= 0 || Thickness <= 0) yield break;
            var curve = ((LocationCurve)wall.Location).Curve;
            var flat = curve.CreateTransformed(Transform.CreateTranslation(new XYZ(0, 0, wall.BaseZ - curve.GetEndPoint(0).Z)));
            yield return Solid.Extrude(Wall.Band(flat, w), new XYZ(0, 0, -Thickness));
        }
    }

    public partial class WallFoundation : ContFooting { }
}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class Railing : Element
    {
        internal Railing() : base(BuiltInCategory.OST_StairsRailing) { }
    }

    /// <summary>A room: a closed outline on a level, up to the next level above (or its own height).</summary>
    public partial class Room : SpatialElement
    {
        internal readonly List<Curve> Outline = new List<Curve>();
        internal Room(IEnumerable<Curve> outline) : base(BuiltInCategory.OST_Rooms) { Outline.AddRange(outline); BindParameters(); }
        internal override void BindParameters()
        {
            AddBuiltIn(BuiltInParameter.ROOM_LEVEL_ID, StorageType.ElementId, ParameterType.Invalid, ElementId.InvalidElementId);
            AddBuiltIn(BuiltInParameter.ROOM_NUMBER, StorageType.String, ParameterType.Text, "");
            Params.Add(new Parameter(this, "名称", BuiltInParameter.ROOM_NAME, StorageType.String, ParameterType.Text, "房间"));  // the name the host shows it under, which the program looks up
            AddBuiltIn(BuiltInParameter.ROOM_AREA, StorageType.Double, ParameterType.Area, null, true, () => Area);
            BindHeightParameter();
        }
        public override ElementId LevelId => IdOf(BuiltInParameter.ROOM_LEVEL_ID);
        public Level Level => Document?.GetElement(LevelId) as Level;
        public string Number
        {
            get => Params.Find(BuiltInParameter.ROOM_NUMBER).AsString();
            set => Params.Find(BuiltInParameter.ROOM_NUMBER).Set(value);
        }
        public double Area => Plane.FromPointsNewellLength(Solid.Outline(Outline)) / 2;

        /// <summary>The outline's sides, each with the wall whose location line runs along it (within half its width).</summary>
        public IList<IList<BoundarySegment>> GetBoundarySegments(SpatialElementBoundaryOptions options)
        {
            var walls = Document.Elements.Values.OfType<Wall>().ToList();
            var loop = new List<BoundarySegment>();
            foreach (var c in Outline)
            {
                var mid = c.Evaluate(0.5, true);
                var wall = walls.FirstOrDefault(w =>
                {
                    var l = ((LocationCurve)w.Location).Curve;
                    if (!(l is Line line) || !(c is Line side)) return false;
                    var flat = new XYZ(mid.X, mid.Y, line.Origin.Z);
                    var along = (flat - line.Origin).DotProduct(line.Direction);
                    var off = (flat - (line.Origin + line.Direction * along)).GetLength();
                    return Math.Abs(line.Direction.CrossProduct(side.Direction).Z) < 1e-6 && along >= -1e-6 && along <= line.Length + 1e-6
                           && off <= w.Width / 2 + 1e-6;
                });
                loop.Add(new BoundarySegment(Document, c, wall?.Id ?? ElementId.InvalidElementId));
            }
            return new List<IList<BoundarySegment>> { loop };
        }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class SpatialElementBoundaryOptions { }
}
