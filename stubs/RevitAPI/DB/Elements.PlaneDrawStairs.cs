// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Additions for 055 PlaneDrawLib (construction drawings: sheets, tables, tags, stairs): stairs with their runs and
// landings, stair paths, spot elevations, sub-categories of lines with their weights, line patterns.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Structure;

namespace Autodesk.Revit.DB.Architecture
{
    public partial class Stairs
    {
        internal readonly List<ElementId> RunIds = new List<ElementId>();
        internal readonly List<ElementId> LandingIds = new List<ElementId>();
        public ICollection<ElementId> GetStairsRuns() => RunIds.ToList();
        public ICollection<ElementId> GetStairsLandings() => LandingIds.ToList();
        /// <summary>The elevation of the stair's base: its lowest run's or landing's.</summary>
        public double BaseElevation =>
            RunIds.Select(i => (Document?.GetElement(i) as StairsRun)?.BaseElevation)
                  .Concat(LandingIds.Select(i => (Document?.GetElement(i) as StairsLanding)?.BaseElevation))
                  .Where(v => v.HasValue).Select(v => v.Value).DefaultIfEmpty(0).Min();
    }

    /// <summary>One flight of a stair: its risers and treads, its base, and its walk line.</summary>
    public partial class StairsRun : Element
    {
        internal StairsRun() : base(BuiltInCategory.OST_Stairs) { }
        internal ElementId StairsId = ElementId.InvalidElementId;
        internal ElementId BaseLevelId = ElementId.InvalidElementId;
        internal CurveLoop Path = new CurveLoop();
        public int ActualRisersNumber { get; internal set; }
        /// <summary>One fewer than the risers: the top step is the landing or floor above.</summary>
        public int ActualTreadsNumber => Math.Max(0, ActualRisersNumber - 1);
        /// <summary>Height of the run's base above the stair's base level.</summary>
        public double BaseElevation { get; internal set; }
        public Level BaseLevel => Document?.GetElement(BaseLevelId) as Level ?? (Document?.GetElement(StairsId) as Stairs)?.Document?.GetElement(((Stairs)Document.GetElement(StairsId)).LevelId) as Level;
        public CurveLoop GetStairsPath() => Path;
        public Stairs GetStairs() => Document?.GetElement(StairsId) as Stairs;
    }

    /// <summary>One landing of a stair.</summary>
    public partial class StairsLanding : Element
    {
        internal StairsLanding() : base(BuiltInCategory.OST_Stairs) { }
        internal ElementId StairsId = ElementId.InvalidElementId;
        public double BaseElevation { get; internal set; }
        public Stairs GetStairs() => Document?.GetElement(StairsId) as Stairs;
    }

    public partial class StairsPathType : ElementType
    {
        internal StairsPathType() : base(BuiltInCategory.OST_Stairs) { }
    }

    /// <summary>The walk line of a stair drawn in a plan view.</summary>
    public partial class StairsPath : Element
    {
        internal StairsPath() : base(BuiltInCategory.OST_Stairs) { }
        public ElementId StairsId { get; internal set; } = ElementId.InvalidElementId;
        /// <summary>The texts at the path's ends, and whether they show.</summary>
        public string DownText { get; set; } = "";
        public bool ShowDownText { get; set; }
        public string UpText { get; set; } = "";
        public bool ShowUpText { get; set; }

        public static StairsPath Create(Document document, LinkElementId stairsId, ElementId typeId, ElementId planViewId)
        {
            if (document == null || stairsId == null) throw new Exceptions.ArgumentNullException(document == null ? "document" : "stairsId");
            if (!(document.GetElement(stairsId.HostElementId) is Stairs)) throw new Exceptions.ArgumentException("The id is not a stair's.");
            if (!(document.GetElement(planViewId) is ViewPlan)) throw new Exceptions.ArgumentException("A stair path is drawn in a plan view only.");
            if (document.Elements.Values.OfType<StairsPath>().Any(p => p.StairsId == stairsId.HostElementId && p.OwnerViewId == planViewId))
                throw new Exceptions.ArgumentException("The stair already has a path in the view.");
            var path = new StairsPath { StairsId = stairsId.HostElementId, OwnerViewId = planViewId };
            path.LoadTypeId(typeId);
            return document.Add(path);
        }
    }
}

namespace Autodesk.Revit.DB
{
    /// <summary>A spot elevation (or coordinate) on a reference in a view.</summary>
    public partial class SpotDimension : Dimension
    {
        internal SpotDimension() : base(DimensionShape.SpotElevation) { Category = Category.Of(BuiltInCategory.OST_SpotElevations); }
        public Reference Reference { get; internal set; }
        public XYZ Origin { get; internal set; }
        public XYZ LeaderEnd { get; internal set; }
        public bool HasLeader { get; internal set; }
        public new SpotDimensionType DimensionType => Document?.GetElement(GetTypeId()) as SpotDimensionType;
    }

    /// <summary>A grid made of several segments.</summary>
    public partial class MultiSegmentGrid : Element
    {
        internal MultiSegmentGrid() : base(BuiltInCategory.OST_Grids) { }
    }

    public partial class Element
    {
        /// <summary>An element drawn in one view only (a tag, a detail line, a dimension).</summary>
        public bool ViewSpecific => OwnerViewId != null && OwnerViewId != ElementId.InvalidElementId;
    }

    public partial class DimensionSegment
    {
        /// <summary>The value as the view shows it: millimetres, rounded.</summary>
        public string ValueString => Value.HasValue ? Math.Round(Value.Value * 304.8).ToString(CultureInfo.InvariantCulture) : "";
    }

    public partial class FamilyInstance
    {
        /// <summary>Whether the instance has been flipped to face the other way.</summary>
        public bool FacingFlipped { get; internal set; }
    }

    /// <summary>The type of a room tag.</summary>
    public partial class RoomTagType : FamilySymbol
    {
        internal RoomTagType(Family family) : base(family) { }
    }

    public partial class LinePatternElement : Element
    {
        internal LinePatternElement() : base(BuiltInCategory.INVALID) { }
    }

    public partial class OverrideGraphicSettings
    {
        public ElementId ProjectionLinePatternId { get; private set; } = ElementId.InvalidElementId;
        public ElementId CutLinePatternId { get; private set; } = ElementId.InvalidElementId;
        public OverrideGraphicSettings SetProjectionLinePatternId(ElementId id) { ProjectionLinePatternId = id; return this; }
        public OverrideGraphicSettings SetCutLinePatternId(ElementId id) { CutLinePatternId = id; return this; }
    }

    public partial class Category
    {
        private static int _nextSubId = -3000000;
        private readonly Dictionary<GraphicsStyleType, int> _weights = new Dictionary<GraphicsStyleType, int>();
        private Category(Category parent, string name)
        {
            Id = new ElementId(System.Threading.Interlocked.Decrement(ref _nextSubId));
            Name = name;
            Parent = parent;
        }
        public Category Parent { get; }
        public int? GetLineWeight(GraphicsStyleType graphicsStyleType) => _weights.TryGetValue(graphicsStyleType, out var w) ? w : (int?)null;
        public void SetLineWeight(int lineWeight, GraphicsStyleType graphicsStyleType)
        {
            if (lineWeight < 1 || lineWeight > 16) throw new Exceptions.ArgumentOutOfRangeException("lineWeight");
            _weights[graphicsStyleType] = lineWeight;
        }
        internal static Category NewSub(Category parent, string name) => new Category(parent, name);
    }

    public partial class Categories
    {
        /// <summary>A new sub-category of the category, under the name; the name must be new to it.</summary>
        public Category NewSubcategory(Category parentCategory, string name)
        {
            if (parentCategory == null || string.IsNullOrEmpty(name)) throw new Exceptions.ArgumentException("A parent category and a name are needed.");
            if (parentCategory.SubCategories.Contains(name)) throw new Exceptions.ArgumentException("The name is already in use.");
            var sub = Category.NewSub(parentCategory, name);
            parentCategory.SubCategories.Items[name] = sub;
            return sub;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Document
    {
        /// <summary>A spot elevation on the reference in the view, its leader from the bend to the end.</summary>
        public DB.SpotDimension NewSpotElevation(DB.View view, DB.Reference reference, DB.XYZ origin, DB.XYZ bend, DB.XYZ end, DB.XYZ refPt, bool hasLeader)
        {
            if (view == null || reference == null || origin == null) throw new Exceptions.ArgumentNullException(view == null ? "view" : reference == null ? "reference" : "origin");
            var spot = new DB.SpotDimension { Reference = reference, Origin = origin, LeaderEnd = end ?? origin, HasLeader = hasLeader, OwnerViewId = view.Id };
            var type = _doc.Elements.Values.OfType<DB.SpotDimensionType>().FirstOrDefault();
            if (type != null) spot.LoadTypeId(type.Id);
            return _doc.Add(spot);
        }

        /// <summary>An instance at the point, facing the reference direction, with the host as its work plane.</summary>
        public DB.FamilyInstance NewFamilyInstance(DB.XYZ location, DB.FamilySymbol symbol, DB.XYZ referenceDirection, DB.Element host, StructuralType structuralType)
        {
            if (location == null || symbol == null) throw new Exceptions.ArgumentNullException(location == null ? "location" : "symbol");
            if (!symbol.IsActive) throw new Exceptions.ArgumentException("The symbol is not active.");
            var fi = new DB.FamilyInstance(symbol, structuralType) { HostId = host?.Id ?? DB.ElementId.InvalidElementId };
            var angle = referenceDirection == null ? 0 : Math.Atan2(referenceDirection.Y, referenceDirection.X);
            fi.Location = new DB.LocationPoint(location, angle) { Owner = fi };
            fi.TakeFamilyParameters(symbol);
            return _doc.Add(fi);
        }
    }
}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class RoomTag
    {
        /// <summary>The tag's type.</summary>
        public RoomTagType RoomTagType
        {
            get => Document?.GetElement(GetTypeId()) as RoomTagType;
            set => ChangeTypeId(value?.Id ?? ElementId.InvalidElementId);
        }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class ScheduleSheetInstance
    {
        /// <summary>The schedule view the instance shows.</summary>
        public ElementId ScheduleId { get; private set; } = ElementId.InvalidElementId;
        public XYZ Point { get; set; }

        /// <summary>Places the schedule on the sheet at the point.</summary>
        public static ScheduleSheetInstance Create(Document document, ElementId viewSheetId, ElementId scheduleId, XYZ origin)
        {
            if (document == null) throw new Exceptions.ArgumentNullException(nameof(document));
            if (!(document.GetElement(viewSheetId) is ViewSheet)) throw new Exceptions.ArgumentException("The id is not a sheet's.");
            if (!(document.GetElement(scheduleId) is ViewSchedule)) throw new Exceptions.ArgumentException("The id is not a schedule's.");
            var instance = new ScheduleSheetInstance { ScheduleId = scheduleId, Point = origin, OwnerViewId = viewSheetId };
            return document.Add(instance);
        }
    }

    public partial class ViewSheet
    {
        /// <summary>Takes the viewport (and so its view) off the sheet.</summary>
        public bool DeleteViewport(Viewport viewport)
        {
            if (viewport == null || viewport.SheetId != Id) return false;
            Document.Delete(viewport.Id);
            return true;
        }
    }
}
