// Stand-in for the Revit API UI (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 069 CADIntoLibIxreVik's box picks (栏杆转化 converts the drawing's lines within a box the user drags) need: there
// is no pointer here, so the host or a test queues the boxes the user would drag (QueueBoxes), as QueuePoints queues
// clicks; with none queued a box pick is cancelled.
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI.Selection
{
    public partial class Selection
    {
        private Queue<PickedBox> _boxes;

        /// <summary>Not in the host's API: for the host or a test, standing in for the boxes the user drags, each by two
        /// opposite corners (first, second, ...). The next box picks take them one per pick; the pick after them is
        /// cancelled, as when the user presses Esc.</summary>
        public void QueueBoxes(params XYZ[] corners) =>
            _boxes = new Queue<PickedBox>(Enumerable.Range(0, corners.Length / 2).Select(i => new PickedBox { Min = corners[2 * i], Max = corners[2 * i + 1] }));

        /// <summary>The box a box pick takes (null: cancelled).</summary>
        internal PickedBox NextBox()
        {
            if (_boxes != null && _boxes.Count > 0) return _boxes.Dequeue();
            _boxes = null;
            return null;
        }
    }
}
