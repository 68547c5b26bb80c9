// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 069 CADIntoLibIxreVik calls besides Elements.CADIntoLibIxreVik.cs: a list of detail curves (PublicMethod) and
// a new filled region (LaneChange, ParkingChange), an updater trigger bound to one document (SupplementRecogniFrm).
// For the example host (stubs/RevitHost): when its session ends, the updaters that the session's add-ins registered end
// with it, so a later session in the same process can start them again.
using System.Collections;
using System.Collections.Generic;
using System.Linq;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("RevitHost")]

namespace Autodesk.Revit.DB
{
    public partial class DetailCurveArray : IEnumerable
    {
        internal readonly List<DetailCurve> Items = new List<DetailCurve>();
        public DetailCurveArray() { }
        public void Append(DetailCurve detailCurve) => Items.Add(detailCurve);
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public DetailCurve this[int index] => Items[index];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public partial class FilledRegion
    {
        /// <summary>A region of the filled region type in the view, bounded by closed loops (inside a transaction).</summary>
        public static FilledRegion Create(Document document, ElementId typeId, ElementId viewId, IList<CurveLoop> boundaries)
        {
            if (document == null || typeId == null || viewId == null || boundaries == null)
                throw new Exceptions.ArgumentNullException(document == null ? nameof(document) : typeId == null ? nameof(typeId) : viewId == null ? nameof(viewId) : nameof(boundaries));
            if (!(document.GetElement(typeId) is FilledRegionType)) throw new Exceptions.ArgumentException("The type id is not a filled region type.");
            if (!(document.GetElement(viewId) is View)) throw new Exceptions.ArgumentException("The view id is not a view.");
            if (boundaries.Count == 0 || boundaries.Any(l => l == null || l.IsOpen()))
                throw new Exceptions.ArgumentException("The boundaries must be closed loops.");
            var region = new FilledRegion { OwnerViewId = viewId };
            region.Boundaries.AddRange(boundaries);
            region.LoadTypeId(typeId);
            return document.Add(region);
        }
    }

    public static partial class UpdaterRegistry
    {
        internal static void EndSession() { Updaters.Clear(); Triggers.Clear(); }

        /// <summary>A trigger bound to one document (SupplementRecogniFrm's line updater). Triggers never fire in the
        /// stand-in, so the document's null check is what it keeps.</summary>
        public static void AddTrigger(UpdaterId id, Document document, ElementFilter filter, ChangeType change)
        {
            if (document == null) throw new Exceptions.ArgumentNullException(nameof(document));
            AddTrigger(id, filter, change);
        }
    }
}
