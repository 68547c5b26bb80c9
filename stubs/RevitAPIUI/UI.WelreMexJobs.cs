// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// A pick of several elements where the code clears the selection first (040 属性改名): with nothing selected, the
// elements the host or a test queued (QueuePicks in UI.BridgeModelChange.cs) are what the user picks, in one pick.
// A pick carries the point where the user clicked the element (040's support commands place supports there), when
// the host or a test gives one.
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI.Selection
{
    public partial class Selection
    {
        private Dictionary<int, XYZ> _pickedAt;

        /// <summary>Not in the host's API: as QueuePicks, with the point where the user clicks each element.</summary>
        public void QueuePicks(ElementId[] elementIds, XYZ[] clickedAt)
        {
            QueuePicks(elementIds);
            _pickedAt = new Dictionary<int, XYZ>();
            for (var i = 0; i < elementIds.Length && i < clickedAt.Length; i++) _pickedAt[elementIds[i].IntegerValue] = clickedAt[i];
        }

        /// <summary>The queued elements the filter allows, taken at once (none queued: none); the pick after them is
        /// cancelled.</summary>
        internal List<Reference> TakeQueuedPicks(ISelectionFilter filter)
        {
            if (_picks == null || _picks.Count == 0) return new List<Reference>();
            var taken = _picks.Select(_doc.GetElement).Where(e => e != null && (filter == null || filter.AllowElement(e)))
                .Select(e => new Reference(e) { GlobalPoint = _pickedAt != null && _pickedAt.TryGetValue(e.Id.IntegerValue, out var at) ? at : null }).ToList();
            _picks.Clear();
            _pickedAt = null;
            return taken;
        }
    }
}
