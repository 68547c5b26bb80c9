// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 012 DorsaTo's 手动避让 reads of a pick: the point where the user clicked the element (it picks a run twice, at
// the point to avoid and on the side to bend to). There is no pointer here, so the host or a test queues the picks
// with the point of each click, one point per pick in order.
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI.Selection
{
    public partial class Selection
    {
        private Queue<XYZ> _clicks;

        /// <summary>Not in the host's API: as QueuePicks, with the point where the user clicks for each pick, in order
        /// (an element may be picked more than once, at other points).</summary>
        public void QueueClicks(ElementId[] elementIds, XYZ[] clickedAt)
        {
            QueuePicks(elementIds);
            _clicks = new Queue<XYZ>(clickedAt);
        }

        /// <summary>The pick with the point of its click, when one is queued.</summary>
        internal Reference Clicked(Reference picked)
        {
            if (_clicks != null && _clicks.Count > 0) picked.GlobalPoint = _clicks.Dequeue();
            return picked;
        }
    }
}
