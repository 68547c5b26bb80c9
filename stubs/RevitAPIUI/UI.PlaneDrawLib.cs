// Stand-in for the Revit API UI (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 055 PlaneDrawLib needs: closing a view window (导出图纸), and a point pick (层高表 is placed at a picked point). There is no pointer here, so the
// host or a test queues the points the user would click (QueuePoints); with none queued a point pick is cancelled.
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI.Selection
{
    public partial class Selection
    {
        private Queue<XYZ> _points;

        /// <summary>Not in the host's API: for the host or a test, standing in for the user's clicks. The next point
        /// picks take these points one per pick; the pick after them is cancelled, as when the user presses Esc.</summary>
        public void QueuePoints(params XYZ[] points) => _points = new Queue<XYZ>(points);

        /// <summary>The point a point pick takes (null: cancelled).</summary>
        internal XYZ NextPoint()
        {
            if (_points != null && _points.Count > 0) return _points.Dequeue();
            _points = null;
            return null;
        }
    }
}

namespace Autodesk.Revit.UI
{
    public partial class UIView
    {
        /// <summary>Closes the view's window; the stand-in shows no windows, so there is nothing to close.</summary>
        public void Close() { }
    }
}
