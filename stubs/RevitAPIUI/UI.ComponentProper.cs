// Stand-in for the Revit API UI (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 014 ComponentProper calls: the dockable panes of the host's window, asked for by id. No add-in in the tree
// registers a pane (its provider's registration is not in the tree), so the host has none to give: the caller gets
// null, which its code checks for.
using System;

namespace Autodesk.Revit.UI
{
    /// <summary>The id of a dockable pane.</summary>
    public partial class DockablePaneId
    {
        public DockablePaneId(Guid value) { Guid = value; }
        public Guid Guid { get; }
    }

    /// <summary>A dockable pane of the host's window.</summary>
    public partial class DockablePane
    {
        internal DockablePane() { }
        internal bool Shown;
        public void Show() => Shown = true;
        public void Hide() => Shown = false;
    }

    public partial class UIApplication
    {
        /// <summary>The pane registered under the id: none is registered in this host, so null.</summary>
        public DockablePane GetDockablePane(DockablePaneId id) => null;
    }
}
