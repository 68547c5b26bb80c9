// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015 GarsaFen's finishes and rooms commands read besides: the document's area/volume settings (where a room's
// boundary is measured), the group an element belongs to, and footprint roofs.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public enum SpatialElementType { Room = 0, Area = 1, Space = 2 }

    /// <summary>Which face of the bounding elements a spatial element's boundary runs along.</summary>
    public enum SpatialElementBoundaryLocation { Finish = 0, Center = 1, CoreBoundary = 2, CoreCenter = 3 }

    public partial class SpatialElementBoundaryOptions
    {
        public bool StoreFreeBoundaryFaces { get; set; }
        public SpatialElementBoundaryLocation SpatialElementBoundaryLocation { get; set; } = SpatialElementBoundaryLocation.Finish;
    }

    /// <summary>The document's area and volume settings: one per document, rooms measured at the finish face.</summary>
    public partial class AreaVolumeSettings
    {
        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<Document, AreaVolumeSettings> Of =
            new System.Runtime.CompilerServices.ConditionalWeakTable<Document, AreaVolumeSettings>();
        private readonly Dictionary<SpatialElementType, SpatialElementBoundaryLocation> _location =
            new Dictionary<SpatialElementType, SpatialElementBoundaryLocation>();

        public static AreaVolumeSettings GetAreaVolumeSettings(Document document)
        {
            if (document == null) throw new Exceptions.ArgumentNullException(nameof(document));
            return Of.GetValue(document, d => new AreaVolumeSettings());
        }

        public SpatialElementBoundaryLocation GetSpatialElementBoundaryLocation(SpatialElementType spatialElementType) =>
            _location.TryGetValue(spatialElementType, out var l) ? l : SpatialElementBoundaryLocation.Finish;

        public void SetSpatialElementBoundaryLocation(SpatialElementBoundaryLocation location, SpatialElementType spatialElementType) =>
            _location[spatialElementType] = location;
    }

    public partial class Element
    {
        /// <summary>The group the element is a member of; InvalidElementId when none.</summary>
        public ElementId GroupId =>
            Document?.Elements.Values.OfType<Group>().FirstOrDefault(g => g.Members.Contains(Id))?.Id ?? ElementId.InvalidElementId;
    }

}

namespace Autodesk.Revit.DB
{
    /// <summary>A roof drawn by its footprint on a level: the footprint's curves, raised by the level offset.</summary>
    public partial class FootPrintRoof
    {
        internal readonly List<Curve> Footprint = new List<Curve>();
        internal FootPrintRoof(IEnumerable<Curve> footprint) { Footprint.AddRange(footprint); BindParameters(); }
        internal override void BindParameters()
        {
            AddBuiltIn(BuiltInParameter.ROOF_BASE_LEVEL_PARAM, StorageType.ElementId, ParameterType.Invalid, ElementId.InvalidElementId);
            AddBuiltIn(BuiltInParameter.ROOF_LEVEL_OFFSET_PARAM, StorageType.Double, ParameterType.Length, 0.0);
            AddBuiltIn(BuiltInParameter.ROOF_CONSTRAINT_OFFSET_PARAM, StorageType.Double, ParameterType.Length, 0.0);
            AddBuiltIn(BuiltInParameter.ROOF_FOOTPRINT_LOCATION_PARAM, StorageType.Integer, ParameterType.Invalid, 0);
            BindSlopeParameter();
        }
        public override ElementId LevelId => IdOf(BuiltInParameter.ROOF_BASE_LEVEL_PARAM);
        internal override IEnumerable<XYZ> ExtentPoints()
        {
            var z = Elevation(BuiltInParameter.ROOF_BASE_LEVEL_PARAM, BuiltInParameter.ROOF_LEVEL_OFFSET_PARAM);
            return Footprint.SelectMany(c => new[] { c.GetEndPoint(0), c.GetEndPoint(1) }).Select(p => new XYZ(p.X, p.Y, z));
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Document
    {
        /// <summary>A footprint roof of the type on the level; each footprint curve gets a model curve (handed back
        /// in the mapping array). The footprint must be closed.</summary>
        public DB.FootPrintRoof NewFootPrintRoof(DB.CurveArray footPrint, DB.Level level, DB.RoofType roofType, out DB.ModelCurveArray footPrintToModelCurvesMapping)
        {
            if (footPrint == null || level == null || roofType == null) throw new Exceptions.ArgumentNullException(footPrint == null ? "footPrint" : level == null ? "level" : "roofType");
            var curves = footPrint.Cast<DB.Curve>().ToList();
            if (curves.Count < 3 || !curves.Last().GetEndPoint(1).IsAlmostEqualTo(curves.First().GetEndPoint(0)))
                throw new Exceptions.ArgumentException("The footprint is not a closed loop.");
            var roof = new DB.FootPrintRoof(curves);
            roof.LoadTypeId(roofType.Id);
            _doc.Add(roof);
            roof.get_Parameter(DB.BuiltInParameter.ROOF_BASE_LEVEL_PARAM).Set(level.Id);
            footPrintToModelCurvesMapping = new DB.ModelCurveArray();
            var plane = DB.SketchPlane.Create(_doc, DB.Plane.CreateByNormalAndOrigin(DB.XYZ.BasisZ, new DB.XYZ(0, 0, level.Elevation)));
            foreach (var c in curves) footPrintToModelCurvesMapping.Append(Curves.Model(_doc, c, plane));
            return roof;
        }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class Outline
    {
        /// <summary>Whether the box holds no point: its lowest corner lies above its highest on some axis.</summary>
        public bool IsEmpty => MinimumPoint == null || MaximumPoint == null
            || MinimumPoint.X > MaximumPoint.X || MinimumPoint.Y > MaximumPoint.Y || MinimumPoint.Z > MaximumPoint.Z;
    }

    public partial class CurveLoop
    {
        /// <summary>Whether the loop is a rectangle in the plane: four lines in the plane, each square to the next,
        /// closed.</summary>
        public bool IsRectangular(Plane plane)
        {
            if (Items.Count != 4 || IsOpen() || Items.Any(c => !(c is Line))) return false;
            foreach (var c in Items)
                foreach (var p in new[] { c.GetEndPoint(0), c.GetEndPoint(1) })
                    if (Math.Abs(plane.SignedDistanceTo(p)) > 1e-6) return false;
            for (var i = 0; i < 4; i++)
                if (Math.Abs(((Line)Items[i]).Direction.DotProduct(((Line)Items[(i + 1) % 4]).Direction)) > 1e-9) return false;
            return true;
        }
    }

    public partial class DetailCurve
    {
        /// <summary>The sketch plane of the view the curve is drawn in: named after the view, level with the curve.</summary>
        public SketchPlane SketchPlane
        {
            get
            {
                var sp = new SketchPlane(Plane.CreateByNormalAndOrigin(XYZ.BasisZ, new XYZ(0, 0, CurveOf().GetEndPoint(0).Z)));
                sp.LoadName(Document?.GetElement(OwnerViewId)?.Name ?? "");
                return sp;
            }
        }
    }

    public partial class Group
    {
        public GroupType GroupType => Document?.GetElement(GetTypeId()) as GroupType;
    }

    public partial class RoofBase
    {
        private SlabShapeEditor _shapeEditor;
        public SlabShapeEditor SlabShapeEditor => _shapeEditor ?? (_shapeEditor = new SlabShapeEditor(this));
    }

    /// <summary>A split line drawn between two shape points of a slab or roof.</summary>
    public partial class SlabShapeCrease
    {
        internal SlabShapeCrease(Curve curve) { Curve = curve; }
        public Curve Curve { get; }
    }

    public partial class SlabShapeVertexArray : System.Collections.IEnumerable
    {
        internal readonly List<SlabShapeVertex> Items;
        internal SlabShapeVertexArray(IEnumerable<SlabShapeVertex> items) { Items = items.ToList(); }
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public System.Collections.IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public partial class SlabShapeCreaseArray : System.Collections.IEnumerable
    {
        internal readonly List<SlabShapeCrease> Items;
        internal SlabShapeCreaseArray(IEnumerable<SlabShapeCrease> items) { Items = items.ToList(); }
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public System.Collections.IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public partial class SlabShapeEditor
    {
        private readonly Element _roof;
        internal readonly List<SlabShapeCrease> Creases = new List<SlabShapeCrease>();
        internal SlabShapeEditor(RoofBase roof) { _roof = roof; }
        private Document Doc => _floor?.Document ?? _roof?.Document;

        public SlabShapeVertexArray SlabShapeVertices => new SlabShapeVertexArray(Points);
        public SlabShapeCreaseArray SlabShapeCreases => new SlabShapeCreaseArray(Creases);

        /// <summary>A split line between two of the editor's points.</summary>
        public SlabShapeCrease DrawSplitLine(SlabShapeVertex vertex1, SlabShapeVertex vertex2)
        {
            if (vertex1 == null || vertex2 == null) throw new Exceptions.ArgumentNullException(vertex1 == null ? "vertex1" : "vertex2");
            var c = new SlabShapeCrease(Line.CreateBound(vertex1.Position, vertex2.Position));
            Doc?.Journal(() => Creases.Remove(c));
            Creases.Add(c);
            return c;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Document
    {
        /// <summary>A group of the elements, of a new group type.</summary>
        public DB.Group NewGroup(ICollection<DB.ElementId> elementIds)
        {
            if (elementIds == null || elementIds.Count == 0) throw new Exceptions.ArgumentException("A group needs elements.");
            if (elementIds.Any(id => _doc.GetElement(id) == null)) throw new Exceptions.ArgumentException("An element is not in the document.");
            var type = _doc.Add(new DB.GroupType());
            type.LoadName("组 " + type.Id.IntegerValue);
            var g = new DB.Group();
            g.Members.AddRange(elementIds);
            g.LoadTypeId(type.Id);
            return _doc.Add(g);
        }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class TextNoteType
    {
        /// <summary>The text style a new text type (a copy) carries: size, font, width factor, colour, italics and
        /// leader offset.</summary>
        internal override void BindParameters()
        {
            AddBuiltIn(BuiltInParameter.TEXT_SIZE, StorageType.Double, ParameterType.Length, 2.5 / 304.8);
            AddBuiltIn(BuiltInParameter.TEXT_FONT, StorageType.String, ParameterType.Text, "Arial");
            AddBuiltIn(BuiltInParameter.TEXT_WIDTH_SCALAR, StorageType.Double, ParameterType.Number, 1.0);
            AddBuiltIn(BuiltInParameter.LINE_COLOR, StorageType.Integer, ParameterType.Invalid, 0);
            AddBuiltIn(BuiltInParameter.TEXT_STYLE_ITALIC, StorageType.Integer, ParameterType.Invalid, 0);
            AddBuiltIn(BuiltInParameter.LEADER_OFFSET_SHEET, StorageType.Double, ParameterType.Length, 0.0);
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Document
    {
        /// <summary>A slab of the type on the level, its top the closed profile (at the level's height).</summary>
        public DB.Floor NewFloor(DB.CurveArray profile, DB.FloorType floorType, DB.Level level, bool structural)
        {
            if (profile == null || floorType == null || level == null) throw new Exceptions.ArgumentNullException(profile == null ? "profile" : floorType == null ? "floorType" : "level");
            var curves = profile.Cast<DB.Curve>().ToList();
            if (curves.Count < 3 || !curves.Last().GetEndPoint(1).IsAlmostEqualTo(curves.First().GetEndPoint(0)))
                throw new Exceptions.ArgumentException("The profile is not a closed loop.");
            var floor = new DB.Floor(curves);
            floor.LoadTypeId(floorType.Id);
            _doc.Add(floor);
            floor.get_Parameter(DB.BuiltInParameter.LEVEL_PARAM).Set(level.Id);
            return floor;
        }
    }
}

namespace Autodesk.Revit.DB
{
    public enum BubbleLocation { StartPoint = 0, EndPoint = 1 }

    public partial class IntersectionResultArray
    {
        public void Clear() => Items.Clear();
    }
}

namespace Autodesk.Revit.DB
{
    public abstract partial class Face
    {
        /// <summary>The face's extent in its UV parameters.</summary>
        public BoundingBoxUV GetBoundingBox() => UVBox();
        internal virtual BoundingBoxUV UVBox() => throw new Exceptions.InvalidOperationException("The face's parameter range isn't kept here.");
    }

    public partial class PlanarFace
    {
        /// <summary>The smallest and largest U and V of the face's corners.</summary>
        internal override BoundingBoxUV UVBox()
        {
            var uv = Vertices.Select(v => { var d = v - Origin; return (u: d.DotProduct(XVector), v: d.DotProduct(YVector)); }).ToList();
            return new BoundingBoxUV(uv.Min(p => p.u), uv.Min(p => p.v), uv.Max(p => p.u), uv.Max(p => p.v));
        }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class UV
    {
        public static UV operator *(double d, UV a) => new UV(a.U * d, a.V * d);
        public static UV operator *(UV a, double d) => new UV(a.U * d, a.V * d);
    }
}
