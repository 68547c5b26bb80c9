// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 045 NewUserControlProjectGongJinag names: linked models (a link's instance and type; a model file names its
// links as ModelFile.Links.cs says), the unload callback, loading a link again, a plan's view range, a list
// of filters joined by Or, and the types that its collectors name.
namespace Autodesk.Revit.DB
{
    /// <summary>What to do with a modified link when it is unloaded.</summary>
    public enum SaveModifiedLinksOptions { SaveLinks = 0, DoNotSaveLinks = 1 }

    /// <summary>Asked by <see cref="RevitLinkType.Unload"/> what to do with the link's unsaved changes.</summary>
    public interface ISaveSharedCoordinatesCallback
    {
        SaveModifiedLinksOptions GetSaveModifiedLinksOption(RevitLinkType link);
    }

    /// <summary>A linked model placed in this one.</summary>
    public partial class RevitLinkInstance : Instance
    {
        internal Document LinkDocument;
        internal RevitLinkInstance() : base(BuiltInCategory.INVALID) { }
        /// <summary>The linked document, or null while the link is unloaded.</summary>
        public Document GetLinkDocument() => LinkDocument;
    }

    /// <summary>Passes what any one of the filters passes.</summary>
    public partial class LogicalOrFilter
    {
        public LogicalOrFilter(System.Collections.Generic.IList<ElementFilter> filters)
        {
            if (filters == null || filters.Count == 0) throw new Exceptions.ArgumentException("The list of filters is empty.");
            _a = filters[0];
            _b = filters.Count == 1 ? filters[0] : new LogicalOrFilter(System.Linq.Enumerable.ToList(System.Linq.Enumerable.Skip(filters, 1)));
        }
    }

    /// <summary>The planes of a plan's view range.</summary>
    public enum PlanViewPlane { TopClipPlane = 0, CutPlane = 1, BottomClipPlane = 2, UnderlayBottom = 3, ViewDepthPlane = 4 }

    /// <summary>A plan's view range: each plane's level and offset from it (feet).</summary>
    public partial class PlanViewRange
    {
        internal readonly System.Collections.Generic.Dictionary<PlanViewPlane, ElementId> Levels = new System.Collections.Generic.Dictionary<PlanViewPlane, ElementId>();
        internal readonly System.Collections.Generic.Dictionary<PlanViewPlane, double> Offsets = new System.Collections.Generic.Dictionary<PlanViewPlane, double>();
        public ElementId GetLevelId(PlanViewPlane plane) => Levels.TryGetValue(plane, out var id) ? id : ElementId.InvalidElementId;
        public void SetLevelId(PlanViewPlane plane, ElementId id) => Levels[plane] = id;
        public double GetOffset(PlanViewPlane plane) => Offsets.TryGetValue(plane, out var o) ? o : 0.0;
        public void SetOffset(PlanViewPlane plane, double offset) => Offsets[plane] = offset;
        internal PlanViewRange Copy()
        {
            var c = new PlanViewRange();
            foreach (var kv in Levels) c.Levels[kv.Key] = kv.Value;
            foreach (var kv in Offsets) c.Offsets[kv.Key] = kv.Value;
            return c;
        }
    }

    public partial class ViewPlan
    {
        private PlanViewRange _viewRange = new PlanViewRange();
        /// <summary>A copy of the plan's view range.</summary>
        public PlanViewRange GetViewRange() => _viewRange.Copy();
        /// <summary>Sets the plan's view range (inside a transaction).</summary>
        public void SetViewRange(PlanViewRange range)
        {
            var old = _viewRange;
            Document?.Journal(() => _viewRange = old);
            _viewRange = range.Copy();
        }
    }

    public partial class TilePattern : Element { internal TilePattern() : base(BuiltInCategory.INVALID) { } }
    public partial class PanelType : ElementType { internal PanelType() : base(BuiltInCategory.INVALID) { } }
    public partial class CurtainSystemType : ElementType { internal CurtainSystemType() : base(BuiltInCategory.OST_Curtain_Systems) { } }
    public partial class MullionType : ElementType { internal MullionType() : base(BuiltInCategory.INVALID) { } }
    public partial class FilledRegion : Element { internal FilledRegion() : base(BuiltInCategory.OST_DetailComponents) { } }

    public partial class RevitLinkType
    {
        /// <summary>Unloads the link: its instances lose their document (inside no transaction).</summary>
        public void Unload(ISaveSharedCoordinatesCallback callback)
        {
            callback?.GetSaveModifiedLinksOption(this);
            if (Document == null) return;
            foreach (var e in Document.Elements.Values)
                if (e is RevitLinkInstance li && li.GetTypeId() == Id) li.LinkDocument = null;
        }

        /// <summary>Loads the link again from its file: its instances show the file opened anew (inside no transaction).</summary>
        public LinkLoadResult Load()
        {
            if (Document?.OpenTransaction != null) throw new Exceptions.InvalidOperationException("The document has an open transaction.");
            if (Document != null)
                foreach (var e in Document.Elements.Values)
                    if (e is RevitLinkInstance li && li.GetTypeId() == Id) li.LinkDocument = OpenLink(Document.Application);
            return new LinkLoadResult(Id);
        }
    }
}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class StairsType : ElementType { internal StairsType() : base(BuiltInCategory.OST_Stairs) { } }
    public partial class GutterType : ElementType { internal GutterType() : base(BuiltInCategory.INVALID) { } }
    public partial class FasciaType : ElementType { internal FasciaType() : base(BuiltInCategory.INVALID) { } }
    public partial class TopRailType : ElementType { internal TopRailType() : base(BuiltInCategory.INVALID) { } }
    public partial class CutMarkType : ElementType { internal CutMarkType() : base(BuiltInCategory.INVALID) { } }
}
