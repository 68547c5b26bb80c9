// Stand-in for the host's UI API (Revit): the members that 031 RebarComponenProper's dockable pane (ChangeLengthControl)
// sets up. Plain stand-in of the host program; the pane id is this stand-in's own.
using System;

namespace Autodesk.Revit.UI
{
    public partial class DockablePaneState
    {
        /// <summary>The pane that this one opens tabbed behind.</summary>
        public DockablePaneId TabBehind { get; set; }
    }

    public static class DockablePanes
    {
        /// <summary>The host's own panes.</summary>
        public static class BuiltInDockablePanes
        {
            public static DockablePaneId PropertiesPalette { get; } = new DockablePaneId(new Guid("c54e6cd5-baa9-465b-8154-c94a7ada82b0"));
        }
    }
}
