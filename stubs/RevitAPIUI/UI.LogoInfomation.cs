// Stand-in for the Revit API UI (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 068 LogoInfomation calls: a view refresh (nothing to redraw here), picks without a prompt, the host's
// active-view event.
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI
{
    public partial class UIDocument
    {
        /// <summary>Nothing to redraw: the stand-in shows no view.</summary>
        public void RefreshActiveView() { }
    }

    public partial class UIApplication
    {
        /// <summary>A view became active: the stand-in has no user who switches views, so it is never raised.</summary>
#pragma warning disable CS0067
        public event EventHandler<Events.ViewActivatedEventArgs> ViewActivated;
#pragma warning restore CS0067
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public partial class Selection
    {
        public IList<Reference> PickObjects(ObjectType objectType, ISelectionFilter selectionFilter) => PickObjects(objectType, selectionFilter, "");
    }
}

namespace Autodesk.Revit.UI.Events
{
    /// <summary>The view that became active, and the one before.</summary>
    public partial class ViewActivatedEventArgs : EventArgs
    {
        public ViewActivatedEventArgs(Document document, View previousActiveView, View currentActiveView)
        { Document = document; PreviousActiveView = previousActiveView; CurrentActiveView = currentActiveView; }
        public Document Document { get; }
        public View PreviousActiveView { get; }
        public View CurrentActiveView { get; }
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public partial class Selection
    {
        public Reference PickObject(ObjectType objectType, ISelectionFilter selectionFilter) => PickObject(objectType, selectionFilter, "");
    }
}
